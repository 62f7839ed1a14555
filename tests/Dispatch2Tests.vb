''' <summary>
''' Dispatcher part 2 through the matrix console: for each family one good line and one mistake
''' its handler reports, plus the argument-count check and the fall-through of unknown names.
''' </summary>
Public Class Dispatch2Tests
    <Fact>
    Public Sub CountCheckReportsUsageAndUnknownNamesFallThrough()
        Assert.Contains("sequence的参数个数有误,用法:sequence(a0,q,n[,div])", TypeMatrix("sequence(2,3)"))
        Assert.Contains("cylindfit的参数个数有误,用法:cylindfit(x,y,z)", TypeMatrix("cylindfit(x,y)"))
        Assert.Contains("无法识别的函数:nosuchcommand2", TypeMatrix("nosuchcommand2(1,""a"")"))
    End Sub

    <Fact>
    Public Sub RootFinding()
        Assert.Matches("d2r =\s+\[ 1\.41421356237", TypeMatrix("d2r=solverootnewton(""x^2-2"",x,1,1e-12,100,2)"))
        Assert.Contains("执行出错,请仔细检查你的表达式是否有误", TypeMatrix("d2r=solverootnewton(""x^2-2"",x,d2nosuch,1e-12,100,2)"))
        ' a template solver: bisection for the real root of x^3-x-1, and no root for x^2+1
        Assert.Matches("d2r =\s+\[ 1\.3247179572\d* \]", TypeMatrix("d2r=dichotomy(""x^3-x-1"",x,1,2,1e-12,200)"))
        Assert.Contains("函数执行出错", TypeMatrix("d2r=dichotomy(""x^2+1"",x,0,2,1e-12,200)"))
    End Sub

    <Fact>
    Public Sub NonlinearSystems()
        Assert.Matches("d2r =\s+\[ 1\.414213\d*\s+1\.414213", TypeMatrix("d2r=nonlinesolve(""x^2+y^2-4"",""x-y"",""x,y"",""1,1"")"))
        Assert.Contains("参数有误.", TypeMatrix("d2r=nonlinesolve(""x-y"",""x,y"")"))
        Assert.Matches("d2r =\s+\[ 1\.41421\d*\s+1\.41421\d* \]", TypeMatrix("d2r=nlinsolve(""x^2+y^2-4,x-y"",""x,y"",1,40,3000,1e-20,1.5,1.5,0.7,1,1,-1,5,0)"))
    End Sub

    <Fact>
    Public Sub PolynomialRootsAndTaylorTerms()
        TypeMatrix("d2p=[0,0,1,0,-4]")
        Assert.Matches("d2q =\s+\[ 2\.0+\s+0\.0+\s+-2\.0+\s+0\.0+ \]", TypeMatrix("d2q=poly4solve(d2p,x)"))
        TypeMatrix("d2p=[0,0,0.1,-1]")
        Assert.StartsWith("方程:0.1*x-1=0 的根如下", TypeMatrix("d2q=poly4solve(d2p,x)"))
        TypeMatrix("d2p=[0,0]")
        Assert.Equal("多项式系数个数必须大于1才有意义", TypeMatrix("d2q=polyeig(d2p,x)"))
        Assert.Equal("计算出错,请仔细检查表达式是否有误!", TypeMatrix("d2t=taylor(""abs(x)"",x,1,2)"))
    End Sub

    <Fact>
    Public Sub IntegerLinearProgramKeepsTheObjectiveConstant()
        Assert.Matches("d2l =\s+\[ 14\.0+ \]", TypeMatrix("d2l=lineprog(""x+y+10"",""x+y<=4"",""x,y"",0,10,1,12,1)"))
    End Sub

    <Fact>
    Public Sub AssignmentProblem()
        TypeMatrix("d2c=[4,2;3,5]")
        Assert.Matches("d2v =\s+\[ 5\.0+ \]", TypeMatrix("[d2p,d2v]=linprogassign(d2c)"))
        TypeMatrix("d2c3=[1,2,3]")
        Assert.Contains("接收的参数必须为方阵", TypeMatrix("linprogassign(d2c3)"))
    End Sub

    <Fact>
    Public Sub SphereFitFindsCentreAndSquaredRadius()
        TypeMatrix("d2x=[3,-1,1,1,1,1];d2y=[2,2,4,0,2,2];d2z=[3,3,3,3,5,1];d2w=[1,2]")
        Assert.Matches("d2p =\s+\[ 1\.0+\s+2\.0+\s+3\.0+\s+4\.0+ \]", TypeMatrix("d2p=spherefit(d2x,d2y,d2z)"))
        Assert.Contains("第2、3个矩阵变量维数不对应", TypeMatrix("d2p=spherefit(d2x,d2y,d2w)"))
    End Sub

    <Fact>
    Public Sub SequencesAndIntegrals()
        Assert.Matches("d2s =\s+\[ 2\.0+\s+6\.0+\s+18\.0+\s+54\.0+ \]", TypeMatrix("d2s=sequence(2,3,4)"))
        Assert.Contains("除数不能为0:0", TypeMatrix("d2s=sequence(2,0,3,1)"))
        Assert.Matches("d2s =\s+\[ 1\.99999999\d*|d2s =\s+\[ 2\.00000000\d* \]", TypeMatrix("d2s=integralsimpson(""sin(x)"",0,pi,100,1e-10,x)"))
        Assert.Matches("d2s =\s+\[ 1\.7724538509\d* \]", TypeMatrix("d2s=integralinfinited(""exp(-x^2)"",-inf,inf,4,1e-10,x)"))
    End Sub

    <Fact>
    Public Sub OdeSolvers()
        Assert.Matches("d2y =\s+\[ 0\.367879441\d* \]", TypeMatrix("d2y=odesolverk4(""-y1"",""y1"",1,1,0,1e-10,1000)"))
        Assert.Contains("第1、2个参数不对应", TypeMatrix("d2y=odesolverk4(""y2,-y1"",""y1"",1,1,0,1e-10,1000)"))
    End Sub

    <Fact>
    Public Sub CovarianceMatrix()
        TypeMatrix("d2x=[1,2,3,4];d2y=[2,4,6,8]")
        Assert.Matches("d2c =\s+\[ 1\.25\d*\s+2\.5\d*\s+2\.5\d*\s+5\.0+ \]", TypeMatrix("d2c=cov(d2x,d2y)"))
        Assert.Contains("无法识别的矩阵变量:d2zz", TypeMatrix("d2c=cov(d2x,d2zz)"))
    End Sub
End Class
