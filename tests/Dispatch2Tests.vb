''' <summary>
''' Dispatcher part 2 through the matrix console: for each family one good line and one mistake
''' its handler reports, plus the argument-count check and the fall-through of unknown names.
''' </summary>
Public Class Dispatch2Tests
    ' Under Mono a message loses its text in DispContant's highlighting copy, and the box's text
    ' after a Chinese message is garbled, so messages are typed with highlighting off and the
    ' box is cleared after them (the variables stay).
    Private Function Msg(ByVal line As String) As String
        Calculator().IsHighlightF = False
        Try
            Return TypeMatrix(line)
        Finally
            Calculator().IsHighlightF = True
            OnUi(Function()
                     Calculator().RichTextBox_math1.Clear()
                     Return 0
                 End Function)
        End Try
    End Function

    <Fact>
    Public Sub CountCheckReportsUsageAndUnknownNamesFallThrough()
        Assert.Contains("sequence的参数个数有误,用法:sequence(a0,q,n[,div])", Msg("sequence(2,3)"))
        Assert.Contains("cylindfit的参数个数有误,用法:cylindfit(x,y,z)", Msg("cylindfit(x,y)"))
        Assert.Contains("无法识别的函数:nosuchcommand2", Msg("nosuchcommand2(1,""a"")"))
    End Sub

    <Fact>
    Public Sub RootFinding()
        Assert.Matches("r =\s+\[ 1\.41421356237", TypeMatrix("r=solverootnewton(""x^2-2"",x,1,1e-12,100,2)"))
        Assert.Contains("执行出错,请仔细检查你的表达式是否有误", Msg("r=solverootnewton(""x^2-2"",x,q,1e-12,100,2)"))
    End Sub

    <Fact>
    Public Sub NonlinearSystems()
        Assert.Matches("r =\s+\[ 1\.414213\d*\s+1\.414213", TypeMatrix("r=nonlinesolve(""x^2+y^2-4"",""x-y"",""x,y"",""1,1"")"))
        Assert.Contains("参数有误.", Msg("r=nonlinesolve(""x-y"",""x,y"")"))
    End Sub

    <Fact>
    Public Sub AssignmentProblem()
        TypeMatrix("c=[4,2;3,5]")
        Assert.Matches("v =\s+\[ 5\.0+ \]", TypeMatrix("[p,v]=linprogassign(c)"))
        TypeMatrix("c3=[1,2,3]")
        Assert.Contains("接收的参数必须为方阵", Msg("linprogassign(c3)"))
    End Sub

    <Fact>
    Public Sub SphereFitFindsCentreAndSquaredRadius()
        TypeMatrix("x=[3,-1,1,1,1,1];y=[2,2,4,0,2,2];z=[3,3,3,3,5,1];w=[1,2]")
        Assert.Matches("p =\s+\[ 1\.0+\s+2\.0+\s+3\.0+\s+4\.0+ \]", TypeMatrix("p=spherefit(x,y,z)"))
        Assert.Contains("第2、3个矩阵变量维数不对应", Msg("p=spherefit(x,y,w)"))
    End Sub

    <Fact>
    Public Sub SequencesAndIntegrals()
        Assert.Matches("s =\s+\[ 2\.0+\s+6\.0+\s+18\.0+\s+54\.0+ \]", TypeMatrix("s=sequence(2,3,4)"))
        Assert.Contains("除数不能为0:0", Msg("s=sequence(2,0,3,1)"))
        Assert.Matches("s =\s+\[ 1\.99999999\d*|s =\s+\[ 2\.00000000\d* \]", TypeMatrix("s=integralsimpson(""sin(x)"",0,pi,100,1e-10,x)"))
        Assert.Matches("s =\s+\[ 1\.7724538509\d* \]", TypeMatrix("s=integralinfinited(""exp(-x^2)"",-inf,inf,4,1e-10,x)"))
    End Sub

    <Fact>
    Public Sub OdeSolvers()
        Assert.Matches("y =\s+\[ 0\.367879441\d* \]", TypeMatrix("y=odesolverk4(""-y1"",""y1"",1,1,0,1e-10,1000)"))
        Assert.Contains("第1、2个参数不对应", Msg("y=odesolverk4(""y2,-y1"",""y1"",1,1,0,1e-10,1000)"))
    End Sub

    <Fact>
    Public Sub CovarianceMatrix()
        TypeMatrix("x=[1,2,3,4];y=[2,4,6,8]")
        Assert.Matches("c =\s+\[ 1\.25\d*\s+2\.5\d*\s+2\.5\d*\s+5\.0+ \]", TypeMatrix("c=cov(x,y)"))
        Assert.Contains("无法识别的矩阵变量:zz", Msg("c=cov(x,zz)"))
    End Sub
End Class
