''' <summary>
''' The integration, derivative, ODE and wave templates (Calculator\*.sym), typed into the matrix
''' console by the names the dispatcher routes.
''' </summary>
Public Class TemplateIntegrationTests
    <Fact>
    Public Sub IntegralRulesAgreeOnFiniteAndInfiniteRanges()
        TypeMatrix("tib=[1,2]")
        For Each c In {"rombergint", "integralcortez", "integraldiff", "integralgauss", "integralgaussadapt", "integralsimpson"}
            Dim r = TypeValues("[tii,tie,tin]=" & c & "(""1/(1+u^2)"",0,tib,4,1e-12,u)")
            Assert.Equal(2, r(0).Length)
            Assert.Equal(Math.PI / 4, r(0)(0), 9)
            Assert.Equal(Math.Atan(2), r(0)(1), 9)
            Assert.True(r(1)(0) < 0.000001 And r(2)(0) > 4)
        Next
        For Each c In {"rombergint", "integralinfinite2"}
            Assert.Equal(Math.PI / 4, TypeValues("tii=" & c & "(""1/(1+x^2)"",1,inf,4,1e-12,x)")(0)(0), 8)
            Assert.Equal(Math.PI / 4, TypeValues("tii=" & c & "(""1/(1+x^2)"",-inf,-1,4,1e-12,x)")(0)(0), 8)
            Assert.Equal(-Math.PI / 4, TypeValues("tii=" & c & "(""x/(1+x^4)"",inf,0,4,1e-12,x)")(0)(0), 8)
        Next
        Assert.Equal(Math.PI, TypeValues("tii=intergal(""1/(1+x^2)"",-inf,inf,4,1e-12,x)")(0)(0), 8)
        Assert.Contains("参数无法识别:abc", TypeMatrix("tii=intergal(""x"",abc,1,4,1e-12,x)"))
    End Sub

    <Fact>
    Public Sub DoubleAndMultipleIntegralsFollowVariableLimits()
        For Each c In {"integralxygauss", "integralxyromberg", "integralxysimpson"}
            Dim r = TypeValues("[tii,tie,tim,tin]=" & c & "(""x*y"",0,1,0,x,1e-12,4,4,64,64)")
            Assert.Equal(0.125, r(0)(0), 10)
            Assert.True(r(1)(0) < 0.000001 And r(2)(0) >= 4)
        Next
        TypeMatrix("tib2=[1,2]")
        TypeMatrix("tib3=[1,2,3]")
        Assert.Contains("第2、3个参数维数不对应", TypeMatrix("tii=integralxygauss(""x*y"",tib2,tib3,0,x,1e-12,4,4,64,64)"))
        Dim v = TypeValues("[tim,tie,tin]=intergalmultiple(""x*y*z"",""x,y,z"",0,1,0,1-x,0,1-x-y)")
        Assert.Equal(1 / 720.0, v(0)(0), 13)
        Assert.Equal(3, v(2).Length)
        Assert.Contains("参数个数不对应", TypeMatrix("tim=intergalmultiple(""x*y"",""x,y"",0,1,0)"))
        v = TypeValues("tim=intergalmultiple2(""x^2+y"",20000,x,0,tib2,y,0,1)")
        Assert.Equal(5 / 6.0, v(0)(0), 3)
        Assert.Equal(8 / 3.0 + 1, v(0)(1), 2)
        v = TypeValues("tim=intergalmultiple2(""x^2+y"",20000,y,0,1,x,0,tib2)")
        Assert.Equal(5 / 6.0, v(0)(0), 3)
        TypeMatrix("tic2=[1;2]")
        Assert.Contains("第8矩阵变量维数不对应", TypeMatrix("tim=intergalmultiple2(""x+y"",100,x,0,tib2,y,0,tic2)"))
        Assert.Contains("参数个数有误", TypeMatrix("tim=intergalmultiple2(""x"",100,x,0,1,y)"))
    End Sub

    <Fact>
    Public Sub DerivativesByDifferencesAndExtrapolation()
        TypeMatrix("tix=[1,2]")
        Dim v = TypeValues("[tid,tie]=difffirstorder(""x^3"",tix,0.1,1e-10,20)")(0)
        Assert.Equal(3, v(0), 8)
        Assert.Equal(12, v(1), 8)
        Assert.Contains("第5个参数有误", TypeMatrix("tid=difffirstorder(""x^3"",tix,0.1,1e-10,abc)"))
        Assert.Equal(12, TypeValues("[tid,tie]=difffirstorder2(""t^3"",tix,20,1e-14,t,0.16)")(0)(1), 10)
        v = TypeValues("[tid,tie]=diffsecondorder(""t^3"",tix,20,1e-14,t,0.16)")(0)
        Assert.Equal(6, v(0), 8)
        Assert.Equal(12, v(1), 8)
        Assert.Contains("第2个参数无法识别", TypeMatrix("tid=diffsecondorder(""t^3"",""q#"",20,1e-14,t,0.16)"))
    End Sub

    <Fact>
    Public Sub OdeSolversReachTheOscillatorSolution()
        TypeMatrix("tit=[1,3]")
        TypeMatrix("tiy=[0,1]")
        For Each c In {"odesolverk4", "odesolveeuler", "odesolveadams", "odesolverk36"}
            Dim r = TypeValues("[tis,tic,tie]=" & c & "(""y2,-y1"",""y1,y2"",tit,tiy,0,1e-10,20)")
            Assert.Equal(Math.Sin(1), r(0)(0), 7)
            Assert.Equal(Math.Sin(3), r(0)(1), 7)
            Assert.Equal(Math.Cos(3), r(1)(1), 7)
            Assert.Equal(2, r(2).Length)
        Next
        Assert.Contains("第2、4个参数不对应", TypeMatrix("tis=odesolverk4(""y2,-y1"",""y1,y2"",tit,1,0,1e-10,20)"))
        ' With one doubling every Adams step is a start-up step, so the result is theirs alone.
        TypeMatrix("tia=[0.3]")
        Assert.Equal(Math.Sin(0.3), TypeValues("[tis,tic,tie]=odesolveadams(""y2,-y1"",""y1,y2"",tia,tiy,0,1e-14,1)")(0)(0), 5)
    End Sub

    <Fact>
    Public Sub BoundaryValueShootingMeetsEachKindOfCondition()
        TypeMatrix("tix=[0.5,1]")
        Dim r = TypeValues("[tiy,tid,tie]=odeboundary(0,1,0,""y(0)=0,y(1.5707963267948966)=1"",tix,16,1e-12,8)")
        Assert.Equal(Math.Sin(0.5), r(0)(0), 9)
        Assert.Equal(Math.Cos(1), r(1)(1), 9)
        For Each b In {"y'(0)=2*y(0)-1,y'(1)=y(1)", "y(0)=1,y'(1)=y(1)", "y'(0)=y(0),y(1)=2.718281828459045"}
            r = TypeValues("[tiy,tid]=odeboundary(0,-1,0,""" & b & """,tix,16,1e-12,8)")
            Assert.Equal(Math.Exp(0.5), r(0)(0), 9)
            Assert.Equal(Math.E, r(1)(1), 9)
        Next
        Assert.Contains("少边界条件", TypeMatrix("tiy=odeboundary(0,1,0,""y(0)=1"",tix,16,1e-12,8)"))
    End Sub

    <Fact>
    Public Sub WavesArriveAfterTheirTravelTime()
        TypeMatrix("tit=[0,2,2.75,3.5]")
        TypeMatrix("tim=[0,10,0,0,0]")
        Assert.Equal({0, 0, 0.25, 1}, TypeValues("tiw=dynamicwave1d(3,tit,tim,""x"",2,1,0,4,1,100)")(0))
        Assert.Equal({0.0, 0, 0, 0}, TypeValues("tiw=dynamicwave1d(3,tit,tim,""x"",2,0,0,4,1,100)")(0))
        Assert.Contains("第5个参数必须大于0", TypeMatrix("tiw=dynamicwave1d(3,tit,tim,""x"",0,1,0,4,1,100)"))
        '阶跃力的静态极限是Kelvin解: 1/(8πμr)[(λ+3μ)/(λ+2μ)δiz+(λ+μ)/(λ+2μ)γiγz], 此处μ=1, λ=2, r=5
        TypeMatrix("tip=[1,100]")
        Dim u = TypeValues("tiu=dynamicwavepropagation(""1"",tip,3,4,2,1,1,500,1)")(0)
        Assert.Equal(0, u(0))
        Assert.Equal(0.36 / (40 * Math.PI), u(1), 12)
        Assert.Equal(1.73 / (40 * Math.PI), TypeValues("tiu=dynamicwavepropagation(""1"",tip,3,4,2,1,1,500,0)")(0)(1), 12)
        Assert.Contains("必须大于0", TypeMatrix("tiu=dynamicwavepropagation(""1"",tip,3,4,0,1,1,500,0)"))
    End Sub
End Class
