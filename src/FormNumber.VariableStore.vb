' Keeps three stores of named values: matrices in Math1, symbolic expressions in SymsMath (row 0
' holds the name, row 1 the content, one column per name) and complex numbers in PluralRunData.
' ReadMatrixVariable parses lowercased text with matrix{, symbol{ and plural{ blocks and sends
' each assignment to SymToMatrix_, SymIndex or PluralIndex. A name lives in either Math1 or
' SymsMath: SymIndex and MathIndex move it across by copying the last entry into its slot and
' shrinking the array. RunCode wraps user text in a module Test, compiles it with VBCodeProvider
' and invokes Test.Main. Errors and results reach the user through DispContant, and two close
' animations fade the form.
Imports System.Threading
Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When True, StrConvSK turns full-width characters into their narrow forms before parsing;
    ''' while False, text passes through unchanged.
    ''' </summary>
    Private IsUseCov As Boolean '输入资料时只考虑半角的数学符号


    ''' <summary>
    ''' Fades opacity in 16 steps and shrinks the form in 16*4 = 64 sub-steps on the UI thread,
    ''' using Sleep plus DoEvents to keep painting. Example: Width 600, MinW 100 gives Gb = 400
    ''' (600*2/3); 600-400 = 200 is not below 100, so Gb stays 400, and each sub-step takes 400/64 =
    ''' 6.25, stored as Integer 6.
    ''' </summary>
    Public Sub CloseForm(ByRef Obj As Form, ByRef MinW As Integer, ByRef MinH As Integer) '窗体关闭时的动态效果
        ' LoadOrCloseTime is the total animation time in milliseconds; at 100 or less the form
        ' closes with no effect.
        If LoadOrCloseTime <= 100 Then Exit Sub '时间必需大于100毫秒才开始动画
        Dim j, k, 依次Gb, ActTime As Integer
        Dim am As Double = 2 / 3
        Dim Opacity_ As Double
        依次Gb = 16
        Dim tyg As Integer = 4 '每隔几次显示更新控件
        ActTime = tyg * 依次Gb

        Dim H1 As Integer '窗体Gb量
        Dim Gb As Integer = Obj.Width * am
        ' Clamps the shrink so the final width stays at least MinW; a form already narrower than
        ' MinW is not shrunk sideways.
        If Obj.Width - Gb < MinW Then
            If Obj.Width >= MinW Then
                Gb = Obj.Width - MinW
            Else
                Gb = 0
            End If
        End If

        '设置为自动根据宽度变化幅度按比例改变高度,如果最小高度为-1,则表示自动计算高度
        If MinH = -1 Then
            ' Height shrinks in proportion to width, using Gb before it is divided per step:
            ' Height 300, Width 600, Gb 400 gives H1 = 200.
            H1 = Obj.Height * 1.0 * Gb / Obj.Width
        Else
            H1 = Obj.Height * am '窗体Gb量
            If Obj.Height - H1 < MinH Then
                If Obj.Height >= MinH Then
                    H1 = Obj.Height - MinH
                Else
                    H1 = 0
                End If
            End If
        End If

        ' Per-sub-step amounts are rounded to Integer, so the total shrink can differ slightly
        ' from the target (6*64 = 384 instead of 400).
        Gb = Gb / ActTime
        H1 = H1 / ActTime

        ' Opacity falls by an equal share each outer step, so it ends near zero after the 16th
        ' step.
        Opacity_ = Obj.Opacity / 依次Gb '窗体透明度Gb量
        ' Delay per sub-step: LoadOrCloseTime 640 gives 640 \ 64 = 10 ms.
        Dim ActTime2 As Integer = LoadOrCloseTime \ ActTime '控件的窗体大小延时
        Application.DoEvents()
        ' Any exception during the animation is swallowed, so closing continues.
        Try
            For j = 1 To 依次Gb '窗体透明度Gb量
                Obj.Opacity -= Opacity_
                For k = 1 To tyg '控件的窗体大小Gb量
                    Obj.Width -= Gb
                    Obj.Height -= H1
                    Application.DoEvents()
                    Thread.Sleep(ActTime2) '延时
                    Application.DoEvents()
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fade-only variant with no resizing: 16 opacity steps, each followed by a pause of
    ''' LoadOrCloseTime \ 16 ms.
    ''' </summary>
    Public Sub CloseForm2(ByRef Obj As Form) '窗体关闭时的动态效果
        If LoadOrCloseTime <= 100 Then Exit Sub '时间必需大于100毫秒才开始动画
        Dim j, 依次Gb As Integer
        Dim tyg As Double = 2 / 3

        依次Gb = 16
        Dim Opacity_ As Double = Obj.Opacity / 依次Gb '窗体透明度Gb量

        Dim ActTime2 As Integer = LoadOrCloseTime \ 依次Gb '控件的窗体大小延时
        Application.DoEvents()
        Try
            For j = 1 To 依次Gb '窗体透明度Gb量
                Obj.Opacity -= Opacity_
                Application.DoEvents()
                Thread.Sleep(ActTime2) '延时
                Application.DoEvents()
            Next
        Catch ex As Exception

        End Try

    End Sub

    Public Function StrConvSK(ByVal s As String) As String '输入资料时只考虑半角的数学符号
        If IsUseCov Then
            Return StrConv(s, vbNarrow)
        Else
            Return s
        End If
    End Function

    ''' <summary>
    ''' Appends a new line and then the text to RichTextBox_math1, but only while IsDispConstant is
    ''' set; PopIsTrue is raised for the duration of the update.
    ''' </summary>
    Public Sub DispContant(ByVal Contant As String) '添加表达式运算结果代码
        PopIsTrue = True
        If IsDispConstant Then
            RichTextBox_math1.AppendText(vbCrLf) '加入一行空行
            ' Text longer than 10000 characters skips highlighting and takes the plain path.
            If IsHighlightF AndAlso Contant.Length <= 10000 Then '字符大于1万个高亮行就行了
                CopyRtf(RichTextBox_math1, RichTextBox_HighlightFunction) '复制富文本
                ' The RTF is copied to RichTextBox_HighlightFunction so the new text can be added
                ' there; FS is the line at the current caret, and together with the line after
                ' appending it bounds the range passed to HighlitRichTextBox.
                Dim FS As Integer = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_math1.SelectionStart)
                RichTextBox_HighlightFunction.AppendText(Contant)
                HighlitRichTextBox(RichTextBox_HighlightFunction, RichTextBox_math1, FS, RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_HighlightFunction.SelectionStart))
                ' The helper box now holds the same content, so its length puts the caret at the
                ' end of RichTextBox_math1.
                RichTextBox_math1.SelectionStart = RichTextBox_HighlightFunction.TextLength
            Else '不需要高亮,直接添加就可以了
                '添加表达式运算结果代码
                RichTextBox_math1.SelectionColor = RichTextBox_math1.ForeColor
                RichTextBox_math1.AppendText(Contant)
            End If
        End If
        PopIsTrue = False
    End Sub

    ''' <summary>
    ''' True when a definition file for the name exists (Matrix\name.txt, VBNET\name.txt or
    ''' VBNET\name.vb under DefineFunction), otherwise looks the name up in the pipe-separated list.
    ''' </summary>
    Private Function FunctionName(ByVal name_ As String) As Boolean '检查一个变量是否在函数名列表中
        Dim str1 As String = ApplicationDirectoryName & "DefineFunction\"
        If My.Computer.FileSystem.FileExists(str1 & "Matrix\" & name_ & ".txt") Then Return True
        If My.Computer.FileSystem.FileExists(str1 & "VBNET\" & name_ & ".txt") Then Return True
        If My.Computer.FileSystem.FileExists(str1 & "VBNET\" & name_ & ".vb") Then Return True
        ' Wrapping the name in pipes keeps "sin" from matching inside "asin"; the list is
        ' lowercased but name_ is not, so callers must pass lowercase names.
        name_ = "|" & name_ & "|"
        Dim s As String = FunctionName2()
        If s.ToLower.IndexOf(name_) > -1 Then Return True
        Return False '没有,则返回一个假值
    End Function

    ''' <summary>
    ''' Rebuilds the name list on every call: starts from FunctionNameVar and appends each
    ''' definition file's name, lowercased, with spaces removed and the extension stripped, followed
    ''' by "|". Example: "...\VBNET\My Func.vb" adds "myfunc|".
    ''' </summary>
    Private Function FunctionName2() As String
        Dim str1 As String = ApplicationDirectoryName & "DefineFunction\"
        Dim j As Integer
        Dim IpPath As String = str1 & "Matrix\"
        Dim S As String = FunctionNameVar
        If My.Computer.FileSystem.DirectoryExists(IpPath) Then
            For Each S2 As String In My.Computer.FileSystem.GetFiles(IpPath)
                ' Chr(92) is the backslash, so Mid keeps only the file name after the last path
                ' separator.
                j = InStrRev(S2, Chr(92))
                S2 = Mid(S2, j + 1, S2.Length - j).Replace(" ", "").ToLower
                If S2.EndsWith(".txt") Then
                    S2 = Mid(S2, 1, S2.Length - 4)
                    S &= S2 & "|"
                End If
            Next
        End If

        IpPath = str1 & "VBNET\"
        If My.Computer.FileSystem.DirectoryExists(IpPath) Then
            For Each S2 As String In My.Computer.FileSystem.GetFiles(IpPath)
                j = InStrRev(S2, Chr(92))
                S2 = Mid(S2, j + 1, S2.Length - j).Replace(" ", "").ToLower
                If S2.EndsWith(".txt") Then
                    S2 = Mid(S2, 1, S2.Length - 4)
                    S &= S2 & "|"
                ElseIf S2.EndsWith(".vb") Then
                    S2 = Mid(S2, 1, S2.Length - 3)
                    S &= S2 & "|"
                End If
            Next
        End If
        Return S
    End Function

    Public Sub ReadMatrixVariable(ByVal str As String) '读取配置文件中的所有变量,设置参数
        ' Lowercased and narrowed first, so every pattern below can be written in lowercase only;
        ' a standalone π becomes pi.
        str = StrConvSK(str).ToLower
        str = RegReplace(str, "\bπ\b", "pi")
        ' The greedy body runs to the last "}" in the whole text, so it can take in later blocks;
        ' the element pattern below only picks out name = [ ... ] forms.
        Dim re As New Regex("(?<=matrix{)(\n|.)+(?<=})") '创建匹配表达式,获取定义矩阵大括弧中的内容
        Dim b As Integer
        Dim a As String
        Dim M As Match
        Dim str1 As String
        Dim str2 As String
        Dim R As Regex
        Dim MR As MatchCollection
        If re.IsMatch(str) Then
            str1 = re.Match(str).Value '获取定义矩阵大括弧中的内容
            R = New Regex("[a-z][\da-z_]* *\= *\[[^\]]+\]") '定义一个矩阵赋值表达式正则
            MR = R.Matches(str1)
            For Each M In MR '
                str2 = M.Value
                b = str2.IndexOf("=")
                a = Mid(str2, 1, b).Replace(" ", "") '获取矩阵名字
                ' Skips past "[" and drops the closing "]". Example: "a = [1 2\n3 4]" has "[" at
                ' index 4, so b = 6 and Mid(…, 6, 7) gives "1 2\n3 4".
                b = str2.IndexOf("[") + 2
                str2 = Mid(str2, b, str2.Length - b)
                ' Runs of spaces collapse to one so each gap becomes a single comma: "1 2\n3 4"
                ' becomes "1,2;3,4".
                Do While str2.IndexOf("  ") > -1
                    str2 = str2.Replace("  ", " ")
                Loop
                str2 = str2.Replace(" ", ",").Replace(Chr(10), ";")
                str2 = Run_Function.Trim_(str2)
                SymToMatrix_(str2, a)
            Next
        End If

        ' Lazy match that stops at the first "}" opening a line, so a symbol block must be closed
        ' by "}" at the start of a line.
        re = New Regex("(?<=symbol{)(\n|.)+?(?<=\n})") '创建匹配表达式,获取定义符号大括弧中的内容
        If re.IsMatch(str) Then
            str1 = re.Match(str).Value
            R = New Regex("[a-z][\da-z_]* *\=.+") '定义一个符号赋值表达式正则
            MR = R.Matches(str1)
            For Each M In MR
                str2 = M.Value
                b = str2.IndexOf("=")
                a = Mid(str2, 1, b).Replace(" ", "") '获取符号名
                ' Keeps everything after "=". Example: "s = x+1" gives b = 2 and Mid(…, 4, 4) = "
                ' x+1", which Trim_ then trims.
                str2 = Mid(str2, b + 2, str2.Length - b - 1)
                str2 = Run_Function.Trim_(str2)
                ' SymIndex returns the symbol's column, creating it or moving the name out of
                ' Math1 first; row 1 of that column holds the content.
                b = SymIndex(a)
                SymsMath(1, b) = str2 '设置符号内容赋值
            Next
        End If

        re = New Regex("(?<=plural{)(\n|.)+(?<=})") '创建匹配表达式,获取定义复数大括弧中的内容
        Dim Complex_R, Complex_I As Double
        If re.IsMatch(str) Then
            str1 = re.Match(str).Value
            ' e and pi become numeric literals before complex parsing, so they work as constants
            ' inside values.
            str1 = RegReplace(str1, "\be\b", "2.71828182845905")
            str1 = RegReplace(str1, "\bpi\b", "3.14159265358979")
            R = New Regex("[a-z][\da-z_]* *\=.+") '定义一个复数赋值表达式正则
            MR = R.Matches(str1)
            For Each M In MR '
                str2 = M.Value
                b = str2.IndexOf("=")
                a = Mid(str2, 1, b).Replace(" ", "") '获取复数名字
                ' The names i, pi and e are reserved and are never stored as complex variables.
                If (a <> "i") And (a <> "pi") And (a <> "e") Then
                    str2 = Mid(str2, b + 2, str2.Length - b - 1).Replace(" ", "")
                    ' Only a successful parse is stored; the first out argument is saved as Real
                    ' and the second as Imag, so this pairing must follow PluralRunMain's
                    ' parameter order.
                    If Run_Function.PluralRunMain(str2, Complex_I, Complex_R) Then
                        b = PluralIndex(a) '将配置文件中的复数设置进去
                        PluralRunData(b).Real = Complex_I
                        PluralRunData(b).Imag = Complex_R
                    End If
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Builds one matrix from text. Rows are split by ";" or newlines and elements by "," or
    ''' spaces. An element may be a number, inf, -inf or the name of an existing matrix, which is
    ''' spliced in as a block. The first pass counts the columns of the first row, the second checks
    ''' that every row has that count and sums the row heights, and the third fills Data.
    ''' </summary>
    Private Sub GetMatrix(ByVal comment As String, ByVal name_ As String)
        comment = StrConvSK(comment)
        ' Normalizes separators: "1  2 ;3, 4" becomes "1 2;3,4" and later "1,2;3,4".
        Do While comment.IndexOf("  ") <> -1
            comment = comment.Replace("  ", " ")
        Loop
        Do While comment.IndexOf(";;") <> -1
            comment = comment.Replace(";;", ";")
        Loop
        comment = comment.Replace(" ,", ",")
        comment = comment.Replace(", ", ",")
        comment = comment.Replace(Chr(10), ";")
        comment = comment.Replace("; ", ";")
        comment = comment.Replace(" ;", ";")

        Try
            Dim Yz1() As String, g1, M, i, n, ik, i1, i2 As Integer, Data(,) As Double, a1 As Integer
            ' Only one leading or trailing space or semicolon is removed at each end.
            If comment.EndsWith(" ") Then comment = Mid(comment, 1, comment.Length - 1)
            If comment.EndsWith(";") Then comment = Mid(comment, 1, comment.Length - 1)
            If comment.StartsWith(";") Then comment = Mid(comment, 2, comment.Length - 1)
            If comment.StartsWith(" ") Then comment = Mid(comment, 2, comment.Length - 1)

            comment = comment.Replace(" ", ",")

            M = 0
            n = 0
            ik = 0
            i1 = 0
            Dim Arr1() As String = comment.Split(Chr(59))
            ' Scratch array: CDbl into it rejects non-numeric tokens by throwing, and GetK later
            ' fills it with a block's data.
            Dim Arr3(,) As Double = New Double(0, 0) {}

            Yz1 = Arr1(0).Split(",")
            ' GetMathIndex returns -1 for anything that is not a matrix, and such a token is
            ' treated as a number; n is the height of the row's first element.
            i = GetMathIndex(Yz1(0))
            If i = -1 Then '说明第一个表达式是常量
                If Yz1(0) = "inf" Then
                    Arr3(0, 0) = Double.PositiveInfinity
                ElseIf Yz1(0) = "-inf" Then
                    Arr3(0, 0) = Double.NegativeInfinity
                Else
                    Arr3(0, 0) = CDbl(Yz1(0))
                End If
                n = 1
            Else
                n = Math1(i).m
            End If
            M = 0  '检查第一行计算列数
            For g1 = 0 To Yz1.Length - 1
                i = GetMathIndex(Yz1(g1))

                If i = -1 Then
                    ' A scalar next to a multi-row block is invalid; CDbl("") throws, and the
                    ' Catch reports the message.
                    If n > 1 Then
                        Arr3(0, 0) = CDbl("")
                    End If
                    If Yz1(g1) = "inf" Then
                        Arr3(0, 0) = Double.PositiveInfinity
                    ElseIf Yz1(g1) = "-inf" Then
                        Arr3(0, 0) = Double.NegativeInfinity
                    Else
                        Arr3(0, 0) = CDbl(Yz1(g1))
                    End If
                    M += 1
                Else
                    ' Every block in a row must have the same row count; each adds K1.Length \ n
                    ' columns. Example: "A,5" with A 1x3 gives M = 3 + 1 = 4.
                    If n <> Math1(i).m Then
                        DispContant("矩阵变量维数有误")
                        Exit Sub
                    End If
                    M += Math1(i).K1.Length \ n
                End If
            Next

            For a1 = 0 To Arr1.Length - 1  '计算矩阵行数和列数
                Yz1 = Arr1(a1).Split(",")
                ik = 0
                i = GetMathIndex(Yz1(0))
                If i = -1 Then
                    n = 1
                    If Yz1(0) = "inf" Then
                        Arr3(0, 0) = Double.PositiveInfinity
                    ElseIf Yz1(0) = "-inf" Then
                        Arr3(0, 0) = Double.NegativeInfinity
                    Else
                        Arr3(0, 0) = CDbl(Yz1(0))
                    End If
                Else
                    n = Math1(i).m
                End If
                For g1 = 0 To Yz1.Length - 1  '检查一行中的数据列数是否相等
                    i = GetMathIndex(Yz1(g1))
                    If i = -1 Then
                        If n > 1 Then
                            Arr3(0, 0) = CDbl("")
                        End If
                        If Yz1(g1) = "inf" Then
                            Arr3(0, 0) = Double.PositiveInfinity
                        ElseIf Yz1(g1) = "-inf" Then
                            Arr3(0, 0) = Double.NegativeInfinity
                        Else
                            Arr3(0, 0) = CDbl(Yz1(g1))
                        End If
                        ik += 1
                    Else
                        If n <> Math1(i).m Then
                            Arr3(0, 0) = CDbl("")
                        End If
                        ik += Math1(i).K1.Length \ n
                    End If
                Next
                ' Each row must match the first row's column count; otherwise the error is shown
                ' and no variable changes.
                If M <> ik Then
                    DispContant("矩阵变量维数有误")
                    Exit Sub
                End If
                ' i1 sums the row heights. Example: "A;B" with A 2x4 and B 1x4 gives i1 = 3.
                i1 += n
            Next

            ' Counts become upper bounds for ReDim, so 3 rows by 4 columns gives Data(2, 3).
            i1 -= 1
            M -= 1
            ReDim Data(i1, M) '创建一个二维的数组
            i1 = 0
            For a1 = 0 To Arr1.Length - 1
                Yz1 = Arr1(a1).Split(",")
                M = 0
                For g1 = 0 To Yz1.Length - 1
                    i = GetMathIndex(Yz1(g1))
                    If i = -1 Then
                        If Yz1(g1) = "inf" Then
                            Data(i1, M) = Double.PositiveInfinity
                        ElseIf Yz1(g1) = "-inf" Then
                            Data(i1, M) = Double.NegativeInfinity
                        Else
                            Data(i1, M) = CDbl(Yz1(g1))
                        End If
                        i2 = 1
                        M += 1
                    Else
                        n = Math1(i).m
                        i2 = n
                        Math1(i).GetK(Arr3)
                        ' After GetK, Arr3 is read as n rows of ik columns and copied into Data at
                        ' row i1 and column M.
                        ik = Arr3.Length \ n
                        For n1 = 0 To n - 1
                            For n2 = 0 To ik - 1
                                Data(i1 + n1, n2 + M) = Arr3(n1, n2)
                            Next
                        Next
                        M += ik
                    End If
                Next
                ' i2 is the height of the row's elements, which the checks above made equal, so i1
                ' moves to the next block row.
                i1 += i2
            Next
            ' Every name in Names receives the same Data; MathIndex creates or resets the entry,
            ' and m becomes the total row count.
            For g1 = 0 To Names.Length - 1
                a1 = MathIndex(Names(g1))
                Math1(a1).m = i1 '设置变量的行数
                Math1(a1).SetK(Data) '设置变量的数据
                显示矩阵(Data, i1, a1)
            Next
        Catch ex As Exception
            DispContant("错误的数据:" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the full paths whose lowercased path ends with Extion and resizes Files to them.
    ''' Example: a.txt, b.vb and c.txt with ".txt" give [c.txt, a.txt] and 2.
    ''' </summary>
    Private Function GetFilesFromDirectory(ByVal DirectoryPath As String, ByVal Extion As String, ByRef Files() As String) As Integer
        '从指定的目录中读取指定的扩展名文件,返回文件数量
        If Not My.Computer.FileSystem.DirectoryExists(DirectoryPath) Then Return 0
        If My.Computer.FileSystem.GetFiles(DirectoryPath).Count = 0 Then Return 0
        Dim ArrP = My.Computer.FileSystem.GetFiles(DirectoryPath).ToArray
        Dim maxp As Integer = ArrP.Length - 1
        Dim j, i, k As Integer
        j = 0
        Extion = Extion.ToLower
        If maxp = 0 Then
            If ArrP(0).ToLower.EndsWith(Extion) Then
                ReDim Files(0)
                Files(0) = ArrP(0)
                Return 1
            Else
                Return 0
            End If
        End If
        ReDim Files(maxp)

        ' Non-matching entries are blanked in both arrays; ArrP holds lowercase copies for
        ' comparison, and Files keeps the original spelling.
        For j = 0 To maxp
            Files(j) = ArrP(j)
            ArrP(j) = ArrP(j).ToLower
            If Not ArrP(j).EndsWith(Extion) Then
                ArrP(j) = ""
                Files(j) = ""
            End If
        Next
        '将扩展名不同和文件名为空的文件移至文件此时最后一个
        For j = 0 To maxp - 1
            k = j + 1
            For i = k To maxp
                If ArrP(j) < ArrP(i) Then
                    DirectoryPath = ArrP(j) : ArrP(j) = ArrP(i) : ArrP(i) = DirectoryPath
                    DirectoryPath = Files(j) : Files(j) = Files(i) : Files(i) = DirectoryPath
                End If
            Next
        Next
        ' Trims the trailing blanks; if all were blank, the array stays as it was and the check
        ' below returns 0.
        j = Files.Length
        Do While j > 0
            j -= 1
            If Files(j) <> "" Then
                ReDim Preserve Files(j)
                Exit Do
            End If
        Loop
        If Files(0) = "" Then Return 0
        Return Files.Length
    End Function

    ''' <summary>
    ''' SymsMath is (1, n), so Length \ 2 is the column count; the search runs from the last column
    ''' down to 1, so column 0 is never matched.
    ''' </summary>
    Private Function GetSymIndex(ByVal name_ As String) As Integer
        Dim i As Integer = SymsMath.Length \ 2
        Do While i > 1
            i -= 1
            If SymsMath(0, i) = name_ Then
                Return i
            End If
        Loop
        Return -1
    End Function

    Public Function GetMathIndex(ByVal name_ As String) As Integer   '获取一个数学表达式的索引
        Dim i As Integer
        ' "ans" reports -1 when it is currently a symbol; otherwise it maps to slot 0, which the
        ' reverse search below never reaches.
        If name_ = "ans" Then '检查ANS是否不是表达式,而是一个符号,先检查是否是符号
            i = GetSymIndex(name_)
            If i <> -1 Then Return -1
            Return 0
        End If

        i = Math1.Length

        ' Searching from the end means the most recent entry wins if a name appears twice.
        Do While i > 1 '从后面逐一寻找与名字相同,但是最后一个
            i -= 1
            If Math1(i).Name = name_ Then
                Return i
            End If
        Loop
        Return -1 '越界返回-1

    End Function

    ''' <summary>
    ''' Returns the SymsMath column for a name. If the name is a matrix, the last matrix is copied
    ''' into its slot, Math1 shrinks by one, and a new symbol column is appended. Indices held for
    ''' that last matrix are stale afterwards.
    ''' </summary>
    Public Function SymIndex(ByVal Name_ As String) As Integer  '获取一个符号的索引,如果不存在就创建它
        Dim i As Integer
        If Name_ <> "ans" Then
            i = GetMathIndex(Name_) '获取一个表达式的索引,如果不存在,是符号中的,则返回-1
        Else
            i = -1 '因为 ans是一个特殊操作函数,所以在这里这样理解
        End If
        If i = -1 Then
            i = GetSymIndex(Name_)
            If i = -1 Then
                ' Names are columns because ReDim Preserve can only grow the last dimension; the
                ' new column's content stays empty until the caller sets row 1.
                i = SymsMath.Length \ 2
                ReDim Preserve SymsMath(1, i)
                SymsMath(0, i) = Name_
            End If
        Else
            '将表达式中的这一项和最后一项调换
            Dim MaxInt As Integer = Math1.Length - 1
            If i < MaxInt Then
                Dim Arr(,) As Double = New Double(0, 0) {}
                Math1(i).m = Math1(MaxInt).m
                Math1(i).Name = Math1(MaxInt).Name
                Math1(MaxInt).GetK(Arr)
                Math1(i).SetK(Arr)
            End If
            MaxInt -= 1
            ReDim Preserve Math1(MaxInt) '删除最后一项   
            '创建代表
            i = SymsMath.Length \ 2
            ReDim Preserve SymsMath(1, i)
            SymsMath(0, i) = Name_
        End If

        Return i

    End Function

    ''' <summary>
    ''' Reverse of SymIndex. A symbol with this name is removed by moving the last column into its
    ''' place; then a new Matrix is appended. An existing matrix has its data reset to a 1x1 array,
    ''' while m is left as it was.
    ''' </summary>
    Public Function MathIndex(ByVal Name_ As String) As Integer  '获取一个表达式的索引,如果不存在就创建它
        Dim i As Integer '将符号数据全回收到矩阵实例中
        i = GetSymIndex(Name_)
        If i = -1 Then '不在符号链中,检查矩阵列表是否有这个变量
            i = GetMathIndex(Name_) '获取一个表达式的索引,如果不存在,是符号中的,则返回-1
            If i = -1 Then
                i = Math1.Length
                ReDim Preserve Math1(i)
                Math1(i) = New Matrix
                Math1(i).Name = Name_
            Else
                Math1(i).K1 = New Double(0, 0) {}
            End If
        Else
            Dim MaxInt As Integer = SymsMath.Length \ 2 - 1
            If i < MaxInt Then
                SymsMath(0, i) = SymsMath(0, MaxInt)
                SymsMath(1, i) = SymsMath(1, MaxInt)
            End If
            MaxInt -= 1
            ReDim Preserve SymsMath(1, MaxInt)
            ' The symbol "ans" is only removed here; it maps to the reserved slot 0, and no new
            ' Matrix is created.
            If Name_ = "ans" Then Return 0  '如果是符号ans,则编号为0号
            '创建代表
            i = Math1.Length
            ReDim Preserve Math1(i)
            Math1(i) = New Matrix
            Math1(i).Name = Name_
        End If
        Return i

    End Function

    ''' <summary>
    ''' Linear search from the end, including index 0; an unknown name appends a new Plural and
    ''' returns its index.
    ''' </summary>
    Public Function PluralIndex(ByRef Name_ As String) As Integer  '获取一个复数的索引,如果不存在就创建它
        Dim i As Integer = PluralRunData.Length
        Do While i > 0
            i -= 1
            If PluralRunData(i).Name = Name_ Then
                Return i
            End If
        Loop

        i = PluralRunData.Length
        ReDim Preserve PluralRunData(i)
        '创建代表
        PluralRunData(i) = New Plural
        PluralRunData(i).Name = Name_

        Return i

    End Function

    ''' <summary>
    ''' Replaces every match with ReplaceText literally: a MatchEvaluator is used, so "$" in
    ''' ReplaceText is not read as a group reference. Ans carries the text to the callback and gets
    ''' its old value back afterwards.
    ''' </summary>
    Public Function RegReplace(ByVal texts As String, ByVal RegExpression As String, ByVal ReplaceText As String) As String
        Dim R As New Regex(RegExpression)
        Dim b As String = Ans '保留ans
        Ans = ReplaceText
        texts = R.Replace(texts, AddressOf RegReplace_Call)
        Ans = b
        Return texts
    End Function

    Private Function RegReplace_Call(ByVal temp As Match) As String
        Return Ans
    End Function

    ''' <summary>
    ''' Joins numbers split by a line continuation. Example: "12 _\r\n34" finds " _" at 1-based
    ''' position 3, sees "2" before and "3" four characters after, and produces "1234". Any other "
    ''' _" is skipped by moving the search start past it.
    ''' </summary>
    Private Function RunCall(ByVal f As String) As String '判断是否是连续的换行符
        Dim v2 As String, Reg As New Regex("\d|\.")
        Dim a2, Num As Integer
        a2 = 1 : Num = 0
        Do While True
            Num = InStr(a2, f, " _")
            If Num = 0 Then Return f
            v2 = Mid(f, Num - 1, 1)
            If Reg.IsMatch(v2) Then
                v2 = Mid(f, Num + 4, 1)
                If Reg.IsMatch(v2) Then
                    v2 = Mid(f, 1, Num - 1)
                    f = Mid(f, Num + 4, f.Length - Num - 3)
                    f = v2 & f
                    a2 = Num
                    Continue Do
                End If
            End If
            a2 = Num + 3
        Loop
    End Function

    Public Function RunCode(ByVal code As String, ByRef IsTrue As Boolean) As String '运行自定义代码
        code = RunCall(code)
        ' Sign folding is textual over the whole code, string literals included: "---" becomes
        ' "+-" and then "-".
        code = code.Replace("--", "+")
        code = code.Replace("+-", "-")
        ' inf, in any case and as a whole word, becomes Double.PositiveInfinity before compiling.
        code = RegReplace(code, "(?i)\binf\b", "Double.PositiveInfinity") '替换掉小写的inf为Double的正无穷大

        ' When CodePath is set, the preprocessed user code, without RunCodeFunction, is saved once
        ' and the path is cleared.
        If CodePath <> "" Then
            My.Computer.FileSystem.WriteAllText(CodePath, code, False)
            CodePath = ""
        End If
        code &= RunCodeFunction
        ' The source becomes a Module Test holding the user code plus RunCodeFunction, so the code
        ' must define a parameterless Main whose result can go through CStr.
        Dim str As String = "Imports System.Windows.Forms" & vbCrLf & "Imports Microsoft.VisualBasic.Constants"
        str &= vbCrLf & "Imports Microsoft.VisualBasic"
        str &= vbCrLf & "Imports System" & vbCrLf & vbCrLf & "Module Test"
        str &= vbCrLf & code & vbCrLf & "End Module"
        Dim Runcode_ As String
        Try
            Dim Pro = New VBCodeProvider
            Dim Obj = New CodeDom.Compiler.CompilerParameters
            Obj.GenerateExecutable = False '是否生成执行文件
            Obj.TreatWarningsAsErrors = False
            Obj.ReferencedAssemblies.Add("System.Windows.Forms.dll") '添加引用dll
            Dim CP = Pro.CompileAssemblyFromSource(Obj, New String() {str})
            ' Compile errors are listed as "1、text", "2、text" and so on, shown through
            ' DispContant, and "" is returned whatever IsTrue is.
            If CP.Errors.HasErrors Then
                Dim Gb As Integer = 1
                str = ""
                For Each er As System.CodeDom.Compiler.CompilerError In CP.Errors
                    If er.ErrorText <> "" Then
                        str &= vbCrLf & Gb.ToString & "、" & er.ErrorText
                        Gb += 1
                    End If
                Next
                If str <> "" Then
                    str = "Error:" & str & vbCrLf
                    DispContant(str)
                Else
                    DispContant("执行命令出错,请仔细检查你的变量或者函数是否有误!")
                End If
                Return ""
            Else
                str = ""
                Dim myFunc = CP.CompiledAssembly
                ' Main is invoked as a shared method with no arguments; if Test or Main is
                ' missing, the resulting exception goes to the Catch.
                Dim runMethod_ = myFunc.GetType("Test").GetMethod("Main")
                str = CStr(runMethod_.Invoke(Nothing, Nothing))
                Runcode_ = str
            End If

        Catch ex As Exception
            ' IsTrue only decides whether runtime errors are shown; an exception thrown inside
            ' Main arrives wrapped in TargetInvocationException, so the message is the wrapper's.
            If IsTrue Then
                DispContant("运行自定义代码出错:" & ex.Message)
            End If
            Return ""
        End Try
        Return Runcode_
    End Function


End Class
