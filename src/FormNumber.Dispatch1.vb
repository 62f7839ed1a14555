Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 命令2补充 part 1: expressions, variables, symbols, user code, matrices, linear algebra,
    ''' special functions and polynomials. Returns False when c is not one of these names.
    ''' </summary>
    Private Function 命令2补充1(ByVal c As String, ByVal a() As String, ByVal ans As String, ByRef e As KeyEventArgs) As Boolean
        ' n(lo, hi, usage): True when the argument count is in [lo, hi], else the usage is reported.
        Dim n = Function(lo As Integer, hi As Integer, usage As String) As Boolean
                    If a.Length >= lo And a.Length <= hi Then Return True
                    DispContant(c & "函数的参数个数有误,用法:" & usage)
                    Return False
                End Function
        ' p(i, d): argument i, or d when it was not given.
        Dim p = Function(i As Integer, d As String) If(i < a.Length, a(i), d)
        ' rest(i): arguments from i on, joined with commas again.
        Dim rest = Function(i As Integer) String.Join(",", a, i, a.Length - i)

        Select Case c
            ' F01 elementwise functions, rounding, bit operations
            Case "abs", "acos", "asin", "atan", "ceiling", "cos", "cosh", "exp", "floor", "rounding", "log", "ln",
                 "log10", "round", "sign", "sin", "sinh", "sqrt", "tan", "tanh", "truncate", "cot", "acot", "coth",
                 "acoth", "csc", "sec", "asinh", "acosh", "atanh", "asec", "acsc", "asech", "acsch", "sech", "csch"
                ' 执行命令2 rounds a plain number itself; round(a,n) keeps n digits.
                If c = "round" And a.Length = 2 Then
                    Round(a(0), a(1), ans)
                ElseIf n(1, 1, c & "(a)") Then
                    If Not MathCalculate(c, a(0), ans) Then DispContant("无法识别的变量:" & a(0))
                End If
            Case "bitxor", "bitand", "bitor"
                If n(2, 2, c & "(a,b)") Then BitRun(a(0), a(1), Array.IndexOf({"bitxor", "bitand", "bitor"}, c), ans)
            Case "bitnot"
                If n(1, 1, "bitnot(a)") Then BitRun(a(0), "0", 3, ans)

            ' F02 variables, time, clipboard, save and import
            Case "die"
                For Each v As String In a
                    die(v)
                Next
            Case "displayvariable"
                DisplayVariable(a)
            Case "variableisexist"
                VariableIsExist(a, ans)
            Case "isnan", "isinfinity"
                IsNaNInfinity(a, ans, c = "isnan")
            Case "isequ"
                If n(2, 99, "isequ(a,b,...,误差)") Then Isequ(a, ans)
            Case "gettime"
                GetTime(ans)
            Case "sleep"
                If n(1, 1, "sleep(毫秒)") Then ApplicationSleep(a(0))
            Case "duplicate"
                If n(2, 2, "duplicate(变量,次数)") Then Duplicate(a(0), a(1))
            Case "getdatafromclipboard"
                If n(1, 1, "getdatafromclipboard(0文本|1图像|2文件)") Then GetDataFromClipboard(a(0))
            Case "symtoclipboard"
                SymToClipboard(a)
            Case "savedata"
                SaveData(a)
            Case "importdata"
                ' A lone path gets an empty name before it, as a dropped file does: all variables.
                Dim f() As String = If(a.Length = 1, {"", a(0)}, a)
                ImportData(f, True, "*.Stream;*.Txt|*.Stream;*.Txt")

            ' F03 symbolic text
            Case "symvalue"
                If n(3, 99, "symvalue(f,x,y,...,x值,y值,...)") Then SymReplaceValue(a(0), rest(1), ans)
            Case "symreplacesym"
                If n(3, 99, "symreplacesym(f,x,y,...,x替换,y替换,...)") Then SymReplaceSym(a(0), rest(1), ans)
            Case "simple"
                If n(1, 1, "simple(f)") Then Simple(a(0), ans)
            Case "symappend"
                SymAppend(a, ans)
            Case "symlength"
                If n(1, 1, "symlength(f)") Then SymLength(a(0))
            Case "symmid"
                If n(2, 3, "symmid(f,开始,长度)") Then SymMid(a(0), a(1), p(2, ""))
            Case "symfromfile"
                If n(1, 1, "symfromfile(文件)") Then SymFromFile(a(0), ans)
            Case "symtomatrix"
                If n(1, 1, "symtomatrix(f)") Then SymToMatrix(a(0), ans)
            Case "expressisok"
                ExpressIsOK(a, ans)
            Case "replacevalue"
                If n(3, 3, "replacevalue(f,""x,y"",值)") Then ReplaceValue(a(0), a(1), a(2))
            Case "stringtoascii"
                If n(1, 1, "stringtoascii(f)") Then StringToASCII(a(0), ans, -1)
            Case "asciitostring"
                StringToASCII(rest(0), ans, 1)
            Case "tonumberrun"
                If n(2, 2, "tonumberrun(x,代码)") Then ToNumberRun(a, ans)

            ' F04 user VB.NET code
            Case "runvbnetcode"
                If n(1, 1, "runvbnetcode(文件)") Then RunVBNETCode(a(0), ans)
            Case "getcode"
                If n(1, 1, "getcode(文件)") Then GetCode(a(0))

            ' F05 matrix construction and editing
            Case "meshgrid"
                If n(1, 1, "meshgrid(""a:b"" 或 ""a:步长:b"")") Then Meshgrid(a(0), ans)
            Case "meshgrid2"
                If n(2, 4, "meshgrid2(min,max,列数,行数)") Then MeshGrid2(a(0), a(1), p(2, ""), p(3, ""))
            Case "toeplitz"
                If n(2, 2, "toeplitz(x,y)") Then Toeplitz(a(0), a(1), ans)
            Case "reverse"
                If n(1, 1, "reverse(a)") Then Reverse(a(0), ans)
            Case "sortnumber"
                SortNumber(a, ans)
            Case "find"
                If n(3, 3, "find(a,>=,值)") Then FindMath(a(0), a(2), a(1), ans)
            Case "findincol"
                If n(4, 4, "findincol(a,列,=,值)") Then FindInCol(a(0), a(1), a(2), a(3))
            Case "setvaluebyindex"
                If n(3, 4, "setvaluebyindex(值,a,i,j)") Then SetValueByIndex(a(0), a(1), a(2), p(3, ""), ans)
            Case "setdatabycondition"
                If n(4, 4, "setdatabycondition(a,>=,比较值,新值)") Then SetDataByCondition(a(0), a(1), a(2), a(3), ans)
            Case "setdatabyrange"
                If n(4, 4, "setdatabyrange(a,新值,下限,上限)") Then SetDataByRange(a(0), a(1), a(2), a(3), ans)
            Case "getrow", "getcol"
                If n(4, 4, c & "(a,开始,结束,步长)") Then GetRowCol(a(0), a(1), a(2), a(3), ans, c = "getrow")
            Case "getarrydata"
                If Not GetArryData(a(0), rest(1), ans) Then DispContant("无法识别的矩阵变量:" & a(0))
            Case "max", "min"
                If n(1, 2, c & "(a,第几个)") Then Max_Min_Index(a(0), Val(GetSymMatrix(p(1, "1"))), c = "max")
            Case "modmatrix"
                If n(2, 2, "modmatrix(a,b)") Then ModMatrix(a(0), a(1), ans)
            Case "interpolationexpand"
                If n(1, 1, "interpolationexpand(a)") Then InterpolationExpand(a(0))
            Case "valuemapping", "valuemappingcol", "valuemappingrow"
                If n(3, 3, c & "(a,下限,上限)") Then ValueMapping(a(0), a(1), a(2), ans, If(c = "valuemapping", 0, If(c = "valuemappingcol", -1, 1)))
            Case "getdatabyindex"
                If n(4, 4, "getdatabyindex(a,开始,间隔,个数)") Then GetDataByIndex(a(0), a(1), a(2), a(3), ans)

            ' F06 linear algebra
            Case "schur"
                If n(3, 3, "schur(a,循环次数,精度位数)") Then Schur(a(0), a(1), a(2), ans)
            Case "givens"
                If n(2, 2, "givens(x,y)") Then Givens(a(0), a(1), ans)
            Case "hurwitz"
                If n(1, 2, "hurwitz(p) 或 hurwitz(f,x)") Then Hurwitz(a(0), p(1, "x"), ans)
            Case "solvesor"
                If n(3, 5, "solvesor(a,b,w,误差,循环次数)") Then SolveSOR(a(0), a(1), a(2), p(3, ""), p(4, ""), ans)
            Case "pluralsolveequation"
                If n(2, 99, "pluralsolveequation(a实部,a虚部,...,b)") Then PluralSolveEquation(a)
            Case "solvesparsediagonallu"
                If n(2, 2, "solvesparsediagonallu(a,b)") Then SolveSparseDiagonalLU(a(0), a(1))

            ' F08 special functions and distributions
            Case "ai", "bi", "zeta", "bernoullinumber"
                If n(1, 1, c & "(x)") Then Ai_Bi_Zeta(a(0), Array.IndexOf({"ai", "bi", "zeta", "bernoullinumber"}, c) + 1, ans)
            Case "bessel"
                If n(3, 3, "bessel(x,阶数,0第一类|1第二类)") Then Bessel(a(0), a(1), a(2), ans)
            Case "gammaincomplete", "tdis", "x2dis", "poissondis", "inversegamma"
                If n(2, 2, c & "(x,a)") Then GammaOrErf(a(0), a(1), ans, Array.IndexOf({"", "gammaincomplete", "", "tdis", "x2dis", "poissondis", "", "", "", "", "inversegamma"}, c))
            Case "erf", "digamma", "erfc", "erfi", "dawsonintegral"
                If n(1, 1, c & "(x)") Then GammaOrErf(a(0), Nothing, ans, Array.IndexOf({"", "", "erf", "", "", "", "digamma", "erfc", "erfi", "dawsonintegral"}, c))
            Case "beta"
                If n(2, 3, "beta(x,y) 或 beta(a,b,x)") Then
                    If a.Length = 2 Then Beta(a(0), a(1), ans) Else Beta(a(0), a(1), a(2), ans, 1)
                End If
            Case "fdis", "logisticdis", "nordis", "nordisp", "x2disp", "tdisp", "fdisp", "betadis", "binomial", "inversebeta"
                ' Typed as (x, a, b), as the handler's messages number them.
                If n(1, 3, c & "(x,a,b)") Then Beta(p(1, "0"), p(2, "0"), a(0), ans, Array.IndexOf({"", "", "fdis", "logisticdis", "nordis", "nordisp", "x2disp", "tdisp", "fdisp", "betadis", "binomial", "inversebeta"}, c))
            Case "sinint", "cosint", "expint"
                If n(1, 2, c & "(x,下限)") Then SinIntOrCosInt(a(0), If(a.Length = 2, a(1), Nothing), ans, Array.IndexOf({"", "sinint", "cosint", "expint"}, c))
            Case "gamma"
                If n(1, 1, "gamma(x)") Then Gamma(a(0), ans)
            Case "gammap"
                If n(3, 3, "gammap(a,b,x)") Then GammaP(a(0), a(1), a(2), ans)
            Case "mittagleffler"
                If n(4, 4, "mittagleffler(z,α,β,有效位数)") Then MittagLeffler(a(0), a(1), a(2), a(3), ans)
            Case "diracdelta"
                If n(4, 4, "diracdelta(x,下限,上限,类型)") Then DiracDelta(a(0), a(1), a(2), a(3), ans)

            ' F09 polynomials (a symbolic polynomial's variable defaults to x)
            Case "polyroots", "polyroots2"
                If n(1, 2, c & "(p) 或 " & c & "(f,x)") Then PolyRoots(a(0), p(1, "x"), c = "polyroots", ans)
            Case "polyeig"
                If n(1, 2, "polyeig(p) 或 polyeig(f,x)") Then Polyeig(a(0), p(1, "x"), ans)
            Case "polysturm"
                If n(3, 3, "polysturm(f,x,值)") Then PolySturm_(a(0), a(1), a(2), ans)
            Case "polycreate"
                If n(1, 2, "polycreate(根) 或 polycreate(类型,次数)") Then PolyCreate(a(0), p(1, ""), ans)
            Case "polyvalue"
                If n(2, 3, "polyvalue(p,值,x)") Then PolyValue(a(0), a(1), p(2, "x"), ans)
            Case "polyrun"
                If n(3, 3, "polyrun(f1,f2,1加|2减|3乘|4除|5余|6公因式)") Then PolyRun(a(0), a(1), Math.Abs(Val(a(2))), ans)
            Case "polyget"
                ' With two arguments no x is given and the text of the polynomial is returned.
                If n(2, 3, "polyget(n,x,类型)") Then PolyGet(a(0), If(a.Length = 3, a(1), ""), a(a.Length - 1), ans)
            Case "polyget2"
                If n(3, 4, "polyget2(n,r,x,类型)") Then PolyGet2(a(0), a(1), If(a.Length = 4, a(2), ""), ans, Val(a(a.Length - 1)))
            Case "polyfit"
                If n(3, 4, "polyfit(x,y,次数)") Then PolyFit_Call(a(0), a(1), a(2), p(3, ""), ans)
            Case "poly4solve"
                If n(2, 2, "poly4solve(p,x)") Then Poly4Solve_(a(0), a(1), ans)
            Case "polysymtomatrix"
                If n(2, 2, "polysymtomatrix(f,x)") AndAlso Not PolySymToMatrix(a(0), a(1), ans) Then DispContant("无法识别的符号变量:" & a(0))
            Case Else
                Return False
        End Select
        Return True
    End Function
End Class
