''' <summary>
''' The root-finding, implicit-equation, nonlinear-solving, fitting, programming and network
''' templates (Calculator\*.sym), typed into the matrix console by the names the dispatcher routes.
''' (Bisection is in Dispatch2Tests.)
''' </summary>
Public Class TemplateSolverTests
    Private Const Circle As String = """x^2+y^2-4,x-y"",""x,y"""

    <Fact>
    Public Sub NewtonAitkenAndFixedPointIterationConverge()
        Dim r = TypeValues("[tsr,tsf]=root(""x^2-2"",x,1,1e-12,100)")
        Near({Math.Sqrt(2)}, r(0), 0.000000001)
        Assert.True(Math.Abs(r(1)(0)) < 0.000000001)
        TypeMatrix("tsg=""cos(x)-x""")
        Near({0.73908513321516067}, TypeValues("tsa=aitken(""tsg"",x,1,1e-12,100)")(0), 0.000000001)
        Assert.Contains("函数执行出错", TypeMatrix("tsa=aitken(""cos(x)-x"",x,1,1e-12,100)"))
        'x=(y+5)/3, y=(x+2)/4 meet at (2, 1)
        r = TypeValues("[tsi,tsn,tse,tsk]=solverootiteration(""(y+5)/3,(x+2)/4"",""x,y"",0,100,1e-14)")
        Near({2, 1}, r(0), 0.000000000001)
        Assert.True(r(1)(0) > 2)
        Near({1}, r(3), 0)
        Assert.Contains("第1(表达式个数)、2(变量个数)参数不对应", TypeMatrix("tsi=solverootiteration(""(y+5)/3"",""x,y"",0,100,1e-14)"))
    End Sub

    <Fact>
    Public Sub SearchNeedsASignChange()
        Near({Math.PI}, TypeValues("[tsr,tsf]=searchx(""sin(x)"",1,4,10,1e-10,x)")(0), 0.0000000001)
        Assert.Contains("计算出错", TypeMatrix("tsr=searchx(""sin(x)"",1,2,10,1e-10,x)"))
    End Sub

    <Fact>
    Public Sub ImplicitEquationIsSolvedElementByElement()
        TypeMatrix("tsu=[0,1,1.5]")
        For Each c In {"solveimplicitdichotomy", "solveimplicitga", "solveimplicitpso", "solveimplicitsf"}
            Dim r = TypeValues("[tsy,tsr]=" & c & "(""y^2+tsu^2-4"",y,1,3000,3000,1e-12,5,0,tsu)")
            Near({2, Math.Sqrt(3), Math.Sqrt(1.75)}, r(0), If(c = "solveimplicitdichotomy", 0.000000000001, 0.000001))
            Assert.True(r(1).Max() < 0.000001)
        Next
        Assert.Contains("第9个参数必须为矩阵变量", TypeMatrix("tsy=solveimplicitdichotomy(""y^2+tsu^2-4"",y,1,3000,3000,1e-12,5,0,nosuch)"))
        ' A 1x1 extra matrix stands for every point.
        TypeMatrix("tsk=[4]")
        Near({2, Math.Sqrt(3), Math.Sqrt(1.75)}, TypeValues("tsy=solveimplicitdichotomy(""y^2+tsu^2-tsk"",y,1,3000,3000,1e-12,5,0,tsu,tsk)")(0), 0.000000000001)
    End Sub

    <Fact>
    Public Sub SwarmAndGeneticSolversFindTheCircleLineCrossing()
        Dim s As Double = Math.Sqrt(2)
        For Each c In {"nlinsolvepso", "nlinsolvepso2"}
            Dim r = TypeValues("[tsp,tse]=" & c & "(" & Circle & ",1,1,-1,0.9,0.4,2,2,2,3000,1e-20,30,5)")
            Near({s, s}, {Math.Abs(r(0)(0)), Math.Abs(r(0)(1))}, 0.000001)
            Assert.True(r(1)(0) < 0.000000000001)
        Next
        Near({s, s}, TypeValues("[tsg,tse]=nlinsolvega(" & Circle & ",1,0.9,0.2,0.5,0.955,5,0,60,3000,1e-20,7)")(0), 0.000001)
        Assert.Contains("第2、3个参数不对应", TypeMatrix("tsp=nlinsolvepso(" & Circle & ",""1,2,3"",1,-1,0.9,0.4,2,2,2,3000,1e-20,30,5)"))
    End Sub

    <Fact>
    Public Sub NewtonSwarmAndGeneticMinimisersOfTheSolveFamily()
        Dim s As Double = Math.Sqrt(2)
        'Newton, damped Newton and swarm on a system; genetic and swarm minimise a quadratic whose least value 3 lies at (1, 2)
        For Each c In {"nlinsolve", "nlinsolve2", "nlinsolvepso3"}
            Near({s, s}, TypeValues("[tsn,tse]=" & c & "(" & Circle & ",1,40,3000,1e-20,1.5,1.5,0.7,1,1,-1,5,0)")(0), If(c = "nlinsolvepso3", 0.000001, 0.000000001))
        Next
        For Each c In {"nlinsolveminga", "nlinsolveminpso"}
            Dim r = TypeValues("[tsn,tse]=" & c & "(""(x-1)^2+10*(y-2)^2+(x-1)*(y-2)+3"",""x,y"",0,60,3000,0,1.5,1.5,0.7,1,1,-1,5,-5)")
            Near({1, 2}, r(0), 0.001)
            Near({3}, r(1), 0.000001)
        Next
        TypeMatrix("tsn3=[1,2,3]")
        Assert.Contains("第2、3个参数不对应", TypeMatrix("tsn=nlinsolve(" & Circle & ",tsn3,40,3000,1e-20,1.5,1.5,0.7,1,1,-1,5,0)"))
    End Sub

    <Fact>
    Public Sub FitsRecoverAnExponentialLaw()
        'y = 2*exp(0.3*x) sampled at x = 0..4
        TypeMatrix("tsx=[0;1;2;3;4]")
        TypeMatrix("tsy=[" & String.Join(";", Enumerable.Range(0, 5).Select(Function(k) (2 * Math.Exp(0.3 * k)).ToString("R"))) & "]")
        Const law As String = """a*exp(b*x)"",""a,b"",x,tsy,tsx,1,"
        For Each c In {"nlinfit2", "nlinfit4", "nlinfitpso3"}
            Near({2, 0.3}, TypeValues("[tsa,tse]=" & c & "(" & law & "40,3000,1e-24,1.5,1.5,0.7,1,1,-1,10,-10)")(0), If(c = "nlinfitpso3", 0.000001, 0.000000001))
        Next
        Near({2, 0.3}, TypeValues("[tsa,tse]=nlinfitga(" & law & "0.9,0.2,0.5,0.955,5,0,60,3000,1e-20,7)")(0), 0.000001)
        Near({2, 0.3}, TypeValues("[tsa,tse]=nlinfitpso(" & law & "1,-1,0.9,0.4,2,2,2,3000,1e-20,30,5)")(0), 0.000001)
        Assert.Contains("第4个参数有误", TypeMatrix("tsa=nlinfit2(" & law.Replace("tsy", "nosuch") & "40,3000,1e-24,1.5,1.5,0.7,1,1,-1,10,-10)"))
        Assert.Contains("第14个参数有误", TypeMatrix("tsa=nlinfitpso3(" & law & "40,3000,1e-24,1.5,1.5,0.7,1,abc,-1,10,-10)"))
        Assert.Contains("第15个参数有误", TypeMatrix("tsa=nlinfitpso3(" & law & "40,3000,1e-24,1.5,1.5,0.7,1,1,abc,10,-10)"))
    End Sub

    <Fact>
    Public Sub ComplexSolveAndFit()
        TypeMatrix("tsl=[-5,-5]")
        TypeMatrix("tsh=[5,5]")
        'z^2+1=0 has the roots i and -i
        Dim v = TypeValues("[tsz,tsc]=nlinsolvepluralga(""z^2+1"",z,1,tsl,tsh,50,2000,1e-20)")(0)
        Near({0, 1}, {v(0), Math.Abs(v(1))}, 0.000001)
        Assert.Contains("第4个变量有误", TypeMatrix("tsz=nlinsolvepluralpso(""z^2+1"",z,1,abc)"))
        'y = a*x+b with a = 1+2i, b = 3-i at x = k+0.5ki
        TypeMatrix("tsp=[0,0;1,0.5;2,1;3,1.5;4,2]")
        TypeMatrix("tsy=[3,-1;3,1.5;3,4;3,6.5;3,9]")
        TypeMatrix("tsl=[-10,-10]")
        TypeMatrix("tsh=[10,10]")
        Dim r = TypeValues("[tsa,tsf]=nlinfitpluralpso(""a*x+b"",""a,b"",x,tsy,tsp,0,tsl,tsh,60,3000,1e-20)")
        Near({1, 2, 3, -1}, r(0), 0.000001)
        Assert.True(r(1)(0) < 0.000000000001)
        TypeMatrix("ts3=[1,2,3]")
        Assert.Contains("第4个矩阵列数不能大于2", TypeMatrix("tsa=nlinfitpluralga(""a*x+b"",""a,b"",x,ts3,tsp)"))
    End Sub

    <Fact>
    Public Sub PenaltyProgrammingWithRealAndIntegerVariables()
        'min x+y on the unit disc: -sqrt(2) at (-1,-1)/sqrt(2)
        For Each c In {"nlinprogpso", "nlinprogga"}
            Dim r = TypeValues("[tsv,tsx,tsp]=" & c & "(""x+y"",""x^2+y^2<=1"",""x,y"","""",50,3000,2,-2,1000)")
            Near({-Math.Sqrt(2)}, r(0), 0.001)
            Near({-Math.Sqrt(0.5), -Math.Sqrt(0.5)}, r(1), 0.001)
        Next
        Assert.Contains("没有找到一个满足限制条件的解", TypeMatrix("tsv=nlinprogpso(""x"",""x>3,x<1"",x,"""",50,500,5,-5,1000)"))
        'y integer, x real: min (y-2.6)^2+(x-1.3)^2 with x+y<=4 gives y=3, x=1
        TypeMatrix("tst=[0,1]")
        For Each c In {"nlinprogintpso", "nlinprogintga"}
            Dim r = TypeValues("[tsv,tsx,tsp]=" & c & "(""(y-2.6)^2+(x-1.3)^2"",""x+y<=4"",""x,y"",0,-5,5,tst,1000,50,1000)")
            Assert.Equal(3.0, r(1)(1))
            Assert.True(Math.Abs(r(1)(0) - 1) < 0.01)
            Assert.True(Math.Abs(r(0)(0) - 0.25) < 0.01)
        Next
        Assert.Contains("第2个参数表达式有误", TypeMatrix("tsv=nlinprogintpso(""x+y"","">x"",""x,y"",0,-5,5,tst,1000,50,1000)"))
    End Sub

    <Fact>
    Public Sub NetworkForwardPassAndFit()
        TypeMatrix("tsx=[1,0;0,1;0.5,-0.5]")
        TypeMatrix("tsw0=[1,2;3,4]")
        TypeMatrix("tsw1=[1;1]")
        '第二层默认激励 1/(1+exp(x))，第一层恒等
        Dim expected() As Double = {3, 7, -2}.Select(Function(s) 1 / (1 + Math.Exp(s))).ToArray()
        Near(expected, TypeValues("tsy=solvenn(tsx,""x"",tsw0,"""",tsw1)")(0), 0.000000000001)
        Assert.Contains("SolveNN函数接收的参数个数必须为不小于3的奇数", TypeMatrix("tsy=solvenn(tsx,""x"")"))
        'one linear layer, weights in the default range [0,1]: y = 0.3*x1 + 0.6*x2
        TypeMatrix("tsd=[1,0;0,1;1,1;2,1]")
        TypeMatrix("tst=[0.3;0.6;0.9;1.2]")
        Dim r = TypeValues("[tsw,tsi,tsr]=nlinfitnn(tsd,tst,"""","""","""",""x"")")
        Near({0.3, 0.6}, r(0), 0.000001)
        Assert.True(r(2)(0) < 0.000000000001)
        Assert.Contains("第2个参数必须为列数为1的矩阵变量", TypeMatrix("tsw=nlinfitnn(tsd,tsd,"""","""","""",""x"")"))
    End Sub
End Class
