' Implements a code-editor window with two modes, command-line and VB.NET, whose fonts, colours
' and several services come from the FormNumber form. Each text change is recoloured one line at a
' time: the editor's content is passed to FormNumber.CopyRtf into the shared
' RichTextBox_HighlightFunction, the caret line is painted there, and the result is copied back
' while IsPop is -1 so the resulting TextChanged returns at once. The same handler then looks up
' the word at the caret in FunctionPop and shows ListBox_Code as a completion list, or auto-closes
' a bracket. The mode handlers load RegGreen and FunctionPop from KeyWord.sk and must run before
' any text change, which Load ensures by entering command mode. VB.NET code can be compiled in
' memory and run, or written out as an EXE, and files load and save as text, RTF, HTML or
' gzip-compressed RTF.
Imports System.CodeDom.Compiler
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Public Class FormProgram
    ''' <summary>
    ''' Set while Ctrl is held in either text box; together with MouseLeftDown it turns a
    ''' left-button drag into moving the window.
    ''' </summary>
    Dim CtrlDown As Boolean = False
    Dim MouseLeftDown As Boolean = False
    Dim MouseLocation As Point '记录鼠标位置
    Dim MeLocation As Point    '记录运行前窗体在桌面坐标
    ''' <summary>
    ''' Cursor in effect before a Ctrl+drag began, put back when Ctrl or the mouse button is
    ''' released.
    ''' </summary>
    Dim MouseCursor As Cursor

    '点击快捷圆键后在(FormNumber.RichTextBox_HighlightFunction上着色)
    Public RichTextBox_HighlightFunction As RichTextBox
    ''' <summary>
    ''' Zero-based start and length of the word being completed, saved by TextChanged and used by
    ''' ListBox_Code_DoubleClick to select that word for replacement; they are stored as strings and
    ''' converted back when assigned to the selection.
    ''' </summary>
    Dim PopStart As String
    Dim PopLength As String
    ''' <summary>
    ''' Beyond the note above: -1 makes TextChanged return at once during programmatic edits; 1 is
    ''' set just before a completion is inserted, so the following TextChanged recolours but does
    ''' not reopen the list; Load also reads it to choose how the window is shown.
    ''' </summary>
    Public IsPop As Integer               '0默认或不处理，-1不处理, 1需要处理
    ''' <summary>
    ''' Entries have the form |Name|Name|, each name bounded by bars on both sides as the completion
    ''' regex requires; it falls back to |Abs| when nothing is configured.
    ''' </summary>
    Dim FunctionPop As String             '加载启动关键字

    ''' <summary>
    ''' Path last saved to, from which Save As offers folder, name and extension. OpenFile has a
    ''' parameter of the same name that shadows it, so opening a file leaves this field unchanged.
    ''' </summary>
    Public FilePath As String

    ''' <summary>
    ''' Mode-dependent pattern: in VB.NET mode it comes from KeyWord.sk or a default matching '
    ''' comments and identifiers followed by (; in command mode it matches // comments. Colouring
    ''' tells match kinds apart by a leading ' or a trailing (.
    ''' </summary>
    Dim RegGreen As Regex
    ''' <summary>
    ''' Decides paste and open colouring, file filters, the F9 action and the comment marker; only
    ''' the two mode menu handlers change it.
    ''' </summary>
    Dim IsVbNET As Boolean = False

    '正则表达式RegI
    Dim RegRed As Regex = New Regex("(?i)[a-z][a-z\d_]+(?= *\()")   '后面是括号(函数)
    ''' <summary>
    ''' Matches from a double quote up to, but not including, the next semicolon or the line end.
    ''' </summary>
    Dim RegI As Regex = New Regex("""[^;]*")        '引号中内容

    '用于判断鼠标拖动改变窗体大小时的起始坐标
    Dim xy As Integer

    ''' <summary>
    ''' After default handling, a hit-test reply of client area (1) to message &amp;H84 is rewritten
    ''' as caption (2), so pressing anywhere on the bare form surface drags the window.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Msg = &H84 And m.Result = 1 Then
            m.Result = 2
        End If
    End Sub

    ''' <summary>
    ''' Copies fonts, colours and button images from FormNumber, then enters command mode so
    ''' RegGreen and FunctionPop exist before any typing. With IsPop 0 the form is shown through
    ''' FormNumber.OpenForm at that form's opacity; any other value only copies the opacity and
    ''' makes the form top level.
    ''' </summary>
    Private Sub FormProgram_Load(sender As Object, e As EventArgs) Handles Me.Load
        Label1.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Label1.Font.Size)
        Label2.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Label2.Font.Size)
        ListBox_Code.Font = FormNumber.ListBox1.Font
        ContextMenuStrip_RightKey.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, ContextMenuStrip_RightKey.Font.Size)
        RichTextBox_Code.ImeMode = FormNumber.RichTextBox_math1.ImeMode

        Button_Close.BackgroundImage = FormNumber.Button_Close.BackgroundImage
        Button_Max.BackgroundImage = FormNumber.Button_Max.BackgroundImage
        Button_Min.BackgroundImage = FormNumber.Button_Min.BackgroundImage
        命令行ToolStripMenuItem_Click(Nothing, Nothing)

        Me.BackColor = FormNumber.BackColor
        Me.TopMost = FormNumber.TopMost

        RichTextBox_Code.BackColor = FormNumber.RichTextBox_express.BackColor
        RichTextBox_Code.Font = FormNumber.RichTextBox_express.Font
        RichTextBox_Code.ForeColor = FormNumber.RichTextBox_express.ForeColor
        RichTextBox_HighlightFunction = FormNumber.RichTextBox_HighlightFunction

        RichTextBox_Result.BackColor = FormNumber.RichTextBox_express.BackColor
        RichTextBox_Result.Font = FormNumber.RichTextBox_express.Font
        RichTextBox_Result.ForeColor = FormNumber.RichTextBox_express.ForeColor

        If IsPop = 0 Then
            FormNumber.OpenForm(Me, FormNumber.Opacity)
        Else
            Me.Opacity = FormNumber.Opacity
            Me.TopLevel = True
        End If
        RichTextBox_Result.Font = RichTextBox_Code.Font

        RichTextBox_Code.Focus()
    End Sub

    Private Sub Button_Close_Click(sender As Object, e As EventArgs) Handles Button_Close.Click
        ' Hands the form to FormNumber.CloseForm with fixed arguments and then disposes it, so
        ' this instance cannot be shown again.
        FormNumber.CloseForm(Me, &H180, -1)
        Me.Dispose()
    End Sub

    Private Sub Button_Max_Click(sender As Object, e As EventArgs) Handles Button_Max.Click
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub Button_Min_Click(sender As Object, e As EventArgs) Handles Button_Min.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub 粘贴ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 粘贴ToolStripMenuItem.Click
        ' Pasting goes through ColorText rather than the box's own Paste, so only the clipboard
        ' text is inserted, highlighted in VB.NET mode.
        If Clipboard.ContainsText Then
            ColorText(Clipboard.GetText)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the editor's selection with s. Short VB.NET text is inserted into the highlight
    ''' box, only the lines it spans are coloured by ColorFunction, and the result is copied back
    ''' into the editor.
    ''' </summary>
    Private Sub ColorText(ByRef s As String)
        ' Text over 10,000 characters, or any text in command mode, replaces the selection
        ' uncoloured; IsPop -1 keeps TextChanged from recolouring during the insert.
        If s.Length > 10000 OrElse Not IsVbNET Then
            IsPop = -1
            RichTextBox_Code.SelectedText = s
            IsPop = 0
        Else
            FormNumber.CopyRtf(RichTextBox_Code, RichTextBox_HighlightFunction)
            RichTextBox_HighlightFunction.SelectionStart = RichTextBox_Code.SelectionStart
            RichTextBox_HighlightFunction.SelectionLength = RichTextBox_Code.SelectionLength
            RichTextBox_HighlightFunction.SelectedText = s
            Dim Rrtb1 As Integer = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_Code.SelectionStart)     '当前选择所在的行数
            Dim Rrtb2 As Integer = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_HighlightFunction.SelectionStart)
            Dim Ri As Integer = RichTextBox_HighlightFunction.SelectionStart

            Dim RMx As Integer = RichTextBox_HighlightFunction.Lines.Count
            ' An inconsistent line range falls back to the plain insert, so ColorFunction is never
            ' asked for a line beyond Lines.
            If Rrtb1 < 0 Or Rrtb2 < 0 Or Rrtb2 >= RMx Or Rrtb1 > Rrtb2 Then
                IsPop = -1
                RichTextBox_Code.SelectedText = s
                IsPop = 0
                Exit Sub
            End If

            ColorFunction(Rrtb1, Rrtb2)

            IsPop = -1
            ' The coloured copy replaces the editor's content under IsPop -1, so TextChanged does
            ' nothing for this change.
            FormNumber.CopyRtf(RichTextBox_HighlightFunction, RichTextBox_Code)
            IsPop = 0
        End If
    End Sub

    Private Sub 复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制ToolStripMenuItem.Click
        RichTextBox_Code.Copy()
    End Sub

    Private Sub 剪切ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 剪切ToolStripMenuItem.Click
        RichTextBox_Code.Cut()
    End Sub

    Private Sub 全选ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全选ToolStripMenuItem.Click
        RichTextBox_Code.SelectAll()
    End Sub

    Private Sub 清空ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 清空ToolStripMenuItem.Click
        RichTextBox_Code.Clear()
    End Sub

    Private Sub 打开ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 打开ToolStripMenuItem.Click
        Dim Open As New OpenFileDialog
        ' VB.NET mode accepts every format OpenFile handles; command mode offers only .txt besides
        ' all files.
        If IsVbNET Then
            Open.Filter = "*.data;*.html;*.htm;*.rtf;*.txt;*.vb|*.data;*.html;*.htm;*.rtf;*.txt;*.vb|*.*|*.*"
        Else
            Open.Filter = "*.txt|*.txt|*.*|*.*"
        End If

        ' A new dialog starts with an empty InitialDirectory, so the application folder is used
        ' whenever it exists.
        If Open.InitialDirectory = "" Then
            If My.Computer.FileSystem.DirectoryExists(FormNumber.ApplicationDirectoryName) Then
                Open.InitialDirectory = FormNumber.ApplicationDirectoryName
            End If
        End If

        If Open.ShowDialog = Windows.Forms.DialogResult.OK Then
            OpenFile(Open.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Colours lines n1 to n2 of the highlight box in place; callers copy the box back to the
    ''' editor afterwards. Comments become green, names before ( dark red, and other RegGreen
    ''' matches blue.
    ''' </summary>
    Public Sub ColorFunction(ByVal n1 As Integer, ByVal n2 As Integer)
        Dim Rx As Integer
        Dim Sline As String, SchPosition As Integer
        Dim RLine As Integer = RichTextBox_HighlightFunction.Lines.Count
        Dim RegexI
        If RLine > 0 And n1 >= 0 And n1 <= n2 Then
            ' Every character is first reset to the editor's fore colour, so after the call only
            ' lines n1 to n2 carry highlighting.
            RichTextBox_HighlightFunction.SelectionStart = 0
            RichTextBox_HighlightFunction.SelectionLength = RichTextBox_HighlightFunction.TextLength
            RichTextBox_HighlightFunction.SelectionColor = RichTextBox_Code.ForeColor

            ' With the default pattern, the line "x = Abs(y) ' note" matches "Abs(" at column 4,
            ' coloured dark red for three characters, and "' note", coloured green; "x" and "y"
            ' stay plain.
            For Rx = n1 To n2
                ' Lines(Rx) needs n2 to be below Lines.Count; ColorText checks this and OpenFile
                ' passes Count - 1.
                Sline = RichTextBox_HighlightFunction.Lines(Rx)
                SchPosition = RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(Rx)
                For Each RegexI In RegGreen.Matches(Sline)
                    RichTextBox_HighlightFunction.SelectionStart = RegexI.Index + SchPosition
                    RichTextBox_HighlightFunction.SelectionLength = RegexI.Length
                    If RegexI.Value.StartsWith("'") Then
                        RichTextBox_HighlightFunction.SelectionColor = Color.Green
                    ElseIf RegexI.Value.EndsWith("(") Then
                        ' The ( belongs to the match but is left in the plain colour.
                        RichTextBox_HighlightFunction.SelectionLength = RichTextBox_HighlightFunction.SelectionLength - 1
                        RichTextBox_HighlightFunction.SelectionColor = Color.DarkRed
                    Else
                        RichTextBox_HighlightFunction.SelectionColor = Color.Blue
                    End If
                Next
            Next

        End If
    End Sub


    ''' <summary>
    ''' Builds the dialog's filter and suggested name from the mode and FilePath, then writes by
    ''' extension: .rtf keeps formatting, .html is rendered, .data is compressed RTF, and anything
    ''' else is UTF-8 text.
    ''' </summary>
    Private Sub 另存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 另存ToolStripMenuItem.Click
        Dim Save As New SaveFileDialog
        Dim FilterName As String
        FilterName = "*.vb|*.vb|*.data|*.data|*.rtf|*.rtf|*.html|*.html|*.txt|*.txt"
        If Not IsVbNET Then
            FilterName = "*.txt|*.txt|*.html|*.html"
        End If
        ' Without a previous path the name is suggested: in VB.NET mode the first procedure name,
        ' otherwise a prefix plus a timestamp.
        If FilePath = "" Then
            Save.Filter = FilterName
            If My.Computer.FileSystem.DirectoryExists(FormNumber.ApplicationDirectoryName) Then
                Save.InitialDirectory = FormNumber.ApplicationDirectoryName
            End If
            If IsVbNET Then
                ' The first Function or Sub name directly followed by ( names the file with no
                ' timestamp; for "Public Function Area(r)" the suggestion is Area, and GoTo skips
                ' the timestamp step.
                Dim FunctionName As Regex = New Regex("(?i)(?<=\bFunction +)[a-z\d_]+(?=\()|(?<=\bSub +)[a-z\d_]+(?=\()")
                FilterName = FunctionName.Match(RichTextBox_Code.Text).Value
                If FilterName = "" Then
                    FilterName = "VB.NET_Code_"
                Else
                    Save.FileName = FilterName
                    GoTo MyNext
                End If
            Else
                FilterName = "Code_"
            End If
            ' Produces Prefix + year_month_day_hour_minute_second with unpadded numbers.
            Save.FileName = FilterName + Now.Year.ToString + "_" + Now.Month.ToString + "_" _
                + Now.Day.ToString + "_" + Now.Hour.ToString + "_" + Now.Minute.ToString + "_" _
                 + Now.Second.ToString
        Else
            ' With a previous path, the dialog opens in its folder with its name minus extension.
            Dim ExtName As String = FileIO.FileSystem.GetFileInfo(FilePath).Extension
            Save.InitialDirectory = FileIO.FileSystem.GetFileInfo(FilePath).DirectoryName
            Save.FileName = Mid(FileIO.FileSystem.GetFileInfo(FilePath).Name, 1, _
            FileIO.FileSystem.GetFileInfo(FilePath).Name.Length - ExtName.Length)

            If ExtName = "" Then
                Save.Filter = FilterName
            Else
                ' The old extension's pair is moved to the front. For calc.txt in VB.NET mode,
                ' "*.txt|*.txt|" is removed from the list plus a trailing bar, the final bar is
                ' trimmed, and the filter becomes "*.txt|*.txt|*.vb|*.vb|...|*.html|*.html", so
                ' .txt is preselected.
                FilterName = FilterName + "|"
                ExtName = "*" + ExtName + "|*" + ExtName + "|"
                FilterName = FilterName.Replace(ExtName, "")
                FilterName = Mid(FilterName, 1, FilterName.Length - 1)
                Save.Filter = ExtName + FilterName
            End If
        End If
MyNext:
        If Save.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Save.FileName.ToString.EndsWith(".rtf") Then
                '只有保存为rtf格式才含有文字格式代码，其它均为文本
                RichTextBox_Code.SaveFile(Save.FileName)
            ElseIf Save.FileName.ToString.EndsWith(".html") Then
                If IsVbNET Then
                    SaveHtml(Save.FileName)
                Else
                    FormNumber.SaveAsHtml(RichTextBox_Code.Text, Save.FileName)
                End If
            ElseIf Save.FileName.ToString.EndsWith(".data") Then
                ' The RTF is written to a temporary file, Run_Function.GZipCompress writes the
                ' chosen file from it, and the temporary file is deleted.
                Dim Txt As String = Path.GetTempFileName()
                My.Computer.FileSystem.WriteAllText(Txt, RichTextBox_Code.Rtf, False)
                FormNumber.Run_Function.GZipCompress(Txt, Save.FileName)
                My.Computer.FileSystem.DeleteFile(Txt)
            Else
                My.Computer.FileSystem.WriteAllText(Save.FileName, RichTextBox_Code.Text, False, Encoding.UTF8)
            End If
            ' Remembering the path makes the next Save As start from this file and extension.
            FilePath = Save.FileName
            FormNumber.Run_Function.GotoFileAndSelectFile(Save.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Regex evaluator for SaveHtml: turns each RegGreen match into a coloured span written with
    ''' the placeholder "&lt;F=", which SaveHtml expands later.
    ''' </summary>
    Private Function SaveHtml_Call(temp As Match) As String
        Dim Color As String = ""
        If temp.Value.StartsWith("'") Then
            Color = "#008000"
        Else
            If temp.Value.EndsWith("(") Then
                ' A call name gets dark red and the ( is kept outside the span: "Abs(" becomes
                ' "<F=#8B0000">Abs</FONT>(".
                Return "<F=#8B0000"">" + Mid(temp.Value, 1, temp.Length - 1) + "</FONT>("
            End If
            Color = "#0000FF"
        End If
        Return "<F=" + Color + """>" + temp.Value + "</FONT>"
    End Function

    ''' <summary>
    ''' Writes the editor text as an HTML page whose colours follow RegGreen matches in the same
    ''' three classes as ColorFunction.
    ''' </summary>
    Private Sub SaveHtml(ByVal FileName As String)
        Dim S As String = RichTextBox_Code.Text
        ' &, < and > are swapped for marker pairs before the regex pass, so the tags added by
        ' SaveHtml_Call are not escaped; the markers become entities afterwards.
        S = S.Replace("&", "￥^")
        S = S.Replace("<", "$^")
        S = S.Replace(">", "-^")
        S = RegGreen.Replace(S, AddressOf SaveHtml_Call)
        S = S.Replace("$^", "&lt;")
        S = S.Replace("-^", "&gt;")
        S = S.Replace("￥^", "&amp;")
        ' A tab becomes six non-breaking spaces and each space one, keeping indentation in the
        ' browser.
        S = S.Replace(vbTab, "&nbsp&nbsp&nbsp&nbsp&nbsp&nbsp")
        S = S.Replace(" ", "&nbsp")
        ' "<F=" is expanded only after spaces have become &nbsp, so the space inside "<FONT color"
        ' survives.
        S = S.Replace("<F=", "<FONT color=""")
        ' Every line feed starts a new zero-margin paragraph, and the text opens with one as well.
        Dim Sp As String = "<P style=""MARGIN:0cm 0cm 0pt"">"
        S = Sp + S.Replace(vbLf, Sp)
        Dim StrCode As String = "<div style=""MARGIN:0cm 0cm 0pt;FONT-FAMILY:" + _
            RichTextBox_Code.Font.FontFamily.Name + ";FONT-SIZE:" + RichTextBox_Code.Font.Size.ToString + _
            "pt;"">"
        ' The page is wrapped in a div with the editor's font family and size, the editor's fore
        ' colour is the default colour, and the file is written in the system's default ANSI
        ' encoding.
        S = StrCode + "<meta http-equiv=""content-type"" content=""text/html;charset=gbk""/><FONT color=""" + _
            FormNumber.GetHtmlColor(RichTextBox_Code.ForeColor.ToArgb) + """>" + S + "</FONT></div>"
        My.Computer.FileSystem.WriteAllText(FileName, S, False, Encoding.Default)
    End Sub

    '关于各种文本改变事件,代码改变时先执行RichTextBox_Code_TextChanged,然后执SelectionChanged

    Private Sub RichTextBox_Code_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox_Code.TextChanged
        ' Handles every edit unless IsPop is -1: recolours the caret line (up to 40,000
        ' characters), then either auto-closes a just-typed ( or offers completions for the word
        ' at the caret.
        If IsPop = -1 Then
            Exit Sub
        End If

        Dim S As String = ""      '创建空白字符串，用于判断当前单词是否合规
        Dim Rp1 As Integer        '当前选中的非无变换处
        Dim Rp2 As Integer        '当前选中的变换处末尾（前）
        Dim Rx As Integer
        Dim Rt1 As String
        Dim Ms As Match
        Dim RTb11 As Integer
        Dim Rrtb1 As Integer
        Dim Pt As Point

        ' Above 40,000 characters recolouring is skipped, but the completion step below still
        ' runs.
        If RichTextBox_Code.TextLength > 40000 Then
            ListBox_Code.Hide()
        Else
            ListBox_Code.Hide()

            ' Colouring happens in the highlight box; only the finished result is copied back into
            ' the editor.
            FormNumber.CopyRtf(RichTextBox_Code, RichTextBox_HighlightFunction)

            Rrtb1 = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_Code.SelectionStart)     '当前选择所在的行数
            Dim RMx As Integer = RichTextBox_HighlightFunction.Lines.Count

            ' Only the caret line is recoloured; if its line number is outside the box's lines,
            ' nothing is painted.
            If Rrtb1 >= 0 And Rrtb1 < RMx Then
                Dim Starts As Integer = RichTextBox_Code.SelectionStart
                Dim SchPosition As Integer = RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(Rrtb1)
                Dim Sline As String = RichTextBox_HighlightFunction.Lines(Rrtb1)
                RichTextBox_HighlightFunction.SelectionStart = SchPosition
                RichTextBox_HighlightFunction.SelectionLength = Sline.Length
                RichTextBox_HighlightFunction.SelectionColor = RichTextBox_Code.ForeColor

                ' VB.NET mode colours comments and names with FormNumber.HighlightN and
                ' HighlightF, whereas ColorFunction uses fixed green and dark red.
                If IsVbNET Then
                    For Each Ms In RegGreen.Matches(Sline)
                        RichTextBox_HighlightFunction.SelectionStart = Ms.Index + SchPosition
                        RichTextBox_HighlightFunction.SelectionLength = Ms.Length
                        If Ms.Value.StartsWith("'") Then
                            RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightN
                        ElseIf Ms.Value.EndsWith("(") Then
                            RichTextBox_HighlightFunction.SelectionLength = RichTextBox_HighlightFunction.SelectionLength - 1
                            RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightF
                        Else
                            RichTextBox_HighlightFunction.SelectionColor = Color.Blue
                        End If
                    Next
                Else
                    ' Command mode paints in layers, each overwriting the last: names before (
                    ' with HighlightF, quoted text with HighlightC, then the first // comment with
                    ' HighlightN. In sin(x) // c, "sin" gets HighlightF and "// c" HighlightN.
                    RichTextBox_HighlightFunction.SelectionStart = SchPosition
                    RichTextBox_HighlightFunction.SelectionLength = Sline.Length
                    RichTextBox_HighlightFunction.SelectionColor = FormNumber.RichTextBox_express.ForeColor
                    For Each Ms In RegRed.Matches(Sline)
                        RichTextBox_HighlightFunction.SelectionStart = Ms.Index + SchPosition
                        RichTextBox_HighlightFunction.SelectionLength = Ms.Length
                        RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightF
                    Next

                    For Each Ms In RegI.Matches(Sline)
                        RichTextBox_HighlightFunction.SelectionStart = Ms.Index + SchPosition
                        RichTextBox_HighlightFunction.SelectionLength = Ms.Length
                        RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightC
                    Next

                    If RegGreen.IsMatch(Sline) Then
                        Ms = RegGreen.Match(Sline)
                        RichTextBox_HighlightFunction.SelectionStart = Ms.Index + SchPosition
                        RichTextBox_HighlightFunction.SelectionLength = Ms.Length
                        RichTextBox_HighlightFunction.SelectionColor = FormNumber.HighlightN
                        Sline = Mid(Sline, 1, Ms.Index)
                    End If
                End If

                ' Starts was saved before the copy back and is restored after it, keeping the
                ' caret where the user typed.
                System.Windows.Forms.Application.DoEvents()
                IsPop = -1
                FormNumber.CopyRtf(RichTextBox_HighlightFunction, RichTextBox_Code)
                IsPop = 0
                RichTextBox_Code.SelectionStart = Starts
                System.Windows.Forms.Application.DoEvents()
            End If

            ' A change made by inserting a completion stops here, so the list does not pop up
            ' again for the inserted word.
            If IsPop = 1 Then
                IsPop = 0
                Exit Sub
            End If
        End If

        '所有字符段才能添加右括号或不包含(),放在括号内不添加右括号
        S = ""
        ' Rp1 starts as the zero-based caret; at the very start of the text there is no word or
        ' bracket to act on.
        Rp1 = RichTextBox_Code.SelectionStart
        If Rp1 = 0 Then
            Exit Sub
        End If

        RTb11 = RichTextBox_Code.GetFirstCharIndexOfCurrentLine               '当前行头的值
        Dim Regex1 = New Regex("[A-Za-z0-9]")

        ' Scans left while characters are letters or digits; Mid is one-based, so Mid(Text, Rp1,
        ' 1) is the character before zero-based position Rp1. For "x=ab" with the caret at 4, "b"
        ' and "a" match and "=" stops the loop with Rp1 = 2, the zero-based start of "ab".
        For Rp1 = Rp1 To RTb11 + 1 Step -1
            Rt1 = Mid(RichTextBox_Code.Text, Rp1, 1)
            If Regex1.IsMatch(Rt1) Then
            Else
                Exit For
            End If
        Next

        ' Scans right from the character at the caret; with the caret at the text end the loop
        ' does not run and Rx ends at TextLength + 1.
        For Rx = RichTextBox_Code.SelectionStart + 1 To RichTextBox_Code.TextLength
            Rt1 = Mid(RichTextBox_Code.Text, Rx, 1)
            If Regex1.IsMatch(Rt1) Then
            Else
                Exit For
            End If
        Next

        ' Length of the word around the caret: in the "x=ab" example Rx = 5, so Rp2 = 5 - 2 - 1 =
        ' 2.
        Rp2 = Rx - Rp1 - 1
        ' With no word at the caret, a just-typed ( gets a matching ) when the line stays
        ' balanced.
        If Rp2 <= 0 Then    '表示当前非单词
            If RichTextBox_Code.SelectionStart > 0 Then
                S = Mid(RichTextBox_Code.Text, RichTextBox_Code.SelectionStart, 1)
                If S = "(" Then
                    FormNumber.CopyRtf(RichTextBox_Code, RichTextBox_HighlightFunction)
                    Rrtb1 = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_Code.SelectionStart)     '当前选择所在的行数
                    If Rrtb1 < 0 Or Rrtb1 >= RichTextBox_HighlightFunction.Lines.Count Then
                        Exit Sub
                    End If

                    ' Rx is the caret's column; the current line is rebuilt with a ) inserted
                    ' there to test the result.
                    Rx = RichTextBox_Code.SelectionStart - RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(Rrtb1)
                    S = RichTextBox_HighlightFunction.Lines(Rrtb1)
                    If Rx < S.Length Then
                        S = Mid(S, 1, Rx) + ")" + Mid(S, Rx + 1, S.Length - Rx)
                    Else
                        S = S + ")"
                    End If
                    ' Innermost brackets holding only letters, digits, operators, colons or spaces
                    ' are removed repeatedly. "Abs(" becomes "Abs()" and reduces to "Abs", so a )
                    ' is inserted and the caret moved back between the pair; "f(g(" becomes
                    ' "f(g()", reduces to "f(g" and keeps a (, so nothing is inserted.
                    Regex1 = New Regex("\([a-zA-Z\d\.\+\-\*\/\\\^\%: ]*\)")
                    While Regex1.IsMatch(S)
                        S = Regex1.Replace(S, "")
                    End While

                    If S.IndexOf("(") = -1 And S.IndexOf(")") = -1 Then
                        RichTextBox_Code.SelectionLength = 0
                        RichTextBox_Code.SelectedText = ")"
                        RichTextBox_Code.SelectionLength = 0
                        RichTextBox_Code.SelectionStart -= 1
                    End If
                End If
            End If
            Exit Sub
        End If
        PopStart = Rp1
        PopLength = Rp2
        ' The word is stripped of spaces, passed through FormNumber.StrConvSK and lowercased
        ' before being used as a prefix.
        S = Mid(RichTextBox_Code.Text, Rp1 + 1, Rp2).Replace(" ", "")
        S = FormNumber.StrConvSK(S).ToLower
        ' Finds every FunctionPop entry starting with the word, case-insensitively: typing "ab"
        ' with FunctionPop "|Abs|Sqr|" matches "Abs".
        Regex1 = New Regex("(?i)(?<=\|)" + S + "[^\|]*(?=\|)")
        S = ""
        For Each Ms In Regex1.Matches(FunctionPop)
            S = S + Ms.Value + ","
        Next

        If S <> "" Then
            ' The matches were joined with a trailing comma, so the split leaves one empty last
            ' element, which ReDim Preserve removes.
            Dim MxS As String() = S.Split(",")
            ReDim Preserve MxS(MxS.Length - 2)
            ListBox_Code.Items.Clear()
            ListBox_Code.Items.AddRange(MxS)

            ' The list is placed beside the character before the caret, shifted right by the font
            ' size.
            Pt = RichTextBox_Code.GetPositionFromCharIndex(RichTextBox_Code.SelectionStart - 1)
            With Pt
                .X = .X + RichTextBox_Code.Font.Size
                ListBox_Code.Left = .X
                ' Wanted height is the item count times ItemHeight plus 16; three items of height
                ' 15 give 61.
                Rp2 = ListBox_Code.Items.Count * ListBox_Code.ItemHeight + 16
                ' In the upper three quarters of the editor the list opens below the caret,
                ' clipped to the editor's height and then to that height plus 40.
                If .Y < RichTextBox_Code.Height * 0.75 Then
                    '弹出函数的顶端一定要大于40+ListBox_Code.ItemHeight
                    .Y = .Y + (ListBox_Code.ItemHeight + 36)
                    If .Y + Rp2 > RichTextBox_Code.Height Then
                        Rp2 = RichTextBox_Code.Height - .Y
                    End If
                    ListBox_Code.Top = .Y
                    ListBox_Code.Height = Rp2
                    If ListBox_Code.Height + ListBox_Code.Top > RichTextBox_Code.Height + 40 Then
                        ListBox_Code.Height = RichTextBox_Code.Height + 40 - ListBox_Code.Top
                    End If
                Else
                    ' Near the bottom it opens above the caret, shrunk so its computed top is at
                    ' least 40, and then drawn 60 pixels lower.
                    If .Y - Rp2 < 40 Then
                        Rp2 = .Y - 40
                    End If
                    .Y = .Y - Rp2
                    ListBox_Code.Top = .Y + 60
                    ListBox_Code.Height = Rp2
                End If

            End With

            ListBox_Code.Show()
        End If
    End Sub

    '双击选择某个函数，快速切换到正确位置
    Private Sub ListBox_Code_DoubleClick(sender As Object, e As EventArgs) Handles ListBox_Code.DoubleClick
        ' Selects the word the list was built for and replaces it with the chosen item; IsPop 1
        ' makes the resulting TextChanged skip reopening the list.
        RichTextBox_Code.SelectionStart = PopStart
        RichTextBox_Code.SelectionLength = PopLength
        IsPop = 1
        RichTextBox_Code.SelectedText = ListBox_Code.SelectedItem
        ListBox_Code.Hide()
        RichTextBox_Code.Focus()
    End Sub

    '在函数浮动选择窗中按回车、右方向键或空格选择当前项
    'KeyValue = 13 回车；KeyValue = 39 右方向键；KeyValue = 32 空格
    Private Sub ListBox_Code_KeyDown(sender As Object, e As KeyEventArgs) Handles ListBox_Code.KeyDown
        If e.KeyValue = 13 Or e.KeyValue = 39 Or e.KeyValue = 32 Then
            ListBox_Code_DoubleClick(Nothing, Nothing)
        ElseIf e.KeyValue = 40 Then     'DOWN        UP=38   
            ' At the last item Down wraps to the first, and at the first Up wraps to the last;
            ' suppressing the key press keeps the list from moving again after the wrap.
            If sender.SelectedIndex = sender.Items.Count - 1 Then
                sender.SelectedIndex = 0
                e.SuppressKeyPress = True
            End If
        ElseIf e.KeyValue = 38 Then     'UP        UP=38
            If sender.SelectedIndex = 0 Then
                sender.SelectedIndex = sender.Items.Count - 1
                e.SuppressKeyPress = True
            End If
        Else '按其中的按扭有可能退回到在RichTextBox中
            ' Any other key closes the list and returns focus to the editor.
            ListBox_Code.Hide()
            RichTextBox_Code.Focus()
        End If
    End Sub

    Private Sub RichTextBox_Code_KeyDown(sender As Object, e As KeyEventArgs) Handles RichTextBox_Code.KeyDown
        ' With the list open, Down and Up move focus into it on the first or last item.
        If e.KeyValue = 40 Then 'DOWN        UP=38   
            If ListBox_Code.Visible Then
                ListBox_Code.SelectedIndex = 0
                ListBox_Code.Focus()
            End If
        ElseIf e.KeyValue = 38 Then   'UP        UP=38 
            If ListBox_Code.Visible Then
                ListBox_Code.SelectedIndex = ListBox_Code.Items.Count - 1
                ListBox_Code.Focus()
            End If
        ElseIf e.KeyCode = Keys.F9 Then
            ' F9 tests VB.NET code or runs command code, depending on the mode.
            If IsVbNET Then
                测试ToolStripMenuItem_Click(Nothing, Nothing)
            Else
                ToolStripMenuItem_Run_Click(Nothing, Nothing)
            End If
        ElseIf e.KeyValue = 17 Then
            ' Ctrl records the cursor and window positions that a Ctrl+drag measures from; Exit
            ' Sub keeps CtrlDown set until a key-up or another key.
            CtrlDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If MouseLeftDown Then
                MouseCursor = Me.Cursor
                Me.Cursor = Cursors.SizeAll
            End If
            Exit Sub
        End If

        ' Any other key ends Ctrl mode, restoring the pre-drag cursor if a drag was in progress.
        If CtrlDown And MouseLeftDown Then
            Me.Cursor = MouseCursor
        End If
        CtrlDown = False
    End Sub

    ''' <summary>
    ''' Leaving either text box drops any resize or move cursor.
    ''' </summary>
    Private Sub RichTextBox_Code_MouseLeave(sender As Object, e As EventArgs) Handles RichTextBox_Code.MouseLeave, RichTextBox_Result.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Ctrl+left drag moves the window; a SizeWE cursor (set by MouseDown) widens it; otherwise the
    ''' cursor only shows whether it is near the right edge.
    ''' </summary>
    Private Sub RichTextBox_Code_MouseMove(sender As Object, e As MouseEventArgs) Handles RichTextBox_Code.MouseMove
        Dim RFrom As Integer
        Dim Point1 As Point
        If MouseLeftDown And CtrlDown Then
            ' The window moves by the cursor's travel since the drag began: a window at 100 with
            ' the drag started at 300 and the cursor now at 350 moves to 150.
            Me.Left = MeLocation.X + System.Windows.Forms.Cursor.Position.X - MouseLocation.X
            Me.Top = MeLocation.Y + System.Windows.Forms.Cursor.Position.Y - MouseLocation.Y
        ElseIf Me.Cursor = Cursors.SizeWE Then
            ' Width changes by the cursor's movement since the last step, and xy is updated each
            ' time. With xy 500, cursor 520 and width 600 the width becomes 620; widths of 384 or
            ' less are refused.
            RFrom = System.Windows.Forms.Cursor.Position.X - xy + Me.Width
            If RFrom > 384 Then
                Me.Width = RFrom
                xy = System.Windows.Forms.Cursor.Position.X
            End If
        Else
            ' Within 9 pixels of the right edge the SizeAll cursor marks where a press starts
            ' resizing.
            Point1 = RichTextBox_Code.PointToClient(Cursor.Position)
            If Point1.X + 9 > RichTextBox_Code.Width Then
                Me.Cursor = Cursors.SizeAll
            Else
                Me.Cursor = Cursors.IBeam
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as the code box handler, but the result box also resizes vertically and marks its
    ''' bottom edge.
    ''' </summary>
    Private Sub RichTextBox_Code_MouseMove2(sender As Object, e As MouseEventArgs) Handles RichTextBox_Result.MouseMove
        Dim RFrom As Integer    '记录改变后窗体的大小
        Dim Point1 As Point
        If MouseLeftDown And CtrlDown Then
            Me.Left = MeLocation.X + System.Windows.Forms.Cursor.Position.X - MouseLocation.X
            Me.Top = MeLocation.Y + System.Windows.Forms.Cursor.Position.Y - MouseLocation.Y
        ElseIf Me.Cursor = Cursors.SizeWE Then
            RFrom = System.Windows.Forms.Cursor.Position.X - xy + Me.Width
            If RFrom > 384 Then
                Me.Width = RFrom
                xy = System.Windows.Forms.Cursor.Position.X
            End If
        ElseIf Me.Cursor = Cursors.SizeNS Then
            RFrom = Me.Height + System.Windows.Forms.Cursor.Position.Y - xy
            If RFrom > 384 Then
                Me.Height = RFrom
                xy = System.Windows.Forms.Cursor.Position.Y
            End If
        Else
            Point1 = RichTextBox_Result.PointToClient(Cursor.Position)
            ' The right 9 pixels or bottom 10 pixels of the result box show the resize hint.
            If Point1.X + 9 > RichTextBox_Result.Width Or Point1.Y + 10 > RichTextBox_Result.Height Then
                Me.Cursor = Cursors.SizeAll
            Else
                Me.Cursor = Cursors.IBeam
            End If
        End If
    End Sub

    ''' <summary>
    ''' A press while the resize hint shows picks the direction: near the code box's right edge
    ''' horizontal, otherwise vertical, with xy holding the starting coordinate. The code box's
    ''' position is used whichever box was clicked.
    ''' </summary>
    Private Sub RichTextBox_Code_MouseDown(sender As Object, e As MouseEventArgs) Handles RichTextBox_Code.MouseDown, RichTextBox_Result.MouseDown
        If Me.Cursor = Cursors.SizeAll Then '设置鼠标经过右下边界时的检测量
            If RichTextBox_Code.PointToClient(Cursor.Position).X + 9 > RichTextBox_Code.Width Then
                Me.Cursor = Cursors.SizeWE
                xy = System.Windows.Forms.Cursor.Position.X
            Else
                Me.Cursor = Cursors.SizeNS
                xy = System.Windows.Forms.Cursor.Position.Y
            End If
        End If

        ' A left press stores the positions used by Ctrl+drag, which can start from either order
        ' of Ctrl and button.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MouseLeftDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If CtrlDown Then
                MouseCursor = Me.Cursor
                Me.Cursor = Cursors.SizeAll
            End If
        End If
    End Sub

    ''' <summary>
    ''' Releasing ends a drag by restoring the saved cursor, or ends a resize by going back to the
    ''' SizeAll hint.
    ''' </summary>
    Private Sub RichTextBox_Code_MouseUp(sender As Object, e As MouseEventArgs) Handles RichTextBox_Code.MouseUp, RichTextBox_Result.MouseUp
        If CtrlDown And MouseLeftDown Then
            Me.Cursor = MouseCursor
        ElseIf Me.Cursor = Cursors.SizeWE Or Me.Cursor = Cursors.SizeNS Then
            Me.Cursor = Cursors.SizeAll
        End If
        MouseLeftDown = False
    End Sub

    ''' <summary>
    ''' Asks for a call such as Sum(1,2), compiles the editor code in memory with a Main that makes
    ''' that call, runs it, and reports compile errors or the outcome above earlier results.
    ''' </summary>
    Private Sub 测试ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 测试ToolStripMenuItem.Click
        If Me.TopMost Then
            Me.TopMost = False
        End If
        ' All spaces are removed from the call, including any inside string arguments; an empty
        ' answer does nothing.
        Dim FunString As String = InputBox("请输入测试函数与参数", "测试").Replace(" ", "")
        If FunString <> "" Then
            Dim NowDateStr As String = Now.ToString + vbCrLf + "新测试……" + vbCrLf
            Dim KZ As Integer = FunString.IndexOf("(")
            Dim CodeTest As String
            Dim NewName As String
            ' The called name is renamed with an sk_ prefix in the call and, as a whole word
            ' ignoring case, in the source. For "Sum(1,2)", KZ = 3 and the call becomes
            ' "sk_Sum(1,2)"; a ( at position 0 or none leaves everything as typed.
            If KZ > 0 Then
                CodeTest = Mid(FunString, 1, KZ)
                NewName = "sk_" + CodeTest
                FunString = NewName + Mid(FunString, KZ + 1, FunString.Length - KZ)
                CodeTest = FormNumber.RegReplace(RichTextBox_Code.Text, "(?i)\b" + CodeTest + "\b", NewName)
            Else
                CodeTest = RichTextBox_Code.Text
            End If
            ' FormNumber.RunCodeFunction is prepended, and the whole text is placed in Module Test
            ' under fixed Imports, so Test.Main is the entry the reflection call looks for.
            CodeTest = FormNumber.RunCodeFunction + CodeTest + vbCrLf + "Public Sub Main()" + _
                vbCrLf + FunString + vbCrLf + "End Sub"

            Dim StrCode As String = "Imports System.Windows.Forms" + _
            vbCrLf + "Imports Microsoft.VisualBasic.Constants" + _
            vbCrLf + "Imports Microsoft.VisualBasic" + _
            vbCrLf + "Imports System" + _
            vbCrLf + "Imports System.Math" + _
            vbCrLf + "Module Test" _
            + vbCrLf + CodeTest + vbCrLf + "End Module"
            Try
                Dim myProvider As New VBCodeProvider
                Dim compilerParams As New CompilerParameters
                compilerParams.GenerateExecutable = False
                compilerParams.TreatWarningsAsErrors = False
                compilerParams.ReferencedAssemblies.Add("System.Windows.Forms.dll")  ' Add dlls to put in paramaters
                Dim results As CompilerResults = myProvider.CompileAssemblyFromSource(compilerParams, _
                    New String() {StrCode})

                ' Errors with non-empty text are listed as numbered lines.
                If (results.Errors.HasErrors) Then
                    Dim I As Integer = 1
                    StrCode = ""
                    For Each Err As CompilerError In results.Errors
                        If Err.ErrorText <> "" Then
                            StrCode = StrCode + vbCrLf + I.ToString + "、" + Err.ErrorText
                            I += 1
                        End If
                    Next
                    NowDateStr += "出错:" + StrCode
                Else
                    StrCode = ""
                    ' On success Test.Main is invoked; an exception it throws is caught below and
                    ' reported.
                    Dim Rs As Assembly = results.CompiledAssembly   '编译连结,根据结果生成程序集
                    Rs.GetType("Test").GetMethod("Main").Invoke(Nothing, Nothing)  '拿到类型类;获得方法;执行方法
                    NowDateStr += "执行成功"
                End If
            Catch ex As Exception
                NowDateStr += "测试出错:" + ex.Message
            End Try

            ' New output is prepended, so the latest run is at the top of the result box.
            RichTextBox_Result.Text = NowDateStr + vbCrLf + vbCrLf + RichTextBox_Result.Text
        End If
    End Sub

    '生成EXE
    Private Sub 生成EXEToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 生成EXEToolStripMenuItem.Click
        ' Like testing, but writes the assembly to a chosen .exe file, runs its Main once, and
        ' then opens the file's folder through Run_Function.GotoFileAndSelectFile.
        If Me.TopMost Then
            Me.TopMost = False
        End If
        Dim FunString As String = InputBox("请输入如口函数与参数", "生成").Replace(" ", "")

        If FunString <> "" Then
            Dim Save As New SaveFileDialog
            Save.Filter = "*.exe|*.exe"
            Save.Title = "选择生成文件路径"
            If Save.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim RunCodeFun As String

                Dim NowDateStr As String = Now.ToString + vbCrLf + "新生成……" + vbCrLf
                Dim KZ As Integer = FunString.IndexOf("(")
                Dim CodeTest As String
                Dim NewName As String
                If KZ > 0 Then
                    CodeTest = Mid(FunString, 1, KZ)
                    NewName = "sk_" + CodeTest
                    FunString = NewName + Mid(FunString, KZ + 1, FunString.Length - KZ)
                    CodeTest = FormNumber.RegReplace(RichTextBox_Code.Text, "(?i)\b" + CodeTest + "\b", NewName)
                Else
                    CodeTest = RichTextBox_Code.Text
                End If
                CodeTest = FormNumber.RunCodeFunction + CodeTest + vbCrLf + "Public Sub Main()" + _
                    vbCrLf + FunString + vbCrLf + "End Sub"

                Dim StrCode As String = "Imports System.Windows.Forms" + _
                vbCrLf + "Imports Microsoft.VisualBasic.Constants" + _
                vbCrLf + "Imports Microsoft.VisualBasic" + _
                vbCrLf + "Imports System" + _
                vbCrLf + "Imports System.Math" + _
                vbCrLf + "Module Test" _
                + vbCrLf + CodeTest + vbCrLf + "End Module"
                Try
                    Dim myProvider As New VBCodeProvider
                    Dim compilerParams As New CompilerParameters
                    compilerParams.GenerateExecutable = False
                    compilerParams.TreatWarningsAsErrors = False

                    compilerParams.ReferencedAssemblies.Add("System.Windows.Forms.dll")  ' Add dlls to put in paramaters
                    ' GenerateExecutable ends up True; with GenerateInMemory off the compiler
                    ' writes to OutputAssembly, and the Main in Module Test serves as the program
                    ' entry.
                    compilerParams.GenerateExecutable = True
                    compilerParams.GenerateInMemory = False             '生成一个EXE文件
                    compilerParams.IncludeDebugInformation = False
                    compilerParams.OutputAssembly = Save.FileName
                    Dim results As CompilerResults = myProvider.CompileAssemblyFromSource(compilerParams, _
                        New String() {StrCode})

                    If (results.Errors.HasErrors) Then    '编译出错
                        Dim I As Integer = 1
                        StrCode = ""
                        For Each Err As CompilerError In results.Errors
                            If Err.ErrorText <> "" Then
                                StrCode = StrCode + vbCrLf + I.ToString + "、" + Err.ErrorText
                                I += 1
                            End If
                        Next
                        NowDateStr += "出错:" + StrCode
                    Else
                        StrCode = ""
                        Dim Rs As Assembly = results.CompiledAssembly   '编译连结,根据结果生成程序集
                        Rs.GetType("Test").GetMethod("Main").Invoke(Nothing, Nothing)  '拿到类型类;获得方法;执行方法
                        NowDateStr += "执行成功"
                        FormNumber.Run_Function.GotoFileAndSelectFile(Save.FileName)
                    End If
                Catch ex As Exception
                    NowDateStr += "生成出错:" + ex.Message
                End Try

                RichTextBox_Result.Text = NowDateStr + vbCrLf + vbCrLf + RichTextBox_Result.Text
            End If
        End If
    End Sub

    Private Sub FormProgram_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter
        ' Only file drops are accepted; other data gets no drop effect.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub FormProgram_DragDrop(sender As Object, e As DragEventArgs) Handles Me.DragDrop
        Dim fn As String
        Try
            ' Only the first dropped path is used, and anything that is not an existing file is
            ' ignored.
            fn = e.Data.GetData(DataFormats.FileDrop)(0)
            If Not My.Computer.FileSystem.FileExists(fn) Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
        OpenFile(fn)
    End Sub

    ''' <summary>
    ''' Loads a file by extension: .rtf and .data go straight into the editor with formatting, while
    ''' HTML and any other text go through the highlight box and, in VB.NET mode, are coloured.
    ''' </summary>
    Private Sub OpenFile(ByVal FilePath As String)
        ' Lowercasing makes the extension tests case-insensitive; the lowered path is also what is
        ' opened.
        FilePath = FilePath.ToLower
        If FilePath.EndsWith(".rtf") Then
            IsPop = -1
            RichTextBox_Code.LoadFile(FilePath)
            IsPop = 0
            Exit Sub
        ElseIf FilePath.EndsWith(".data") Then
            ' .data is decompressed to a temporary file whose content is read as RTF in the
            ' default ANSI encoding and then deleted.
            Dim Txt As String = Path.GetTempFileName()
            FormNumber.Run_Function.GZipDeCompress(FilePath, Txt)
            IsPop = -1
            RichTextBox_Code.Rtf = My.Computer.FileSystem.ReadAllText(Txt, Encoding.Default)
            IsPop = 0
            My.Computer.FileSystem.DeleteFile(Txt)
            Exit Sub
        ElseIf FilePath.EndsWith(".html") Or FilePath.EndsWith(".htm") Then
            ' HTML is reduced to text by Run_Function.OpenHtml.
            RichTextBox_HighlightFunction.Text = FormNumber.Run_Function.OpenHtml(FilePath)
        Else
            RichTextBox_HighlightFunction.Text = My.Computer.FileSystem.ReadAllText(FilePath, Encoding.Default)
        End If
        ' Over 40,000 characters, or in command mode, the text goes in uncoloured and TextChanged
        ' runs for it; otherwise every line is coloured and the caret moved to the end.
        If RichTextBox_HighlightFunction.TextLength > 40000 Or Not IsVbNET Then
            RichTextBox_Code.Text = RichTextBox_HighlightFunction.Text
        Else
            ColorFunction(0, RichTextBox_HighlightFunction.Lines.Count - 1)
            IsPop = -1
            FormNumber.CopyRtf(RichTextBox_HighlightFunction, RichTextBox_Code)
            IsPop = 0
            RichTextBox_Code.SelectionStart = RichTextBox_Code.TextLength
        End If
    End Sub

    '命令帮助：打开所选命令的帮助页
    Private Sub ToolStripMenuItem8_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem8.Click
        ' The help key is a fixed prefix plus the selection with spaces removed and lowercased.
        Dim FH As New FormHelp
        FH.BackColor = Me.BackColor
        FH.TopMost = Me.TopMost
        FH.SetText = "矩阵运算\" & RichTextBox_Code.SelectedText.Replace(" ", "").ToLower
        FH.Show()
    End Sub

    ''' <summary>
    ''' Switches to VB.NET mode: shows the test and EXE commands, hides command-mode run and help,
    ''' and loads completions and the highlight pattern from KeyWord.sk.
    ''' </summary>
    Sub VBNETToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VBNETToolStripMenuItem.Click
        ToolStripMenuItem8.Visible = False
        生成EXEToolStripMenuItem.Visible = True
        ToolStripMenuItem_Run.Visible = False
        测试ToolStripMenuItem.Visible = True
        命令行ToolStripMenuItem.Enabled = True
        VBNETToolStripMenuItem.Enabled = False
        ' Without KeyWord.sk the defaults are ' comments plus names followed by (, and the single
        ' completion Abs.
        If Not My.Computer.FileSystem.FileExists(FormNumber.ApplicationDirectoryName + "KeyWord.sk") Then
            RegGreen = New Regex("(?i)'.+|\b[a-z][a-z\d_]* *\(")
            FunctionPop = "|Abs|"
        Else
            Dim Rs As String = My.Computer.FileSystem.ReadAllText(FormNumber.ApplicationDirectoryName + "KeyWord.sk", Encoding.Default)
            ' The value is everything between "VB_Key_Pop=【" and the next "】":
            ' "VB_Key_Pop=【|Abs|Sqr|】" gives "|Abs|Sqr|".
            Dim Rf As New Regex("(?i)(?<=VB_Key_Pop=【)[^】]+")
            FunctionPop = Rf.Match(Rs).Value
            If FunctionPop = "" Then
                FunctionPop = "|Abs|"
            Else
                ' Line breaks are removed, so entries may be spread over several lines of the
                ' file.
                FunctionPop = FunctionPop.Replace(vbCrLf, "")
            End If

            Rf = New Regex("(?i)(?<=VB_Reg_Green=【)[^】]+")
            Rs = Rf.Match(Rs).Value
            Try
                Rs = Rs.Replace(vbCrLf, "")
                ' A pattern that fails to compile falls back to the default.
                RegGreen = New Regex(Rs)
            Catch ex As Exception
                RegGreen = New Regex("(?i)'.+|\b[a-z][a-z\d_]* *\(")
            End Try
        End If

        IsVbNET = True
        Label1.Text = "代码编辑【VB.NET模式】"
    End Sub

    ''' <summary>
    ''' Switches to command mode: shows run and help, hides the VB.NET commands, and loads
    ''' completions from the Matrix_Key_Pop section.
    ''' </summary>
    Private Sub 命令行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 命令行ToolStripMenuItem.Click
        IsVbNET = False
        ToolStripMenuItem8.Visible = True
        Label1.Text = "代码编辑【命令行模式】"
        ToolStripMenuItem_Run.Visible = True
        生成EXEToolStripMenuItem.Visible = False
        测试ToolStripMenuItem.Visible = False
        命令行ToolStripMenuItem.Enabled = False
        VBNETToolStripMenuItem.Enabled = True
        If Not My.Computer.FileSystem.FileExists(FormNumber.ApplicationDirectoryName + "KeyWord.sk") Then
            RegGreen = New Regex("//.*")
            FunctionPop = "|Abs|"
        Else
            Dim Rs As String = My.Computer.FileSystem.ReadAllText(FormNumber.ApplicationDirectoryName + "KeyWord.sk", Encoding.Default)
            Dim Rf As New Regex("(?i)(?<=Matrix_Key_Pop=【)[^】]+")
            FunctionPop = Rf.Match(Rs).Value
            If FunctionPop = "" Then
                FunctionPop = "|Abs|"
            Else
                FunctionPop = FunctionPop.Replace(vbCrLf, "")
            End If
            ' Command mode always highlights // comments, whatever KeyWord.sk holds.
            RegGreen = New Regex("//.*")
        End If
    End Sub

    ''' <summary>
    ''' Minimizes this window and hands the text to FormNumber.RunProgramCode, first invoking
    ''' FormNumber's matrix button handler when that button is enabled.
    ''' </summary>
    Private Sub ToolStripMenuItem_Run_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem_Run.Click
        Me.WindowState = FormWindowState.Minimized
        If FormNumber.Button_Matrix.Enabled Then
            FormNumber.Button_Matrix_Click(Nothing, Nothing)
        End If
        FormNumber.RunProgramCode(RichTextBox_Code.Text, Nothing)
    End Sub

    ''' <summary>
    ''' Each selected line gets the mode's comment marker: "a" and "b" on two lines become "' a" and
    ''' "' b" in VB.NET mode.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        Dim S As String = RichTextBox_Code.SelectedText
        If IsVbNET Then
            S = "' " + S.Replace(vbLf, vbLf + "' ")
        Else
            S = "// " + S.Replace(vbLf, vbLf + "// ")
        End If
        ColorText(S)
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        Dim S As String = RichTextBox_Code.SelectedText
        Dim S1 As String
        If IsVbNET Then
            S1 = "'"
        Else
            S1 = "//"
        End If
        ' The first pattern removes every marker with its surrounding spaces anywhere in the
        ' selection, so "  ' x = 1" becomes "x = 1".
        S = FormNumber.RegReplace(S, " *" + S1 + " *", "")
        S = FormNumber.RegReplace(S, "^ *" + S1 + " *", "")
        ColorText(S)
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        Dim S As String = RichTextBox_Code.SelectedText
        ' Indents each selected line by two spaces.
        S = "  " + S.Replace(vbLf, vbLf + "  ")
        ColorText(S)
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem7.Click
        Dim S As String = RichTextBox_Code.SelectedText
        ' Removes every space in the selection, not only leading ones: "a = b" becomes "a=b".
        S = FormNumber.RegReplace(S, " +", "")
        S = FormNumber.RegReplace(S, "^ +", "")
        ColorText(S)
    End Sub

    ''' <summary>
    ''' Any key release ends Ctrl mode and restores the pre-drag cursor if a drag was in progress.
    ''' </summary>
    Private Sub RichTextBox_Code_KeyUp(sender As Object, e As KeyEventArgs) Handles RichTextBox_Code.KeyUp
        If CtrlDown And MouseLeftDown Then
            Me.Cursor = MouseCursor
        End If
        CtrlDown = False
    End Sub

    Private Sub RichTextBox_Result_KeyDown(sender As Object, e As KeyEventArgs) Handles RichTextBox_Result.KeyDown
        ' Mirrors the code box: Ctrl starts Ctrl+drag tracking, and any other key ends it.
        If e.KeyValue = 17 Then
            CtrlDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If MouseLeftDown Then
                MouseCursor = Me.Cursor
                Me.Cursor = Cursors.SizeAll
            End If
        Else
            CtrlDown = False
            If MouseLeftDown Then
                Me.Cursor = MouseCursor
            End If
        End If
    End Sub

    Private Sub RichTextBox_Result_KeyUp(sender As Object, e As KeyEventArgs) Handles RichTextBox_Result.KeyUp
        ' Releasing a key in the result box also ends Ctrl mode.
        If MouseLeftDown And CtrlDown Then
            Me.Cursor = MouseCursor
        End If
        CtrlDown = False
    End Sub
End Class
