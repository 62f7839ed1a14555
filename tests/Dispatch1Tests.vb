' 命令2补充1 through the matrix console: each family once, a good line and a mistake its handler checks.
Public Class Dispatch1Tests
    <Fact>
    Public Sub ElementwiseRoundAndBitsRouteByName()
        TypeMatrix("d1a=[1.2345 -0.5]")
        Assert.Matches("d1s =\s+\[ 0\.943983323944\d*\s+-0\.479425538604\d* \]", TypeMatrix("d1s=sin(d1a)"))
        Assert.Matches("\[ 1\.23000+\s+-0\.50000+ \]", TypeMatrix("d1r=round(d1a,2)"))
        Assert.Matches("\[ 1\.2345000+\s+-0\.50000+ \]", TypeMatrix("d1r=round(d1a,16)"))
        Assert.Matches("\[ 6\.0+ \]", TypeMatrix("bitxor(12,10)"))
        Assert.Matches("\[-1\.0+ \]", TypeMatrix("bitnot(0)"))
        Assert.Equal("acos函数不能接收2这个参数,因为acos运算对象只能在[-1,1]之间.", TypeMatrix("acos(2)"))
        Assert.Equal("无法识别的变量:zz", TypeMatrix("sin(zz)"))
        Assert.Equal("无法识别的函数:nosuchname", TypeMatrix("nosuchname(""x"")"))
    End Sub

    <Fact>
    Public Sub VariablesAreCheckedDuplicatedAndDeleted()
        TypeMatrix("d1b=[1 2;3 4]")
        Assert.Matches("\[ 1\.0+\s+0\.0+ \]", TypeMatrix("variableisexist(d1b,zz)"))
        Assert.Matches("d1d =\s+\[ 1\.0+\s+2\.0+\s+3\.0+\s+4\.0+\s+1\.0+\s+2\.0+\s+3\.0+\s+4\.0+ \]", TypeMatrix("d1d=duplicate(d1b,2)"))
        Assert.Equal("d1d:变量已经清除", TypeMatrix("die(d1d)"))
        Assert.Equal("无法识别的变量名称:d1d", TypeMatrix("die(d1d)"))
        Assert.Equal("duplicate函数的参数个数有误,用法:duplicate(变量,次数)", TypeMatrix("duplicate(d1b)"))
    End Sub

    <Fact>
    Public Sub SymbolicTextIsCutSubstitutedAndEncoded()
        Assert.Equal("d1f = ""bcd""", TypeMatrix("d1f=symmid(""abcdef"",2,3)"))
        Assert.Matches("\[ 5\.0+ \]", TypeMatrix("symvalue(""x^2+y"",x,y,2,1)"))
        Assert.Equal("symvalue参数个数有问题", TypeMatrix("symvalue(""x^2+y"",x,y,2)"))
        Assert.Equal("d1t = " & vbCrLf & """61,62""", TypeMatrix("d1t=stringtoascii(""ab"")"))
        Assert.Equal("d1t = " & vbCrLf & """""", TypeMatrix("d1t=stringtoascii("""")"))
        ' A formula longer than a code line is split between tokens, not inside a name.
        Assert.Matches("\[ 42\.0+ \]", TypeMatrix("symvalue(""" & String.Join("+", Enumerable.Repeat("x", 42)) & """,x,1)"))
        Assert.Equal("d1u = " & vbCrLf & """ab""", TypeMatrix("d1u=asciitostring(61,62)"))
    End Sub

    <Fact>
    Public Sub UserCodeNeedsAnExistingFile()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "d1code.vb")
        Assert.Equal("设置代码文件路径成功[本设置只生效一次]:" & path.ToLower, TypeMatrix("getcode(""" & path & """)"))
        Assert.Equal("参数有误!请确认文件存在", TypeMatrix("runvbnetcode(""/nonexistent/d1.vb"")"))
    End Sub

    <Fact>
    Public Sub MatricesAreBuiltSearchedAndEdited()
        TypeMatrix("d1x1=[1 2 3]")
        TypeMatrix("d1y1=[1 4 5]")
        Assert.Matches("d1t =\s+\[ 1\.0+\s+4\.0+\s+5\.0+\s+2\.0+\s+1\.0+\s+4\.0+\s+3\.0+\s+2\.0+\s+1\.0+ \]", TypeMatrix("d1t=toeplitz(d1x1,d1y1)"))
        TypeMatrix("d1b=[1 2;3 4]")
        Assert.Matches("\[ 3\.0+\s+4\.0+ \]", TypeMatrix("find(d1b,>,2)"))
        Assert.Equal("第2个参数有误", TypeMatrix("find(d1b,<>,2)"))
        Assert.Matches("d1v =\s+\[ 4\.0+ \]\s+d1ij =\s+\[ 2\.0+\s+2\.0+ \]", TypeMatrix("[d1v,d1ij]=max(d1b)"))
        Assert.Matches("\[ 3\.0+ \]", TypeMatrix("getarrydata(d1b,2,1)"))
        Assert.Equal("索引范围有误", TypeMatrix("getarrydata(d1b,0)"))
        Assert.Equal("索引有误", TypeMatrix("getarrydata(d1b,0,)"))
        Assert.Matches("\[ 1\.0+\s+2\.0+\s+3\.0+\s+4\.0+ \]", TypeMatrix("pow(d1b,1)"))
        TypeMatrix("d1g=[1,2;3,4;5,6]")
        Assert.Matches("d1g =\s+\[ 3\.0+\s+4\.0+\s+5\.0+\s+6\.0+ \]", TypeMatrix("d1g=getrow(d1g,2,3,1)"))
        TypeMatrix("d1h=[1,2]")
        Assert.Matches("d1h =\s+\[ 1\.0+\s+2\.0+\s+3\.0+ \]", TypeMatrix("d1h=[d1h,3]"))
        Assert.Equal("toeplitz函数的参数个数有误,用法:toeplitz(x,y)", TypeMatrix("toeplitz(d1x1)"))
    End Sub

    <Fact>
    Public Sub SorSolvesASmallSystemAndChecksItsWeight()
        TypeMatrix("d1m=[4 1;1 3]")
        TypeMatrix("d1w=[1;2]")
        ' 4x+y=1, x+3y=2 gives x=1/11, y=7/11.
        Assert.Matches("d1x =\s+\[ 0\.090909090909\d*\s+0\.636363636363\d* \]", TypeMatrix("d1x=solvesor(d1m,d1w,1)"))
        Assert.Equal("第三个加权系数的参数的范围只能在0与2之间", TypeMatrix("solvesor(d1m,d1w,3)"))
    End Sub

    <Fact>
    Public Sub SpecialFunctionsMatchKnownValues()
        Assert.Matches("\[ 24\.0+ \]", TypeMatrix("gamma(5)"))
        Assert.Equal("错误的变量:0", TypeMatrix("gamma(0)"))
        Assert.Matches("\[ 0\.842700792949\d* \]", TypeMatrix("erf(1)"))
        Assert.Matches("\[ 1\.644934066848\d* \]", TypeMatrix("zeta(2)"))
        Assert.Matches("\[ 0\.765197686557\d* \]", TypeMatrix("bessel(1,0,0)"))
        Assert.Matches("\[ 1\.959963984540\d* \]", TypeMatrix("nordisp(0.975)"))
        ' P(X<=0) for Poisson(1) is 1/e; the χ² distribution with 2 degrees at 2 is 1-1/e.
        Assert.Matches("\[ 0\.367879441171\d* \]", TypeMatrix("poissondis(1,0)"))
        Assert.Matches("\[ 0\.632120558828\d* \]", TypeMatrix("x2dis(2,2)"))
        Assert.Matches("\[ 0\.(5000|4999)\d* \]", TypeMatrix("binomial(1,2,0.5)"))
        Assert.Equal("BernoulliNumber接收的参数必须是不小于0的整数", TypeMatrix("bernoullinumber(-1)"))
        Assert.Equal("gammap函数的参数个数有误,用法:gammap(a,b,x)", TypeMatrix("gammap(1,2)"))
    End Sub

    <Fact>
    Public Sub PolynomialsAreFactoredFittedAndEvaluated()
        TypeMatrix("d1q=[1 -3 2]")
        Assert.Equal("ans = ""(x-2)*(x-1)""", TypeMatrix("polyroots(d1q)"))
        TypeMatrix("d1c=[1 -2 5]")
        Assert.Equal("ans = ""(x^2-2*x+5)""", TypeMatrix("polyroots2(d1c)"))
        TypeMatrix("d1xs=[1 2 3]")
        TypeMatrix("d1ys=[3 5 7]")
        Assert.Matches("d1p =\s+\[ 2\.0+\s+1\.0+ \]", TypeMatrix("d1p=polyfit(d1xs,d1ys,1)"))
        Assert.Matches("\[ 5\.0+ \]", TypeMatrix("polyvalue(d1p,2)"))
        TypeMatrix("d1g=""x^2-1""")
        Assert.Matches("\[ 1\.0+\s+0\.0+\s+-1\.0+ \]", TypeMatrix("polysymtomatrix(d1g,x)"))
        Assert.Equal("无法识别的句柄:zz", TypeMatrix("polyvalue(zz,2)"))
    End Sub
End Class
