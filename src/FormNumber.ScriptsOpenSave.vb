' Backs a calculator form's scripting, file and view commands. Matrix commands read operands from
' the Math1 matrix table and write results back through MathIndex and 显示矩阵, while expression-only
' results go into the SymsMath symbol table through SymIndex and DispSyms. Script text is cleaned,
' split into statements and handed one at a time to RunMyCode, RunPluralCode or RunProgramCode.
' Files are opened into and saved from RichTextBox_math1, with RichTextBox_HighlightFunction as a
' scratch box. SaveAsHtml briefly puts colour strings into the History, HistoryPlural and CodePath
' fields so that SaveAsHtml_Call can read them, then puts the old values back.
Imports System.Text.RegularExpressions
Imports System.Text

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Solves a Kakuro grid held in matrix variables. UpData is required, while DownData and Ret
    ''' are optional and must have the same shape; when omitted, their integer grids stay all zero
    ''' from ReDim. On success the solved grid is stored in the matrix variable name_ and displayed.
    ''' </summary>
    Private Sub Kakuro(ByVal UpData As String, ByVal DownData As String, ByVal Ret As String, ByVal name_ As String)
        Dim UpK(0, 0) As Integer
        Dim DownK(0, 0) As Integer
        Dim RetK(0, 0) As Integer
        Dim K(0, 0) As Double
        Dim I, J, M, N As Integer
        I = GetMathIndex(UpData)
        If I = -1 Then
            DispContant("无法识别的矩阵变量:" & UpData)
            Exit Sub
        End If
        ' Math1().m is the row count. Columns come from the element count: a 3x4 matrix gives
        ' K.Length 12, N = 12 \ 3 - 1 = 3, M becomes 2, so each grid is ReDim'd to (2, 3), that is
        ' 3x4.
        M = Math1(I).m
        Math1(I).GetK(K)
        N = K.Length \ M - 1
        M -= 1
        ReDim DownK(M, N)
        ReDim RetK(M, N)
        ReDim UpK(M, N)
        ' DoubleToInteger fills UpK and returns False when a value cannot be held as an integer,
        ' which aborts the command before any solving.
        If Run_Function.DoubleToInteger(K, M, N, UpK) = False Then
            DispContant("矩阵变量" & UpData & "里的数据超出范围")
            Exit Sub
        End If
        If DownData <> "" Then
            I = GetMathIndex(DownData)
            If I = -1 Then
                DispContant("无法识别的矩阵变量:" & DownData)
                Exit Sub
            End If
            ' M was already reduced to a last index, so the row count is compared against M + 1. K
            ' still holds the first matrix here, so its length is the reference size.
            If Math1(I).m <> M + 1 Or Math1(I).K1.Length <> K.Length Then
                DispContant("矩阵变量" & UpData & "与" & DownData & "维数不一致")
                Exit Sub
            End If
            Math1(I).GetK(K)
            If Run_Function.DoubleToInteger(K, M, N, DownK) = False Then
                DispContant("矩阵变量" & DownData & "里的数据超出范围")
                Exit Sub
            End If
        End If
        If Ret <> "" Then
            I = GetMathIndex(Ret)
            If I = -1 Then
                DispContant("无法识别的矩阵变量:" & Ret)
                Exit Sub
            End If
            If Math1(I).m <> M + 1 Or Math1(I).K1.Length <> K.Length Then
                DispContant("矩阵变量" & UpData & "与" & Ret & "维数不一致")
                Exit Sub
            End If
            Math1(I).GetK(K)
            If Run_Function.DoubleToInteger(K, M, N, RetK) = False Then
                DispContant("矩阵变量" & Ret & "里的数据超出范围")
                Exit Sub
            End If
        End If
        ' The Boolean result is turned into a 1/0 flag in I, and the branch below tests that flag.
        If Run_Function.Kakuro(RetK, DownK, UpK, M, N) Then
            I = 1
        Else
            I = 0
        End If
        If I <> 1 Then
            DispContant("本Kakuro数独无解或者其本身就不满足Kakuro数独格式要求！")
        Else
            ' K is reused as the output buffer; it has the same shape as RetK because every loaded
            ' matrix passed the size check.
            For I = 0 To M
                For J = 0 To N
                    K(I, J) = RetK(I, J)
                Next
            Next
            ' MathIndex, unlike GetMathIndex, is not checked for -1 here. M is turned back from a
            ' last index into the row count before it is stored.
            I = MathIndex(name_)
            M += 1
            Math1(I).m = M
            Math1(I).SetK(K)
            显示矩阵(K, M, I)
        End If
    End Sub

    ''' <summary>
    ''' Runs the given lines in a hidden command shell and shows the collected output. Any argument
    ''' that matches a symbol name is first replaced by that symbol's stored text.
    ''' </summary>
    Private Sub Cmd(ByVal comment() As String)
        Dim Line As String, I, Index As Integer
        Dim p As Process = Nothing
        Dim Output As String = Nothing
        Try
            p = New Process
            I = comment.Length
            ' Walks the arguments from last to first, replacing symbol names with SymsMath(1,
            ' Index) in place.
            Do While I > 0
                I -= 1
                Index = GetSymIndex(comment(I))
                If Index > -1 Then comment(I) = SymsMath(1, Index)
            Loop
            p.StartInfo.CreateNoWindow = True
            ' Both streams are redirected so commands can be written and output read back. This
            ' requires UseShellExecute = False.
            p.StartInfo.RedirectStandardInput = True
            p.StartInfo.RedirectStandardOutput = True
            p.StartInfo.UseShellExecute = False
            p.StartInfo.FileName = "cmd.exe"
            p.Start()
            For I = 0 To comment.Length - 1
                p.StandardInput.WriteLine(comment(I))
            Next
            ' "exit" ends the shell so that standard output reaches end of stream. WaitForExit
            ' caps the wait at 10 seconds after reading.
            p.StandardInput.WriteLine("exit")
            ' Blank lines are dropped. A line with ">" after its first character is treated as a
            ' prompt echo: a blank line goes before it, and the text before ">" is replaced by
            ' "Cmd:". For example, "C:\>dir" gives IndexOf 3, Mid(Line, 4, 4) = ">dir", so the
            ' line shows as "Cmd:>dir".
            Do While Not p.StandardOutput.EndOfStream
                Line = p.StandardOutput.ReadLine
                If Line <> "" Then
                    I = Line.IndexOf(">")
                    If I > 0 Then
                        Output &= vbCrLf
                        Line = "Cmd:" & Mid(Line, I + 1, Line.Length - I)
                    End If
                    Output = Output & vbCrLf & Line
                End If
            Loop
            p.WaitForExit(10000)
            DispContant(Output)
        Catch ex As Exception
            ' Any failure starting or talking to the process gives one generic message. Finally
            ' still disposes the process.
            DispContant("cmd命令执行出错")
        Finally
            If p IsNot Nothing Then p.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Works with a polynomial of degree n_ of kind type_. With no x, GetPoly's textual form is
    ''' stored as symbol name_. With x, the polynomial is evaluated at a scalar, or at each element
    ''' of a matrix variable, and the result is stored as matrix name_.
    ''' </summary>
    Private Sub PolyGet(ByVal n_ As String, ByVal x As String, ByVal type_ As String, ByVal name_ As String)
        Dim Index, N As Integer
        Try
            ' CInt accepts any numeric text it can convert. Only negative degrees are rejected
            ' explicitly.
            N = CInt(n_)
            If N < 0 Then
                DispContant("次方参数必须是非负整数")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant(n_ & "数据无法识别")
            Exit Sub
        End Try
        Dim I, J, M, Cols As Integer
        Dim K(,) As Double
        Dim Value As Double
        If x = "" Then
            x = Run_Function.GetPoly(N, 1, type_, 0, False)
            Index = SymIndex(name_)
            SymsMath(1, Index) = x
            DispSyms(Index)
        Else
            ' K starts as 1x1 for the scalar branch. In that branch M is never assigned and stays
            ' 0, so the M += 1 below yields a 1-row result.
            K = New Double(0, 0) {}
            Index = GetMathIndex(x)
            If Index > -1 Then
                M = Math1(Index).m
                ' Here the column count uses floating division and CInt, unlike the integer
                ' division used elsewhere. For a 2x3 matrix this gives 6 / 2 - 1 = 2.
                Cols = CInt(Math1(Index).K1.Length / M - 1)
                M -= 1
                ReDim K(M, Cols)
                For I = 0 To M
                    For J = 0 To Cols
                        Value = Math1(Index).K1(I, J)
                        ' GetPoly's return value is ignored in evaluation mode. What gets stored
                        ' is whatever Value holds after the call.
                        Run_Function.GetPoly(N, 1, type_, Value, True)
                        K(I, J) = Value
                    Next
                Next
            Else
                Try
                    Value = CDbl(x)
                Catch ex As Exception
                    DispContant(x & "数据无法识别")
                    Exit Sub
                End Try
                Run_Function.GetPoly(N, 1, type_, Value, True)
                K(0, 0) = Value
            End If
            Index = MathIndex(name_)
            M += 1
            Math1(Index).m = M
            Math1(Index).SetK(K)
            显示矩阵(K, M, Index)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as PolyGet, but with an extra numeric parameter r_. Type_ selects the GetPoly
    ''' kind: 1, 2 and 3 map to "17", "18" and "19", and -1 maps to "-1".
    ''' </summary>
    Private Sub PolyGet2(ByVal n_ As String, ByVal r_ As String, ByVal x_ As String, ByVal name_ As String, ByVal Type_ As Integer)
        Dim I, Index, J, M As Integer
        Dim N As Double
        Dim Cols As Integer
        Dim R As Double
        Try
            ' N is a Double but is filled through CInt, and every later use converts it back with
            ' CInt(N).
            N = CInt(n_)
            If N < 0 Then
                DispContant("第一个参数必须是不小于0的整数")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第一个参数必须是不小于0的整数")
            Exit Sub
        End Try
        Try
            R = CDbl(r_)
        Catch ex As Exception
            DispContant("第二个参数必须是数据变量")
            Exit Sub
        End Try
        Dim K(,) As Double
        Dim Value As Double
        ' With no third argument, n_ is reused to hold the generated expression text, which
        ' becomes the value of symbol name_.
        If x_ = "" Then
            If Type_ = 1 Then
                n_ = Run_Function.GetPoly(CInt(N), R, "17", 1, False)
            ElseIf Type_ = 2 Then
                n_ = Run_Function.GetPoly(CInt(N), R, "18", 1, False)
            ElseIf Type_ = 3 Then
                n_ = Run_Function.GetPoly(CInt(N), R, "19", 1, False)
            ElseIf Type_ = -1 Then
                n_ = Run_Function.GetPoly(CInt(N), R, "-1", 1, False)
            End If
            Index = SymIndex(name_)
            SymsMath(1, Index) = n_
            DispSyms(Index)
        Else
            Index = GetMathIndex(x_)
            K = New Double(0, 0) {}
            If Index = -1 Then
                Try
                    Value = CDbl(x_)
                Catch ex As Exception
                    DispContant("第三个参数无法识别:" & x_)
                    Exit Sub
                End Try
                If Type_ = 1 Then
                    Run_Function.GetPoly(CInt(N), R, "17", Value, True)
                ElseIf Type_ = 2 Then
                    Run_Function.GetPoly(CInt(N), R, "18", Value, True)
                ElseIf Type_ = 3 Then
                    Run_Function.GetPoly(CInt(N), R, "19", Value, True)
                ElseIf Type_ = -1 Then
                    Run_Function.GetPoly(CInt(N), R, "-1", Value, True)
                End If
                K(0, 0) = Value
                ' Unlike PolyGet, the scalar branch sets the row count explicitly to 1.
                M = 1
            Else
                M = Math1(Index).m
                Cols = Math1(Index).K1.Length \ M - 1
                M -= 1
                ReDim K(M, Cols)
                For I = 0 To M
                    For J = 0 To Cols
                        Value = Math1(Index).K1(I, J)
                        If Type_ = 1 Then
                            Run_Function.GetPoly(CInt(N), R, "17", Value, True)
                        ElseIf Type_ = 2 Then
                            Run_Function.GetPoly(CInt(N), R, "18", Value, True)
                        ElseIf Type_ = 3 Then
                            Run_Function.GetPoly(CInt(N), R, "19", Value, True)
                        ElseIf Type_ = -1 Then
                            Run_Function.GetPoly(CInt(N), R, "-1", Value, True)
                        End If
                        K(I, J) = Value
                    Next
                Next
                ' Restores M from a last row index to the row count stored in Math1().m.
                M += 1
            End If
            Index = MathIndex(name_)
            Math1(Index).m = M
            Math1(Index).SetK(K)
            显示矩阵(K, M, Index)
        End If
    End Sub

    ''' <summary>
    ''' Match evaluator that normalises one bracket literal "[...]" into a single-line form whose
    ''' rows are separated by "|". Using "|" keeps the later statement split on ";" from cutting a
    ''' matrix apart. Example: "[1 2\n3 4]" becomes "[1 2;3 4]", then "[1,2;3,4]", then "[1,2|3,4]".
    ''' </summary>
    Private Function RunMyCode_Call1(ByVal temp As Match) As String
        Dim s As String = temp.Value.Replace(vbLf, ";")
        s = RegReplace(s, " *, *", ",")
        ' Spaces between two number-like tokens act as column separators. A following "-" or "."
        ' also counts as a token start, so "1 -2" becomes "1,-2".
        s = RegReplace(s, "(?<=[a-z\d_]) +(?=[a-z\d\.-])", ",")
        s = RegReplace(s, ";+", "|").Replace(" ", "")
        ' A bracket that opens or closes with a row break would otherwise leave an empty first or
        ' last row; the stray "|" is dropped.
        If s.StartsWith("[|") Then s = "[" & Mid(s, 3, s.Length - 2)
        If s.EndsWith("|]") Then s = Mid(s, 1, s.Length - 2) & "]"
        Return s
    End Function

    ''' <summary>
    ''' Splits code into statements and runs each through RunMyCode in order. When IsF is False, f
    ''' may be a symbol name, whose text is used, or a file path, whose contents are used; each
    ''' statement then gets a trailing ";".
    ''' </summary>
    Private Sub RunMyCode_(ByVal f As String, ByRef IsF As Boolean, ByRef e As KeyEventArgs)
        ' The full-width enumeration comma is treated as an ordinary comma before any parsing.
        f = f.Replace("、", ",")
        Dim Comments() As String
        Dim I As Integer
        If Not IsF Then
            I = GetSymIndex(f)
            If I > -1 Then f = SymsMath(1, I)
            If My.Computer.FileSystem.FileExists(f) Then f = My.Computer.FileSystem.ReadAllText(f, Encoding.Default)
        End If
        Dim m As Match
        Dim Reg As Regex
        Dim Code As String = StrConvSK(f)
        ' Comments are stripped before brackets are rewritten. "." does not cross a line break, so
        ' each "//" only removes the rest of its own line.
        Reg = New Regex("//.*")
        Code = Reg.Replace(Code, "")
        Reg = New Regex("\[[^]]+]")
        Code = Reg.Replace(Code, AddressOf RunMyCode_Call1)
        Code = Code.Replace(" ", "")
        ' Each match is one statement: an optional target (a bracket literal or a name, followed
        ' by "="), then a bracket literal or text up to ";" or a line break. The empty alternatives
        ' let empty matches through, and those are skipped below.
        Reg = New Regex("(\[[^]]+]\=|[a-z][a-z\d_]*\=|)(\[[^]]+]|[^;\r\n]+)(;|)")
        ' The regex's empty alternatives allow empty matches. The array is sized to all matches,
        ' and unfilled slots stay Nothing.
        I = Reg.Matches(Code).Count
        If I = 0 Then Exit Sub
        I -= 1
        ReDim Comments(I)
        I = 0
        For Each m In Reg.Matches(Code)
            ' Turns "|" back into ";" so matrix rows reach RunMyCode in their usual form.
            If m.Value <> " " Then
                Comments(I) = m.Value.Replace("|", ";")
                I += 1
            End If
        Next
        I = 0
        ' IsRunMulComment is True while more statements follow and is cleared just before the last
        ' one runs. A single statement never sets it.
        If Comments.Length > 1 Then IsRunMulComment = True
        Do While I < Comments.Length
            ' DoEvents lets the form repaint and handle input between statements of a long script.
            Application.DoEvents()
            If I = Comments.Length - 1 Then IsRunMulComment = False
            ' In Visual Basic, Nothing compares equal to "", so unfilled slots and empty matches
            ' are skipped.
            If Comments(I) <> "" Then
                If IsF Then
                    RunMyCode(Comments(I), e)
                Else
                    RunMyCode(Comments(I) & ";", e)
                End If
            End If
            I += 1
        Loop
    End Sub

    ''' <summary>
    ''' Sets CodePath. An existing path is taken as is. For a new path, writability is tested by
    ''' creating and deleting an empty file. If that fails, the user picks a folder and the first
    ''' free numbered name is used: with 1.vb and 2.vb present, 3.vb is chosen.
    ''' </summary>
    Private Sub GetCode(ByVal path As String)
        If My.Computer.FileSystem.FileExists(path) Then
            CodePath = path
        Else
            Try
                My.Computer.FileSystem.WriteAllText(path, "", False)
                My.Computer.FileSystem.DeleteFile(path)
                CodePath = path
            Catch ex As Exception
                Dim Folder As New FolderBrowserDialog
                ' If the folder dialog is cancelled, CodePath keeps its previous value, and the
                ' message is shown only when that value is not empty.
                If Folder.ShowDialog = Windows.Forms.DialogResult.OK Then
                    path = Folder.SelectedPath & "\"
                    Dim I As Integer = 1
                    Do While My.Computer.FileSystem.FileExists(path & I.ToString & ".vb")
                        I += 1
                    Loop
                    CodePath = path & I.ToString & ".vb"
                End If
            End Try
        End If
        If CodePath <> "" Then DispContant("设置代码文件路径成功[本设置只生效一次]:" & CodePath)
    End Sub

    ''' <summary>
    ''' Runs a chosen script file through RunProgramCode.
    ''' </summary>
    Private Sub ToolStripMenuItem15_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem15.Click
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.Filter = "*.txt|*.txt|*.*|*.*"
        If openFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            RunProgramCode(openFileDialog1.FileName, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Runs a chosen file line by line through RunPluralCode, after removing spaces, lowercasing
    ''' and removing "//" comments.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.Filter = "*.txt|*.txt|*.*|*.*"
        If openFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Lines() As String
            Dim Code As String = My.Computer.FileSystem.ReadAllText(openFileDialog1.FileName, Encoding.Default)
            Code = Code.Replace(" ", "")
            Code = StrConvSK(Code).ToLower
            ' Comments are removed while line breaks still exist. Once lines are joined with ";",
            ' a "//" would swallow the rest of the file.
            Dim Reg As New Regex("//.*")
            Code = Reg.Replace(Code, "")
            Reg = New Regex("\n")
            Code = Reg.Replace(Code, ";")
            ' Blank lines become runs of ";", which collapse to one so that Split yields no empty
            ' statements. A file that reduces to a single ";" runs nothing.
            Reg = New Regex(";{2,}")
            Code = Reg.Replace(Code, ";")
            If Code.EndsWith(";") Then Code = Mid(Code, 1, Code.Length - 1)
            If Code.StartsWith(";") Then
                If Code.Length <= 1 Then Exit Sub
                Code = Mid(Code, 2, Code.Length - 1)
            End If
            Lines = Code.Split(";")
            For I = 0 To Lines.Length - 1
                RunPluralCode(Lines(I))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns a 1-row matrix holding the product of each column. n is ByRef and is decremented, so
    ''' the caller's variable ends one below the column count passed. Example: [[1,2,3],[4,5,6]]
    ''' with n = 3 gives m = 1 and the result [4,10,18].
    ''' </summary>
    Private Function ColMul(ByRef A(,) As Double, ByRef n As Integer) As Double(,)
        '对每一列数进行连乘 得1被n列矩阵
        Dim m As Integer, B As Double
        m = A.Length \ n - 1 : n -= 1 : ColMul = New Double(0, n) {}
        For j = 0 To n
            B = A(0, j)
            For i = 1 To m
                B = B * A(i, j)
            Next i
            DirectCast(ColMul, Double(,))(0, j) = B
        Next j
    End Function
    ''' <summary>
    ''' Saves the selected text, or the whole text when the selection is blank ignoring spaces. The
    ''' format follows the chosen extension: RTF, HTML via SaveAsHtml, otherwise plain text. The
    ''' default name is built from the date and Environment.TickCount.
    ''' </summary>
    Private Sub ToolStripMenuItem18_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem19.Click
        Dim saveFileDialog1 As New SaveFileDialog
        saveFileDialog1.Filter = "*.rtf|*.rtf|*.txt|*.txt|*.html|*.html"
        saveFileDialog1.FileName = "Data" & Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Environment.TickCount.ToString
        If saveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            If RichTextBox_math1.SelectedText.Replace(" ", "") <> "" Then
                If saveFileDialog1.FileName.ToLower.EndsWith(".rtf") Then
                    ' SaveFile writes a whole control, so the selection is first put alone into
                    ' the scratch box.
                    RichTextBox_HighlightFunction.Text = ""
                    RichTextBox_HighlightFunction.SelectedText = RichTextBox_math1.SelectedText
                    RichTextBox_HighlightFunction.SaveFile(saveFileDialog1.FileName)
                ElseIf saveFileDialog1.FileName.ToLower.EndsWith(".html") Then
                    SaveAsHtml(RichTextBox_math1.SelectedText, saveFileDialog1.FileName)
                Else
                    My.Computer.FileSystem.WriteAllText(saveFileDialog1.FileName, RichTextBox_math1.SelectedText, False, Encoding.Default)
                End If
            Else
                If saveFileDialog1.FileName.ToLower.EndsWith(".rtf") Then
                    RichTextBox_math1.SaveFile(saveFileDialog1.FileName)
                ElseIf saveFileDialog1.FileName.ToLower.EndsWith(".html") Then
                    SaveAsHtml(RichTextBox_math1.Text, saveFileDialog1.FileName)
                Else
                    My.Computer.FileSystem.WriteAllText(saveFileDialog1.FileName, RichTextBox_math1.Text, False, Encoding.Default)
                End If
            End If
            Run_Function.GotoFileAndSelectFile(saveFileDialog1.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Writes text as an HTML fragment, with strings, comments and function-call names coloured
    ''' when IsHighlightF is on. The three colour strings go into History, HistoryPlural and
    ''' CodePath because SaveAsHtml_Call has only the Match parameter; the fields get their previous
    ''' values back before the file is written.
    ''' </summary>
    Public Sub SaveAsHtml(ByVal s As String, ByRef FilePath As String)
        Dim History_ As String = History, HistoryPlural_ As String = HistoryPlural
        Dim CodePath_ As String = CodePath
        History = GetHtmlColor(HighlightC.ToArgb)
        HistoryPlural = GetHtmlColor(HighlightF.ToArgb)
        CodePath = GetHtmlColor(HighlightN.ToArgb)
        ' Matches a "//" comment to end of line, a quoted string that may be unclosed and cannot
        ' cross ";", or an identifier immediately followed by "(". The inline (?i) makes the
        ' identifier part case-insensitive.
        Dim Reg As New Regex("//.*|""[^;""]*""|""[^;""]*|(?i)\b[a-z][a-z\d]*(?=\()")
        ' &, < and > become placeholder pairs before highlighting, so the "<F=" tags that
        ' SaveAsHtml_Call inserts are not escaped. After highlighting, the placeholders become
        ' entities and "<F=" is expanded to a FONT tag.
        s = s.Replace("&", "￥^")
        s = s.Replace("<", "$^")
        s = s.Replace(">", "-^")
        Dim Code As String = ""
        If IsHighlightF Then
            Code = Reg.Replace(s, AddressOf SaveAsHtml_Call)
        Else
            Code = s
        End If
        Code = Code.Replace("$^", "&lt;") : Code = Code.Replace("-^", "&gt;") : Code = Code.Replace("￥^", "&amp;")
        Code = Code.Replace(vbTab, "&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp")
        Code = Code.Replace(" ", "&nbsp")
        Code = Code.Replace("<F=", "<FONT color=""")


        s = "<P style=""MARGIN:0cm 0cm 0pt"">"
        ' Each line break starts a new zero-margin paragraph. The whole fragment is wrapped in a
        ' Div carrying the box's font and a FONT tag in its fore colour.
        Code = s & Code.Replace(vbLf, s)
        s = "<Div style=""MARGIN:0cm 0cm 0pt;FONT-FAMILY:" & RichTextBox_math1.Font.FontFamily.Name & ";FONT-SIZE:" & RichTextBox_math1.Font.Size.ToString & "pt;"">"
        Code = s & "<meta http-equiv=""content-type"" content=""text/html;charset=gbk""/><FONT color=""" & GetHtmlColor(RichTextBox_math1.ForeColor.ToArgb) & """>" & _
        Code & "</FONT></Div>"
        History = History_
        HistoryPlural = HistoryPlural_
        CodePath = CodePath_
        My.Computer.FileSystem.WriteAllText(FilePath, Code, False, Encoding.Default)
    End Sub
    ''' <summary>
    ''' Drops the alpha byte and pads the hex value to six digits. Color.Red (&amp;HFFFF0000) gives
    ''' &amp;HFF0000 and "#FF0000", and &amp;H0000FF gives "FF", padded to "#0000FF".
    ''' </summary>
    Public Function GetHtmlColor(ByVal ColorValue As Integer) As String
        Dim Color As Integer = ColorValue And &HFFFFFF
        GetHtmlColor = Hex$(Color)
        GetHtmlColor = "#" & StrDup(6 - GetHtmlColor.Length, "0") & GetHtmlColor
    End Function
    ''' <summary>
    ''' Chooses the colour by how the match begins: a quote uses the string colour held in History,
    ''' "//" uses the comment colour held in CodePath, and anything else is a function name using
    ''' HistoryPlural.
    ''' </summary>
    Private Function SaveAsHtml_Call(ByVal temp As Match) As String
        Dim colorc As String = ""
        If temp.Value.StartsWith("""") Then
            colorc = History
        ElseIf temp.Value.StartsWith("//") Then
            colorc = CodePath
        Else
            colorc = HistoryPlural
        End If
        Return "<F=" & colorc & """>" & temp.Value & "</FONT>"
    End Function
    ''' <summary>
    ''' Maps a size index from 0 to 11 to a point size. Any other index, including a negative one,
    ''' gives 42.
    ''' </summary>
    Public Function GetFontSize(ByRef i As Integer) As Single
        If i = 0 Then Return 7.5
        If i = 1 Then Return 9
        If i = 2 Then Return 10.5
        If i = 3 Then Return 12
        If i = 4 Then Return 14.25
        If i = 5 Then Return 15
        If i = 6 Then Return 15.75
        If i = 7 Then Return 18
        If i = 8 Then Return 21.75
        If i = 9 Then Return 24
        If i = 10 Then Return 26.25
        If i = 11 Then Return 36
        Return 42
    End Function
    ''' <summary>
    ''' Opens a file into RichTextBox_math1. If the selected text is an existing file path, it is
    ''' used without a dialog. When its extension does not appear in the filter string, the file is
    ''' passed to an external opener and the method returns.
    ''' </summary>
    Private Sub ToolStripMenuItem19_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem18.Click
        Dim openFileDialog1 As New OpenFileDialog
        openFileDialog1.Filter = "*.txt;*.rtf;*.html;*.htm|*.txt;*.rtf;*.html;*.htm|*.*|*.*"
        If My.Computer.FileSystem.FileExists(RichTextBox_math1.SelectedText) Then
            openFileDialog1.FileName = RichTextBox_math1.SelectedText
            Dim Extension As String = My.Computer.FileSystem.GetFileInfo(openFileDialog1.FileName).Extension.ToLower
            If openFileDialog1.Filter.IndexOf(Extension) = -1 Then
                System.Diagnostics.Process.Start("xdg-open", """" & openFileDialog1.FileName & """")
                Exit Sub
            End If
        Else
            If openFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            ' PopIsTrue is set only on the dialog path and is cleared at the end on every path
            ' that reaches it.
            PopIsTrue = True
        End If
        Try

            Dim Extension As String = My.Computer.FileSystem.GetFileInfo(openFileDialog1.FileName).Extension.ToLower
            If Extension = ".rtf" Then
                ' RTF is loaded into the scratch box and copied across, with IsHighlightF cleared
                ' during the copy and then restored.
                RichTextBox_HighlightFunction.LoadFile(openFileDialog1.FileName)
                If IsHighlightF = True Then
                    IsHighlightF = False
                    CopyRtf(RichTextBox_HighlightFunction, RichTextBox_math1)
                    IsHighlightF = True
                Else
                    CopyRtf(RichTextBox_HighlightFunction, RichTextBox_math1)
                End If
            Else
                If Extension = ".html" Or Extension = ".htm" Then
                    ' Extension is reused to hold the file's text from here on.
                    Extension = Run_Function.OpenHtml(openFileDialog1.FileName)
                Else
                    Extension = My.Computer.FileSystem.ReadAllText(openFileDialog1.FileName, Encoding.Default)
                End If
                If IsHighlightF = True Then
                    ' Highlighting runs only for non-empty text under 10000 characters; larger
                    ' text is assigned with the flag briefly cleared.
                    If Extension.Length < 10000 And Extension <> "" Then
                        RichTextBox_HighlightFunction.Text = Extension
                        HighlitRichTextBox(RichTextBox_HighlightFunction, RichTextBox_math1, 0, RichTextBox_HighlightFunction.Lines.Count - 1)
                    Else
                        IsHighlightF = False
                        RichTextBox_math1.Text = Extension
                        IsHighlightF = True
                    End If
                Else
                    RichTextBox_math1.Text = Extension
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("错误:" & ex.Message, "打开文件出错")
        End Try
        PopIsTrue = False
    End Sub
    ''' <summary>
    ''' Shows the matrix pane and places the arrow label at the last character's height plus
    ''' ArrowTop, never above RichTextBox3. When Reg_Judge_IsOK is set, the form and its title
    ''' buttons are painted red.
    ''' </summary>
    Public Sub Button_Matrix_Click(sender As System.Object, e As System.EventArgs) Handles Button_Matrix.Click
        Button_Matrix.Enabled = False : Button_Express.Enabled = True
        ListBox2.Hide() : RichTextBox_express.Hide()
        RichTextBox_math1.Show()
        Label_Jiantou.Top = RichTextBox_math1.GetPositionFromCharIndex(RichTextBox_math1.TextLength).Y + ArrowTop
        If Label_Jiantou.Top < RichTextBox3.Top Then Label_Jiantou.Top = RichTextBox3.Top
        SetApplicationBackColor(MatrixBack)
        If Reg_Judge_IsOK Is Nothing = False Then
            Me.BackColor = Color.Red
            Button_Close.BackColor = Me.BackColor
            Button_Min.BackColor = Me.BackColor
            Button_Express.BackColor = Me.BackColor
            Button_Matrix.BackColor = Me.BackColor
            Button_topan.BackColor = Me.BackColor
            Button_Close.BackColor = Me.BackColor
            Button_Max.BackColor = Me.BackColor
        End If
        RichTextBox_math1.Focus()
    End Sub

    ''' <summary>
    ''' Shows the expression pane, mirroring Button_Matrix_Click, with the arrow clamped the same
    ''' way and PluralBack as the background.
    ''' </summary>
    Private Sub Button_Express_Click(sender As System.Object, e As System.EventArgs) Handles Button_Express.Click
        Button_Matrix.Enabled = True : Button_Express.Enabled = False
        ListBox1.Hide() : RichTextBox_express.Show()
        RichTextBox_math1.Hide()
        Label_Jiantou.Top = RichTextBox_express.GetPositionFromCharIndex(RichTextBox_express.TextLength).Y + ArrowTop
        If Label_Jiantou.Top < RichTextBox3.Top Then Label_Jiantou.Top = RichTextBox3.Top
        SetApplicationBackColor(PluralBack)
        RichTextBox_express.Focus()
    End Sub

End Class
