' Handles the matrix console typed into RichTextBox_math1. On Enter the key handler gathers the
' statement to run and passes it to RunMyCode_; other keys paste, move to the suggestion list,
' show help, close, or prepare a Ctrl-drag of the form. RunMyCode normalises one statement and
' strips trailing ';' and spaces, where a ';' clears IsDispConstant. It then sends the statement
' to MatlabRun when a Matlab object exists, and otherwise to matrix, symbolic-variable, command or
' 执行命令3 handling according to how it ends. 执行命令3 and GammaP store their results in Math1 slots
' obtained from MathIndex and show them with 显示矩阵, while statements are appended to the History
' file whenever History is not empty.
Option Explicit On
Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' On Enter, picks the text to run with // comments removed. A line with no open '[' runs
    ''' alone. A line that closes a matrix runs together with the earlier lines back to the
    ''' statement that opened it. A line inside a still-open matrix runs nothing, so the matrix
    ''' continues on the next line. Every key except Ctrl clears CtrlDown at the end.
    ''' </summary>
    Public Sub RichTextBox_math1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RichTextBox_math1.KeyDown
        Dim i As Integer
        Dim j As Integer
        Dim Str1 As String
        Dim Str2 As String
        If e.KeyValue = Keys.Enter Then
            If RichTextBox_math1.Lines.Length = 0 Then Exit Sub
            Str1 = RichTextBox_math1.Lines(RichTextBox_math1.Lines.Length - 1)
            Str1 = RegReplace(Str1, "//.*", "") '2013年2月1日为了支持//的注释

            i = Str1.IndexOf("]")
            If i = -1 Then
                ' On the whole text '.' stops at each line break, so every line loses only its own
                ' // tail.
                Str2 = RegReplace(RichTextBox_math1.Text, "//.*", "")
                ' j is 1-based, and it is 0 when the text holds no '['.
                j = InStrRev(Str2, "[")
                If j = 0 Then
                    '在没有 开头[ 的情况下按下enter键
                    RunMyCode_(Str1, True, e)
                Else
                    '存在 开头[ 的情况下按下enter键
                    i = InStrRev(Str2, "]")
                    ' Runs only when the last '[' has been closed; otherwise Enter just adds a
                    ' line and matrix input goes on.
                    If i > j Then
                        RunMyCode_(Str1, True, e)
                    End If
                End If
            Else
                ' i is the 0-based index of ']'. InStrRev rejects a start of 0, so a ']' in the
                ' first column starts the search at 1, where no '[' can be found.
                If i <= 0 Then i = 1
                ' Used as a 1-based start, i points just before the ']', so this finds a '['
                ' earlier on the same line.
                j = InStrRev(Str1, "[", i)
                If j = 0 Then
                    Str2 = RegReplace(RichTextBox_math1.Text, "//.*", "")
                    ' Offset of the line break before the last line, so the search below looks
                    ' only in the earlier lines; there are none when the console holds one line.
                    i = Str2.Length - Str1.Length
                    If i > 0 Then j = InStrRev(Str2, "[", i)
                    If j <> 0 Then
                        ' Starts the statement after the last ';' or line feed before the '['.
                        ' Example: 'b=1;a=[1 2' followed by '3 4]' gives the text 15 long with '['
                        ' at 7 and ';' at 4, so Str1 becomes 'a=[1 2' plus a line feed plus '3
                        ' 4]'.
                        i = Math.Max(InStrRev(Str2, ";", j), InStrRev(Str2, ControlChars.Lf, j))
                        Str1 = Mid(Str2, i + 1, Str2.Length - i)
                    End If

                End If

                RunMyCode_(Str1, True, e)
            End If
            ' The new line goes after the output, where the next command is typed. Mono's box would
            ' put it where the caret stood before the output was added.
            If Not e.SuppressKeyPress Then
                e.SuppressKeyPress = True
                RichTextBox_math1.AppendText(vbCrLf)
            End If
        ElseIf e.KeyCode = Keys.V And e.Modifiers = Keys.Control Then 'ctrl+v 粘贴 2013年5月20日 添加
            ' Suppressing the key stops the box from pasting the clipboard a second time after
            ' Paste_Rich.
            Paste_Rich(RichTextBox_math1, Clipboard.GetText, True)
            e.SuppressKeyPress = True
        ElseIf e.KeyValue = Keys.Down Or e.KeyValue = Keys.Up Then
            ' With the suggestion list open, Down selects its first item and Up its last, and
            ' focus moves to the list.
            If ListBox1.Visible = True Then
                e.SuppressKeyPress = True
                If e.KeyValue = Keys.Down Then
                    ListBox1.SelectedIndex = 0
                Else
                    ListBox1.SelectedIndex = ListBox1.Items.Count - 1
                End If
                ListBox1.Focus()
            Else
                ' Without the list, the arrow moves the caret as usual.
                e.SuppressKeyPress = False
            End If
        ElseIf e.KeyCode = Keys.F1 Then
            Button_Express_Click(sender, e)
        ElseIf e.KeyCode = Keys.Escape Then
            Button_Close_Click(Nothing, Nothing)
        ElseIf e.KeyValue = Keys.ControlKey Then
            ' Holding Ctrl records the mouse and form positions as the origin of a drag. If the
            ' left button is already down, the cursor becomes SizeAll and the old cursor is kept
            ' in MoveCursor.
            CtrlDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If MouseLeftDown Then
                MoveCursor = Me.Cursor
                Me.Cursor = Cursors.SizeAll
            End If
            ' Returns early so CtrlDown stays set while Ctrl is held; every other key falls
            ' through to the reset below.
            Exit Sub
        End If

        ' Restores the cursor that was saved when Ctrl was pressed during a drag.
        If MouseLeftDown = True And CtrlDown = True Then Me.Cursor = MoveCursor
        CtrlDown = False
    End Sub

    ''' <summary>
    ''' Normalises one statement and dispatches it by its ending. e may be Nothing; the clc path
    ''' checks for that before suppressing the key.
    ''' </summary>
    Sub RunMyCode(ByVal str1 As String, ByRef e As KeyEventArgs)

        str1 = StrConvSK(str1.ToLower) '2012年8月10日将中文标点转换为英文标点 
        str1 = str1.Replace(vbTab, " ") '2012年10月31日 将tab键转换为空格
        ' Only one leading space is dropped; any further ones stay.
        If str1.StartsWith(" ") Then str1 = Mid(str1, 2, str1.Length - 1)

        ' Str_ keeps the statement before constants are substituted, and it is what gets written
        ' to the History file.
        Dim Str_ As String = str1
        '2013年12月1日 添加函数
        str1 = RegReplace(str1, "\bπ\b", "3.14159265358979")
        str1 = RegReplace(str1, "\bpi\b", "3.14159265358979")
        ' Matches are whole words only, so the 'e' inside '1e5' or in a name such as 'ex' is left
        ' alone.
        str1 = RegReplace(str1, "\be\b", "2.71828182845905")

        Dim Str2 As String = str1.TrimStart.ToLower
        Dim i As Integer = str1.Length
        IsDispConstant = True
        ' Strips trailing ';' and spaces in any order, and any ';' among them turns display off.
        ' Example: 'a=1; ' becomes 'a=1' with IsDispConstant False.
        Do While i > 0
            If str1.EndsWith(";") Then
                IsDispConstant = False
                i -= 1
                str1 = Mid(str1, 1, i)
            ElseIf str1.EndsWith(" ") Then
                i -= 1
                str1 = Mid(str1, 1, i)
            Else
                Exit Do
            End If
        Loop
        ' A live Matlab object takes every statement ahead of the local parsing below.
        If Not Matlab Is Nothing Then
            MatlabRun(str1)
        ElseIf str1.EndsWith("]") Then
            '如果是矩阵
            获得矩阵(str1)
        ElseIf str1.EndsWith(Chr(34)) Or str1.StartsWith(Chr(34)) Or str1.IndexOf("=" & Chr(34)) <> -1 Then
            '创建符号变量
            创建符号变量(str1, e)
            If History <> "" Then My.Computer.FileSystem.WriteAllText(History, vbCrLf & Str_, True)
        ElseIf str1.EndsWith(")") Then
            ' Only the last line is examined to choose the handler; str1 itself is passed on
            ' whole.
            i = InStrRev(str1, vbLf)
            If i > 0 Then
                Str2 = Mid(str1, i + 1, str1.Length - i)
            Else
                Str2 = str1
            End If
            Str2 = Str2.ToLower
            Str2 = RegReplace(Str2, "^ +", "") '去掉开头的所有空格 2013年4月27日添加

            If Str2.StartsWith("cmd(") Then
                If Str2.Length > 5 Then
                    ' Drops 'cmd(' and the final character. For 'cmd(a,b)' (length 8), Mid from 5
                    ' for 3 characters gives 'a,b', which is then split at commas. 'cmd()' has
                    ' length 5 and gets the error message.
                    Str2 = Mid(Str2, 5, Str2.Length - 5)
                    Cmd(Str2.Split(","))
                Else
                    DispContant(ControlChars.CrLf & "cmd使用出错")
                End If
                ' Leaves without writing to History.
                Exit Sub
            Else
                ' Spaces are removed only in this test copy; the handlers still receive str1 with
                ' its spaces.
                Str2 = Str2.Replace(" ", "")
                If Str2.IndexOf(Chr(34)) <> -1 Then
                    '2013年9月3日 添加支持内置命令中含有空格 
                    执行命令2(str1, e)
                ElseIf Reg_IsExpress.IsMatch(Str2) Then
                    执行命令3(str1, e)
                ElseIf Str2.IndexOf(",") <> -1 Or Str2.IndexOf("-") = -1 Then '2013年10月9日 测试解决在方法3后输入数值会保存命令类参数的问题
                    执行命令2(str1, e)
                ElseIf Str2.IndexOf("-(") <> -1 Or Str2.IndexOf(")-") <> -1 Then
                    执行命令3(str1, e)
                Else
                    执行命令2(str1, e)
                End If
            End If

            If History <> "" Then My.Computer.FileSystem.WriteAllText(History, vbCrLf & Str_, True)
        Else
            '在除矩阵运算外的其他情况下按Enter键
            If str1.EndsWith("clc") Then '清除窗体上的内容
                ' 'clc' alone, or as the last line, clears the box. Mid at Length-3 is the
                ' character just before 'clc' and must be a line feed, so 'x' plus a line feed
                ' plus 'clc' clears, while 'myclc' returns with no action.
                If str1 = "clc" Then
                ElseIf Asc(Mid(str1, str1.Length - 3, 1)) <> 10 Then
                    Exit Sub
                End If
                RichTextBox_math1.Clear()
                ListBox1.Hide()
                If Not e Is Nothing Then
                    e.SuppressKeyPress = True
                End If
                If History <> "" Then My.Computer.FileSystem.WriteAllText(History, vbCrLf & Str_, True)
            Else
                '非clc 命令
                i = InStrRev(RichTextBox_math1.Text, "]")
                Dim j As Integer = InStrRev(RichTextBox_math1.Text, "[")
                ' An unclosed '[' anywhere in the box means a matrix is still being typed, so
                ' nothing runs.
                If i < j Then Exit Sub
                str1 = str1.Replace(" ", "")
                i = InStrRev(str1, vbLf)
                If i > 0 Then
                    ' A trailing line feed means the last line is empty, so there is nothing to
                    ' run.
                    If i = str1.Length Then Exit Sub
                    str1 = Mid(str1, i + 1, str1.Length - i).TrimStart
                Else
                    If str1 = "" Then Exit Sub
                End If

                str1 = StrConvSK(str1).ToLower
                执行命令3(str1, e)
            End If
        End If
    End Sub

    '2014年10月1日 添加
    Private Sub GammaP(ByVal a As String, ByVal b As String, ByVal value As String, ByVal name_ As String)
        ' Parses a and b as numbers and applies Run_Function.GammaP with them to each element of
        ' value, which is either a number or a stored matrix. The result is stored under name_. A
        ' parse failure or an out-of-range element shows a message and stores nothing.
        Dim c As Double
        Dim d As Double
        Try
            c = CType(a, Double)
        Catch ex As Exception
            DispContant("错误的数字变量:" & a)
            Exit Sub
        End Try
        Try
            d = CType(b, Double)
        Catch ex As Exception
            DispContant("错误的数字变量:" & b)
            Exit Sub
        End Try

        Dim Index1 As Integer
        Dim m As Integer, n As Integer
        '创建一个矩阵
        Index1 = GetMathIndex(value)
        Dim Flag As Boolean
        Dim s1(,) As Double = {{0}}
        ' GetMathIndex gives -1 when value names no matrix, so value is then read as a number
        ' forming a 1x1 matrix.
        If Index1 = -1 Then
            Try
                s1(0, 0) = CType(value, Double)
            Catch ex As Exception
                DispContant("错误的数字或矩阵变量:" & value)
                Exit Sub
            End Try
            ' m and n hold the last row and column indexes, not counts.
            m = 0
            n = 0
        Else
            Math1(Index1).GetK(s1)
            m = Math1(Index1).m
            ' The column count comes from element count over rows. A 2x3 matrix has Length 6, so n
            ' = 6 \ 2 - 1 = 2, and then m becomes 1.
            n = s1.Length \ m - 1
            m -= 1
        End If

        Dim i As Integer, j As Integer
        For i = 0 To m
            For j = 0 To n
                s1(i, j) = Run_Function.GammaP(c, d, s1(i, j), Flag)
                ' Stops at the first element outside the function's range; the message names a,
                ' not the element.
                If Flag = False Then
                    DispContant("数据超出gamma函数范围(内部调用gamma函数):" & a)
                    Exit Sub
                End If
            Next
        Next
        Index1 = MathIndex(name_)
        ' m is stored back as a count, m + 1.
        Math1(Index1).m = m + 1
        Math1(Index1).SetK(s1)
        显示矩阵(s1, m + 1, Index1)
    End Sub

    '2013年5月31日 完成 2013年9月4日完成去掉一些未经许可的字符
    Private Sub MatlabRun(ByVal comment As String)
        ' Picks the statement to send from the trimmed console text and handles clc, matlab(on)
        ' and matlab(off) locally. Anything else goes to Matlab.Execute, and the trimmed reply is
        ' shown with DispContant.
        comment = Run_Function.Trim_(comment)
        Dim Str1 As String
        If comment.EndsWith("]") Then
            Dim i As Integer = InStrRev(comment, "[")
            If i = 0 Then
                DispContant("输入数据有误")
                Exit Sub
            End If

            ' Takes text from the start of the line holding the last '[' to the end, so a matrix
            ' typed across several lines is sent whole. The line feed search gives 0 when the '['
            ' is on the first line.
            i = InStrRev(Mid(comment, 1, i), ControlChars.Lf)
            Str1 = Mid(comment, i + 1, comment.Length - i)
        Else
            Dim i As Integer = InStrRev(comment, ControlChars.Lf)
            Str1 = Mid(comment, i + 1, comment.Length - i)
            ' This local pattern of operator characters shadows the member of the same name used
            ' in RunMyCode.
            Dim Reg_IsExpress As Regex = New Regex("[\+\-\*\/\\\'\(\)]")
            ' A last line with no operator while a '[' is still open is matrix input in progress,
            ' so nothing is sent.
            If Not Reg_IsExpress.IsMatch(Str1) Then
                i = InStrRev(comment, "[")
                Dim j As Integer = InStrRev(comment, "]")
                If j < i Then Exit Sub
            End If
        End If

        If Str1 = "clc" Then
            RichTextBox_math1.Clear()
            Exit Sub
        ElseIf Str1 = "matlab(off)" Then
            MatlabONorOFF("off")
            Exit Sub
        ElseIf Str1 = "matlab(on)" Then
            MatlabONorOFF("on")
            Exit Sub
        End If
        '调用matlab相应的代码 2013年5月31日 
        Dim MatLabStr = Matlab.Execute(Str1)
        comment = MatLabStr
        comment = Run_Function.Trim_(comment)
        DispContant(comment)
    End Sub


    '执行命令 3代表综合函数的调用方式
    Private Sub 执行命令3(ByVal Strtemp As String, ByRef e As KeyEventArgs)
        ' Evaluates the last line of Strtemp. It splits 'name=value' or uses ans, then treats
        ' value as a range if it contains ':'. Otherwise value is tried as an expression, a
        ' symbolic or matrix variable, a transpose or a literal number. The whole text is written
        ' to History first, whatever the outcome.
        If History <> "" Then My.Computer.FileSystem.WriteAllText(History, vbCrLf & Strtemp, True)


        '如果存在多行，则只运行最后一行
        Dim i As Integer = InStrRev(Strtemp, vbLf)
        Strtemp = Mid(Strtemp, i + 1, Strtemp.Length - i)
        Dim j As Integer = Strtemp.IndexOf("=")

        '运行命令如aa=bb这样类型的命令
        Dim name_ As String, value As String
        ' Splits at the first '='. For 'a=1+2', j is 1, name_ is 'a' and value is Mid from 3,
        ' giving '1+2'. A '=' at index 0 fails this test, so the whole line becomes the value of
        ' ans.
        If j > 0 Then
            If j = Strtemp.Length Then Exit Sub
            name_ = Mid(Strtemp, 1, j)
            value = Mid(Strtemp, j + 2, Strtemp.Length - j - 1)
            ' '[x,y]=...' keeps only the first name, x; '[]' or a blank first name uses ans.
            If name_.EndsWith("]") And name_.StartsWith("[") Then '如果定义在方括号内
                '如果只输入[]
                If name_.Length = 2 Then
                    name_ = "ans"
                Else
                    name_ = Mid(name_, 2, name_.Length - 2).Split(",")(0)
                    If name_ = "" Then name_ = "ans"
                End If
            End If
        Else
            If FunctionName(Strtemp) Then
                Helpommant(Strtemp, e)
                Exit Sub
            ElseIf Strtemp = "iloveyou" Then
                I_Love_You("ans")
                Exit Sub
            End If
            value = Strtemp
            name_ = "ans"
        End If

        ' Evaluation stops when NameIsApply rejects name_.
        If Not NameIsApply(name_) Then Exit Sub

        'ans=函数或表达式
        If value.StartsWith("pluralrun(") Then  '执行计划任务
            ' Strips 'pluralrun(' and the final character.
            Strtemp = Mid(value, "pluralrun(".Length + 1, value.Length - "pluralrun(".Length - 1)
            PluralRun(Strtemp, name_)
            Exit Sub
        End If

        i = value.IndexOf(":")
        If i = -1 Then
            '如果是已经定义的变量
            value = value.Replace("＋", "+")
            value = value.Replace("－", "-")
            value = value.Replace("×", "*")
            value = value.Replace("÷", "/")
            '尝试是否为表达式
            Strtemp = value
            ' Strtemp keeps the expression, while value serves only as a probe. Numbers in
            ' scientific form become '|' first so their exponent sign is not read as an operator.
            ' That '|' still sends a lone literal such as '6.89e-6' to MatrixExpress.
            value = RegReplace(value, "\b\d+(\.\d+|)e(\+|\-|)\d+\b", "|") '去掉科学计数法中的(6.89e-6 右边的正负号) 2013年2月23日
            value = value.Replace("+", "|")
            value = value.Replace("-", "|")
            value = value.Replace("*", "|")
            value = value.Replace("\", "|")
            value = value.Replace("/", "|")
            value = value.Replace("^", "|")
            value = value.Replace("(", "|")
            value = value.Replace(")", "|")
            value = value.Replace("%", "|") '添加了对求余的支持 2012年7月15日

            ' Any operator leaves a '|', so the text goes to MatrixExpress, which returns the
            ' result's slot or -1.
            If value.IndexOf("|") > -1 Then
                '如果是有加减乘除的话
                i = Run_Function.MatrixExpress(Strtemp, name_)
                If i = -1 Then
                    If IsDispConstant Then
                        DispContant("表达式有误")
                    Else
                        ' With display off, Enter is swallowed and a line break appended by hand,
                        ' unless IsRunMulComment is set or no key event came with the line.
                        If IsRunMulComment = False AndAlso e IsNot Nothing Then
                            e.SuppressKeyPress = True
                            RichTextBox_math1.AppendText(vbCrLf)
                        End If

                    End If
                    Exit Sub
                End If
                显示矩阵(Math1(i).K1, Math1(i).m, i)
                Exit Sub
            End If

            '检查是否为符号变量
            '2013年7月10日 添加了对符号变量 的支持
            Dim Index1 As Integer = GetSymIndex(value)
            ' Without operators, value is tried in order as a symbolic variable, a matrix
            ' variable, a transpose, then a number. The first match is copied into name_'s slot.
            Dim b(,) As Double = {{0}}
            If Index1 > -1 Then
                ' Copies the text held in SymsMath(1, ...) to the slot for name_ and shows it.
                value = SymsMath(1, Index1)
                Index1 = SymIndex(name_)
                SymsMath(1, Index1) = value
                DispSyms(Index1)
                Exit Sub
            End If

            Index1 = GetMathIndex(value)
            If Index1 > -1 Then
                Math1(Index1).GetK(b)
                Dim n As Integer = Math1(Index1).m
                Index1 = MathIndex(name_)
                Math1(Index1).m = n
                Math1(Index1).SetK(b)
                显示矩阵(b, n, Index1)
                Exit Sub
            End If

            '2013年8月12日 添加转置函数
            If value.EndsWith("'") Then
                ' A trailing quote marks a transpose; if the rest names no matrix, nothing is
                ' stored or shown.
                value = Mid(value, 1, value.Length - 1)
                Index1 = GetMathIndex(value)
                If Index1 > -1 Then
                    Dim m1 As Integer = Math1(Index1).m
                    Math1(Index1).GetK(b)
                    Dim c(,) As Double = {{0}}
                    ' The second argument is the column count, and the rows of the result equal
                    ' the old columns. For a 2x3 matrix, Length 6 \ 2 = 3 columns go in, and
                    ' c.Length \ 2 = 3 rows come out.
                    Run_Function.Math_Matrix_T(b, b.Length \ m1, c)
                    m1 = c.Length \ m1
                    Index1 = MathIndex(name_)
                    Math1(Index1).m = m1
                    Math1(Index1).SetK(c)
                    显示矩阵(c, m1, Index1)
                    Exit Sub
                End If
            Else
                ' 'inf' becomes positive infinity; anything else must parse as a Double or the
                ' statement is rejected.
                If value = "inf" Then
                    b(0, 0) = Double.PositiveInfinity
                Else
                    Try
                        b(0, 0) = CType(value, Double)
                    Catch ex As Exception
                        DispContant("数据有误:" & value)
                        Exit Sub
                    End Try
                End If

                Index1 = MathIndex(name_)
                Math1(Index1).m = 1
                Math1(Index1).SetK(b)
                显示矩阵(b, 1, Index1)
            End If
        Else
            Dim a() As String '已考虑了数据存在唯一值或者起始值大于最终值 
            '2013年9月11日'添加对 e 和 pi 的支持
            value = RegReplace(value, "\bpi\b", Math.PI.ToString)
            value = RegReplace(value, "\be\b", Math.E.ToString)
            ' b holds start, step and end. Each part is a number, or a matrix name whose first
            ' element is used.
            a = value.Split(":")
            Dim b(2) As Double
            i = a.Length
            Try
                j = GetMathIndex(a(0))
                If j = -1 Then
                    b(0) = CType(a(0), Double)
                Else
                    b(0) = Math1(j).K1(0, 0)
                End If
                ' With two parts the step is +1 when the end exceeds the start and -1 otherwise.
                ' So '5:1' counts 5 down to 1, and '2:2' gets step -1 with count 0, giving the
                ' single value 2.
                If i = 2 Then
                    j = GetMathIndex(a(1))
                    If j = -1 Then
                        b(2) = CType(a(1), Double)
                    Else
                        b(2) = Math1(j).K1(0, 0)
                    End If
                    b(1) = b(2) - b(0)
                    If b(1) > 0 Then
                        b(1) = 1
                    Else
                        b(1) = -1
                    End If
                ElseIf i = 3 Then
                    j = GetMathIndex(a(1))
                    If j = -1 Then
                        b(1) = CType(a(1), Double)
                    Else
                        b(1) = Math1(j).K1(0, 0)
                    End If
                    j = GetMathIndex(a(2))
                    If j = -1 Then
                        b(2) = CType(a(2), Double)
                    Else
                        b(2) = Math1(j).K1(0, 0)
                    End If

                Else
                    ' Any other number of parts is an error.
                    DispContant("数据有误" & vbCrLf)
                    Exit Sub
                End If


                ' Count of steps after the first, rounded down so no value passes the end: 1:0.6:2
                ' gives 1.67, so 1, and the values 1, 1.6. The small allowance keeps an end that
                ' the steps reach but for rounding error, as in 1:0.1:2. A zero step or a step
                ' pointing away from the end raises an exception here or at the first store, which
                ' ends at the catch below.
                i = CType(Math.Floor((b(2) - b(0)) / b(1) + 0.0000000001), Integer)
                Dim s1(,) As Double
                ' One row with i+1 columns. Each value is the previous one plus the step, so
                ' rounding error in the step accumulates along the row.
                ReDim s1(0, i)
                s1(0, 0) = b(0)
                Dim k As Integer
                i = 1
                j = s1.Length - 1
                For k = i To j
                    s1(0, k) = s1(0, k - 1) + b(1)
                Next
                ' Stored as a 1-row matrix under name_. Any exception above, including a parse
                ' failure, shows one message and stores nothing.
                j = MathIndex(name_)
                Math1(j).m = 1
                Math1(j).SetK(s1)
                显示矩阵(s1, 1, j)
            Catch ex As Exception
                DispContant("数据有误")
            End Try
        End If
    End Sub
End Class
