' Turns user commands into plots and polynomial results on this form. The plot routines look up
' comma-separated names in the numeric table Math1 or the symbol table SymsMath and build arrays
' of x and y Matrix objects. They hand these to a FormFPlot or FormPlot held in ObjForma, then
' start a 24 ms timer whose TimerTick handler takes over. PlotSym gets its y values by generating
' VB source around each expression, running it through RunCode and parsing the comma-separated
' output. The polynomial routines take coefficient rows with the highest power first, strip
' leading zeros and pass the arithmetic, roots and factoring to Run_Function. Their results are
' shown with DispContant, or written into SymsMath row 1 via SymIndex and DispSyms.
Imports System.Text.RegularExpressions
Imports System.Math
Partial Public Class FormNumber
    Inherits Form
    ''' <summary>
    ''' 执行一般绘图命令
    ''' </summary>
    ''' <param name="fs"></param>
    ''' <param name="typ_">必须是 subplot、fplot、plotpolar三种</param>
    ''' <remarks></remarks>
    Private Function plotNumber(ByVal fs As String, ByVal typ_ As String) As Boolean
        '将一切数字类型的绘图转换到SymPlot函数中
        '一般绘图:komplexplot,plotpolar
        'typ_=show,fplot,vector,compass,komplexplot,feather,quiver,plotpolar,splot,surf
        Dim strarr() As String = fs.Split(",")
        ' Arguments come in x,y name pairs, so an odd count is rejected before any lookup.
        Dim n As Integer
        Dim i As Integer
        n = strarr.Length
        If n Mod 2 <> 0 Then Return False
        n -= 1
        ' Identify(n) receives the Math1 index of the n-th name; the search runs from the end of
        ' Math1, so with duplicate names the highest index wins.
        Dim Identify(n) As Integer
        '查询变量在变量表中的序号
        Do While n >= 0
            '查询变量在变量表中的序号
            i = Me.Math1.Length - 1
            Do While i >= 0
                If Me.Math1(i).Name = strarr(n) Then
                    Identify(n) = i
                    Exit Do
                End If
                i -= 1
            Loop
            ' The inner loop only reaches -1 when no Math1 entry carries that name, which makes
            ' the whole command fail.
            If i = -1 Then Return False
            n -= 1
        Loop
        Dim K(,) As Double = New Double(0, 0) {}
        Dim j As Integer
        n = strarr.Length - 1
        Dim x() As Matrix = New Matrix((strarr.Length \ 2) - 1) {}
        Dim y() As Matrix = New Matrix((x.Length) - 1) {}
        i = 0
        ' Pairs are consumed from the end, so they fill x and y in reverse: for "a,b,c,d", pass
        ' one sets y(0)=d and x(0)=c, and pass two sets y(1)=b and x(1)=a.
        Do While n > 0
            Math1(Identify(n)).GetK(K)
            y(i) = New Matrix
            y(i).m = Math1(Identify(n)).m
            y(i).K1 = K
            y(i).Name = Math1(Identify(n)).Name
            ' The element count of the y data is kept so the x data of the same pair can be
            ' checked against it.
            j = K.Length
            n -= 1
            x(i) = New Matrix
            x(i).m = Math1(Identify(n)).m
            Math1(Identify(n)).GetK(K)
            ' An x and its y must agree in row count and, two lines below, in total element count,
            ' or nothing is plotted.
            If x(i).m <> y(i).m Then Return False
            x(i).K1 = K
            If j <> K.Length Then Return False
            x(i).Name = Math1(Identify(n)).Name
            n -= 1
            i += 1
        Loop
            ' A typ_ value other than the three handled keeps FormFPlot with Number left at its
            ' default.
            Dim obj_plot As New FormFPlot
            If typ_ = "fplot" Then
                obj_plot.Number = True
            ElseIf typ_ = "subplot" Then
                obj_plot.Number = False
                ReDim obj_plot.xyName(x.Length - 1)
            ElseIf typ_ = "plotpolar" Then
                Dim ObjForm1 As New FormPlot
                ObjForm1.Matrix_x = x
                ObjForm1.Matrix_y = y
                ObjForm1.IsPlotLine = False
                Dim timerobj1 As New Timer
                timerobj1.Interval = 24D     '定义好画图的时间间隔
                Me.ObjForma = ObjForm1
                AddHandler timerobj1.Tick, AddressOf TimerTick
                timerobj1.Enabled = True
                Return True
            End If
            obj_plot.x = x
            obj_plot.y = y
            Dim timerobj As New Timer
            timerobj.Interval = 24D     '定义好画图的时间间隔
            ' The form is only stored here; TimerTick, fired every 24 ms once the timer is
            ' enabled, is what acts on ObjForma.
            Me.ObjForma = obj_plot
            AddHandler timerobj.Tick, AddressOf TimerTick
            timerobj.Enabled = True
            Return True
    End Function
    ''' <summary>
    ''' 执行一般绘图命令
    ''' </summary>
    ''' <param name="fs"></param>
    ''' <param name="typ_">必须是 ezpolar maplot midplot fplot1 ezplot  subplot plotpolar hplot w3dplot</param>
    ''' <remarks></remarks>
    Private Sub PlotSym(ByVal fs As String, ByVal typ_ As String)
        '将一切数字类型的绘图转换到SymPlot函数中
        '一般绘图:komplexplot,plotpolar
        'typ_=show,fplot,vector,compass,komplexplot,feather,quiver,plotpolar,splot,surf
        Dim strarr() As String = fs.Split(",")
        Dim i As Integer
        i = strarr.Length - 1
        Dim Identify(i) As Integer
        Dim j As Integer
        '查询变量在符号表中的序号
        Do While i >= 0
            ' The search stops at j > 0, so column 0 of SymsMath is never a match and j = 0 means
            ' "not found".
            j = (Me.SymsMath.Length \ 2) - 1
            Do While j > 0
                If Me.SymsMath(0, j) = strarr(i) Then
                    Identify(i) = j
                    Exit Do
                End If
                j = j - 1
            Loop
            ' Only the last argument may be missing from the symbol table; it is then taken as a
            ' numeric variable that supplies the x data (Identify = -1). A missing earlier
            ' argument is an error.
            If j = 0 Then
                If i = strarr.Length - 1 Then
                    Identify(i) = -1
                Else
                    DispContant("本函数使用出错.请使用help(" & typ_ & ")命令进行详细查询其用法")
                    Exit Sub
                End If
            End If
            i -= 1
        Loop
        i = strarr.Length - 1
        Dim x(,) As Double = New Double(0, 0) {}
        ' With a numeric last argument, its matrix is flattened row by row into x and the function
        ' arguments end at index count-2. Otherwise every argument is a function, i keeps count-1,
        ' and x defaults to -10..10.
        If Identify(i) = -1 Then
            '查询变量在变量表中的序号
            j = Me.Math1.Length - 1
            Do While j >= 0
                If Me.Math1(j).Name = strarr(i) Then
                    Exit Do
                End If
                j -= 1
            Loop
            If j = -1 Then
                DispContant("本函数使用出错.请使用help(" & typ_ & ")命令进行详细查询其用法")
                Exit Sub
            End If
            Dim k1(,) As Double = New Double(0, 0) {}
            Math1(j).GetK(k1)
            Dim m As Integer = Math1(j).m
            ' n is the last column index; for a 2x3 matrix, k1.Length\m = 3 gives n = 2, and x
            ' receives 6 points.
            Dim n As Integer = (k1.Length \ m) - 1
            m = m - 1
            ReDim x(0, k1.Length - 1)
            j = 0
            For a As Integer = 0 To m
                For b As Integer = 0 To n
                    x(0, j) = k1(a, b)
                    j += 1
                Next
            Next
            i = strarr.Length - 2
        Else
            '需要人为产生数据点
            '进行数据生成
            'x=-10:1:10
            ReDim x(0, 20)
            ' The default grid holds 21 points: -10, -9, ..., 10.
            For k As Integer = 0 To 20
                x(0, k) = -10 + k
            Next
        End If
        Dim comment As String
        ' Builds the source of a Main function that evaluates the placeholder f1 once per point
        ' and returns the values joined by commas. It returns "" as soon as any value is NaN or
        ' infinite.
        comment = "Public Function Main() As String" & vbCrLf
        comment &= "Dim x() as double={"
        Dim di As Integer = x.Length - 1
        Dim p As Integer = 0
        ' Every value but the last is written with a trailing comma; the last is appended after
        ' the loop to close the array literal.
        For k As Integer = 0 To di - 1
            comment &= x(0, k).ToString & ","
            ' p counts values on the current line; after 14 values a " _" continuation breaks the
            ' literal so long arrays stay on manageable source lines.
            If p > 12 Then
                p = 0
                comment &= " _" & vbCrLf
            Else
                p += 1
            End If
        Next
        comment &= x(0, di).ToString & "}"
        ' n is the last index, so the generated For loop visits every point.
        comment &= vbCrLf & "Dim n as integer=" & di.ToString
        comment &= vbCrLf & "Dim s As String=""""" '计算函数结果
        comment &= vbCrLf & "Dim temp as double"
        comment &= vbCrLf & "Dim i as integer"
        comment &= vbCrLf & "For i=0 to n"
        comment &= vbCrLf & "temp=f1"
        comment &= vbCrLf & "If Double.IsNaN(temp) or Double.IsInfinity(temp)"
        comment &= vbCrLf & "return """""
        comment &= vbCrLf & "End If"
        comment &= vbCrLf & "s+=temp.ToString+"","""
        comment &= vbCrLf & "next"
        ' Drops the trailing comma that the loop leaves after the final value.
        comment &= vbCrLf & "s=mid(s,1,s.length-1)"
        comment &= vbCrLf & "return s"
        comment &= vbCrLf & "End Function"
        Dim y(,) As Double = New Double(0, x.Length - 1) {}
        Dim z(i) As Matrix
        ' \bx\b matches x only as a whole identifier, so "exp" is untouched. regf turns each match
        ' into "x(i)", e.g. "sin(x)+x^2" becomes "sin(x(i))+x(i)^2", indexing the generated array.
        Dim f As New Regex("\bx\b")
        j = 0
        Do While j <= i
            strarr(j) = f.Replace(Me.SymsMath(1, Identify(j)), AddressOf regf) '代换x成x(j)
            strarr(j) = Run_Function.GetShortFunctionExpress(strarr(j))  '简化函数计算代码的长度
            strarr(j) = comment.Replace("f1", strarr(j))
            ' An empty result covers both a failed run and a NaN or infinite value at some point.
            strarr(j) = RunCode(strarr(j), False)
            If strarr(j) = "" Then
                DispContant("表达式或绘图区间有误")
                Exit Sub
            End If
            Dim tempstr() As String = strarr(j).Split(",") '装载函数结果
            ' Each returned value fills one column of y in the same order as x, so y(0,a) pairs
            ' with x(0,a).
            For a As Integer = 0 To x.Length - 1
                y(0, a) = CType(tempstr(a), Double)
            Next
            z(j) = New Matrix
            z(j).m = 1
            z(j).SetK(y)
            z(j).Name = "y" & j.ToString
            j += 1
        Loop
        ' Every function gets its own x Matrix, but all of them carry the same x data.
        Dim x1(i) As Matrix
        j = 0
        Do While j <= i
            x1(j) = New Matrix
            x1(j).m = 1
            x1(j).SetK(x)
            x1(j).Name = "x" & j.ToString
            j += 1
        Loop
        ' obj_f is typed Object, so Number, x, y and xyName are resolved late at run time.
        Dim obj_f As Object
        obj_f = New FormFPlot
        If typ_ = "fplot" Then
            obj_f.Number = True
        ElseIf typ_ = "subplot" Then
            obj_f.Number = False
        End If
        ' strarr is reused for the plot labels: the raw expression text of each function, without
        ' the x(i) substitution.
        ReDim strarr(i) '绘图用的数据
        j = 0
        Do While j <= i
            strarr(j) = Me.SymsMath(1, Identify(j))
            j += 1
        Loop
        If typ_ = "plotpolar" Then
            Dim ObjForm1 As New FormPlot
            ObjForm1.Matrix_x = x1
            ObjForm1.Matrix_y = z
            ObjForm1.PlotName = strarr
            ObjForm1.IsPlotLine = False
            Dim timerobj1 As New Timer
            timerobj1.Interval = 24D     '定义好画图的时间间隔
            Me.ObjForma = ObjForm1
            AddHandler timerobj1.Tick, AddressOf TimerTick
            timerobj1.Enabled = True
        Else
            obj_f.x = x1
            obj_f.y = z
            obj_f.xyName = strarr
            Dim timerobj As New Timer
            timerobj.Interval = 24D     '定义好画图的时间间隔
            Me.ObjForma = obj_f
            AddHandler timerobj.Tick, AddressOf TimerTick
            timerobj.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' MatchEvaluator for PlotSym's regex; it ignores the match and always yields the array element
    ''' for the current loop index.
    ''' </summary>
    Private Function regf(ByVal temp As Match) As String
        Return "x(i)"
    End Function
    ''' <summary>
    ''' Fills Ret with an n x n symmetric band matrix of half-bandwidth h, with entries in [0,
    ''' MaxNumber). It rejects n &lt; 1, h &lt; 0, and bands wider than the matrix: n=5 allows h up
    ''' to 2, since 2*2+1 = 5.
    ''' </summary>
    Private Function BandSymMatrix(ByVal n As Integer, ByVal h As Integer, ByVal MaxNumber As Double, ByRef Ret(,) As Double) As Boolean
        If n < 1 Or h < 0 Or (2 * h + 1) > n Then Return False
        n -= 1
        ReDim Ret(n, n)
        Dim i, j, k As Integer
        Dim Rand As New Random
        For i = 0 To n
            Ret(i, i) = Rand.NextDouble * MaxNumber
            For k = 1 To h
                j = k + i
                ' Near the bottom rows the band runs off the matrix; entries outside the band keep
                ' the zero from ReDim.
                If j > n Then Exit For
                Ret(i, j) = Rand.NextDouble * MaxNumber
                ' Mirroring each upper entry into the lower triangle keeps the matrix symmetric.
                Ret(j, i) = Ret(i, j)
            Next
        Next
        Return True
    End Function
    ''' <summary>
    ''' 获取一个任意上三角/下三角矩阵
    ''' </summary>
    ''' <param name="n"></param>
    ''' <param name="MaxNumber"></param>
    ''' <param name="isupper">是否是上三角</param>
    ''' <param name="Ret"></param>
    ''' <remarks></remarks>
    Private Sub RandTriangular(ByVal n As Integer, ByVal MaxNumber As Double, ByVal isupper As Boolean, ByRef Ret(,) As Double)
        ' n becomes the last index; the ReDim zeroes everything, so the triangle that is not
        ' filled stays 0.
        n -= 1
        ReDim Ret(n, n)
        Dim i, j As Integer
        Dim Rand As New Random
        If isupper Then
            For i = 0 To n
                For j = i To n
                    Ret(i, j) = Rand.NextDouble * MaxNumber
                Next
            Next
        Else
            For i = 0 To n
                ' The lower case fills row i from the diagonal back to column 0, i.e. every j <=
                ' i.
                For j = i To 0 Step -1
                    Ret(i, j) = Rand.NextDouble * MaxNumber
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' 多项式的求根函数    poly2相关
    ''' </summary>
    ''' <param name="comment">多项式的系数矩阵 行矩阵.或者一个多项式</param>
    ''' <param name="x">变量名一般为x</param>
    ''' <param name="IsType2">是否使用代数方程求解模拟法</param>
    ''' <remarks></remarks>
    Private Sub PolyRoots(ByVal comment As String, ByVal x As String, ByVal IsType2 As Boolean, ByVal name_ As String)
        ' The name is first resolved as a symbolic expression; only if that fails is it taken as a
        ' numeric coefficient row.
        Dim num As Integer
        Dim k(,) As Double = New Double(0, 0) {}
        num = GetSymIndex(comment)
        If num = -1 Then
            num = GetMathIndex(comment)
            If num = -1 Then
                DispContant("无法识别的变量:" & comment)
                Exit Sub
            End If
            If Math1(num).m <> 1 Then
                DispContant("本函数支持的多项式系数矩阵必须是行数为1的矩阵.")
                Exit Sub
            End If
            Math1(num).GetK(k)
            ' Leading zero coefficients are shifted out one at a time, e.g. [0,0,2,3] becomes
            ' [2,3]. An all-zero row stops at a single 0.
            If k(0, 0) = 0 Then
                Dim tempk() As Double = New Double(k.Length - 1) {}
                For j As Integer = 0 To tempk.Length - 1
                    tempk(j) = k(0, j)
                Next
                Do While tempk(0) = 0
                    If tempk.Length = 1 Then Exit Do
                    For j As Integer = 0 To tempk.Length - 2
                        tempk(j) = tempk(j + 1)
                    Next
                    num = tempk.Length - 2
                    ReDim Preserve tempk(num)
                Loop
                num = tempk.Length - 1
                ReDim k(0, num)
                Do While num >= 0
                    k(0, num) = tempk(num)
                    num -= 1
                Loop
            End If
        Else
            ' Spaces are removed before the symbolic text is converted to coefficients in terms of
            ' variable x.
            comment = Me.SymsMath(1, num).Replace(" ", "")
            If PolyGetMatrixFromSym(comment, x, k) = False Then
                DispContant("错误的多项式")
                Exit Sub
            End If
        End If
        ' IsType2 selects the factor-based routine PolyRoots_1; otherwise the companion-matrix
        ' eigenvalue routine PolyRoots_2 is used.
        If IsType2 Then
            PolyRoots_1(k, name_)
        Else
            PolyRoots_2(k, name_)
        End If
    End Sub
    ''' <summary>
    ''' 多项式求根主程序,返回一个公式.polyroots
    ''' </summary>
    ''' <param name="A">行向量,多项式的矩阵</param>
    ''' <remarks></remarks>
    Private Sub PolyRoots_1(ByVal A(,) As Double, ByVal name_ As String)
        '先将x前面的系数设置为1
        Dim m As Integer = A.Length
        ' Constants and linear polynomials are written out directly, without normalising and
        ' without the clean-up below; a zero constant term is simply omitted, e.g. [2,-3] gives
        ' "(2*x-3)".
        Dim ans As String = ""
        Dim Q As Double
        If m = 1 Then
            ans = A(0, 0).ToString
        ElseIf m = 2 Then
            ans = "(" + A(0, 0).ToString + "*x"
            If A(0, 1) < 0 Then
                ans += A(0, 1).ToString
            ElseIf A(0, 1) > 0 Then
                ans += "+" + A(0, 1).ToString
            End If
            ans += ")"
        Else
            ' Dividing from the last coefficient down leaves A(0,0) untouched as the divisor; it
            ' is then saved in Q and set to 1, making the polynomial monic.
            Do While m > 1
                m -= 1
                A(0, m) /= A(0, 0)
            Loop
            Q = A(0, 0)
            A(0, 0) = 1
            Dim _A(,) As Double = New Double(0, 0) {}
            Dim _B(,) As Double = New Double(0, 0) {}
            Dim k As Short
            '复数计算
            k = Run_Function.Math_Matrix_PolyRoots(A, _A, _B)
            ' As the result is read here, 1 or 0 means _A holds linear factors (row 0 the value,
            ' row 1 the multiplicity), and -1 or 0 means _B holds quadratic factors (rows: x
            ' coefficient, constant, multiplicity).
            If k = 1 Or k = 0 Then
                m = _A.Length \ 2
                Do While m > 0
                    m -= 1
                    ' Each factor is prepended followed by "*", so ans always ends with a stray
                    ' "*", which is cut off further down.
                    ans = "(x+" + _A(0, m).ToString + ")^" + _A(1, m).ToString + "*" + ans
                Loop
            End If
            If k = -1 Or k = 0 Then
                m = _B.Length \ 3
                Do While m > 0
                    m -= 1
                    ans = "(x^2+" + _B(0, m).ToString + "*x+" + _B(1, m).ToString + ")^" + _B(2, m).ToString + "*" + ans
                Loop
            End If
            ' No factors at all leaves ans empty; the routine then reports failure and stores
            ' nothing.
            If ans = "" Then
                DispContant("运算出错,请采用polyroots2函数进行求解.")
                Exit Sub
            End If
            ' Textual tidying: e.g. "(x+-2)^1*" becomes "(x-2)*", and "x^2+1*x" becomes "x^2+x".
            ' Zero coefficients like "+0)" and "+0*x" disappear.
            ans = ans.Replace("+-", "-")
            ans = ans.Replace("^1*", "*")
            ans = ans.Replace("+1*", "+")
            ans = ans.Replace("-1*", "-") '移走多余的^1 乘号
            ans = ans.Replace("-0)", ")")
            ans = ans.Replace("+0)", ")")
            ans = ans.Replace("-0*x", "")
            ans = ans.Replace("+0*x", "")
            ans = Mid(ans, 1, ans.Length - 1)
            ' The original leading coefficient is restored as a prefix factor.
            If Q <> 1 Then
                ans = Q.ToString + "*" + ans
            End If
            m = _A.Length - 1

        End If
        ' The text is stored in row 1 of the symbol slot that SymIndex returns for name_, then
        ' displayed.
        m = SymIndex(name_)
        SymsMath(1, m) = ans
        DispSyms(m)
    End Sub
    ''' <summary>
    ''' 利用矩阵计算求解 代数求解代表矩阵法
    ''' </summary>
    ''' <param name="A">行向量,多项式的矩阵</param>
    ''' <remarks></remarks>
    Private Sub PolyRoots_2(ByVal A(,) As Double, ByVal name_ As String)
        '先将x前面的系数设置为1
        Dim m As Integer = A.Length
        Dim ans As String = ""
        If m = 1 Then
            ans = A(0, 0).ToString
        ElseIf m = 2 Then
            ans = "(" + A(0, 0).ToString + "*x"
            If A(0, 1) < 0 Then
                ans += A(0, 1).ToString
            ElseIf A(0, 1) > 0 Then
                ans += "+" + A(0, 1).ToString
            End If
            ans += ")"
        Else
            ' Coefficients 1..n are divided by the leading one, which itself keeps its original
            ' value for the prefix logic below.
            Do While m > 1
                m -= 1
                A(0, m) /= A(0, 0)
            Loop
            Dim t(,) As Double
            m = A.Length - 2
            ' t is a deg x deg matrix with the coefficients, signs alternating, in row 0 and ones
            ' on the subdiagonal. Its eigenvalues are the roots with their signs flipped. For
            ' x^2-3x+2, t = [[-3,-2],[1,0]] has eigenvalues -1 and -2, which give the factors
            ' (x-1)(x-2).
            ReDim t(m, m)
            Dim i As Integer
            Dim s As Boolean = True
            For i = 0 To m
                If s Then
                    t(0, i) = A(0, i + 1)
                    s = False
                Else
                    s = True
                    t(0, i) = -A(0, i + 1)
                End If
                If i < m Then
                    t(i + 1, i) = 1
                End If
            Next
            Dim k As Double(,) = New Double(0, 0) {}
            ' k receives one eigenvalue per row, with the real part in column 0 and the imaginary
            ' part in column 1, as Polyroots2_Call reads it.
            If Run_Function.Math_Matrix_EigenValue(t, A.Length - 1, 400, 5, k, True) = True Then
                ans = Polyroots2_Call(k)
                ' Leading coefficients 1 and -1 are folded into the sign; any other value becomes
                ' a prefix factor.
                If A(0, 0) = -1 Then
                    ans = "-" + ans
                ElseIf A(0, 0) <> 1 Then
                    ans = A(0, 0).ToString + "*" + ans
                End If
            Else
                DispContant("执行失败请使用polyroots2函数进行尝试.")
                Exit Sub
            End If
        End If
        m = SymIndex(name_)
        SymsMath(1, m) = ans
        DispSyms(m)
    End Sub
    ''' <summary>
    ''' 求解特征值总结
    ''' </summary>
    ''' <param name="a"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Polyroots2_Call(ByVal a(,) As Double) As String
        Dim i As Integer
        Dim min_i As Integer
        Dim min_s As Double
        Dim ans As String = ""
        ' L is the number of eigenvalues not yet consumed; each step takes one from the front of a
        ' and shifts the rest up.
        Dim L As Integer = CInt(a.Length / 2)
        Dim tempS As Double
        Do While L > 0
            ' A real value, or a lone last value, becomes the linear factor (x+value); since
            ' eigenvalues are negated roots, this equals (x-root).
            If a(0, 1) = 0 Or L = 1 Then
                '该结果为实数
                ans = "(x+" & a(0, 0).ToString & ")*" & ans
                i = 1
                Do While i < L
                    a(i - 1, 0) = a(i, 0)
                    a(i - 1, 1) = a(i, 1)
                    i += 1
                Loop
                L -= 1
            Else
                '查询与第一位最相近的根
                min_s = a(0, 0) - a(1, 0)
                min_s *= min_s
                tempS = a(0, 1) + a(1, 1)
                min_s += tempS * tempS
                min_i = 1
                For i = 2 To L - 1
                    tempS = a(0, 0) - a(i, 0)
                    tempS *= tempS
                    tempS += (a(0, 1) + a(i, 1)) * (a(0, 1) + a(i, 1))
                    If tempS < min_s Then
                        min_s = tempS
                        min_i = i
                    End If
                Next
                ' (x+a)(x+b) expands to x^2+(a+b)x+ab, and only the real parts are kept. For 1+2i
                ' and 1-2i this gives x^2+2*x+5.
                tempS = a(0, 0) * a(min_i, 0) - a(0, 1) * a(min_i, 1)
                min_s = a(0, 0) + a(min_i, 0)
                ans = "(x^2+" & min_s.ToString & "*x+" & tempS.ToString & ")*" & ans
                ' The partner is removed first, then the front entry, so the index min_i is still
                ' valid when the partner is shifted out.
                i = min_i + 1
                Do While i < L
                    a(i - 1, 0) = a(i, 0)
                    a(i - 1, 1) = a(i, 1)
                    i += 1
                Loop
                L -= 1
                i = 1
                Do While i < L
                    a(i - 1, 0) = a(i, 0)
                    a(i - 1, 1) = a(i, 1)
                    i += 1
                Loop
                L -= 1
            End If
        Loop
        ans = ans.Replace("+-", "-")
        ' Factors are prepended with a trailing "*", which is removed here.
        ans = Mid(ans, 1, ans.Length - 1)
        Return ans
    End Function
    ''' <summary>
    ''' 多项式乘除法  包括绝对取模 多项式余数
    '''  模拟函数:rem mod polygcf quotient  rdivide  times polydiv polymod polyfactor
    ''' mod  rem  polygcf quotient  rdivide  times  polydiv  polymod
    ''' 返回后面那个参数的名字
    ''' </summary>
    ''' <param name="A">命令行的名字</param>
    ''' <param name="m">表示的任意n个参数</param>
    ''' <remarks></remarks>
    Private Function PolyType1(ByVal A(,) As Double, ByVal m As Integer, ByVal Name As String, ByVal PolyType As Integer, ByRef Ret(,) As Double) As Integer
        ' m arrives as the row count, and only single-row coefficient vectors are accepted; after
        ' the check m is reused as the element count.
        If m <> 1 Then
            DispContant("多项式只支持1*n的矩阵")
            Return 0
        End If
        m = A.Length
        Dim i As Integer
        i = 0
        Do While i < m
            If A(0, i) <> 0 Then Exit Do
            i += 1
        Loop
        If i = m Then
            DispContant("全0多项式用此函数进行计算,豪无意义.")
            Return 0
        End If
        ' Leading zeros are shifted out; as an array, A is a reference even when passed ByVal, so
        ' the caller's elements are overwritten. ReDim Preserve rebinds only the local A.
        If i <> 0 Then
            Dim j = i
            Do While i < m
                A(0, i - j) = A(0, i)
                i += 1
            Loop
            m -= j
            ReDim Preserve A(0, m - 1)
        End If
        Dim s As String = Name & "="
        s &= PolyShow(A, m) & vbCrLf
        If PolyType = 1 Then
            ' m becomes the factor count. PolyFactorShow takes m ByRef and may lower it when it
            ' merges repeated factors, so the value returned is the merged count.
            m = Run_Function.Math_Matrix_PolyFactor(A, m, Ret)
            If m = 0 Then
                DispContant("运算出错.")
                Return 0
            End If
            s &= "=" & PolyFactorShow(Ret, m)
        ElseIf PolyType = 2 Then
        End If


        ' For PolyType 2 only the polynomial itself is shown, and the stripped coefficient count
        ' is returned.
        DispContant(s)
        Return m
    End Function
    ''' <summary>
    ''' 因式分解的调整函数
    ''' </summary>
    ''' <param name="Ret">符号右边的结果</param>
    ''' <param name="m">仅仅使用第一个数字</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PolyFactorShow(ByRef Ret(,) As Double, ByRef m As Integer) As String
        ' Each row of Ret is one factor a*x^2+b*x+c: columns 0–2 hold a, b, c and column 3 holds
        ' its exponent.
        Dim j, i, k As Integer
        Dim _Ret(m - 1, 3) As Double
        i = 0
        k = 0
        Do While i < m
            ' Rows whose exponent has been zeroed were merged into an earlier row and are skipped.
            If Ret(i, 3) <> 0 Then
                For j = i + 1 To m - 1
                    '若指数相同且数值相同  乘积
                    If Ret(j, 3) <> 0 AndAlso Ret(i, 2) = Ret(j, 2) AndAlso Ret(i, 1) = Ret(j, 1) AndAlso Ret(i, 0) = Ret(j, 0) Then
                        Ret(i, 3) += Ret(j, 3)
                        Ret(j, 3) = 0
                    End If
                Next
                _Ret(k, 0) = Ret(i, 0)
                _Ret(k, 1) = Ret(i, 1)
                _Ret(k, 2) = Ret(i, 2)
                _Ret(k, 3) = Ret(i, 3)
                k += 1
            End If
            i += 1
        Loop
        ' After merges, Ret is rebuilt from the compacted copy and m shrinks to match, so the
        ' caller sees the merged list.
        If k < m Then
            m = k
            k -= 1
            ReDim Ret(k, 3)
            For i = 0 To k
                Ret(i, 0) = _Ret(i, 0)
                Ret(i, 1) = _Ret(i, 1)
                Ret(i, 2) = _Ret(i, 2)
                Ret(i, 3) = _Ret(i, 3)
            Next
        Else
            k = m - 1
        End If
        Dim s As String = ""
        For i = 0 To k
            s &= "("
            If Ret(i, 0) <> 0 Then
                s &= Ret(i, 0).ToString & "x^2+"
            End If
            If Ret(i, 1) <> 0 Then
                s &= Ret(i, 1).ToString & "x+"
            End If
            If Ret(i, 2) <> 0 Then
                s &= Ret(i, 2).ToString
            Else
                ' With a zero constant, the last character, the "+" left after the x term, is cut
                ' off.
                s = Mid(s, 1, s.Length - 1)
            End If
            s &= ")"
            If Ret(i, 3) <> 1 Then s &= "^" & Ret(i, 3).ToString
            s &= "*"
        Next
        ' For the row (1,-3,2,1) the raw text is "(1x^2+-3x+2)*"; this and the next lines turn it
        ' into "(x^2-3x+2)".
        s = Mid(s, 1, s.Length - 1).Replace("+-", "-")
        s = s.Replace("(1x", "(x")
        s = s.Replace("(-1x", "(-x")
        Return s
    End Function
    ''' <summary>
    ''' 显示多项式的函数 以字符串表示
    ''' </summary>
    ''' <param name="A">不含任何前缀后缀的纯多项式</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PolyShow(ByVal A(,) As Double, ByVal Size1 As Integer) As String
        Dim ans As String = ""
        Dim i As Integer = 0

        ' Walks from the last coefficient up, so the last entry gets power 0. Only the first Size1
        ' entries are used, and zero coefficients are skipped.
        Do While Size1 > 0
            Size1 -= 1
            If A(0, Size1) > 0 Then
                ans = "+" + A(0, Size1).ToString + "*x^" + i.ToString + ans
            ElseIf A(0, Size1) < 0 Then
                ans = A(0, Size1).ToString + "*x^" + i.ToString + ans
            End If
            i += 1
        Loop
        ' For [2,0,-1]: "+2*x^2-1*x^0" becomes "+2*x^2-1" here, then "2*x^2-1" once the leading
        ' "+" is removed.
        ans = ans.Replace("*x^0", "")
        ans = ans.Replace("+1*x", "+x")
        ans = ans.Replace("-1*x", "-x")
        ans = ans.Replace("x^1+", "x+")
        ans = ans.Replace("x^1-", "x-")
        If ans.StartsWith("+") Then
            ans = Mid(ans, 2, ans.Length - 1)
        End If
        ' A final linear term such as "3*x^1" loses its "^1".
        If ans.EndsWith("x^1") Then
            ans = Mid(ans, 1, ans.Length - 2)
        End If
        If ans = "" Then ans = "0"
        Return ans
    End Function
    ''' <summary>
    ''' 求两个多项式的:polyadd polygcf polymod  polydiv  gcd
    ''' </summary>
    ''' <param name="A">都是行向量组成</param>
    ''' <param name="B">若不是返回false</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PolyType2(ByVal A(,) As Double, ByVal B(,) As Double, ByVal A_m As Integer, ByVal B_m As Integer, ByVal A_Name As String, ByVal B_Name As String, ByVal PolyType As Integer, ByRef Ret(,) As Double) As Integer
        ' polyadd polygcf polymods polydiv  gcd  ,polysub isrootofpoly
        If Not (A_m = 1) Or Not (A_m = B_m) Then
            DispContant("矩阵维数不正确.多项式的矩阵必须是1*n的矩阵.")
            Return 0
        End If
        A_m = A.Length
        B_m = B.Length
        Dim i As Integer
        i = 0
        Do While i < A_m
            If A(0, i) <> 0 Then Exit Do
            i += 1
        Loop
        If i = A_m Then
            DispContant("第一个多项式矩阵全为0元素,用函数运算毫无意义.")
            Return 0
        End If
        If i <> 0 Then
            Dim j = i
            Do While i < A_m
                A(0, i - j) = A(0, i)
                i += 1
            Loop
            A_m -= j
            ReDim Preserve A(0, A_m - 1)
        End If
        i = 0
        Do While i < B_m
            If B(0, i) <> 0 Then Exit Do
            i += 1
        Loop
        If i = B_m Then
            DispContant("第二个多项式矩阵全为0元素,用函数运算毫无意义.")
            Return 0
        End If
        If i <> 0 Then
            Dim j = i
            Do While i < B_m
                B(0, i - j) = B(0, i)
                i += 1
            Loop
            B_m -= j
            ReDim Preserve B(0, B_m - 1)
        End If
        Dim s As String = A_Name & "=" + PolyShow(A, A_m)
        s &= vbCrLf & B_Name & "=" + PolyShow(B, B_m)
        ' PolyType values select modulus, division, multiplication, greatest common factor,
        ' subtraction and addition. Any other value leaves Ret as the caller passed it.
        If PolyType = 1 Then
            '假设m>n
            Run_Function.Math_Matrix_PolyMod(A, B, Ret, 10)
            B_Name = A_Name & "%" & B_Name
        ElseIf PolyType = 2 Then
            Run_Function.Math_Matrix_PolyDiv(A, B, Nothing, Ret, 10)
            B_Name = A_Name & "/" & B_Name
        ElseIf PolyType = 3 Then
            Run_Function.Math_Matrix_PolyMul(A, B, Ret)
            B_Name = A_Name & "*" & B_Name
        ElseIf PolyType = 4 Then
            Run_Function.Math_Matrix_PolyGCF(A, A_m, B, B_m, Ret, 10)
            B_Name = "(" & A_Name & "," & B_Name & ")"
        ElseIf PolyType = 5 Then
            B_Name = A_Name & "-" & B_Name
            PolyAddandSub(A, B, Ret, False)
        ElseIf PolyType = 6 Then
            B_Name = A_Name & "+" & B_Name
            PolyAddandSub(A, B, Ret, True)
        End If
        ' Ret.Length is used as the coefficient count, so Ret is expected to come back as a single
        ' row.
        s &= vbCrLf & B_Name & "=" + PolyShow(Ret, Ret.Length)
        DispContant(s)
        Return 1
    End Function
    ''' <summary>
    ''' 多项式的Sturm函数,存在返回count值不存在返回-1
    ''' </summary>
    ''' <param name="A"></param>
    ''' <param name="A_m"></param>
    ''' <param name="Name"></param>
    ''' <param name="x"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PolySturm(ByVal A(,) As Double, ByVal A_m As Integer, ByVal Name As String, ByVal x As Double) As Integer
        ' The incoming A_m is replaced by the element count, so only A's own size matters.
        A_m = A.Length
        Dim i As Integer
        i = 0

        Do While i < A_m
            If A(0, i) <> 0 Then Exit Do
            i += 1
        Loop
        ' An all-zero polynomial returns -1 without calling the Sturm routine.
        If i = A_m Then
            Return -1
        End If
        If i > 0 Then
            Dim j = i
            Do While i < A_m
                A(0, i - j) = A(0, i)
                i += 1
            Loop
            A_m -= j
            ReDim Preserve A(0, A_m - 1)
        End If

        ' The result of Run_Function.Math_Matrix_PolySturm for point x is returned unchanged.
        A_m = Run_Function.Math_Matrix_PolySturm(A, x)

        Return A_m
    End Function
    ''' <summary>
    ''' 求polyeigs2的结果
    ''' </summary>
    ''' <param name="A"></param>
    ''' <param name="B"></param>
    ''' <param name="x"></param>
    ''' <param name="Am"></param>
    ''' <param name="Bm"></param>
    ''' <param name="Xm"></param>
    ''' <param name="Ret">返回结果</param>
    ''' <returns>返回0=[x*(Z~)-A*x-B]结果 否则返回k</returns>
    ''' <remarks></remarks>
    Private Function Polyeigs2(ByVal A(,) As Double, ByVal B(,) As Double, ByVal x(,) As Double, ByVal Am As Integer, ByVal Bm As Integer, ByVal Xm As Integer, ByRef Ret(,) As Double) As Integer
        ' m is A's column count. B must hold exactly Am values and x must have m rows, otherwise 0
        ' is returned.
        Dim m As Integer = CInt(A.Length / Am)
        If Not (B.Length = Bm) Or Not (Bm = Am) Or Not (m = Xm) Then Return 0
        Am -= 1
        m -= 1
        Dim i, j As Integer
        ' _X holds two columns. The second is copied only when x has more than one column
        ' (x.Length > Xm), so a one-column x leaves it zero.
        Dim _X(m, 1) As Double
        ' ReDim zeroes Ret, which the += accumulation below depends on.
        ReDim Ret(Am, 1)
        For i = 0 To m
            _X(i, 0) = x(i, 0)
        Next
        If x.Length > Xm Then
            For i = 0 To m
                _X(i, 1) = x(i, 1)
            Next
        End If
        For i = 0 To Am
            For j = 0 To m
                '温馨提醒:小心数据处理!
                Ret(i, 0) += A(i, j) * _X(j, 0)
                Ret(i, 1) += A(i, j) * _X(j, 1)
            Next
            ' B is subtracted from column 0 only; column 1 keeps the plain product.
            Ret(i, 0) -= B(i, 0)
        Next
        Return Xm
    End Function
End Class
