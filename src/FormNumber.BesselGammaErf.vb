' Handles editing events for the expression box and the matrix box: select all, clear, keeping the
' arrow label in place, highlighting, and the find and help windows. It also runs special-function
' commands over the matrix variables held in Math1. Each numeric routine follows the same pattern.
' An argument is looked up with GetMathIndex as a stored matrix; otherwise it is parsed with CDbl
' into a 1x1 array. The values are computed through Run_Function, written into the Math1 slot that
' MathIndex returns for the result name, and shown with 显示矩阵. Every parse or range error is
' reported through DispContant and exits before MathIndex, so the result variable is left
' untouched.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '帮助函数内部使用的根据某一名称弹出列表的变量

    Private Sub 全选ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全选ToolStripMenuItem12.Click
        RichTextBox_express.SelectAll()
    End Sub

    Private Sub 清空ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空ToolStripMenuItem12.Click
        RichTextBox_express.Clear()
    End Sub

    ''' <summary>
    ''' Moves the arrow label to the line that holds the end of the text, hides the locating list,
    ''' reruns highlighting, and then clears PopIsTrue after highlighting has finished.
    ''' </summary>
    Private Sub RichTextBox_express_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox_express.TextChanged '矩阵式改变时触发
        '处理箭头位置
        Label_Jiantou.Top = RichTextBox_express.GetPositionFromCharIndex(RichTextBox_express.TextLength).Y + ArrowTop
        ' GetPositionFromCharIndex(TextLength) gives the point just past the last character, and
        ' ArrowTop is added to its Y; the clamp stops the arrow from rising above RichTextBox3
        ' when that point lies above the visible area.
        If Label_Jiantou.Top < RichTextBox3.Top Then Label_Jiantou.Top = RichTextBox3.Top
        '处理定位列表
        ListBox2.Hide()
        Call HighlightFunction(RichTextBox_express)
        PopIsTrue = False
    End Sub


    ''' <summary>
    ''' Same steps as the expression box, but tied to the matrix input box and its own list,
    ''' ListBox1.
    ''' </summary>
    Private Sub RichTextBox_math1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox_math1.TextChanged
        '处理箭头位置
        Label_Jiantou.Top = RichTextBox_math1.GetPositionFromCharIndex(RichTextBox_math1.TextLength).Y + ArrowTop
        If Label_Jiantou.Top < RichTextBox3.Top Then Label_Jiantou.Top = RichTextBox3.Top
        '处理定位列表
        ListBox1.Hide()
        Call HighlightFunction(RichTextBox_math1)
        PopIsTrue = False   '表示不允许弹出
    End Sub

    ''' <summary>
    ''' Reuses the shared FormFind instance, seeding it with the current selection and pointing it
    ''' at RichTextBox_math1; if it is already open, it takes this form's TopMost setting and is
    ''' restored from minimized before Show.
    ''' </summary>
    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        FormFind.Text = "查找"
        FormFind.findTxe = RichTextBox_math1.SelectedText
        FormFind.rich = RichTextBox_math1
        If FormFind.Visible Then
            FormFind.TopMost = Me.TopMost
            FormFind.TopLevel = True
            If FormFind.WindowState = FormWindowState.Minimized Then
                FormFind.WindowState = FormWindowState.Normal
            End If
        End If
        FormFind.Show()
    End Sub

    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        Dim cmdName As String
        ' Lower-casing and removing spaces before StrConvSK makes the lookup below ignore case and
        ' spacing.
        cmdName = StrConvSK(RichTextBox_math1.SelectedText.ToLower.Replace(" ", "")) '进行简写转换
        ' Names in FunctionNameVar are delimited by "|", so wrapping the selection in bars matches
        ' only a whole name, not part of a longer one. An empty selection goes straight to the
        ' file help.
        If cmdName <> "" And (FunctionNameVar.ToLower.IndexOf("|" & cmdName & "|") > -1) Then
            Helpommant(cmdName, Nothing)
            Exit Sub
        End If
        '执行说明文件查找


        Dim sets As New FormHelp
        ' When the selection is not a known function name, a help window is built with this form's
        ' colour and TopMost setting, aimed at a fixed help file path.
        sets.BackColor = Me.BackColor
        sets.TopMost = Me.TopMost
        sets.SetText = "备用文件\更新历史"
        ' The window is not shown here; it is handed to TimerTick through the shared ObjForma
        ' field, and the 24 ms timer is kept in no field of this form.
        Dim ar As New Timer
        ar.Interval = 24
        ObjForma = sets
        AddHandler ar.Tick, AddressOf TimerTick
        ar.Enabled = True  '启动定时器

    End Sub

    ''' <summary>
    ''' Builds a cubic spline through nodes x with values y and evaluates it at xValues, where each
    ''' argument is a stored matrix name or a literal number; the result always goes into the
    ''' variable named by Names(0).
    ''' </summary>
    Private Sub Spline3(ByVal x As String, ByVal y As String, ByVal xValues As String)
        Dim ret(,) As Double = New Double(0, 0) {}    '保存三次样条插值曲线系数
        Dim k(,) As Double = New Double(0, 0) {}
        Dim k2(,) As Double = New Double(0, 0) {}
        Dim k3(,) As Double = New Double(0, 0) {}
        Dim index As Integer
        '获取第一个参数
        index = GetMathIndex(x)
        If index = -1 Then
            Try
                k(0, 0) = CDbl(x)
            Catch ex As Exception
                DispContant("第1个参数无法识别")
                Exit Sub
            End Try
        Else
            k = Math1(index).K1
        End If
        '获取第二个参数
        index = GetMathIndex(y)
        If index = -1 Then
            ' A literal y is accepted only when x is a single value; an x matrix with more than
            ' one element is refused.
            If k.Length <> 1 Then
                DispContant("第2个参数有误")
                Exit Sub
            End If
            Try
                k2(0, 0) = CDbl(y)
            Catch ex As Exception
                DispContant("第2个参数无法识别")
                Exit Sub
            End Try
        Else
            ' A matrix y must match x in element count and in row count, so a 5x1 x with a 1x5 y
            ' passes the length test (5 = 5) but fails the row test (5 <> 1).
            If k.Length <> Math1(index).K1.Length Or k.GetLength(0) <> Math1(index).m Then
                DispContant("第1、2个参数不对应")
                Exit Sub
            End If
            k2 = Math1(index).K1
        End If
        '获取第三个参数
        index = GetMathIndex(xValues)
        If index = -1 Then
            Try
                k3(0, 0) = CDbl(xValues)
            Catch ex As Exception
                DispContant("第3个参数有误")
                Exit Sub
            End Try
        Else
            k3 = Math1(index).K1
        End If
        '执行插值
        ret = Run_Function.InterpolationSpline(k, k2, k3)
        '显示矩阵运算结果
        index = MathIndex(Names(0))
        Math1(index).K1 = ret
        ' The stored row count comes from the first dimension of the interpolation result.
        Math1(index).m = ret.GetLength(0)
        Call 显示矩阵(ret, Math1(index).m, index)
    End Sub

    Private Sub Schur(ByVal k As String, ByVal loopnumber As String, ByVal erro As String, ByVal name_ As String)
        Dim k_(,) As Double = New Double(0, 0) {}
        Dim erro_ As Double
        Dim index, loop_ As Integer
        Dim ret(,) As Double = New Double(0, 0) {}

        '读取矩阵数据
        index = GetMathIndex(k)
        If index = -1 Then
            DispContant("无法识别的矩阵变量:" & k)
            Exit Sub
        Else
            Math1(index).GetK(k_)
            ' From here on, index holds the row count, and a square matrix needs m*m elements: m=3
            ' with 9 values passes, while a 2x3 matrix (m=2, 6 values) is refused.
            index = Math1(index).m
            If index * index <> k_.Length Then
                DispContant("只支持方阵的Schur分解:" & k)
                Exit Sub
            End If
        End If
        '获取循坏次数
        loopnumber = GetSymMatrix(loopnumber)
        erro = GetSymMatrix(erro)
        Try
            loop_ = CInt(loopnumber)
        Catch ex As Exception
            DispContant("错误的循环次数:" & loopnumber)
            Exit Sub
        End Try
        '获取误差指
        Try
            ' The tolerance goes through CInt, so a fractional entry such as 12.6 becomes 13.
            erro_ = CInt(erro)
        Catch ex As Exception
            DispContant("错误的0控制变量:" & erro)
            Exit Sub
        End Try
        ' Loop counts below 100 are raised to 100 and a tolerance outside 1..16 falls back to 12,
        ' so the inputs (50, 20) run as (100, 12).
        If loop_ < 100 Then loop_ = 100
        If erro_ < 1 Or erro_ > 16 Then erro_ = 12
        If Run_Function.Math_Matrix_Schur(k_, index, loop_, CInt(erro_), ret, False) Then
            ' loop_ is reused as the slot index of the result variable.
            loop_ = MathIndex(name_)
            Math1(loop_).m = index
            Math1(loop_).SetK(ret)
            Call 显示矩阵(ret, index, loop_)
        Else
            DispContant("Schur分解失败.请仔细检查矩阵是否有误.")
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 when k is not m by m or the eigenvalue step fails; -1 after showing a complex
    ''' diagonal form as text, with ret not assigned; and 1 when ret holds the real form. k is
    ''' overwritten as scratch space throughout.
    ''' </summary>
    Public Function Jordan(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        '检查数据
        If m * m <> k.Length Then Return 0
        Dim i, j As Integer
        Dim EigenValue(,) As Double = New Double(0, 0) {}
        '计算特征值,按照从小到达的顺序排列

        If Run_Function.Math_Matrix_EigenValue(k, m, 1000, 10, EigenValue, False) = False Then Return 0
        ' After Int2, the code reads k as an eigenvalue table with real parts in column 0 and
        ' imaginary parts in column 1.
        Call Int2(EigenValue, m, k)
        '判断特征值是否存在复数,并且计算特征个数,否则返回值
        m -= 1  '0索引
        For i = 0 To m
            If k(i, 1) <> 0 Then
                ' i = -1 marks a complex eigenvalue; Exit For keeps that value, while a full loop
                ' leaves i at m+1.
                i = -1
                Exit For
            End If
        Next
        If i = -1 Then
            '说明是复数矩阵
            Dim str As String = "" '保存复数矩阵的字符串
            ' Builds one text row per eigenvalue with zeros on both sides of the diagonal: for m=1
            ' with 1+2i and 1-2i, the rows are "1+2i  0" and "0  1-2i".
            For i = 0 To m
                j = i
                While j > 0
                    j -= 1
                    str &= "0  "
                End While
                '添加特征根
                str &= k(i, 0).ToString
                If k(i, 1) > 0 Then
                    str &= "+" & k(i, 1).ToString & "i"
                ElseIf k(i, 1) < 0 Then
                    str &= k(i, 1).ToString & "i"
                End If
                j = m - i
                While j > 0
                    j -= 1
                    str &= "  0"
                End While
                If i < m Then
                    str &= vbCrLf
                End If
            Next
            str = "[" & str & "]"
            DispContant("原矩阵在复数域内的约当标准型 =" & vbCrLf & str)
            Return -1
        End If
        '合成数组
        ReDim ret(m, m)
        ' Each i swaps in any later eigenvalue smaller than its own, so the diagonal ends in
        ' ascending order; EigenValue(0,0) serves only as the swap temporary.
        For i = 0 To m
            j = i
            While j < m
                j += 1
                If k(i, 0) > k(j, 0) Then
                    EigenValue(0, 0) = k(i, 0)
                    k(i, 0) = k(j, 0)
                    k(j, 0) = EigenValue(0, 0)
                End If
            End While
            ret(i, i) = k(i, 0)
        Next
        ' Puts 1 on the superdiagonal inside each run of equal diagonal values, with j marking
        ' where the current run starts and k(0,0) holding its value: the diagonal 2,2,3 gives
        ' ret(0,1)=1 and nothing between the 2 and the 3.
        j = -1
        For i = 0 To m
            If j = -1 Then
                k(0, 0) = ret(i, i)
                j = i
            ElseIf ret(i, i) <> k(0, 0) Then
                While j < i - 1
                    ret(j, j + 1) = 1
                    j += 1
                End While
                j = i
                k(0, 0) = ret(i, i)
            End If
        Next
        '重新设置J,以设置剩余的值
        While j < m
            ' The last run has no later change of value to close it, so it is closed here: the
            ' diagonal 3,5,5 gets ret(1,2)=1.
            ret(j, j + 1) = 1
            j += 1
        End While
        Return 1
    End Function

    ''' <summary>
    ''' Applies Run_Function.Ai (Type_ 1), Bi (2), Zeta (3) or BernoulliNumber (4) to a literal or
    ''' to every element of a stored matrix.
    ''' </summary>
    Private Sub Ai_Bi_Zeta(ByVal a As String, ByVal Type_ As Integer, ByVal name_ As String)
        Dim index, i, type, m, n As Integer
        Dim k(,) As Double = New Double(0, 0) {}
        index = GetMathIndex(a)
        If index = -1 Then
            Try
                k(0, 0) = CDbl(a)
            Catch ex As Exception
                DispContant("无法识别的变量名称")
                Exit Sub
            End Try
            ' m holds the last row index, so 0 marks a 1x1 result.
            m = 0
            If Type_ = 1 Then
                k(0, 0) = Run_Function.Ai(k(0, 0))
            ElseIf Type_ = 2 Then
                k(0, 0) = Run_Function.Bi(k(0, 0))
            ElseIf Type_ = 3 Then
                k(0, 0) = Run_Function.Zeta(k(0, 0))
            ElseIf Type_ = 4 Then
                If k(0, 0) < 0 Then
                    DispContant("BernoulliNumber接收的参数必须是不小于0的整数")
                    Exit Sub
                Else
                    ' CInt rounds a non-integer instead of refusing it, so 2.5 becomes 2 under
                    ' banker's rounding.
                    k(0, 0) = Run_Function.BernoulliNumber(CInt(k(0, 0)))
                End If
            End If
        Else
            m = Math1(index).m
            ' n is the last column index: 6 values with m=2 give 6/2-1 = 2.
            n = CInt(Math1(index).K1.Length / m - 1)
            m -= 1
            ReDim k(m, n)
            If Type_ = 1 Then
                For i = 0 To m
                    For type = 0 To n
                        k(i, type) = Run_Function.Ai(Math1(index).K1(i, type))
                    Next
                Next
            ElseIf Type_ = 2 Then
                For i = 0 To m
                    For type = 0 To n
                        k(i, type) = Run_Function.Bi(Math1(index).K1(i, type))
                    Next
                Next
            ElseIf Type_ = 3 Then
                For i = 0 To m
                    For type = 0 To n
                        k(i, type) = Run_Function.Zeta(Math1(index).K1(i, type))
                    Next
                Next
            ElseIf Type_ = 4 Then
                For i = 0 To m
                    For type = 0 To n
                        ' A negative element stops the whole call, so nothing is stored even when
                        ' earlier elements were already computed.
                        If Math1(index).K1(i, type) < 0 Then
                            DispContant("BernoulliNumber接收的参数必须是不小于0的整数,而数据:" & Math1(index).K1(i, type).ToString & "不符合")
                            Exit Sub
                        Else
                            k(i, type) = Run_Function.BernoulliNumber(CInt(Math1(index).K1(i, type)))
                        End If
                    Next
                Next
            End If
        End If
        index = MathIndex(name_)
        ' m + 1 turns the last row index back into a row count.
        Math1(index).m = m + 1
        Math1(index).SetK(k)
        Call 显示矩阵(k, m + 1, index)
        Exit Sub
    End Sub

    ''' <summary>
    ''' k1 is the argument, a1 is the integer order, and n1 picks Bessel1 when it is 0 and Bessel2
    ''' otherwise; index carries the row count into the call.
    ''' </summary>
    Private Sub Bessel(ByVal k1 As String, ByVal a1 As String, ByVal n1 As String, ByVal name_ As String)
        Dim n, index As Integer
        Dim bessel1 As Boolean
        Dim k(,) As Double = New Double(0, 0) {}
        index = GetMathIndex(k1)
        If index = -1 Then
            Try
                k(0, 0) = CDbl(k1)
            Catch ex As Exception
                DispContant("错误的变量:" & k1)
                Exit Sub
            End Try
            ' A literal counts as one row.
            index = 1
        Else
            Math1(index).GetK(k)
            index = Math1(index).m
        End If
        'N
        Try
            n = CInt(a1)
        Catch ex As Exception
            DispContant("错误的数字变量:" & a1)
            Exit Sub
        End Try
        'type
        Try
            If CInt(n1) = 0 Then
                bessel1 = True
            Else
                bessel1 = False
            End If
        Catch ex As Exception
            DispContant("错误的数字变量:" & n1)
            Exit Sub
        End Try

        If bessel1 Then
            ' k is stored as the result straight after this call, with no other assignment in
            ' between.
            Run_Function.Bessel1(k, index, n)
        Else
            Run_Function.Bessel2(k, index, n)
        End If
        ' n is reused as the slot index of the result variable.
        n = MathIndex(name_)
        Math1(n).m = index
        Math1(n).SetK(k)
        Call 显示矩阵(k, index, n)
    End Sub

    '_---------------------- 用于处理Gamma函数 -----------------------------------------'
    ''' <summary>
    ''' 用于处理Gamma函数,ErrandErf函数.
    ''' </summary>
    ''' <param name="f">字符串,第一项,不允许为空.</param>
    ''' <param name="a_">字符串,第二项,可以为空,一定为数字或者 可以计算出数字的矩阵 变量.</param>
    ''' <param name="name_">字符串,结果变量,不允许为空.不允许为系统变量或者常量变量.可以是已有变量名.如果不存在,直接新建变量; </param>
    ''' <param name="Type_">整数,Type_ 当为1时,表示不完全Gamma函数</param>
    ''' <remarks></remarks>
    Private Sub GammaOrErf(ByVal f As String, ByVal a_ As String, ByVal name_ As String, ByVal Type_ As Integer)
        Dim a As Double
        Dim success As Boolean
        '数据变量,变量名,索引
        Dim k(,) As Double = New Double(0, 0) {}
        Dim index As Integer
        '计算数据中行,列相关变量 .
        Dim m, n As Integer
        '解析第一个数据
        index = GetMathIndex(f)
        ' m and n end up as the last row and column indices: a 2x3 matrix gives m=1 and n = 6\2-1
        ' = 2, and a literal gives 0 and 0.
        If index = -1 Then
            '矩阵列数,矩阵行数
            Try
                k(0, 0) = CDbl(f)
            Catch ex As Exception
                DispContant("无法识别的数据或者矩阵:" & f)
                Exit Sub
            End Try
            m = 0 : n = 0
        Else
            m = Math1(index).m  '获取行
            Math1(index).GetK(k) '获取参数
            n = k.Length \ m - 1
            m -= 1     '转换为行索引
        End If
        '解析第二个数据
        If a_ IsNot Nothing Then
            a_ = GetSymMatrix(a_)
            Try
                a = CDbl(a_)
            Catch ex As Exception
                DispContant("无法识别的数据:" & a_)
                Exit Sub
            End Try
        End If
        Dim i, i1, i2, i3, i4, i5, i6, i7, i8, i9 As Integer
        Dim Gammad As Double
        '运算
        If Type_ = 1 Then      '不完全伽马函数
            ' The first parameter must lie in the range (0, 171].
            If a <= 0 Then
                DispContant("不完全伽马函数的第一个参数必须大于0:" & a_)
                Exit Sub
            ElseIf a > 171 Then
                DispContant("不完全伽马函数的第一个参数必须不大于171:" & a_)
                Exit Sub
            End If
            For i = 0 To m
                For i1 = 0 To n
                    Gammad = Run_Function.Gamma(a, k(i, i1), success)
                    If Not success Then
                        DispContant("执行函数gamma(" & a.ToString & "," & k(i, i1).ToString & "出错")
                        Exit Sub
                    Else
                        k(i, i1) = Gammad
                    End If
                Next
            Next
        ElseIf Type_ = 2 Then '_----------- Erf函数      正态分布函数
            For i = 0 To m
                For i1 = 0 To n
                    ' A Double used as a condition tests for nonzero, so zero elements stay 0;
                    ' other elements take the Gamma(0.5, x²) value with the sign of x restored.
                    If k(i, i1) Then
                        Gammad = Run_Function.Gamma(0.5, k(i, i1) * k(i, i1), success)
                        If Not success Then    '出错退出
                            DispContant("执行函数gamma(" & a.ToString & "," & (k(i, i1) * k(i, i1)).ToString & "出错")
                            Exit Sub
                        Else
                            If k(i, i1) < 0 Then
                                k(i, i1) = -Gammad
                            Else
                                k(i, i1) = Gammad
                            End If
                        End If
                    End If
                Next
            Next
        ElseIf Type_ = 3 Then   '计算Tdist函数的值.
            For i = 0 To m
                For i2 = 0 To n
                    ' CInt(a) supplies an integer as the second argument.
                    k(i, i2) = Run_Function.Tdis(k(i, i2), CInt(a))
                Next
            Next
        ElseIf Type_ = 4 Then   '卡方分布
            ' a is rounded and halved (5 becomes 2.5), and each x is halved too; x <= 0 maps to 0,
            ' and a failed call stores -1 instead of stopping.
            a = CInt(a) / 2
            For i = 0 To m
                For i3 = 0 To n
                    If k(i, i3) <= 0 Then
                        k(i, i3) = 0
                    Else
                        Gammad = Run_Function.Gamma(a, k(i, i3) / 2, success)
                        If Not success Then
                            k(i, i3) = -1
                        Else
                            k(i, i3) = Gammad
                        End If
                    End If
                Next
            Next
        ElseIf Type_ = 5 Then
            ' a is rounded, checked to be non-negative and then raised by 1, so a=3 calls Gamma(4,
            ' x); the stored value is 1 minus the result, or -1 on failure.
            a = CInt(a) '代表自由度
            If a < 0 Then
                DispContant("第二个参数(自由度)必须不小于0:" & a.ToString)
                Exit Sub
            End If
            a += 1
            For i = 0 To m
                For i4 = 0 To n
                    Gammad = Run_Function.Gamma(a, k(i, i4), success)
                    If Not success Then
                        k(i, i4) = -1
                    Else
                        k(i, i4) = 1 - Gammad
                    End If
                Next
            Next
        ElseIf Type_ = 6 Then '_----------- Digamma函数
            For i = 0 To m
                For i5 = 0 To n
                    Gammad = Run_Function.Digamma(k(i, i5))
                    ' A Digamma result of exactly 0 is treated as being outside the domain, and
                    ' the whole call stops.
                    If Gammad = 0 Then
                        DispContant("执行Digamma(" & k(i, i5).ToString & ")出错,因为数据不在函数的求解域内!")
                        Exit Sub
                    Else
                        k(i, i5) = Gammad
                    End If
                Next
            Next
        ElseIf Type_ = 7 Then
            For i = 0 To m
                For i6 = 0 To n
                    ' Mirrors Type_ 2 but stores 1 minus the signed value: 0 maps to 1, and a
                    ' negative x gives 1 + Gammad.
                    If k(i, i6) = 0 Then
                        k(i, i6) = 1
                    Else
                        Gammad = Run_Function.Gamma(0.5, k(i, i6) * k(i, i6), success)
                        If Not success Then    '出错退出
                            DispContant("执行函数gamma(" & a.ToString & "," & (k(i, i6) * k(i, i6)).ToString & "出错")
                            Exit Sub
                        Else
                            If k(i, i6) < 0 Then
                                k(i, i6) = 1 + Gammad
                            Else
                                k(i, i6) = 1 - Gammad
                            End If
                        End If
                    End If
                Next
            Next
        ElseIf Type_ = 8 Then '_------------误差函数,error function---------------------
            For i = 0 To m
                For i7 = 0 To n
                    Gammad = Run_Function.Erfi(k(i, i7), success)
                    If Not success Then
                        DispContant("数据" & k(i, i7).ToString & "超出了范围")
                        Exit Sub
                    Else
                        k(i, i7) = Gammad
                    End If
                Next
            Next
        ElseIf Type_ = 9 Then
            For i = 0 To m
                For i8 = 0 To n
                    ' Fails the same way as Type_ 8, but the Erfi value is scaled by the constant
                    ' and divided by exp(x²) before it is stored.
                    Gammad = Run_Function.Erfi(k(i, i8), success)
                    If Not success Then
                        DispContant("数据" & k(i, i8).ToString & "超出了范围")
                        Exit Sub
                    Else
                        k(i, i8) = 0.886226925452758 * Gammad / Math.Exp(k(i, i8) * k(i, i8))
                    End If
                Next
            Next
        ElseIf Type_ = 10 Then   'gamma反函数
            For i = 0 To m
                For i9 = 0 To n
                    ' a is the second argument, and a return of 0 is treated as bad data, stopping
                    ' the call.
                    Gammad = Run_Function.InverseGamma(k(i, i9), a)
                    If Gammad = 0 Then
                        DispContant("数据有误")
                        Exit Sub
                    Else
                        k(i, i9) = Gammad
                    End If
                Next
            Next
        End If
        '显示
        index = MathIndex(name_)
        ' m goes back from the last row index to a row count before it is stored.
        m += 1
        Math1(index).m = m
        Math1(index).SetK(k)
        Call 显示矩阵(k, m, index)
        Exit Sub
    End Sub

End Class
