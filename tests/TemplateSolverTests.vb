''' <summary>
''' The root-finding, implicit-equation, nonlinear-solving, fitting, programming and network
''' templates (Calculator\*.sym), run through their FormNumber callers as the dispatcher would
''' call them, with Names set to the outputs.
''' </summary>
Public Class TemplateSolverTests
    Private Shared Sub Near(ByVal expected() As Double, ByVal actual() As Double, ByVal tol As Double)
        Assert.Equal(expected.Length, actual.Length)
        For i As Integer = 0 To expected.Length - 1
            Assert.True(Math.Abs(expected(i) - actual(i)) <= tol, "element " & i & ": " & actual(i) & " <> " & expected(i))
        Next
    End Sub

    <Fact>
    Public Sub NewtonAitkenAndFixedPointIterationConverge()
        RunCaller("rr,rf", "Root", "x^2-2", "x", "1", "1e-12", "100", "rr")
        Near({Math.Sqrt(2)}, MatrixValues("rr"), 0.000000001)
        Assert.True(Math.Abs(MatrixValues("rf")(0)) < 0.000000001)
        TypeMatrix("gfa=""cos(x)-x""")
        RunCaller("ra", "Aitken", "gfa", "x", "1", "1e-12", "100", "ra")
        Near({0.73908513321516067}, MatrixValues("ra"), 0.000000001)
        Assert.Contains("函数执行出错", RunCaller("ra", "Aitken", "cos(x)-x", "x", "1", "1e-12", "100", "ra"))
        'x=(y+5)/3, y=(x+2)/4 meet at (2, 1)
        RunCaller("it,in,ie,iok", "SolveRootIteration", "(y+5)/3,(x+2)/4", "x,y", "0", "100", "1e-14")
        Near({2, 1}, MatrixValues("it"), 0.000000000001)
        Assert.True(MatrixValues("in")(0) > 2)
        Near({1}, MatrixValues("iok"), 0)
        Assert.Contains("第1(表达式个数)、2(变量个数)参数不对应", RunCaller("it", "SolveRootIteration", "(y+5)/3", "x,y", "0", "100", "1e-14"))
    End Sub

    <Fact>
    Public Sub SearchAndBisectionNeedASignChange()
        RunCaller("sr,sf", "Searchx", "sin(x)", "1", "4", "10", "1e-10", "x")
        Near({Math.PI}, MatrixValues("sr"), 0.0000000001)
        Assert.Contains("计算出错", RunCaller("sr", "Searchx", "sin(x)", "1", "2", "10", "1e-10", "x"))
        'x^3-x-1 has its real root at the plastic number
        RunCaller("dr,df", "Dichotomy", "x^3-x-1", "x", "1", "2", "1e-12", "200", "dr")
        Near({1.3247179572447461}, MatrixValues("dr"), 0.000000000001)
        Assert.Contains("函数执行出错", RunCaller("dr", "Dichotomy", "x^2+1", "x", "0", "2", "1e-12", "200", "dr"))
    End Sub

    <Fact>
    Public Sub ImplicitEquationIsSolvedElementByElement()
        TypeMatrix("u=[0,1,1.5]")
        Dim circle() As Double = {2, Math.Sqrt(3), Math.Sqrt(1.75)}
        For Each t As Short In New Short() {3, 0, 1, 2}
            RunCaller("iy,ir", "SolveImplicitFunction", CObj(New String() {"y^2+u^2-4", "y", "1", "3000", "3000", "1e-12", "5", "0", "u"}), t)
            Near(circle, MatrixValues("iy"), If(t = 3, 0.000000000001, 0.000001))
            Assert.True(MatrixValues("ir").Max() < 0.000001)
        Next
        Assert.Contains("第9个参数必须为矩阵变量", RunCaller("iy", "SolveImplicitFunction", CObj(New String() {"y^2+u^2-4", "y", "1", "3000", "3000", "1e-12", "5", "0", "nosuch"}), 3S))
    End Sub

    <Fact>
    Public Sub SwarmAndGeneticSolversFindTheCircleLineCrossing()
        Dim r As Double = Math.Sqrt(2)
        For Each is2 As Boolean In New Boolean() {False, True}
            RunCaller("ps,pe", "nlinSolvePSO", "x^2+y^2-4,x-y", "x,y", "1", "1", "-1", "0.9", "0.4", "2", "2", "2", "3000", "1e-20", "30", "5", "ps", is2)
            Dim v() As Double = MatrixValues("ps")
            Near({r, r}, {Math.Abs(v(0)), Math.Abs(v(1))}, 0.000001)
            Assert.True(MatrixValues("pe")(0) < 0.000000000001)
        Next
        RunCaller("gs,ge", "nlinSolveGA", "x^2+y^2-4,x-y", "x,y", "1", "0.9", "0.2", "0.5", "0.955", "5", "0", "60", "3000", "1e-20", "7", "gs")
        Near({r, r}, MatrixValues("gs"), 0.000001)
        Assert.Contains("第2、3个参数不对应", RunCaller("ps", "nlinSolvePSO", "x^2+y^2-4,x-y", "x,y", "1,2,3", "1", "-1", "0.9", "0.4", "2", "2", "2", "3000", "1e-20", "30", "5", "ps", False))
    End Sub

    <Fact>
    Public Sub NewtonSwarmAndGeneticMinimisersOfTheSolveFamily()
        Dim r As Double = Math.Sqrt(2)
        'types 0 swarm, 1 Newton, 4 damped Newton on a system; 2 genetic and 3 swarm minimise a quadratic whose least value 3 lies at (1, 2)
        For Each t As Short In New Short() {1, 4, 0}
            RunCaller("ns,ne", "nlinSolvePSO3", "x^2+y^2-4,x-y", "x,y", "1", "40", "3000", "1e-20", "1.5", "1.5", "0.7", "1", "1", "-1", "5", "0", t, "ns")
            Near({r, r}, MatrixValues("ns"), If(t = 0, 0.000001, 0.000000001))
        Next
        For Each t As Short In New Short() {2, 3}
            RunCaller("ns,ne", "nlinSolvePSO3", "(x-1)^2+10*(y-2)^2+(x-1)*(y-2)+3", "x,y", "0", "60", "3000", "0", "1.5", "1.5", "0.7", "1", "1", "-1", "5", "-5", t, "ns")
            Near({1, 2}, MatrixValues("ns"), 0.001)
            Near({3}, MatrixValues("ne"), 0.000001)
        Next
        TypeMatrix("n3=[1,2,3]")
        Assert.Contains("第2、3个参数不对应", RunCaller("ns", "nlinSolvePSO3", "x^2+y^2-4,x-y", "x,y", "n3", "40", "3000", "1e-20", "1.5", "1.5", "0.7", "1", "1", "-1", "5", "0", 1S, "ns"))
    End Sub

    <Fact>
    Public Sub FitsRecoverAnExponentialLaw()
        'y = 2*exp(0.3*x) sampled at x = 0..4
        TypeMatrix("fx=[0;1;2;3;4]")
        Dim y As String = String.Join(";", Enumerable.Range(0, 5).Select(Function(k) (2 * Math.Exp(0.3 * k)).ToString("R")))
        TypeMatrix("fy=[" & y & "]")
        For Each t As Short In New Short() {1, 2, 0}
            RunCaller("fa,fe", "nlinFitPSO3", "a*exp(b*x)", "a,b", "x", "fy", "fx", "1", "40", "3000", "1e-24", "1.5", "1.5", "0.7", "1", "1", "-1", "10", "-10", t, "fa")
            Near({2, 0.3}, MatrixValues("fa"), If(t = 0, 0.000001, 0.000000001))
        Next
        RunCaller("ga,ge", "nlinFitGA", "a*exp(b*x)", "a,b", "x", "fy", "fx", "1", "0.9", "0.2", "0.5", "0.955", "5", "0", "60", "3000", "1e-20", "7", "ga")
        Near({2, 0.3}, MatrixValues("ga"), 0.000001)
        RunCaller("pa,pe", "nlinFitPSO", "a*exp(b*x)", "a,b", "x", "fy", "fx", "1", "1", "-1", "0.9", "0.4", "2", "2", "2", "3000", "1e-20", "30", "5", "pa", False)
        Near({2, 0.3}, MatrixValues("pa"), 0.000001)
        Assert.Contains("第4个参数有误", RunCaller("fa", "nlinFitPSO3", "a*exp(b*x)", "a,b", "x", "nosuch", "fx", "1", "40", "3000", "1e-24", "1.5", "1.5", "0.7", "1", "1", "-1", "10", "-10", 1S, "fa"))
    End Sub

    <Fact>
    Public Sub ComplexSolveAndFit()
        TypeMatrix("zlo=[-5,-5]")
        TypeMatrix("zhi=[5,5]")
        'z^2+1=0 has the roots i and -i
        RunCaller("zs,zc", "nlinSolvePlural", CObj(New String() {"z^2+1", "z", "1", "zlo", "zhi", "50", "2000", "1e-20"}), 0S)
        Dim v() As Double = MatrixValues("zs")
        Near({0, 1}, {v(0), Math.Abs(v(1))}, 0.000001)
        Assert.Contains("第4个变量有误", RunCaller("zs", "nlinSolvePlural", CObj(New String() {"z^2+1", "z", "1", "abc"}), 1S))
        'y = a*x+b with a = 1+2i, b = 3-i at x = k+0.5ki
        TypeMatrix("zp=[0,0;1,0.5;2,1;3,1.5;4,2]")
        TypeMatrix("zy=[3,-1;3,1.5;3,4;3,6.5;3,9]")
        TypeMatrix("zl=[-10,-10]")
        TypeMatrix("zu=[10,10]")
        RunCaller("za,zf", "nlinFitPlural", CObj(New String() {"a*x+b", "a,b", "x", "zy", "zp", "0", "zl", "zu", "60", "3000", "1e-20"}), 1S)
        Near({1, 2, 3, -1}, MatrixValues("za"), 0.000001)
        Assert.True(MatrixValues("zf")(0) < 0.000000000001)
        TypeMatrix("z3=[1,2,3]")
        Assert.Contains("第4个矩阵列数不能大于2", RunCaller("za", "nlinFitPlural", CObj(New String() {"a*x+b", "a,b", "x", "z3", "zp"}), 0S))
    End Sub

    <Fact>
    Public Sub PenaltyProgrammingWithRealAndIntegerVariables()
        'min x+y on the unit disc: -sqrt(2) at (-1,-1)/sqrt(2)
        For Each t As Short In New Short() {1, 0}
            RunCaller("pv,px,pp", "nlinProgGA", "x+y", "x^2+y^2<=1", "x,y", "", "50", "3000", "2", "-2", "1000", t)
            Near({-Math.Sqrt(2)}, MatrixValues("pv"), 0.001)
            Near({-Math.Sqrt(0.5), -Math.Sqrt(0.5)}, MatrixValues("px"), 0.001)
        Next
        Assert.Contains("没有找到一个满足限制条件的解", RunCaller("pv", "nlinProgGA", "x", "x>3,x<1", "x", "", "50", "500", "5", "-5", "1000", 1S))
        'y integer, x real: min (y-2.6)^2+(x-1.3)^2 with x+y<=4 gives y=3, x=1
        TypeMatrix("pt=[0,1]")
        For Each t As Short In New Short() {0, 1}
            RunCaller("iv,ix,ip", "nlinProgInt", "(y-2.6)^2+(x-1.3)^2", "x+y<=4", "x,y", "0", "-5", "5", "pt", "1000", "50", "1000", t)
            Dim v() As Double = MatrixValues("ix")
            Assert.Equal(3.0, v(1))
            Assert.True(Math.Abs(v(0) - 1) < 0.01)
            Assert.True(Math.Abs(MatrixValues("iv")(0) - 0.25) < 0.01)
        Next
        Assert.Contains("第2个参数表达式有误", RunCaller("iv", "nlinProgInt", "x+y", ">x", "x,y", "0", "-5", "5", "pt", "1000", "50", "1000", 0S))
    End Sub

    <Fact>
    Public Sub NetworkForwardPassAndFit()
        TypeMatrix("nx=[1,0;0,1;0.5,-0.5]")
        TypeMatrix("nw0=[1,2;3,4]")
        TypeMatrix("nw1=[1;1]")
        RunCaller("ny", "SolveAnn", CObj(New String() {"nx", "x", "nw0", "", "nw1"}))
        '第二层默认激励 1/(1+exp(x))，第一层恒等
        Dim expected() As Double = {3, 7, -2}.Select(Function(s) 1 / (1 + Math.Exp(s))).ToArray()
        Near(expected, MatrixValues("ny"), 0.000000000001)
        Assert.Contains("SolveNN函数接收的参数个数必须为不小于3的奇数", RunCaller("ny", "SolveAnn", CObj(New String() {"nx", "x"})))
        'one linear layer, weights in the default range [0,1]: y = 0.3*x1 + 0.6*x2
        TypeMatrix("nd=[1,0;0,1;1,1;2,1]")
        TypeMatrix("nt=[0.3;0.6;0.9;1.2]")
        RunCaller("nw,nit,nres", "nlinFitNN", CObj(New String() {"nd", "nt", "", "", "", "x"}), 0S)
        Near({0.3, 0.6}, MatrixValues("nw"), 0.000001)
        Assert.True(MatrixValues("nres")(0) < 0.000000000001)
        Assert.Contains("第2个参数必须为列数为1的矩阵变量", RunCaller("nw", "nlinFitNN", CObj(New String() {"nd", "nd", "", "", "", "x"}), 0S))
    End Sub
End Class
