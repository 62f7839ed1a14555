''' <summary>
''' The integration, derivative, ODE and wave templates (Calculator\*.sym), run through their
''' FormNumber callers as the dispatcher would call them, with Names set to the outputs.
''' </summary>
Public Class TemplateIntegrationTests
    <Fact>
    Public Sub IntegralRulesAgreeOnFiniteAndInfiniteRanges()
        TypeMatrix("tiup=[1,2]")
        For Each t As Short In New Short() {0, 2, 4, 8, 16, 256}
            RunCaller("ti,te,tc", "Intergal", "1/(1+u^2)", "0", "tiup", "4", "1e-12", "u", t)
            Dim v() As Double = MatrixValues("ti")
            Assert.Equal(2, v.Length)
            Assert.Equal(Math.PI / 4, v(0), 9)
            Assert.Equal(Math.Atan(2), v(1), 9)
            Assert.True(MatrixValues("te")(0) < 0.000001 And MatrixValues("tc")(0) > 4)
        Next
        For Each t As Short In New Short() {0, 1026}
            RunCaller("ti", "Intergal", "1/(1+x^2)", "1", "inf", "4", "1e-12", "x", t)
            Assert.Equal(Math.PI / 4, MatrixValues("ti")(0), 8)
            RunCaller("ti", "Intergal", "1/(1+x^2)", "-inf", "-1", "4", "1e-12", "x", t)
            Assert.Equal(Math.PI / 4, MatrixValues("ti")(0), 8)
            RunCaller("ti", "Intergal", "x/(1+x^4)", "inf", "0", "4", "1e-12", "x", t)
            Assert.Equal(-Math.PI / 4, MatrixValues("ti")(0), 8)
        Next
        RunCaller("ti", "Intergal", "1/(1+x^2)", "-inf", "inf", "4", "1e-12", "x", 0S)
        Assert.Equal(Math.PI, MatrixValues("ti")(0), 8)
        Assert.Contains("参数无法识别:abc", RunCaller("ti", "Intergal", "x", "abc", "1", "4", "1e-12", "x", 0S))
    End Sub

    <Fact>
    Public Sub DoubleAndMultipleIntegralsFollowVariableLimits()
        For Each t As Short In New Short() {1, 2, 3}
            RunCaller("xi,xe,xm,xn", "Integralxy", "x*y", "0", "1", "0", "x", "1e-12", "4", "4", "64", "64", t)
            Assert.Equal(0.125, MatrixValues("xi")(0), 10)
            Assert.True(MatrixValues("xe")(0) < 0.000001 And MatrixValues("xm")(0) >= 4)
        Next
        TypeMatrix("xb2=[1,2]")
        TypeMatrix("xb3=[1,2,3]")
        Assert.Contains("第2、3个参数维数不对应", RunCaller("xi", "Integralxy", "x*y", "xb2", "xb3", "0", "x", "1e-12", "4", "4", "64", "64", 1S))
        RunCaller("mi,me,mn", "IntergalMultiple", CObj(New String() {"x*y*z", "x,y,z", "0", "1", "0", "1-x", "0", "1-x-y"}))
        Assert.Equal(1 / 720.0, MatrixValues("mi")(0), 13)
        Assert.Equal(3, MatrixValues("mn").Length)
        Assert.Contains("参数个数不对应", RunCaller("mi", "IntergalMultiple", CObj(New String() {"x*y", "x,y", "0", "1", "0"})))
        RunCaller("mc", "IntergalMultiple2", CObj(New String() {"x^2+y", "20000", "x", "0", "xb2", "y", "0", "1"}))
        Dim v() As Double = MatrixValues("mc")
        Assert.Equal(5 / 6.0, v(0), 3)
        Assert.Equal(8 / 3.0 + 1, v(1), 2)
        Assert.Contains("参数个数有误", RunCaller("mc", "IntergalMultiple2", CObj(New String() {"x", "100", "x", "0", "1", "y"})))
    End Sub

    <Fact>
    Public Sub DerivativesByDifferencesAndExtrapolation()
        TypeMatrix("dx=[1,2]")
        RunCaller("d1,d1e", "DiffFirstOrder", "x^3", "dx", "0.1", "1e-10", "20", "d1")
        Dim v() As Double = MatrixValues("d1")
        Assert.Equal(3, v(0), 8)
        Assert.Equal(12, v(1), 8)
        Assert.Contains("第5个参数有误", RunCaller("d1", "DiffFirstOrder", "x^3", "dx", "0.1", "1e-10", "abc", "d1"))
        RunCaller("d2,d2e", "DiffOrder", "t^3", "dx", "20", "1e-14", "t", "0.16", "d2", 1S)
        Assert.Equal(12, MatrixValues("d2")(1), 10)
        RunCaller("d2,d2e", "DiffOrder", "t^3", "dx", "20", "1e-14", "t", "0.16", "d2", 2S)
        v = MatrixValues("d2")
        Assert.Equal(6, v(0), 8)
        Assert.Equal(12, v(1), 8)
        Assert.Contains("第2个参数无法识别", RunCaller("d2", "DiffOrder", "t^3", "q#", "20", "1e-14", "t", "0.16", "d2", 2S))
    End Sub

    <Fact>
    Public Sub OdeSolversReachTheOscillatorSolution()
        TypeMatrix("ot=[1,3]")
        TypeMatrix("oy=[0,1]")
        For Each t As Short In New Short() {1, 2, 3, 4}
            RunCaller("o1,o2,oe", "ODESolve", "y2,-y1", "y1,y2", "ot", "oy", "0", "1e-10", "20", "o1", t)
            Dim s() As Double = MatrixValues("o1"), c() As Double = MatrixValues("o2")
            Assert.Equal(Math.Sin(1), s(0), 7)
            Assert.Equal(Math.Sin(3), s(1), 7)
            Assert.Equal(Math.Cos(3), c(1), 7)
            Assert.Equal(2, MatrixValues("oe").Length)
        Next
        Assert.Contains("第2、4个参数不对应", RunCaller("o1", "ODESolve", "y2,-y1", "y1,y2", "ot", "1", "0", "1e-10", "20", "o1", 1S))
    End Sub

    <Fact>
    Public Sub BoundaryValueShootingMeetsEachKindOfCondition()
        TypeMatrix("bx=[0.5,1]")
        RunCaller("by,bd,be", "ODEBoundary", "0", "1", "0", "y(0)=0,y(1.5707963267948966)=1", "bx", "16", "1e-12", "8")
        Assert.Equal(Math.Sin(0.5), MatrixValues("by")(0), 9)
        Assert.Equal(Math.Cos(1), MatrixValues("bd")(1), 9)
        For Each b As String In New String() {"y'(0)=2*y(0)-1,y'(1)=y(1)", "y(0)=1,y'(1)=y(1)", "y'(0)=y(0),y(1)=2.718281828459045"}
            RunCaller("by,bd", "ODEBoundary", "0", "-1", "0", b, "bx", "16", "1e-12", "8")
            Assert.Equal(Math.Exp(0.5), MatrixValues("by")(0), 9)
            Assert.Equal(Math.E, MatrixValues("bd")(1), 9)
        Next
        Assert.Contains("少边界条件", RunCaller("by", "ODEBoundary", "0", "1", "0", "y(0)=1", "bx", "16", "1e-12", "8"))
    End Sub

    <Fact>
    Public Sub WavesArriveAfterTheirTravelTime()
        TypeMatrix("wt=[0,2,2.75,3.5]")
        TypeMatrix("wm=[0,10,0,0,0]")
        RunCaller("wv", "DynamicWave1D", "3", "wt", "wm", "x", "2", "1", "0", "4", "1", "100")
        Assert.Equal(New Double() {0, 0, 0.25, 1}, MatrixValues("wv"))
        RunCaller("wv", "DynamicWave1D", "3", "wt", "wm", "x", "2", "0", "0", "4", "1", "100")
        Assert.Equal(New Double() {0, 0, 0, 0}, MatrixValues("wv"))
        Assert.Contains("第5个参数必须大于0", RunCaller("wv", "DynamicWave1D", "3", "wt", "wm", "x", "0", "1", "0", "4", "1", "100"))
        '阶跃力的静态极限是Kelvin解: 1/(8πμr)[(λ+3μ)/(λ+2μ)δiz+(λ+μ)/(λ+2μ)γiγz], 此处μ=1, λ=2, r=5
        TypeMatrix("wp=[1,100]")
        RunCaller("wu", "DynamicWavePropagation", "1", "wp", "3", "4", "2", "1", "1", "500", "wu", True)
        Dim u() As Double = MatrixValues("wu")
        Assert.Equal(0, u(0))
        Assert.Equal(0.36 / (40 * Math.PI), u(1), 12)
        RunCaller("wu", "DynamicWavePropagation", "1", "wp", "3", "4", "2", "1", "1", "500", "wu", False)
        Assert.Equal(1.73 / (40 * Math.PI), MatrixValues("wu")(1), 12)
        Assert.Contains("必须大于0", RunCaller("wu", "DynamicWavePropagation", "1", "wp", "3", "4", "0", "1", "1", "500", "wu", False))
    End Sub
End Class
