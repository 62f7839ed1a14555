' 命令2补充1 through the matrix console: each family once, a good line and a mistake its handler checks.
Public Class Dispatch1Tests
    ' Types a line and returns what followed it. Highlighting is off so that messages reach the box
    ' as plain text (Mono's RichTextBox drops text appended to the hidden highlight box).
    Private Shared Function Run(ByVal line As String) As String
        Dim f As FormNumber = Calculator()
        OnUi(Function() Highlight(f, False))
        TypeMatrix(line)
        Dim t As String = OnUi(Function() f.RichTextBox_math1.Text)
        OnUi(Function() Highlight(f, True))
        Return t.Substring(t.LastIndexOf(line) + line.Length).Trim()
    End Function

    Private Shared Function Highlight(ByVal f As FormNumber, ByVal state As Boolean) As Boolean
        f.IsHighlightF = state
        Return state
    End Function

    <Fact>
    Public Sub ElementwiseRoundAndBitsRouteByName()
        Run("a=[1.2345 -0.5]")
        Assert.Matches("s =\s+\[ 0\.943983323944\d*\s+-0\.479425538604\d* \]", Run("s=sin(a)"))
        Assert.Matches("\[ 1\.23000+\s+-0\.50000+ \]", Run("r=round(a,2)"))
        Assert.Matches("\[ 6\.0+ \]", Run("bitxor(12,10)"))
        Assert.Matches("\[-1\.0+ \]", Run("bitnot(0)"))
        Assert.Equal("acos函数不能接收2这个参数,因为acos运算对象只能在[-1,1]之间.", Run("acos(2)"))
        Assert.Equal("无法识别的变量:zz", Run("sin(zz)"))
        Assert.Equal("无法识别的函数:nosuchname", Run("nosuchname(""x"")"))
    End Sub

    <Fact>
    Public Sub VariablesAreCheckedDuplicatedAndDeleted()
        Run("b=[1 2;3 4]")
        Assert.Matches("\[ 1\.0+\s+0\.0+ \]", Run("variableisexist(b,zz)"))
        Assert.Matches("d =\s+\[ 1\.0+\s+2\.0+\s+3\.0+\s+4\.0+\s+1\.0+\s+2\.0+\s+3\.0+\s+4\.0+ \]", Run("d=duplicate(b,2)"))
        Assert.Equal("d:变量已经清除", Run("die(d)"))
        Assert.Equal("无法识别的变量名称:d", Run("die(d)"))
        Assert.Equal("duplicate函数的参数个数有误,用法:duplicate(变量,次数)", Run("duplicate(b)"))
    End Sub

    <Fact>
    Public Sub SymbolicTextIsCutSubstitutedAndEncoded()
        Assert.Equal("f = ""bcd""", Run("f=symmid(""abcdef"",2,3)"))
        Assert.Matches("\[ 5\.0+ \]", Run("symvalue(""x^2+y"",x,y,2,1)"))
        Assert.Equal("symvalue参数个数有问题", Run("symvalue(""x^2+y"",x,y,2)"))
        Assert.Equal("t = " & vbCrLf & """61,62""", Run("t=stringtoascii(""ab"")"))
        Assert.Equal("u = " & vbCrLf & """ab""", Run("u=asciitostring(61,62)"))
    End Sub

    <Fact>
    Public Sub UserCodeNeedsAnExistingFile()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "d1code.vb")
        Assert.Equal("设置代码文件路径成功[本设置只生效一次]:" & path.ToLower, Run("getcode(""" & path & """)"))
        Assert.Equal("参数有误!请确认文件存在", Run("runvbnetcode(""/nonexistent/d1.vb"")"))
    End Sub

    <Fact>
    Public Sub MatricesAreBuiltSearchedAndEdited()
        Run("x1=[1 2 3]")
        Run("y1=[1 4 5]")
        Assert.Matches("t =\s+\[ 1\.0+\s+4\.0+\s+5\.0+\s+2\.0+\s+1\.0+\s+4\.0+\s+3\.0+\s+2\.0+\s+1\.0+ \]", Run("t=toeplitz(x1,y1)"))
        Run("b=[1 2;3 4]")
        Assert.Matches("\[ 3\.0+\s+4\.0+ \]", Run("find(b,>,2)"))
        Assert.Equal("第2个参数有误", Run("find(b,<>,2)"))
        Assert.Matches("v =\s+\[ 4\.0+ \]\s+ij =\s+\[ 2\.0+\s+2\.0+ \]", Run("[v,ij]=max(b)"))
        Assert.Matches("\[ 3\.0+ \]", Run("getarrydata(b,2,1)"))
        Assert.Equal("toeplitz函数的参数个数有误,用法:toeplitz(x,y)", Run("toeplitz(x1)"))
    End Sub

    <Fact>
    Public Sub SorSolvesASmallSystemAndChecksItsWeight()
        Run("m=[4 1;1 3]")
        Run("v=[1;2]")
        ' 4x+y=1, x+3y=2 gives x=1/11, y=7/11.
        Assert.Matches("x =\s+\[ 0\.090909090909\d*\s+0\.636363636363\d* \]", Run("x=solvesor(m,v,1)"))
        Assert.Equal("第三个加权系数的参数的范围只能在0与2之间", Run("solvesor(m,v,3)"))
    End Sub

    <Fact>
    Public Sub SpecialFunctionsMatchKnownValues()
        Assert.Matches("\[ 24\.0+ \]", Run("gamma(5)"))
        Assert.Matches("\[ 0\.842700792949\d* \]", Run("erf(1)"))
        Assert.Matches("\[ 1\.644934066848\d* \]", Run("zeta(2)"))
        Assert.Matches("\[ 0\.765197686557\d* \]", Run("bessel(1,0,0)"))
        Assert.Matches("\[ 1\.959963984540\d* \]", Run("nordisp(0.975)"))
        ' P(X<=0) for Poisson(1) is 1/e; the χ² distribution with 2 degrees at 2 is 1-1/e.
        Assert.Matches("\[ 0\.367879441171\d* \]", Run("poissondis(1,0)"))
        Assert.Matches("\[ 0\.632120558828\d* \]", Run("x2dis(2,2)"))
        Assert.Matches("\[ 0\.(5000|4999)\d* \]", Run("binomial(1,2,0.5)"))
        Assert.Equal("BernoulliNumber接收的参数必须是不小于0的整数", Run("bernoullinumber(-1)"))
        Assert.Equal("gammap函数的参数个数有误,用法:gammap(a,b,x)", Run("gammap(1,2)"))
    End Sub

    <Fact>
    Public Sub PolynomialsAreFactoredFittedAndEvaluated()
        Run("q=[1 -3 2]")
        Assert.Equal("ans = ""(x-2)*(x-1)""", Run("polyroots(q)"))
        Run("xs=[1 2 3]")
        Run("ys=[3 5 7]")
        Assert.Matches("p =\s+\[ 2\.0+\s+1\.0+ \]", Run("p=polyfit(xs,ys,1)"))
        Assert.Matches("\[ 5\.0+ \]", Run("polyvalue(p,2)"))
        Run("f=""x^2-1""")
        Assert.Matches("\[ 1\.0+\s+0\.0+\s+-1\.0+ \]", Run("polysymtomatrix(f,x)"))
        Assert.Equal("无法识别的句柄:zz", Run("polyvalue(zz,2)"))
    End Sub
End Class
