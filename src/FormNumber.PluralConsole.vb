' Runs the form's complex-number console and a set of matrix helpers. When the form loads, it
' seeds slot 0 of both the matrix table Math1 and the scalar table PluralRunData with a variable
' named ans, then runs any script given on the command line. Pressing Enter in RichTextBox_express
' splits the last line at semicolons and sends each piece to RunPluralCode. RunPluralCode handles
' die(...) deletions, checks assignment targets, rewrites constants and implied products, copies
' the variables into Run_Function.PluralData and stores the result back by name. Zeros, eye and
' eyes share one lookup that finds or appends a named Math1 entry before filling it, and pasted
' text is recoloured in the hidden RichTextBox_HighlightFunction before its RTF is copied back.
Imports System.Text
Imports System.Math
Imports System.Text.RegularExpressions
Imports Microsoft.Win32

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    '处理矩阵. 归一化
    Private Sub Eye2(ByVal A(,) As Double, ByRef Ret(,) As Double, ByVal m As Integer)
        ' Scales A by its Frobenius norm (square root of the sum of squared entries), with m as
        ' the row count; for example, [3, 4] has a sum of 25 and a norm of 5, giving [0.6, 0.8].
        Dim n As Integer = A.Length / m
        Dim temp As Double = 0
        Dim i, j As Integer
        m = m - 1
        n = n - 1
        ReDim Ret(m, n)
        For i = 0 To m
            For j = 0 To n
                temp = temp + A(i, j) * A(i, j)
            Next j
        Next i
        ' For an all-zero matrix, the sub leaves Ret as the zero-filled array from the ReDim,
        ' which avoids dividing by zero.
        If temp = 0 Then Exit Sub
        temp = Math.Sqrt(temp)
        For i = 0 To m
            For j = 0 To n
                Ret(i, j) = A(i, j) / temp
            Next j
        Next i
    End Sub


    '处理实数矩阵. 将接近0的数归结为0.
    Private Sub Zeros1(ByVal k1(,) As Double, ByVal m1 As Integer, ByVal number As Double, ByRef ret(,) As Double)
        Dim i, j, m2 As Integer
        ' The threshold is 10 to the power of -number; for example, number = 3 gives 0.001, so an
        ' entry of 0.0004 is not copied and stays at the zero that ReDim put in ret.
        Dim minNumber As Double = (0.1 ^ number)
        ' m1 comes in as the row count; the column upper bound is the total length divided by the
        ' rows, minus one.
        m2 = k1.Length / m1 - 1
        m1 = m1 - 1
        ReDim ret(m1, m2)
        For i = 0 To m1
            For j = 0 To m2
                If Math.Abs(k1(i, j)) >= minNumber Then ret(i, j) = k1(i, j)
            Next j
        Next i
    End Sub


    '生成零矩阵
    '输入m1,n1矩阵的横纵, name矩阵变量名称, N输入的变量在程序中的位置.
    Private Function Zeros(ByVal m1 As Integer, ByVal n1 As Integer, ByVal name As String, ByVal N As Integer) As Integer
        ' Returns -1 for a non-positive size; otherwise it returns the Math1 index that received
        ' the zero matrix.
        If m1 < 1 Or n1 < 1 Then Return -1
        Dim i As Integer = 0, j As Integer
        Dim Temp As Double(,)
        Dim NewMath As Matrix

        ' A negative N means "locate by name": an empty name targets slot 0 (ans), and any other
        ' name is searched from the end of Math1.
        If N < 0 Then
            If name = "" Then
                N = 0
            Else
                '1.先判断某个变量在程序中的位置 N
                i = Math1.Length - 1
                While (i > -1)
                    If Math1(i).Name = name Then Exit While
                    i -= 1
                End While
                ' The name was not found, so the array grows by one and the new Matrix takes the
                ' last slot.
                If i = -1 Then
                    '2.如果变量是新变量,则新建变量在程序中的位置 
                    NewMath = New Matrix
                    NewMath.Name = name
                    i = Math1.Length
                    ReDim Preserve Math1(i)
                    Math1(i) = NewMath
                End If
                N = i
            End If
        End If
        'Math1(N)存在, 3.将结果转换给 矩阵Math1 
        Math1(N).m = m1
        ReDim Temp(m1 - 1, n1 - 1)
        j = 0
        For i = 0 To m1 - 1
            For j = 0 To n1 - 1
                Temp(i, j) = 0
            Next j
        Next i
        Math1(N).SetK(Temp)
        Return N
    End Function

    ''' <summary>
    ''' Builds an identity-like matrix using the same name lookup as Zeros: ones run down the main
    ''' diagonal for min(m1, n1) rows, so a 2x3 request puts ones at (0,0) and (1,1).
    ''' </summary>
    Private Function eye(ByVal m1 As Integer, ByVal n1 As Integer, ByVal name As String, ByVal N As Integer) As Integer
        If m1 < 1 Or n1 < 1 Then Return -1

        Dim i As Integer = 0, j As Integer
        Dim Temp As Double(,)
        Dim NewMath As Matrix

        If N < 0 Then
            If name = "" Then
                N = 0
            Else
                '1.先判断某个变量在程序中的位置 N
                i = Math1.Length - 1
                While (i > -1)
                    If Math1(i).Name = name Then Exit While
                    i -= 1
                End While
                If i = -1 Then
                    '2.如果变量是新变量,则新建变量在程序中的位置 
                    NewMath = New Matrix
                    NewMath.Name = name
                    i = Math1.Length
                    ReDim Preserve Math1(i)
                    Math1(i) = NewMath
                End If
                N = i
            End If
        End If

        'Math1(N)存在 3.将结果转换给 矩阵Math1 
        Math1(N).m = m1
        ReDim Temp(m1 - 1, n1 - 1)
        j = 0
        For i = 0 To m1 - 1
            For j = 0 To n1 - 1
                Temp(i, j) = 0
            Next j
        Next i
        ' Clamping m1 keeps the diagonal inside the array when there are more rows than columns.
        If m1 > n1 Then m1 = n1
        For i = 0 To m1 - 1
            Temp(i, i) = 1
        Next i

        Math1(N).SetK(Temp)
        Return N
    End Function


    '当N<0时,会自动寻找变量的位置.
    Private Function eyes(ByVal m1 As Integer, ByVal n1 As Integer, ByVal name As String, ByVal N As Integer) As Integer
        ' Same lookup and sizing as Zeros, but every entry is set to 1.
        If m1 < 1 Or n1 < 1 Then Return -1

        Dim i As Integer = 0, j As Integer
        Dim Temp As Double(,)
        Dim NewMath As Matrix

        If N < 0 Then
            If name = "" Then
                N = 0
            Else
                '1.先判断某个变量在程序中的位置 N
                i = Math1.Length - 1
                While (i > -1)
                    If Math1(i).Name = name Then Exit While
                    i -= 1
                End While
                If i = -1 Then
                    '2.如果变量是新变量,则新建变量在程序中的位置 
                    NewMath = New Matrix
                    NewMath.Name = name
                    i = Math1.Length
                    ReDim Preserve Math1(i)
                    Math1(i) = NewMath
                End If
                N = i
            End If
        End If

        'Math1(N)存在 3.将结果转换给 矩阵Math1 
        Math1(N).m = m1
        ReDim Temp(m1 - 1, n1 - 1)
        j = 0
        For i = 0 To m1 - 1
            For j = 0 To n1 - 1
                Temp(i, j) = 1
            Next j
        Next i
        Math1(N).SetK(Temp)
        Return N
    End Function

    '删除超过0个的临时文件,或者是多余的临时文件.
    Private Sub DeleteTempFile()
        ' Deletes nothing while TempFileNumber is zero or less.
        If TempFileNumber <= 0 Then Exit Sub
        Dim DirectoryName As String = ApplicationDirectoryName & "TempFile\"
        If My.Computer.FileSystem.DirectoryExists(DirectoryName) Then
            ' The folder is kept until its file count reaches TempFileNumber; for example, with a
            ' limit of 5 and only 4 files it survives, and at 5 files the whole TempFile folder is
            ' removed.
            If My.Computer.FileSystem.GetFiles(DirectoryName).Count < TempFileNumber Then Exit Sub
            My.Computer.FileSystem.DeleteDirectory(DirectoryName, FileIO.DeleteDirectoryOption.DeleteAllContents)
        End If
    End Sub

    Private Sub FormNumber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim FileName As String = ""

        ' Tries StrConv with Narrow once and records in IsUseCov whether it worked, so later code
        ' can tell whether that conversion is available.
        Try
            FileName = StrConv("1", VbStrConv.Narrow)
            IsUseCov = True
        Catch ex As Exception
            IsUseCov = False
        End Try

        Me.Label_Jiantou.Left = (Me.RichTextBox3.Width - Me.Label_Jiantou.Width) / 2
        ApplicationDirectoryName = My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath).DirectoryName & "\Calculator\"
        LoadInformation(False)
        ' Slot 0 of both variable tables is reserved for ans: a 1x1 zero matrix and a Plural whose
        ' fields are left at their defaults.
        Math1(0) = New Matrix
        Math1(0).m = 1
        Math1(0).Name = "ans"
        Dim A1(0, 0) As Double
        Math1(0).SetK(A1)
        PluralRunData(0) = New Plural
        PluralRunData(0).Name = "ans"
        Load_Main()

        ' The command-line text is run directly if it names an existing file; otherwise the text
        ' itself is written to a temporary file and run as a script.
        FileName = Command()
        If My.Computer.FileSystem.FileExists(FileName) Then
            Try
                RunMyCode_(FileName, False, Nothing)
            Catch ex As Exception

            End Try

        ElseIf FileName <> "" Then
            Dim TempFile As String = Run_Function.GetTempFilePath()
            My.Computer.FileSystem.WriteAllText(TempFile, FileName, False, System.Text.Encoding.Default)
            RunMyCode_(TempFile, False, Nothing)
        End If


        Me.RichTextBox_express.Top = Me.RichTextBox_math1.Top
        Me.RichTextBox_express.Left = Me.RichTextBox_math1.Left
        Me.RichTextBox_express.Width = Me.RichTextBox_math1.Width
        Me.RichTextBox_express.Height = Me.RichTextBox_math1.Height
        Me.Button_Matrix.Enabled = False
        Label_Jiantou.Top = RichTextBox3.Top

        OpenForm(Me, 1)

        If Me.Left < 0 Then Me.Left = 0
        If Me.Width > My.Computer.Screen.WorkingArea.Width Then Me.Width = My.Computer.Screen.WorkingArea.Width - 10
        If Me.Top < 0 Then Me.Top = 0
        If Me.Height > My.Computer.Screen.WorkingArea.Height Then Me.Height = My.Computer.Screen.WorkingArea.Height - 10
        Dim TempHeight As Integer
        Dim Barrow As SizeF
        ' Barrow is measured here but not read later in this method.
        Using g As Graphics = Me.CreateGraphics
            Barrow = g.MeasureString("N", RichTextBox_math1.Font)
        End Using
        Dim RtBox As RichTextBox = New RichTextBox
        RtBox.Font = RichTextBox_math1.Font
        RtBox.Text = "N"
        TempHeight = RtBox.GetPositionFromCharIndex(1).Y
        RtBox.Text &= vbCrLf & "N"
        TempHeight = RtBox.GetPositionFromCharIndex(RtBox.TextLength).Y - TempHeight
        RtBox.Dispose()
        ' ArrowTop offsets the arrow so it sits vertically centred on a text line; the arrow is
        ' then placed beside the last line of RichTextBox_math1, and never above RichTextBox3.
        Me.ArrowTop = RichTextBox3.Top + ((TempHeight - Me.Label_Jiantou.Height) \ 2)
        Me.Label_Jiantou.Top = RichTextBox_math1.GetPositionFromCharIndex(RichTextBox_math1.TextLength).Y + Me.ArrowTop
        If Me.Label_Jiantou.Top < RichTextBox3.Top Then Me.Label_Jiantou.Top = RichTextBox3.Top
    End Sub

    '判断A与B矩阵是否相同. A与B矩阵都不能修改.
    Private Function Isequ(ByRef A(,) As Double, ByRef B(,) As Double, ByVal abs_Error As Double) As Boolean
        ' Equal Length plus an equal row count means both arrays have the same shape before the
        ' elements are compared.
        If A.Length <> B.Length Then Return False
        Dim m1 As Integer = A.GetLength(0), n As Integer, i As Integer, j As Integer
        If m1 <> B.GetLength(0) Then Return False
        ' Taking the absolute value lets a negative tolerance act like a positive one; two entries
        ' match when they differ by no more than the tolerance.
        abs_Error = Math.Abs(abs_Error)
        n = A.Length \ m1 - 1
        m1 = m1 - 1
        For i = 0 To m1
            For j = 0 To n
                If Math.Abs(A(i, j) - B(i, j)) > abs_Error Then Return False
            Next j
        Next i
        Return True
    End Function

    '生成随机的矩阵.
    '输入矩阵的类型,type1: 浮点型,一般矩阵.
    '           -type1: 正定矩阵.
    '输入输出矩阵的值:Ret
    '返回矩阵的大小. 0表示输入有错误.
    Private Function RandMatrix(ByVal Type1 As Double, ByVal m As Integer, ByVal n As Integer, ByRef Ret(,) As Double) As Integer
        ' A negative size or a zero type gives 0, which marks an error.
        If m < 0 Or n < 0 Or Type1 = 0 Then Return 0 '输入错误信息
        Dim I1 As New Random, i As Integer, j As Integer
        '生成普通矩阵
        If Type1 > 0 Then
            m = m - 1 : n = n - 1
            ReDim Ret(m, n)
            For i = 0 To m
                For j = 0 To n
                    Ret(i, j) = I1.NextDouble * Type1
                Next j
            Next i
            m = m + 1
        Else
            '生成正定矩阵
            If m <> n Then Return 0
            n = m - 1 : Type1 = -Type1
            ReDim Ret(n, n)
            ' Mirrors each random off-diagonal value across the diagonal, which makes the result
            ' symmetric.
            For i = 0 To m
                For j = i + 1 To m - 1
                    Ret(i, j) = I1.NextDouble * Type1
                    Ret(j, i) = Ret(i, j)
                Next j
            Next i
            ' Each diagonal entry gets a value in (0, |Type1|] plus the sum of the other entries
            ' in its row. All off-diagonals are non-negative, so every row is strictly diagonally
            ' dominant with a positive diagonal, which makes the symmetric matrix positive
            ' definite.
            For i = 0 To n
                Ret(i, i) = (1 - I1.NextDouble) * Type1
                For j = 0 To n
                    If j <> i Then Ret(i, i) += Ret(i, j)
                Next j
            Next i
        End If
        Return m
    End Function


    Public Sub RichTextBox_express_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles RichTextBox_express.KeyDown
        ' Only the last line of the box is run; spaces and tabs are removed, the text is
        ' lowercased, and anything after // is dropped.
        If e.KeyValue = 13 Then '输入enter
            If RichTextBox_express.Lines.Count = 0 Then Exit Sub
            Dim str As String = RichTextBox_express.Lines(RichTextBox_express.Lines.Count - 1).Replace(" ", "").ToLower.Replace(ControlChars.Tab, "")
            str = RegReplace(str, "//.*", "")
            If str = "" Then Exit Sub
            If str = "clc" Then
                RichTextBox_express.Clear()
                e.SuppressKeyPress = True
                Exit Sub
            End If

            ' Every piece except the last gets its ";" back, and a trailing ";" is what tells
            ' RunPluralCode to stay silent. For example, "a=1;b=2" becomes "a=1;" (silent) and
            ' "b=2" (echoed), and "a=1;" splits into "a=1;" and an empty piece that is skipped.
            Dim mystr() As String = str.Split(";"), i As Integer = mystr.Length - 1, j As Integer
            While i > 0
                i -= 1
                mystr(i) &= ";"
            End While
            For j = 0 To mystr.Length - 1
                str = mystr(j)
                If str = "clc;" Then
                    RichTextBox_express.Clear()
                ElseIf str <> "" Then
                    RunPluralCode(str)
                End If

            Next
        ElseIf e.KeyCode = Keys.V And e.Modifiers = Keys.Control Then
            '输入的是Ctrl+v
            Paste_Rich(RichTextBox_express, Clipboard.GetText, True)
            e.SuppressKeyPress = True
        ElseIf e.KeyValue = 40 Or e.KeyValue = 38 Then ' up down
            ' Up or Down moves focus into the visible ListBox2 list, selecting its first item for
            ' Down and its last for Up.
            If ListBox2.Visible Then
                e.SuppressKeyPress = True ' 38是up. 40是down
                If e.KeyValue = 40 Then ' down
                    ListBox2.SelectedIndex = 0
                Else
                    ListBox2.SelectedIndex = ListBox2.Items.Count - 1
                End If
                ListBox2.Focus()
            Else
                e.SuppressKeyPress = False
            End If
        ElseIf e.KeyCode = Keys.F1 Then
            Button_Matrix_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.Escape Then
            Button_Close_Click(Nothing, Nothing)
        ElseIf e.KeyValue = 17 Then 'Ctrl
            CtrlDown = True
            If MouseLeftDown = False Then Exit Sub
            MoveCursor = Me.Cursor
            Me.Cursor = Cursors.SizeAll
            Exit Sub
        End If
        If MouseLeftDown And CtrlDown Then
            Me.Cursor = MoveCursor
        End If
        CtrlDown = False
    End Sub

    Private Sub RunPluralCode(ByRef str As String)
        Dim i As Integer
        ' die(a,b) deletes the listed variables. The text between "die(" and the closing ")" or
        ' ");" is kept; for "die(a,b);" (9 characters), Mid from position 5 for 3 characters gives
        ' "a,b".
        If str.StartsWith("die(") Then
            Dim j As Integer
            If str.EndsWith(");") Then
                str = Mid(str, 5, str.Length - 6)
            ElseIf str.EndsWith(")") Then
                str = Mid(str, 5, str.Length - 5)
            Else
                RichTextBox_express.AppendText(vbCrLf & "命令有误")
                GoTo SetSelection
            End If
            Dim array1() As String = str.Split(",")
            ' j counts the live entries, so each search only looks at variables that have not
            ' already been removed.
            j = PluralRunData.Length
            For Each str In array1
                i = j
                While i > 0
                    i -= 1
                    If PluralRunData(i).Name = str Then Exit While
                End While
                ' The search stops at 0 whether ans matched or nothing matched, so an unknown name
                ' resets ans to 0 rather than deleting anything.
                If i = 0 Then
                    '回复第一个变量为Ans
                    PluralRunData(0).Real = 0
                    PluralRunData(0).Imag = 0
                ElseIf i > 0 Then
                    ' Removes entry i by shifting every later entry down one place and shrinking
                    ' the live count j.
                    j -= 1
                    While i < j
                        PluralRunData(i).Real = PluralRunData(i + 1).Real
                        PluralRunData(i).Imag = PluralRunData(i + 1).Imag
                        PluralRunData(i).Name = PluralRunData(i + 1).Name
                        i += 1
                    End While
                End If
            Next
            ' If nothing was removed the array is left alone; otherwise it is cut to j entries
            ' (upper bound j - 1).
            If j >= PluralRunData.Length Then Exit Sub
            j -= 1
            ReDim Preserve PluralRunData(j)
            Exit Sub
        End If

        ' While History is set, each command except die(...) is appended to the HistoryPlural
        ' file.
        If History <> "" Then
            My.Computer.FileSystem.WriteAllText(HistoryPlural, vbCrLf & str, True)
        End If
        Dim j1 As Integer
        j1 = str.IndexOf("=")
        Dim name As String
        Dim express As String
        IsDispConstant = True '常量的计算与显示.
        If j1 = -1 Then '如果没有输入等号.
            '使用的是表达式的直接运算.
            name = "ans" '将结果给Ans
            ' A bare built-in function name opens its help page instead of being evaluated.
            If FunctionPluralName.ToLower.IndexOf("|" & str & "|") <> -1 Then
                OpenHelp(str)
                Exit Sub
            End If
            express = str
        Else
            If j1 = str.Length - 1 Then Exit Sub
            name = Mid(str, 1, j1)
            ' Names are rejected if they are a constant, a built-in function, or not a whole match
            ' of [a-z][a-z0-9_]*, or if they are the whole match of sk followed by digits.
            If name = "i" Or name = "e" Or name = "pi" Or name = "inf" Then
                RichTextBox_express.AppendText(vbCrLf & "禁用的变量名称:" & name & ",因为此名称是特殊的常量.")
                GoTo SetSelection
            End If
            If FunctionPluralName.ToLower.IndexOf("|" & name & "|") <> -1 Then
                RichTextBox_express.AppendText(vbCrLf & "禁用的变量名称:" & name & ",因为此名称是程序内置的函数名.")
                GoTo SetSelection
            End If

            Dim reg As New Regex("[a-z][a-z0-9_]*")
            '过滤用户输入的特殊变量名称.
            If reg.IsMatch(name) = False Then
                RichTextBox_express.AppendText(vbCrLf & "错误的变量名称!")
                GoTo SetSelection
            End If
            If reg.Match(name).Value <> name Then
                RichTextBox_express.AppendText(vbCrLf & "错误的变量名称!")
                GoTo SetSelection
            End If

            reg = New Regex("sk[0-9]+")
            If reg.IsMatch(name) AndAlso reg.Match(name).Value = name Then
                RichTextBox_express.AppendText(vbCrLf & "禁用的变量名称!")
                GoTo SetSelection
            End If

            ' Takes everything after the first "=" as the expression.
            express = Mid(str, j1 + 2, str.Length - j1 - 1)
        End If

        Dim k As Integer
        '先过滤末尾多余的空格字符与分号.

        k = express.Length

        ' Strips trailing semicolons and spaces; any semicolon found turns off echoing of the
        ' result.
        While k > 0
            If express.EndsWith(";") Then
                k -= 1
                IsDispConstant = False
                express = Mid(express, 1, k)
            ElseIf express.EndsWith(" ") Then
                k -= 1
                express = Mid(express, 1, k)
            Else
                Exit While
            End If
        End While
        If express = "" Then Exit Sub
        express = express.Replace("×", "*").Replace("÷", "/")
        express = RegReplace(express, "\bπ\b", "pi")

        ' Finds a number directly before "(" (the lookahead keeps the bracket) so it can be
        ' rewritten as an implied product.
        Dim reg1 As New Regex("\b[\d\.]+(?=\()")
        If reg1.IsMatch(express) Then express = reg1.Replace(express, AddressOf ReplaceData) '将2(3,2)修改为2*(3,2)
        ' Finds a number or "(" directly after ")", using a lookbehind, for the same kind of
        ' rewrite.
        reg1 = New Regex("(?<=\))([\d\.]+|\()") '将(3,2)5修改为(3,2)*5
        If reg1.IsMatch(express) Then express = reg1.Replace(express, AddressOf ReplaceData2)
        ' The word boundaries make only a standalone e or pi change, so names such as exp are left
        ' alone.
        reg1 = New Regex("\be\b")
        If reg1.IsMatch(express) Then express = reg1.Replace(express, AddressOf replaceE)
        reg1 = New Regex("\bpi\b")
        If reg1.IsMatch(express) Then express = reg1.Replace(express, AddressOf replacePi) 'pi

        ' The parser's array has one extra slot: variables are copied into indexes 1 to Length,
        ' and index 0 is left as the ReDim makes it.
        i = PluralRunData.Length '变量的数量
        '需要将这些变量的值输入到解析器
        ReDim Run_Function.PluralData(i)
        While i > 0
            Run_Function.PluralData(i) = PluralRunData(i - 1)
            i -= 1
        End While

        'inf*i => smsg
        reg1 = New Regex("\binf\*i\b")
        ' Writing inf*i as a product would not give a pure infinite imaginary value, so the text
        ' is replaced by a temporary variable smsg whose imaginary part is +infinity.
        If reg1.IsMatch(express) Then
            i = PluralRunData.Length + 1
            ReDim Preserve Run_Function.PluralData(i)
            Run_Function.PluralData(i) = New Plural
            Run_Function.PluralData(i).Name = "smsg"
            Run_Function.PluralData(i).Imag = Double.PositiveInfinity
            express = reg1.Replace(express, "smsg")
        End If

        Dim RealPart As Double, ImagPart As Double
        If Run_Function.PluralRunMain(express, RealPart, ImagPart) = False Then
            RichTextBox_express.AppendText(vbCrLf & "表达式有误!")
        ElseIf Double.IsNaN(RealPart) Or Double.IsNaN(ImagPart) Then
            RichTextBox_express.AppendText(vbCrLf & "计算出现非数字的情况,请注意检查表达式是否出现除0的情形")
        Else
            '将数据赋值给变量
            i = PluralRunData.Length - 1
            While i >= 0
                If name = PluralRunData(i).Name Then Exit While
                i -= 1
            End While
            If i = -1 Then
                '新建一个变量名称
                i = PluralRunData.Length
                ReDim Preserve PluralRunData(i)
                PluralRunData(i) = New Plural
                PluralRunData(i).Name = name
            End If
            PluralRunData(i).Real = RealPart
            PluralRunData(i).Imag = ImagPart
            ' Formats the echo. A value with zero imaginary part prints as a real ("x = 3"), a
            ' zero real part prints as an imaginary ("x = 2i"), and otherwise the sign of the
            ' imaginary part becomes the joining operator; for example, Real 1 and Imag -2 give "x
            ' = 1 - 2i".
            If ImagPart = 0 Then
                If RealPart = Double.PositiveInfinity Then
                    name &= " = inf"
                ElseIf RealPart = Double.NegativeInfinity Then
                    name &= " = -inf"
                Else
                    name &= " = " & RealPart.ToString
                End If
            ElseIf RealPart = 0 Then
                If ImagPart = Double.PositiveInfinity Then
                    name &= " = inf*i"
                ElseIf ImagPart = Double.NegativeInfinity Then
                    name &= " = -inf*i"
                Else
                    name &= " = " & ImagPart.ToString & "i"
                End If
            Else
                If RealPart = Double.PositiveInfinity Then
                    name &= " = inf"
                ElseIf RealPart = Double.NegativeInfinity Then
                    name &= " = -inf"
                Else
                    name &= " = " & RealPart.ToString
                End If

                If ImagPart = Double.PositiveInfinity Then
                    name &= " + inf*i"
                ElseIf ImagPart = Double.NegativeInfinity Then
                    name &= " - inf*i"
                ElseIf ImagPart > 0 Then
                    name &= " + " & ImagPart.ToString & "i"
                Else
                    name &= " - " & (-ImagPart).ToString & "i"
                End If
            End If
            If IsDispConstant Then
                RichTextBox_express.AppendText(vbCrLf & name)
            End If
        End If
SetSelection:
        ' Every path that reaches here, including the error messages, leaves the caret at the end
        ' of the console.
        RichTextBox_express.SelectionStart = RichTextBox_express.TextLength
    End Sub

    Private Sub OpenHelp(ByVal f As String)
        Dim timer1 As Timer

        ' Maps aliases to help topic names; any other name ending in "2" loses that digit, so
        ' atan2 opens the atan topic.
        If f = "lg" Then
            f = "log10"
        ElseIf f = "ln" Then
            f = "log"
        ElseIf f = "ei" Then
            f = "ExponentialIntegral"
        ElseIf f = "logarithmicintegral" Then
            f = "li"
        Else
            If f.EndsWith("2") Then f = Mid(f, 1, f.Length - 1)
        End If
        Dim FormaNew As FormHelp
        FormaNew = New FormHelp
        FormaNew.BackColor = Me.BackColor
        FormaNew.TopMost = Me.TopMost
        FormaNew.SetText = "算式解析\" & f
        ' Instead of opening the help form here, the method stores it in ObjForma and starts a 24
        ' ms timer whose Tick event goes to TimerTick.
        timer1 = New System.Windows.Forms.Timer
        timer1.Interval = 24
        ObjForma = FormaNew
        AddHandler timer1.Tick, AddressOf TimerTick
        timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Returns a fixed literal for e whatever the match is; replacePi does the same for pi.
    ''' </summary>
    Private Function replaceE(ByVal temp As System.Text.RegularExpressions.Match) As String
        replaceE = "2.71828182845905"
    End Function

    Private Function replacePi(ByVal temp As System.Text.RegularExpressions.Match) As String
        replacePi = "3.14159265358979"
    End Function

    Private Sub 粘贴ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 粘贴ToolStripMenuItem12.Click
        ' Pastes the clipboard text through Paste_Rich, so the highlighting rules apply.
        Paste_Rich(RichTextBox_express, Clipboard.GetText, True)
    End Sub

    Private Sub Paste_Rich(ByRef RichObj As RichTextBox, ByVal s As String, ByRef IsUp As Boolean)
        ' Text of up to 10000 characters is pasted into the hidden highlight box, which holds a
        ' copy of the target's RTF, so it can be recoloured there.
        If IsHighlightF = True AndAlso s.Length <= 10000 Then
            CopyRtf(RichObj, Me.RichTextBox_HighlightFunction)
            Me.RichTextBox_HighlightFunction.SelectionStart = RichObj.SelectionStart
            Me.RichTextBox_HighlightFunction.SelectionLength = RichObj.SelectionLength
            Me.RichTextBox_HighlightFunction.SelectedText = s
            Dim StartLine As Integer
            Dim EndLine As Integer
            Dim TextStart As Integer
            Dim LineCount As Integer
            ' The lines to recolour run from the line where the paste started to the line where
            ' the caret ended up after the insert.
            StartLine = Me.RichTextBox_HighlightFunction.GetLineFromCharIndex(RichObj.SelectionStart)
            EndLine = Me.RichTextBox_HighlightFunction.GetLineFromCharIndex(Me.RichTextBox_HighlightFunction.SelectionStart)
            TextStart = Me.RichTextBox_HighlightFunction.SelectionStart
            LineCount = Me.RichTextBox_HighlightFunction.Lines.Count
            If StartLine >= 0 And EndLine >= 0 And EndLine < LineCount And StartLine <= EndLine Then
                HighlitRichTextBox(Me.RichTextBox_HighlightFunction, RichObj, StartLine, EndLine)
                ' After the recoloured RTF is copied back, the caret is set to the end of the
                ' pasted text.
                RichObj.SelectionStart = TextStart
                Exit Sub
            End If
        End If
        ' PopIsTrue stays set only while the plain insert runs.
        PopIsTrue = True

        RichObj.SelectedText = s
        PopIsTrue = False
    End Sub

    Public Sub HighlitRichTextBox(ByRef obj As RichTextBox, ByRef objTo As RichTextBox, ByVal StartLine As Integer, ByVal EndLine As Integer)
        ' The pattern matches, in order, a // comment to the end of the line, a quoted string
        ' without ";" or a quote inside it, an unterminated quote, and (ignoring case) an
        ' identifier directly followed by "(". These get the colours HighlightC, HighlightN and
        ' HighlightF, by their first characters.
        Dim reg As New Regex("//.*|""[^;""]*""|""[^;""]*|(?i)\b[a-z][a-z\d]*(?=\()")
        Dim i As Integer
        Dim match As Match
        ' Clamps EndLine to the last existing line.
        If obj.Lines.Count <= EndLine Then EndLine = obj.Lines.Count - 1
        Dim temp As String
        Try
            While StartLine <= EndLine
                i = obj.GetFirstCharIndexFromLine(StartLine)
                temp = obj.Lines(StartLine)
                obj.SelectionStart = i
                ' Each line is first reset to the console's normal text colour, so old highlights
                ' do not survive an edit.
                obj.SelectionLength = temp.Length
                obj.SelectionColor = Me.RichTextBox_math1.ForeColor

                For Each match In reg.Matches(temp)
                    RichTextBox_HighlightFunction.SelectionStart = match.Index + i
                    RichTextBox_HighlightFunction.SelectionLength = match.Length
                    If match.Value.StartsWith("""") Then
                        RichTextBox_HighlightFunction.SelectionColor = HighlightC
                    ElseIf match.Value.StartsWith("//") Then
                        RichTextBox_HighlightFunction.SelectionColor = HighlightN
                    Else
                        RichTextBox_HighlightFunction.SelectionColor = HighlightF
                    End If
                Next
                StartLine += 1

            End While
            ListBox1.Focus()
            ' IsHighlightF is turned off and PopIsTrue is set while the RTF is copied back, and
            ' both are restored afterwards; any exception skips the copy, and focus still returns
            ' to objTo.
            PopIsTrue = True
            IsHighlightF = False
            Application.DoEvents()
            CopyRtf(obj, objTo)
            Application.DoEvents()
            IsHighlightF = True
            PopIsTrue = False
        Catch ex As Exception

        End Try
        objTo.Focus()

    End Sub

    Private Sub 复制ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem12.Click
        RichTextBox_express.Copy()
    End Sub

    Private Sub 剪切ToolStripMenuItem12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 剪切ToolStripMenuItem12.Click
        RichTextBox_express.Cut()
    End Sub

End Class
