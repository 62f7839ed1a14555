' Implements calculator commands on the main number form. Each command looks up its operands by
' name in the shared matrix store Math1 or the symbolic store SymsMath, checks them, hands the
' work to Run_Function, and writes the result back under name_ before showing it with 显示矩阵 or
' DispSyms. Matrix operands are flattened row by row into one-dimensional arrays before they are
' passed on. On a bad argument a command reports the problem through DispContant and exits without
' storing anything. Load_Main applies startup settings and plugins, and the clear-all menu handler
' resets both stores.
Option Explicit On
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Math

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' pox and poy name matching x and y coordinate matrices. IsArea = 2 asks
    ''' Run_Function.PolyCentroid for the centroid. Any value other than 1 or 2 computes moments of
    ''' inertia about the direction vectors named by drx and dry.
    ''' </summary>
    Private Sub Momentofinertia(ByVal pox As String, ByVal poy As String, ByVal drx As String, ByVal dry As String, ByVal name_ As String, ByVal IsArea As Integer)
        '质心
        Dim mat(0, 0) As Double, mat_(0) As Double, mat_1(0) As Double, doc(1) As Double, dod(1) As Double
        Dim ix As Integer, ip As Integer, ii As Integer, ij As Integer, m As Integer, n As Integer
        ' LabName sits inside this block so that later lookups can set pox to whichever name
        ' failed and jump here, giving one shared "unknown variable" message.
        ix = GetMathIndex(pox)
        If ix = -1 Then
LabName:    DispContant("非矩阵变量:" & pox)
            Exit Sub
        End If
        Math1(ix).GetK(mat)
        ' At least three coordinate values are required; a matrix with fewer stops the command
        ' here.
        If mat.Length < 3 Then
            DispContant("矩阵里的数据个数必须大于2")
            Exit Sub
        End If
        m = Math1(ix).m
        ' n becomes the last column index and m the last row index. For example, a 2x3 matrix has
        ' Length 6 and m = 2, so n = 6 \ 2 - 1 = 2 and m becomes 1, and the loops visit rows 0..1
        ' and columns 0..2.
        n = mat.Length \ m - 1
        m -= 1 '转换为新坐标
        ReDim mat_(mat.Length - 1)
        ' Copies the x matrix row by row into mat_, so element (ip, ij) lands at ip*(n+1)+ij.
        ii = 0
        For ip = 0 To m
            For ij = 0 To n
                mat_(ii) = mat(ip, ij)
                ii += 1
            Next
        Next
        ix = GetMathIndex(poy)
        If ix = -1 Then
            pox = poy
            GoTo LabName
        End If
        Math1(ix).GetK(mat)
        ' The y matrix must have the same element count and the same row count as x, so both flat
        ' arrays pair up point by point.
        If mat.Length <> mat_.Length Or m + 1 <> Math1(ix).m Then
            DispContant("矩阵维数不对应:" & poy)
            Exit Sub
        End If
        '参数存储完毕
        ReDim mat_1(mat.Length - 1)
        ii = 0
        For ip = 0 To m
            For ij = 0 To n
                mat_1(ii) = mat(ip, ij)
                ii += 1
            Next
        Next
        If IsArea = 1 Then '面积
        ElseIf IsArea = 2 Then '形心
            mat = Run_Function.PolyCentroid(mat_, mat_1)
        Else
            '惯性矩
            If drx = "" And dry = "" Then
                ' When both direction names are empty, doc is set to (0, 10) and dod keeps its
                ' zero values; these are passed to TriangleInertiaMoment as the default
                ' directions.
                doc(1) = 10
            Else
                ix = GetMathIndex(drx)
                If ix = -1 Then
                    pox = drx
                    GoTo LabName
                End If
                m = Math1(ix).m
                Math1(ix).GetK(mat)
                If mat.Length <> 2 Then
                    DispContant("方向向量矩阵只能包含2个数据:" & drx)
                    Exit Sub
                End If
                ' A direction may be given as a 1x2 row (m = 1) or a 2x1 column; either way its
                ' two entries are read in order.
                If m = 1 Then
                    doc(0) = mat(0, 0)
                    doc(1) = mat(0, 1)
                Else
                    doc(0) = mat(0, 0)
                    doc(1) = mat(1, 0)
                End If
                ix = GetMathIndex(dry)
                If ix = -1 Then
                    pox = dry
                    GoTo LabName
                End If
                Math1(ix).GetK(mat)
                ' dry must hold exactly two values and have the same row count as drx.
                If mat.Length <> 2 Or m <> Math1(ix).m Then
                    DispContant("方向向量矩阵维数不对应:" & dry)
                    Exit Sub
                End If
                If m = 1 Then
                    dod(0) = mat(0, 0)
                    dod(1) = mat(0, 1)
                Else
                    dod(0) = mat(0, 0)
                    dod(1) = mat(1, 0)
                End If
            End If
            ' Stores the result as a 3x1 column: the two components returned by
            ' TriangleInertiaMoment, followed by their sum.
            ReDim mat(2, 0)
            Dim c() As Double = (Run_Function.TriangleInertiaMoment(mat_, mat_1, doc, dod))
            mat(0, 0) = c(0)
            mat(1, 0) = c(1)
            mat(2, 0) = c(0) + c(1)
        End If
        ix = MathIndex(name_)
        ' The row count is set to the element count, so the stored result is treated as a single
        ' column.
        Math1(ix).m = mat.Length
        Math1(ix).SetK(mat)
        显示矩阵(mat, mat.Length, ix)
    End Sub
    ''' <summary>
    ''' k names the data and b names the bin edges. When n = 1, k is simply plotted as it is.
    ''' Otherwise the values of k are counted into the intervals between consecutive edges of b, and
    ''' the counts are plotted against the interval midpoints.
    ''' </summary>
    Private Sub DataAnsysPlot(ByVal k As String, ByVal b As String, ByVal n As Integer, ByVal name_ As String)
        '绘图
        Dim a(0, 0) As Double
        Dim i As Integer, j As Integer, s As Integer, c As Integer, o As Integer, p As Integer
        Dim h As Double
        Dim x1() As Double = {0}
        i = GetMathIndex(k)
        If i = -1 Then
            DispContant("无法识别的矩阵变量:" & k)
            Exit Sub
        End If
        If n = 1 Then  '将x当成普通的一列矩阵变量
            Dim f As New FormFPlot()
            Dim mattemp(0) As Matrix
            mattemp(0) = Math1(i)
            f.x = mattemp
            f.Number = True
            f.Show()
            Exit Sub
        End If
        Math1(i).GetK(a)
        c = Math1(i).m
        ' Reuses n as the last column index of k, in the same way as the flattening in
        ' Momentofinertia.
        n = a.Length \ c - 1
        c -= 1
        ReDim x1(a.Length - 1)
        s = 0
        For i = 0 To c
            For j = 0 To n
                x1(s) = a(i, j)
                s += 1
            Next
        Next
        i = GetMathIndex(b)
        If i = -1 Then
            DispContant("无法识别的矩阵变量:" & b)
            Exit Sub
        End If
        Math1(i).GetK(a)
        If a.Length = 1 Then
            DispContant(b & ":矩阵变量里的数据不能少于2个")
            Exit Sub
        End If
        c = Math1(i).m
        n = a.Length \ c - 1
        c -= 1
        ' Walks b row by row and requires every value to be strictly larger than the one before
        ' it, including across row boundaries. A failure jumps to Lab1, which reports the ordering
        ' error.
        For i = 0 To c
            For j = 0 To n
                If j > 0 Then
                    If a(i, j - 1) >= a(i, j) Then GoTo Lab1
                ElseIf i <> 0 Then
                    If a(i - 1, n) >= a(i, 0) Then GoTo Lab1
                End If
            Next
        Next
        '对x进行排序
        s = x1.Length - 1
        ' Sorts the flattened data in ascending order by swapping each element with any later
        ' smaller one.
        For i = 0 To s
            j = i
            Do While j < s
                j += 1
                If x1(i) > x1(j) Then
                    h = x1(i)
                    x1(i) = x1(j)
                    x1(j) = h
                End If
            Loop
        Next
        '创建绘图参数
        Dim b2(0, a.Length) As Double
        ' For each value, j counts the edges that are less than or equal to it and stops at the
        ' first edge that is greater. For edges 0, 1, 2 and the value 1.5, two edges are passed,
        ' so b2(0, 2) is incremented, which is the interval [1, 2).
        For i = 0 To s
            j = 0
            For o = 0 To c
                For p = 0 To n
                    If x1(i) < a(o, p) Then GoTo Lab2
                    j += 1
                Next
            Next
Lab2:
            b2(0, j) += 1
        Next
        ' There are a.Length - 1 intervals, so s is their last index. b2(0, 0) holds values below
        ' the first edge and b2(0, a.Length) holds values at or above the last edge; both are left
        ' out of y.
        s = a.Length - 2
        Dim x(0, s) As Double, y(0, s) As Double
        ReDim x1(a.Length - 1)
        o = 0
        For i = 0 To c
            For j = 0 To n
                x1(o) = a(i, j)
                o += 1
            Next
        Next
        For i = 0 To s
            y(0, i) = b2(0, i + 1)
        Next
        For i = 0 To s
            ' Each x point is the midpoint of its interval; edges 0, 1, 2 give 0.5 and 1.5.
            x(0, i) = (x1(i) + x1(i + 1)) / 2
        Next
        ' The plot form receives a pair of one-row matrices, one holding the x series and one
        ' holding the y series.
        Dim FigureLine(1) As Matrix
        FigureLine(0) = New Matrix()
        FigureLine(0).m = 1
        FigureLine(0).SetK(x)
        FigureLine(1) = New Matrix()
        FigureLine(1).m = 1
        FigureLine(1).SetK(y)

        Dim fun As New FormFPlot()
        fun.x = FigureLine
        fun.Number = True
        fun.Show()
        Exit Sub
Lab1:
        DispContant(b & ":矩阵变量里的数据不是由小到大排列的")
    End Sub
    ''' <summary>
    ''' Every name in k must refer to a matrix with the same shape as k(0). Each matrix is flattened
    ''' row by row into one column of mat_received, giving one row per sample and one column per
    ''' variable. The matrix is then handed to DataPearson or DataSpearman depending on IsPearson.
    ''' </summary>
    Private Sub DataPearsonOrSpearman(ByVal k() As String, ByVal IsPearson As Boolean, ByVal name_ As String) 'pearson相关性分析
        Dim index As Integer, i As Integer, j As Integer, s As Integer, col As Integer
        Dim length As Integer, n As Integer, m As Integer
        Dim mat(0, 0) As Double, mat_received(0, 0) As Double
        index = GetMathIndex(k(0))
        If index = -1 Then
LabName:    DispContant("无法识别的矩阵变量:" & k(0))
            Exit Sub
        End If
        m = Math1(index).m
        Math1(index).GetK(mat)
        ' At least two values per variable are required.
        If mat.Length < 2 Then
            DispContant("测试数据的矩阵里的数据个数本程序规定不能少于2个:" & k(0))
            Exit Sub
        End If
        n = mat.Length \ m - 1
        length = mat.Length
        '第二阶段
        ReDim mat_received(mat.Length - 1, k.Length - 1)
        For s = 0 To k.Length - 1 '对每一个量进行同一处理
            '数据整理
            index = GetMathIndex(k(s))
            If index = -1 Then
                k(0) = k(s)
                GoTo LabName
            End If
            Math1(index).GetK(mat)
            If mat.Length <> length Or m <> Math1(index).m Then
                DispContant(k(s) & ":矩阵变量维数与前面的矩阵变量的维数不对应")
                Exit Sub
            End If
            j = 0
            ' Unlike the other flattening loops, m has not been decremented here, so the row loop
            ' runs to m - 1.
            For i = 0 To m - 1
                For col = 0 To n
                    mat_received(j, s) = mat(i, col)
                    j += 1
                Next
            Next
        Next
        '数据整理好
        m = k.Length - 1
        If IsPearson Then
            ' Passes the index of the last sample (mat.Length - 1) and the index of the last
            ' variable (m = k.Length - 1).
            mat = Run_Function.DataPearson(mat_received, mat.Length - 1, m)
        Else
            mat = Run_Function.DataSpearman(mat_received, mat.Length - 1, m)
        End If
        index = MathIndex(name_)
        ' The result is stored with one row per input variable.
        Math1(index).m = k.Length
        Math1(index).SetK(mat)
        显示矩阵(mat, k.Length, index)
    End Sub
    ''' <summary>
    ''' The arguments are read from the end of arry: an optional tolerance, then an optional step,
    ''' then an optional iteration count. Before those come the variable list, optionally followed
    ''' by a list of initial values, and the leading entries are the equations. When a trailing
    ''' number does not parse, it and all the options before it take their defaults. For example,
    ''' {"e1","e2","x,y","1,1"} uses the defaults, the initial values 1,1, the variables x,y and the
    ''' equations e1,e2.
    ''' </summary>
    Private Sub NonLineSolve(ByVal arry() As String, ByVal name_ As String)
        Dim tol As Double, step_ As Double, arrstr1() As String, arrstr2() As String, arrstr() As String, mat(,) As Double
        Dim echo As Integer, i As Integer, IndexSyms As Integer

        ' Replaces every argument that names a stored symbolic expression with that expression's
        ' text.
        For i = arry.Length - 1 To 0 Step -1
            IndexSyms = GetSymIndex(arry(i))
            If IndexSyms > -1 Then
                arry(i) = SymsMath(1, IndexSyms)
            End If
        Next

        i = arry.Length - 1
        Try
            ' If the last entry is not a number, the defaults are tol 0.00001, step 0.001 and 400
            ' iterations. i still points at that entry, so it is read as the variable or
            ' initial-value list.
            tol = Double.Parse(arry(i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            tol = 0.00001
            echo = 400
            step_ = 0.001
            GoTo Lab1
        End Try
        i -= 1
        ' At least two equation slots must remain in front of the list arguments.
        If i < 2 Then
            DispContant("参数有误.")
            Exit Sub
        End If
        Try
            step_ = Double.Parse(arry(i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            step_ = 0.001
            echo = 400
            GoTo Lab1
        End Try
        i -= 1
        If i < 2 Then
            DispContant("参数有误.")
            Exit Sub
        End If
        Try
            echo = Integer.Parse(arry(i), Globalization.CultureInfo.InvariantCulture)
        Catch ex As Exception
            ' When only the iteration count fails to parse, the default is 100 iterations rather
            ' than 400.
            echo = 100
            GoTo Lab1
        End Try
        i -= 1
Lab1:   If i < 2 Then
            DispContant("参数有误.")
            Exit Sub
        End If
        ' If the entry before arry(i) has no comma, arry(i) is the variable list and every initial
        ' guess defaults to 1.123457. Otherwise arry(i) holds the initial values and arry(i - 1)
        ' holds the variable names.
        If arry(i - 1).IndexOf(",") = -1 Then
            arrstr1 = arry(i).Split(",")
            ReDim arrstr2(arrstr1.Length - 1)
            For IndexSyms = 0 To arrstr2.Length - 1
                arrstr2(IndexSyms) = "1.123457"
            Next

        Else
            arrstr2 = arry(i).Split(",")
            i -= 1
            If i < 2 Then
                DispContant("参数有误.")
                Exit Sub
            End If
            arrstr1 = arry(i).Split(",")
        End If
        If arrstr1.Length <> arrstr2.Length Then
            DispContant("数据初始化个数不正确")
            Exit Sub
        End If
        ' At this point i equals the number of equations, which sit at indices 0..i-1, and it may
        ' not exceed the number of unknowns.
        If i > arrstr1.Length Then
            DispContant("方程组个数不能大于未知数个数")
            Exit Sub
        End If
        i -= 1
        ReDim arrstr(i)
        While i >= 0
            arrstr(i) = arry(i)
            i -= 1
        End While
        ' A Nothing result means the solver could not evaluate the system.
        mat = Run_Function.NonLinerSolve(arrstr, arrstr1, arrstr2, tol.ToString, step_.ToString, echo)
        If mat Is Nothing Then
            DispContant("计算出错,请仔细检查表达式是否有误!")
            Exit Sub
        End If

        i = MathIndex(name_)
        Math1(i).m = 1
        Math1(i).SetK(mat)
        显示矩阵(mat, 1, i)
    End Sub
    ''' <summary>
    ''' Used as a regex MatchEvaluator, it appends a multiplication sign after the matched text;
    ''' ReplaceData2 puts the sign before it instead.
    ''' </summary>
    Private Function ReplaceData(ByVal temp As Match) As String
        Return temp.Value & "*"
    End Function
    Private Function ReplaceData2(ByVal temp As Match) As String
        Return "*" & temp.Value
    End Function
    ''' <summary>
    ''' Differentiates f with respect to x. If value is empty, the derivative expression is stored.
    ''' Otherwise value is substituted for x and the result is evaluated; if that evaluation fails,
    ''' the symbolic derivative is stored instead.
    ''' </summary>
    Private Sub Diffs(ByVal f As String, ByVal x As String, ByVal value As String, ByVal name_ As String)
        '无表达式求值的偏导数
        Dim f2 As String, ix As Integer
        ix = GetSymIndex(f)
        If ix > -1 Then
            f = SymsMath(1, ix)
        End If
        '如果对多个变量求导只能分开求导
        If NameIsApply(x) Then
            f2 = x
            f2 = Run_Function.Diff(f, x, False)
            If f2 = "" Then
                DispContant("请仔细检查你的表达式是否有误:" & f)
            Else
                If value = "" Then
LabName:            ix = SymIndex(name_)
                    SymsMath(1, ix) = f2
                    DispSyms(ix)
                Else
                    '利用正则表达式替换数据
                    f2 = RegReplace(f2, "\b" & x & "\b", value)
                    Dim f1 As Double = 0
                    If Run_Function.PluralRunMain(f2, f1, 0) Then
                        ix = MathIndex(name_)
                        Dim mat(0, 0) As Double
                        mat(0, 0) = f1
                        Math1(ix).m = 1
                        Math1(ix).SetK(mat)
                        ' The numeric result is stored as a 1x1 matrix and shown in bracket form.
                        DispContant(name_ & " =" & vbCrLf & "[ " & f1.ToString & "   ]")
                    Else
                        GoTo LabName
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the Taylor polynomial of f in x around x0, up to order n_. value keeps the running
    ''' factorial k!, f1 keeps the k-th derivative, and each nonzero derivative value divided by k!
    ''' becomes a term of the result. For x^2 at 1 with order 2, the terms are 1, 2*(x-1) and
    ''' 1*(x-1)^2, which are cleaned up to 1+2*(x-1)+(x-1)^2.
    ''' </summary>
    Public Sub Taylor(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal n_ As String, ByVal name_ As String)
        '表达式的求导
        Dim IndexSym As Integer, n As Integer, value As Double, f_log As String, f1 As String, f2 As Double
        If NameIsApply(x) Then
            Try
                ' x0 is converted to a Double implicitly and then rewritten in its normalized
                ' form, so a later text comparison such as x0 <> "0" also catches inputs like
                ' "0.0".
                value = x0
                x0 = value.ToString
            Catch ex As Exception
                DispContant("在某个值处展开中的值必须是数字,而这个变量非数字:" & x0)
                Exit Sub
            End Try
            Try
                n = n_
                If n < 1 Then
                    DispContant("展开次数必须大于0:" & n_)
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("错误的数字变量:" & n_)
                Exit Sub
            End Try
            IndexSym = GetSymIndex(f)
            If IndexSym > -1 Then
                f = SymsMath(1, IndexSym)
            End If
            ' The constant term is f(x0). If it cannot be evaluated, for example because f
            ' contains other variables, the command is rejected.
            If Run_Function.PluralRunMain(RegReplace(f, "\b" & x & "\b", x0), value, 0) Then
                f_log = value.ToString
                f1 = f
                IndexSym = 0
                value = 1
                Do While IndexSym < n
                    IndexSym += 1
                    value *= IndexSym
                    f1 = Run_Function.Diff(f1, x, False)
                    f = RegReplace(f1, "\b" & x & "\b", x0)
                    ' OrElse skips the evaluation once differentiation has returned an empty
                    ' string.
                    If f1 = "" OrElse Not Run_Function.PluralRunMain(f, f2, 0) Then
                        DispContant("计算出错,请仔细检查表达式是否有误!")
                        Exit Sub
                    End If
                    If f2 <> 0 Then
                        ' The coefficient is computed by evaluating the text f2/k! with the same
                        ' evaluator.
                        f = f2.ToString & "/" & value.ToString
                        Run_Function.PluralRunMain(f, f2, 0)
                        f = f2.ToString
                        If x0 <> "0" Then
                            f_log &= "+" & f & "*(" & x & "-" & x0 & ")"
                        Else
                            f_log &= "+" & f & "*" & x
                        End If
                        If IndexSym > 1 Then
                            f_log &= "^" & IndexSym.ToString
                        End If
                    End If
                Loop
                ' Fixes the signs produced by concatenation: a negative coefficient yields "+-",
                ' and a negative x0 yields "(x--1)".
                f_log = f_log.Replace("--", "+").Replace("+-", "-")
                ' Drops a zero constant term. After "0+" both characters are removed; after "0-"
                ' only the zero is removed, so the minus sign stays.
                If f_log.StartsWith("0+") Then
                    f_log = Mid(f_log, 3, f_log.Length - 2)
                ElseIf f_log.StartsWith("0-") Then
                    f_log = Mid(f_log, 2, f_log.Length - 1)
                End If
                If f_log.StartsWith("1*") Then
                    f_log = Mid(f_log, 3, f_log.Length - 2)
                End If
                ' Removes a unit coefficient that directly follows a sign, so "+1*x" becomes "+x".
                f_log = RegReplace(f_log, "(?<=[\+\-])1\*", "")
                IndexSym = SymIndex(name_)
                SymsMath(1, IndexSym) = f_log
                DispSyms(IndexSym)
            Else
                DispContant("注意函数表达式含有多个变量或者表达式本身有误,请仔细检查:" & f)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resolves f to a stored expression if it names one, simplifies it, and stores the result
    ''' under name_. An empty result means the expression could not be handled.
    ''' </summary>
    Private Sub Simple(ByVal f As String, ByVal name_ As String)
        Dim ix As Integer
        ix = GetSymIndex(f)
        If ix > -1 Then
            f = SymsMath(1, ix)
        End If
        f = Run_Function.Simplef(f)
        If f = "" Then
            DispContant("请仔细检查你的表达式是否有误!")
        Else
            ix = SymIndex(name_)
            SymsMath(1, ix) = f
            DispSyms(ix)
        End If
    End Sub
    ''' <summary>
    ''' Computes the n-th derivative by calling Diff repeatedly. The loop stops early once the
    ''' derivative becomes "0", because all higher derivatives are then zero as well.
    ''' </summary>
    Private Sub Diffn(ByVal f As String, ByVal n As String, ByVal x As String, ByVal name_ As String)
        '无表达式求值的偏导数,求n阶导数
        If NameIsApply(x) = False Then Exit Sub
        Dim f2 As String, ix As Integer
        ix = GetSymIndex(f)
        If ix > -1 Then
            f = SymsMath(1, ix)
        End If
        '如果对多个变量求导只能分开求导
        Try
            ' n is converted to Integer implicitly; text that is not a number throws and is
            ' reported as an invalid order.
            ix = n
            If ix < 1 Then
                DispContant("求导的次数必须大于0")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("错误的求导次数变量:" & n)
            Exit Sub
        End Try
        f2 = Run_Function.Diff(f, x, True)
        If f2 = "" Then
            DispContant("错误的函数表达式:" & f)
        Else
            While ix > 1
                ix -= 1
                If f2 = "0" Then Exit While
                f = Run_Function.Diff(f2, x, True)
                If f = "" Then
                    ' A failure after the first derivative shows a message box and copies the
                    ' failing expression and command to the clipboard instead of storing a result.
                    MessageBox.Show("很抱歉,当你看到这个对话框时表示程序执行出错,请右键粘贴把数据发给我,让我对函数进行修正.", "出错了")
                    f = "f=""" & f2 & """" & vbCrLf & "执行命令" & "SymExpressionDerivation(f)时运行出错"
                    My.Computer.Clipboard.SetText(f)
                    Exit Sub
                End If
                f2 = f
            End While
            ix = SymIndex(name_)
            SymsMath(1, ix) = f2
            DispSyms(ix)
        End If
    End Sub
    ''' <summary>
    ''' Computes the combination count C(k, m) as a big number. Its base-10^9 parts come back least
    ''' significant first and are joined into decimal text.
    ''' </summary>
    Private Sub Combination(ByVal n_ As String, ByVal m_ As String, ByVal name_ As String)
        n_ = GetSymMatrix(n_)
        Dim m, n, k As Integer
        Try
            k = n_
            If k < 1 Then
                DispContant("第一个参数必须为大于0的自然数:" & n_)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("错误的参数:" & n_)
            Exit Sub
        End Try
        m_ = GetSymMatrix(m_)
        Try
            m = m_
            If m < 0 Then
                DispContant("第二个参数必须为不小于0的自然数:" & m_)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("错误的参数:" & m_)
            Exit Sub
        End Try
        Dim f() As Long
        f = Run_Function.BigNumberCombination(k, m)
        If f Is Nothing Then
            DispContant("参数有误")
            Exit Sub
        End If
        n = f.Length - 1
        ' The most significant part is written without padding and each lower part is padded to
        ' nine digits; for example, parts {5, 12} give "12000000005".
        n_ = f(n).ToString
        While n > 0
            n -= 1
            m_ = f(n).ToString
            If m_.Length < 9 Then
                m_ = StrDup(9 - m_.Length, "0") & m_
            End If
            n_ &= m_
        End While
        k = SymIndex(name_)
        SymsMath(1, k) = n_
        DispSyms(k)
    End Sub
    ''' <summary>
    ''' IsType selects the sequence: 1 Euler, 2 Catalan, 3 Stirling numbers of the second kind, 4
    ''' Stirling numbers of the first kind, 5 Pell, 6 and 7 the Lucas/Fibonacci routine with its
    ''' flag, 8 Jacobsthal. The parts are joined the same way as in Combination. Any other IsType
    ''' leaves f as the single element 0, so the output is "0".
    ''' </summary>
    Private Sub EulerOrCatalan(ByVal n_ As String, ByVal name_ As String, ByVal k_ As String, ByVal IsType As UInteger)
        n_ = GetSymMatrix(n_)
        Dim f() As Long, m As Integer, k As Integer, x As String, s As Boolean
        Try
            k = n_
        Catch ex As Exception
            DispContant("无法识别的数字:" & n_)
            Exit Sub
        End Try
        ReDim f(0)
        n_ = ""
        If IsType = 1 Then
            If k < 0 Then
                DispContant("欧拉数必须不小于0:" & k.ToString)
                Exit Sub
            End If
            ' Euler numbers with odd index are zero, so "0" is stored directly without calling
            ' Euler.
            If k Mod 2 = 1 Then
                n_ = "0"
                GoTo Lab1
            End If
            ' k is even here, so halving it is exact. The sign is negative when k/2 is odd: index
            ' 2 gives 1 and a minus sign, index 4 gives 2 and no sign.
            k /= 2
            f = Run_Function.Euler(k)
            If k Mod 2 = 1 Then n_ = "-"
        ElseIf IsType = 2 Then
            If k < 1 Then
                DispContant("BgCatalanNumber数参数n不能小于1:" & k.ToString)
                Exit Sub
            End If
            f = Run_Function.Catalan(k)
        ElseIf IsType = 3 Then
            Try
                m = k_
            Catch ex As Exception
                DispContant("错误的数字变量:" & k_)
                Exit Sub
            End Try
            If k < 0 Or m < 0 Then
                DispContant("BgStirling数参数不能小于0")
                Exit Sub
            End If
            f = Run_Function.Stirling2(k, m)
        ElseIf IsType = 4 Then
            Try
                m = k_
            Catch ex As Exception
                DispContant("错误的数字变量:" & k_)
                Exit Sub
            End Try
            ' Stirling1 reports the sign of its result through s, and Nothing signals invalid
            ' arguments.
            f = Run_Function.Stirling1(k, m, s)
            If f Is Nothing Then
                DispContant("第一类Stirling参数有误")
                Exit Sub
            End If
            If s Then n_ = "-"
        ElseIf IsType = 5 Then
            If k < 0 Then
                DispContant("参数必须不小于0")
                Exit Sub
            End If
            f = Run_Function.BigNumberGetPellNumber(k)
        ElseIf IsType = 6 Then
            If k < 0 Then
                DispContant("参数必须不小于0")
                Exit Sub
            End If
            f = Run_Function.LucasNumberOrFibonacciNumber(k, False)
        ElseIf IsType = 7 Then
            If k < 0 Then
                DispContant("参数必须不小于0")
                Exit Sub
            End If
            f = Run_Function.LucasNumberOrFibonacciNumber(k, True)
        ElseIf IsType = 8 Then
            If k < 0 Then
                DispContant("参数必须不小于0")
                Exit Sub
            End If
            f = Run_Function.JacobsthalNumber(k)
        End If
        k = f.Length - 1
        n_ &= f(k).ToString
        While k > 0
            k -= 1
            x = f(k).ToString
            If x.Length < 9 Then
                x = StrDup(9 - x.Length, "0") & x
            End If
            n_ &= x
        End While
Lab1:
        k = SymIndex(name_)
        SymsMath(1, k) = n_
        DispSyms(k)
    End Sub
    ''' <summary>
    ''' Reads Constant.txt from the application directory using the system default encoding, applies
    ''' its settings and stored matrices, and then offers every file in that directory to AddPlugin.
    ''' The plugin menu is hidden when it still holds only a single item.
    ''' </summary>
    Private Sub Load_Main()
        Dim m As String, i As String
        m = ApplicationDirectoryName & "Constant.txt"
        If My.Computer.FileSystem.FileExists(m) Then
            m = My.Computer.FileSystem.ReadAllText(m, Encoding.Default)
            GetInfo(m)
            ReadMatrixVariable(m)
        End If
        i = ApplicationDirectoryName
        If My.Computer.FileSystem.DirectoryExists(i) Then
            For Each m In My.Computer.FileSystem.GetFiles(i)
                AddPlugin(m)
            Next
        End If
        If Tool_Plugin.DropDownItems.Count = 1 Then
            Tool_Plugin.Visible = False
        End If
    End Sub
    Private Sub GetInfo(ByVal f As String)
        Dim r As Regex
        ' Captures, without regard to case, the text between "[plural=" and the last "]" on the
        ' same line. A negative value leaves the flag off, and text that is not a number is
        ' ignored by the empty Catch.
        r = New Regex("(?i)(?<=\[plural\=).+(?=\])")
        If r.IsMatch(f) Then
            Try
                PluralZero = r.Match(f).Value
                If PluralZero >= 0 Then PluralZeroIsOpen = True
            Catch ex As Exception

            End Try
        End If
        r = New Regex("(?i)(?<=\[matrix\=).+(?=\])")
        If r.IsMatch(f) Then
            Try
                MatrixZero = r.Match(f).Value
                If MatrixZero >= 0 Then MatrixZeroIsOpen = True
            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub 清空全部变量ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空全部变量ToolStripMenuItem1.Click
        ' Resets both stores. Math1 keeps a single 1x1 zero matrix named "ans", so later lookups
        ' of ans still find a slot.
        SymsMath = New String(1, 0) {}
        Math1 = New Matrix(0) {}
        Math1(0) = New Matrix()
        Dim mat As Double(,) = New Double(0, 0) {}
        Math1(0).m = 1
        Math1(0).SetK(mat)
        Math1(0).Name = "ans"
        DispContant("变量全部清除" & vbCrLf)
    End Sub

End Class
