' Saves and restores the calculator window's settings as a "Key:value" text file, builds the
' on-screen keypad, and loads an integral code template, online calculator menu entries and
' keyword sections from files beside the application. LoadInformation runs with IsClose True to
' write the settings and with IsClose False to read them. Both modes then run the shared tail that
' builds the keypad and reads the other files. IntegralFunctionReplace is a regex match evaluator
' that needs IntegralCode from that tail; it bumps IntergalIndex and appends generated functions
' to IntegralCodeReturn. OpenForm fades a child form in, using the LoadOrCloseTime value restored
' here.
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' IsClose True writes every setting from the current form state. False reads the file back and
    ''' applies whatever keys it finds, leaving controls untouched for absent keys. Everything after
    ''' the outer If runs in both modes.
    ''' </summary>
    Private Sub LoadInformation(ByRef IsClose As Boolean)
        Dim Reg As New Regex("(?<=fontsize:)\d+")
        Dim PPath As String, ProgramInfo As String
        PPath = ApplicationDirectoryName
        ProgramInfo = PPath & "Calculator.ini"
        Dim tempstr As String = ""
        ' Keys are written with capitals, but the reader lowercases the file first, so case never
        ' matters. Bold, italic, underline, strikeout and ImeMode are written only when set; on
        ' load, a missing key simply means off.
        If IsClose = True Then
            tempstr = tempstr & "Width:" & Me.Width.ToString & vbCrLf
            tempstr = tempstr & "Height:" & Me.Height.ToString & vbCrLf
            If My.Computer.FileSystem.DirectoryExists("Calculator") = False Then
                My.Computer.FileSystem.CreateDirectory("Calculator")
            End If
            tempstr = tempstr & "FontFamily:" & Me.RichTextBox_math1.Font.FontFamily.Name & vbCrLf
            tempstr = tempstr & "FontSize:" & Me.RichTextBox_math1.Font.Size.ToString & vbCrLf
            tempstr = tempstr & "Font:" & Me.ContextMenuStrip11.Font.FontFamily.Name & vbCrLf
            If Me.RichTextBox_math1.Font.Bold = True Then
                tempstr = tempstr & "FontBold:1" & vbCrLf
            End If
            If Me.RichTextBox_math1.Font.Italic = True Then
                tempstr = tempstr & "FontItalic:1" & vbCrLf
            End If
            If Me.RichTextBox_math1.Font.Underline = True Then
                tempstr = tempstr & "FontUnderline:1" & vbCrLf
            End If
            If Me.RichTextBox_math1.Font.Strikeout = True Then
                tempstr = tempstr & "FontStrikeout:1" & vbCrLf
            End If
            If Me.RichTextBox_math1.ImeMode = Windows.Forms.ImeMode.On Then
                tempstr = tempstr & "ImeMode:1" & vbCrLf
            End If
            tempstr = tempstr & "FontColor:" & Me.RichTextBox_math1.ForeColor.ToArgb.ToString & vbCrLf
            tempstr = tempstr & "HighlightColor:" & Me.HighlightF.ToArgb.ToString & vbCrLf
            tempstr = tempstr & "HighlightNColor:" & Me.HighlightN.ToArgb.ToString & vbCrLf
            tempstr = tempstr & "HighlightCColor:" & Me.HighlightC.ToArgb.ToString & vbCrLf
            tempstr = tempstr & "BackGroundColor:" & Me.RichTextBox_math1.BackColor.ToArgb.ToString & vbCrLf
            tempstr = tempstr & "LabelBackColor:" & Me.Label_Jiantou.BackColor.ToArgb.ToString & vbCrLf
            tempstr = tempstr & "LabelForeColor:" & Me.Label_Jiantou.ForeColor.ToArgb.ToString & vbCrLf
            tempstr = tempstr & "MatrixBack:" & Me.MatrixBack.ToArgb.ToString & vbCrLf
            tempstr = tempstr & "PluralBack:" & Me.PluralBack.ToArgb.ToString & vbCrLf
            tempstr = tempstr & "TempFileNumber:" & Me.TempFileNumber.ToString & vbCrLf
            tempstr = tempstr & "CloseTime:" & Me.CloseTime & vbCrLf
            ' Only a 0/1 flag is stored, not the path. On load, a 1 rebuilds History from the
            ' executable's folder.
            If Me.History = "" Then
                tempstr = tempstr & "History:0" & vbCrLf
            Else
                tempstr = tempstr & "History:1" & vbCrLf
            End If
            If Me.RichTextBox_express.WordWrap = True Then
                tempstr = tempstr & "WordWrap:1" & vbCrLf
            Else
                tempstr = tempstr & "WordWrap:0" & vbCrLf
            End If
            If Me.Panel_Key.Visible = True Then
                tempstr = tempstr & "Panel_Key:1" & vbCrLf
            Else
                tempstr = tempstr & "Panel_Key:0" & vbCrLf
            End If
            If Me.TopMost = True Then
                tempstr = tempstr & "TopMost:1" & vbCrLf
            Else
                tempstr = tempstr & "TopMost:0" & vbCrLf
            End If
            If Me.IsHighlightF = True Then
                tempstr = tempstr & "IsHighlightF:1" & vbCrLf
            Else
                tempstr = tempstr & "IsHighlightF:0" & vbCrLf
            End If
            tempstr = tempstr & "LoadOrCloseTime:" & LoadOrCloseTime.ToString & vbCrLf
            My.Computer.FileSystem.WriteAllText(ProgramInfo, tempstr, False, System.Text.Encoding.Default)
        Else
            ' These locals shadow the form's Width and Height properties, so the form's own size
            ' must be reached through Me. The 900/650 values are only starting values; each is
            ' overwritten from the file or from the current form size.
            Dim Width As Integer = 900, Height As Integer = 650, SzFontSize As Single
            If My.Computer.FileSystem.FileExists(ProgramInfo) = True Then
                Try
                    ' Lowercasing and removing spaces lets every pattern below use lowercase keys.
                    ' Font names reach FindFont in the same form, so "Times New Roman" arrives as
                    ' "timesnewroman". An exception at any later step skips every remaining
                    ' setting in this Try, but the window is still centred afterwards.
                    tempstr = My.Computer.FileSystem.ReadAllText((ProgramInfo), System.Text.Encoding.Default).ToLower
                    tempstr = tempstr.Replace(" ", "").ToLower
                    Reg = New Regex("\bwordwrap:0\b")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.RichTextBox_express.WordWrap = False
                        Me.RichTextBox_math1.WordWrap = False
                    End If
                    ' TopMost is only ever switched on here; a 0 or a missing key keeps the form's
                    ' current value.
                    Reg = New Regex("\btopmost:1\b")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.TopMost = True
                    End If
                    Reg = New Regex("(?<=closetime:)\d+:\d+:\d+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.CloseTime = Me.CloseTimeT(Reg.Match(tempstr).Value, 0, 0, 0, False)
                    End If
                    Reg = New Regex("(?<=width:)\d+")
                    If Reg.IsMatch(tempstr) = True Then
                        Width = Reg.Match(tempstr).Value
                        ' Clamps the saved width to between 384 and the working-area width.
                        ' Example: 300 becomes 384, and 5000 on a 1920-pixel-wide work area
                        ' becomes 1920.
                        If Width < 384 Then Width = 384 Else If Width > My.Computer.Screen.WorkingArea.Width Then Width = My.Computer.Screen.WorkingArea.Width
                        Me.Width = Width
                    Else
                        Width = Me.Width
                    End If
                    Reg = New Regex("(?<=loadorclosetime:)\d+")
                    If Reg.IsMatch(tempstr) = True Then
                        ' Capped at 60000 ms. OpenForm divides this by 16 for each fade step, so
                        ' 800 gives 50 ms steps.
                        LoadOrCloseTime = Reg.Match(tempstr).Value
                        If LoadOrCloseTime > 60000 Then
                            LoadOrCloseTime = 60000
                        End If
                    End If
                    ' The lookbehind needs "font:" immediately before the value, so the fontfamily
                    ' and fontsize lines do not match. "." stops at \n but keeps \r, so the \r is
                    ' stripped before the name is used.
                    Reg = New Regex("(?<=font:).{2,}")
                    If Reg.IsMatch(tempstr) = True Then
                        ContextMenuStrip11.Font = (Me.FindFont(Reg.Match(tempstr).Value.Replace(vbCr, ""), 14.25, FontStyle.Regular))
                        ContextMenuStrip13.Font = ContextMenuStrip11.Font
                        Button_Matrix.Font = New Font(ContextMenuStrip11.Font.FontFamily, Me.Button_Matrix.Font.Size)
                        Button_Express.Font = Me.Button_Matrix.Font
                    End If

                    Reg = New Regex("(?<=height:)\d+")
                    If Reg.IsMatch(tempstr) = True Then
                        Height = Reg.Match(tempstr).Value
                        If Height < 384 Then Height = 384 Else If Height > My.Computer.Screen.WorkingArea.Height Then Height = My.Computer.Screen.WorkingArea.Height
                        Me.Height = Height
                    Else
                        Height = Me.Height
                    End If

                    Reg = New Regex("(?<=fontcolor:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        ' The matched text is converted implicitly to the Integer that
                        ' Color.FromArgb expects. Text that cannot convert throws and lands in the
                        ' Catch.
                        Me.RichTextBox_math1.ForeColor = Color.FromArgb(Reg.Match(tempstr).Value)
                        Me.RichTextBox_express.ForeColor = Me.RichTextBox_math1.ForeColor
                    End If

                    Reg = New Regex("(?<=highlightcolor:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.HighlightF = Color.FromArgb(Reg.Match(tempstr).Value)
                    End If

                    Reg = New Regex("(?<=highlightncolor:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.HighlightN = Color.FromArgb(Reg.Match(tempstr).Value)
                    End If

                    Reg = New Regex("(?<=highlightccolor:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.HighlightC = Color.FromArgb(Reg.Match(tempstr).Value)
                    End If

                    ' Highlighting is turned off only by an explicit 0; a missing key leaves
                    ' IsHighlightF as it was.
                    Reg = New Regex("\bishighlightf:0\b")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.IsHighlightF = False
                    End If

                    Reg = New Regex("(?<=backgroundcolor:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.RichTextBox_math1.BackColor = Color.FromArgb(Reg.Match(tempstr).Value)
                        Me.RichTextBox_express.BackColor = Me.RichTextBox_math1.BackColor
                        Me.ListBox1.BackColor = Me.RichTextBox_math1.BackColor
                        Me.ListBox2.BackColor = Me.RichTextBox_math1.BackColor
                    End If

                    Reg = New Regex("(?<=labelbackcolor:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.Label_Jiantou.BackColor = Color.FromArgb(Reg.Match(tempstr).Value)
                        Me.RichTextBox3.BackColor = Me.Label_Jiantou.BackColor
                    End If

                    Reg = New Regex("(?<=labelforecolor:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.Label_Jiantou.ForeColor = Color.FromArgb(Reg.Match(tempstr).Value)
                    End If

                    Reg = New Regex("(?<=matrixback:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.MatrixBack = Color.FromArgb(Reg.Match(tempstr).Value)
                    End If

                    Reg = New Regex("(?<=pluralback:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.PluralBack = Color.FromArgb(Reg.Match(tempstr).Value)
                    End If

                    Reg = New Regex("(?<=imemode:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        If Reg.Match(tempstr).Value = 1 Then
                            Me.RichTextBox_math1.ImeMode = Windows.Forms.ImeMode.On
                            Me.RichTextBox_express.ImeMode = Windows.Forms.ImeMode.On
                        End If
                    End If

                    Reg = New Regex("(?<=fontsize:)\d[\.\d]*")
                    If Reg.IsMatch(tempstr) = True Then
                        SzFontSize = Reg.Match(tempstr).Value
                        ' Sizes are clamped to 7.5–42 points, and a missing key falls back to
                        ' 14.25.
                        If SzFontSize < 7.5 Then SzFontSize = 7.5 Else If SzFontSize > 42 Then SzFontSize = 42
                    Else
                        SzFontSize = 14.25
                    End If
                    Dim FStyle As FontStyle = FontStyle.Regular
                    Reg = New Regex("\bfontbold:1\b")
                    If Reg.IsMatch(tempstr) = True Then
                        ' The FontStyle values are Bold=1, Italic=2, Underline=4 and Strikeout=8.
                        ' Each key adds a distinct bit, so adding works like Or. Example: bold
                        ' plus underline gives 5.
                        FStyle = FStyle + 1
                    End If
                    Reg = New Regex("\bfontitalic:1\b")
                    If Reg.IsMatch(tempstr) = True Then
                        FStyle = FStyle + 2
                    End If
                    Reg = New Regex("\bfontunderline:1\b")
                    If Reg.IsMatch(tempstr) = True Then
                        FStyle = FStyle + 4
                    End If
                    Reg = New Regex("\bfontstrikeout:1\b")
                    If Reg.IsMatch(tempstr) = True Then
                        FStyle = FStyle + 8
                    End If
                    Reg = New Regex("(?<=fontfamily:).+")
                    If Reg.IsMatch(tempstr) = True Then
                        Me.SetFont(Me.FindFont(Reg.Match(tempstr).Value.Replace(vbCr, ""), SzFontSize, FStyle))
                    Else
                        ' With no saved family, the current family is reapplied only when some
                        ' style bit is set. A plain style with no family therefore leaves the size
                        ' unapplied too.
                        If FStyle <> 0 Then Me.SetFont(Me.FindFont(Me.RichTextBox_math1.Font.FontFamily.Name, SzFontSize, FStyle))
                    End If

                    Reg = New Regex("(?<=history:)\d")
                    If Reg.IsMatch(tempstr) = True Then
                        ' History becomes the path of the matrix history file and HistoryPlural
                        ' the path of the plural one, both in a Calculator folder beside the
                        ' executable. ProgramInfo is reused here to hold a "//y/m/d h:m:s"
                        ' separator line, which is appended to both files.
                        If Reg.Match(tempstr).Value = 1 Then
                            History = Application.ExecutablePath
                            History = My.Computer.FileSystem.GetFileInfo(History).DirectoryName & "\Calculator\"
                            If My.Computer.FileSystem.DirectoryExists(History) = False Then
                                My.Computer.FileSystem.CreateDirectory(History)
                            End If
                            History = History & "History"
                            HistoryPlural = History & "Plural.sk"
                            History = History & "Matrix.sk"
                            ProgramInfo = vbCrLf & "//" & Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString & " " & Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString
                            ' A history file larger than 33554432 bytes (32 MiB) is deleted before
                            ' the separator is appended, which starts it afresh.
                            If My.Computer.FileSystem.FileExists(History) AndAlso My.Computer.FileSystem.GetFileInfo(History).Length > 33554432 Then My.Computer.FileSystem.DeleteFile(History)
                            If My.Computer.FileSystem.FileExists(HistoryPlural) AndAlso My.Computer.FileSystem.GetFileInfo(HistoryPlural).Length > 33554432 Then My.Computer.FileSystem.DeleteFile(HistoryPlural)
                            My.Computer.FileSystem.WriteAllText(History, ProgramInfo, True)
                            My.Computer.FileSystem.WriteAllText(HistoryPlural, ProgramInfo, True)
                        End If
                    End If

                    ' Only a single digit is matched. If the key is missing, the empty value fails
                    ' to convert and goes to the Catch; since this is the last step, nothing else
                    ' is skipped.
                    Reg = New Regex("(?<=tempfilenumber:)\d")
                    TempFileNumber = Reg.Match(tempstr).Value
                Catch ex As Exception

                End Try
                ' Centring uses integer division of the leftover working area. Example: a
                ' 1920-wide area and a 900-wide form give Left = 510.
                Me.Left = (My.Computer.Screen.WorkingArea.Width - Me.Width) \ 2
                Me.Top = (My.Computer.Screen.WorkingArea.Height - Me.Height) \ 2
                Me.NotifyIcon1.Text = Me.Text
            End If
            ' Called on every load, whether or not a settings file exists.
            Me.DeleteTempFile()
        End If
        Dim btn As Button
        Dim temps As String, chs() As String, I, J As Integer
        ' The four keypad rows are separated by "|". The doubled quote is one " character, so the
        ' last row holds 0 . + - * / % ^ " , and a space.
        temps = "789abcdefghij=|456klmnopqrst|123uvwxyz()[]|0.+-*/%^"", "
        chs = temps.Split("|")
        For I = 0 To 3
            J = chs(I).Length
            ' Walks each row from its last character to its first. J is decremented before
            ' positioning, so a character at 1-based position p sits at Left (p-1)*30. Example:
            ' "4" in row 1 lands at Left 0, Top 30. Buttons are 33 pixels across on a 30-pixel
            ' pitch, so neighbours overlap by 3 pixels.
            Do While J > 0
                temps = Mid(chs(I), J, 1)
                J = J - 1
                btn = New Button
                btn.Text = temps
                Me.Panel_Key.Controls.Add(btn)
                btn.Width = 33
                btn.Height = 33
                btn.Left = J * 30
                btn.Top = I * 30
                btn.FlatStyle = FlatStyle.Standard
                btn.UseVisualStyleBackColor = True
                btn.ForeColor = Color.Black
                AddHandler btn.Click, AddressOf Me.ButtonClick
            Loop
        Next I
        ' The pattern is lowercase, so it matches the lowercased text read on the load path. When
        ' no settings file exists, tempstr is still empty and the keypad is hidden.
        Reg = New Regex("\bpanel_key:1\b")
        If Reg.IsMatch(tempstr) = False Then
            Me.Panel_Key.Hide()
        End If
        ProgramInfo = PPath & "IntergalRun.sym"
        If My.Computer.FileSystem.FileExists(ProgramInfo) = True Then
            ' This text becomes the template for IntegralFunctionReplace, which fills its @fun,
            ' @a, @b, @fs, @s1 and @s2 placeholders.
            IntegralCode = My.Computer.FileSystem.ReadAllText(ProgramInfo, System.Text.Encoding.UTF8)
        End If
        ProgramInfo = PPath & "OnlineCalculator.ini"
        If My.Computer.FileSystem.FileExists(ProgramInfo) = True Then
            ' Each entry is a name= line, a tip= block containing no "=", and a link= line. Spaces
            ' are removed first, and runs of newlines are passed to RegReplace to be turned into
            ' single CrLf so entries match the \n-separated pattern. The link itself is not read
            ' here.
            Dim Reg_Main As Regex = New Regex("(?i)name\=.+\ntip\=[^=]*\nlink\=.+")
            Dim Reg_Main_Name As Regex = New Regex("(?i)(?<=name\=).+")
            Dim Reg_Main_Tip As Regex = New Regex("(?i)(?<=tip\=)[^=]*(?=\nlink\=)")
            Dim item As ToolStripItem
            Try
                ProgramInfo = My.Computer.FileSystem.ReadAllText(ProgramInfo, System.Text.Encoding.Default).Replace(" ", "")
                ProgramInfo = Me.RegReplace(ProgramInfo, "\n{2,}", vbCrLf)
                Dim Mc As Match, Mcl As MatchCollection = Reg_Main.Matches(ProgramInfo)
                For Each Mc In Mcl
                    temps = Mc.Value
                    tempstr = Reg_Main_Name.Match(temps).Value
                    ' Drops the last character of the name. In CrLf text this is the \r that ".+"
                    ' keeps.
                    tempstr = Mid(tempstr, 1, tempstr.Length - 1)
                    ' Each entry is added to two menus that share the ToolStripMenuItemAdd_Click
                    ' handler.
                    item = Me.ToolStripMenuItem3.DropDownItems.Add(tempstr)
                    item.ToolTipText = Reg_Main_Tip.Match(temps).Value
                    AddHandler item.Click, AddressOf Me.ToolStripMenuItemAdd_Click

                    item = Me.在线科学计算ToolStripMenuItem.DropDownItems.Add(tempstr)
                    item.ToolTipText = Reg_Main_Tip.Match(temps).Value
                    AddHandler item.Click, AddressOf Me.ToolStripMenuItemAdd_Click
                Next
            Catch ex As Exception

            End Try
        End If
        ProgramInfo = PPath & "KeyWord.sk"
        If My.Computer.FileSystem.FileExists(ProgramInfo) = True Then
            ProgramInfo = My.Computer.FileSystem.ReadAllText(ProgramInfo, System.Text.Encoding.Default)
            ' Each value sits between 【 and 】 after its key and is matched case-insensitively.
            ' Line breaks are removed from the two names. RunCode keeps its line breaks and is
            ' wrapped in CrLf.
            Reg = New Regex("(?i)(?<=Plurl_Key_Pop=【)[^】]+")
            Me.FunctionPluralName = Reg.Match(ProgramInfo).Value.Replace(vbCrLf, "")
            Reg = New Regex("(?i)(?<=Matrix_Key_Pop=【)[^】]+")
            Me.FunctionNameVar = Reg.Match(ProgramInfo).Value.Replace(vbCrLf, "")
            Reg = New Regex("(?i)(?<=RunCode=【)[^】]+")
            Me.RunCodeFunction = vbCrLf & Reg.Match(ProgramInfo).Value & vbCrLf
        End If
        ' FunctionNameVar stays Nothing only when KeyWord.sk is absent.
        If Me.FunctionNameVar Is Nothing Then Me.FunctionNameVar = ""
        Me.SetApplicationBackColor(Me.MatrixBack)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        ' 0x84 is WM_NCHITTEST and 1 is HTCLIENT. Reporting HTCAPTION (2) instead lets the user
        ' drag the window by any client area that the base handler reports as client.
        If m.Msg = &H84 And m.Result = 1 Then
            m.Result = 2
        End If
    End Sub


    ''' <summary>
    ''' Match evaluator. Mid from position 10 with length Length-10 drops the first 9 characters and
    ''' the last one of the match. Example: a 20-character match keeps characters 10 to 19. Nested
    ''' matches inside the remainder are replaced first by recursing through Reg_Integral_0, so
    ''' inner integrals get lower SKIntegral numbers.
    ''' </summary>
    Public Function IntegralFunctionReplace(ByVal temp As System.Text.RegularExpressions.Match) As String
        Dim tem1 As String = temp.Value
        tem1 = Mid(tem1, 10, tem1.Length - 10)
        tem1 = Me.Reg_Integral_0.Replace(tem1, AddressOf Me.IntegralFunctionReplace)
        Dim re As String() = Me.IntegralFunctionReplace_Var(tem1), Mch As Match, ChVar As String() = New String(2) {}, I As Integer
        Dim rt, rt2, rt3, code As String
        I = 0
        ' The first three Reg_Integral_2 matches fill ChVar. Index 0 goes to @fs, 1 to @a and 2 to
        ' @b.
        For Each Mch In Me.Reg_Integral_2.Matches(tem1)
            ChVar(I) = Mch.Value
            I = I + 1
        Next
        ' The counter gives each generated function a unique name, SKIntegral1, SKIntegral2 and so
        ' on, across all calls.
        Me.IntergalIndex = Me.IntergalIndex + 1
        rt = "SKIntegral" + Me.IntergalIndex.ToString
        rt3 = ""
        rt2 = ""
        If re(0) = "" Then
            rt = rt & "()"
            tem1 = rt
        Else
            ' Parameters are listed from the last variable back to re(0). Example: re = {x,y,z}
            ' with index 3 gives the call "SKIntegral3(z,y,x)" and the declaration
            ' "SKIntegral3(ByVal z As Double,ByVal y As Double,ByVal x As Double)".
            I = re.Length - 1
            Do While I > 0
                rt3 = rt3 & re(I) & ","
                rt2 = rt2 & "ByVal " & re(I) & " As Double" & ","
                I = I - 1
            Loop
            rt3 = rt3 & re(0)
            rt2 = rt2 & "ByVal " & re(0) & " As Double"
            tem1 = rt & "(" & rt3 & ")"
            rt = rt & "(" & rt2 & ")"
            ' The trailing commas let the template add more parameters after @s1 and @s2. With no
            ' variables, both placeholders are replaced by empty strings.
            rt3 = rt3 & ","
            rt2 = rt2 & ","
        End If
        code = Me.IntegralCode.Replace("@fun", rt).Replace("@a", ChVar(1)).Replace("@b", ChVar(2)).Replace("@fs", ChVar(0))
        code = code.Replace("@s2", rt2).Replace("@s1", rt3)
        ' The generated function accumulates in IntegralCodeReturn, and the call text is returned
        ' to take the match's place in the expression.
        Me.IntegralCodeReturn = Me.IntegralCodeReturn & code & vbCrLf
        Return tem1
    End Function
    ''' <summary>
    ''' The Reg_Integral_4 and Reg_Integral_8 matches are turned into commas, and one leading and
    ''' one trailing comma are trimmed. The result is split and de-duplicated in place by moving the
    ''' last live entry into each duplicate's slot, so order can change. Example: {x,x,y} becomes
    ''' {x,y}. An input that leaves nothing returns {""}, which IntegralFunctionReplace treats as no
    ''' parameters.
    ''' </summary>
    Public Function IntegralFunctionReplace_Var(ByVal f As String) As String()
        Dim Str() As String, I, J, N As Integer
        f = Reg_Integral_4.Replace(f, ",")
        f = Reg_Integral_8.Replace(f, ",")
        If f.EndsWith(",") = True Then
            f = Mid(f, 1, f.Length - 1)
        End If
        If f.StartsWith(",") = True Then
            f = Mid(f, 2, f.Length - 1)
        End If
        Str = f.Split(",")
        N = Str.Length
        For I = 0 To N - 1
            J = I + 1
            Do While J < N
                If Str(I) = Str(J) Then
                    N = N - 1
                    Str(J) = Str(N)
                Else
                    J = J + 1
                End If
            Loop
        Next I
        If N <> Str.Length Then
            N = N - 1
            ' N now counts the distinct entries, so ReDim to N-1 keeps exactly N. This runs only
            ' when something was removed.
            ReDim Preserve Str(N)
        End If
        Return Str
    End Function
    ''' <summary>
    ''' Collapses runs of commas and trims one at each end, then returns every Reg_Integral_2 match
    ''' in order. With no matches, Str(-1) yields an empty array.
    ''' </summary>
    Public Function IntergalArry(ByVal f As String) As String()
        f = Me.RegReplace(f, ",{2,}", ",")
        If f.EndsWith(",") = True Then
            f = Mid(f, 1, f.Length - 1)
        End If
        If f.StartsWith(",") = True Then
            f = Mid(f, 2, f.Length - 1)
        End If
        Dim mch As Match, I As Integer = Me.Reg_Integral_2.Matches(f).Count - 1
        Dim Str(I) As String
        I = 0
        For Each mch In Me.Reg_Integral_2.Matches(f)
            Str(I) = mch.Value : I += 1
        Next
        Return Str
    End Function
    ''' <summary>
    ''' f goes in as a function name, a registered symbol or a file path, and comes back as a call
    ''' text such as "name(a,b)". The return value is the function's source, or "" when none is
    ''' found.
    ''' </summary>
    Public Function SymFunction(ByRef f As String, ByRef var() As String, ByRef var0 As String) As String
        Dim I As Integer = Me.GetSymIndex(f)
        ' A registered symbol is replaced by its stored entry in SymsMath(1, I), which the code
        ' below tests as a file path.
        If I <> -1 Then
            f = Me.SymsMath(1, I)
        End If
        Dim tmp As String = ""
        If My.Computer.FileSystem.FileExists(f) = True Then
            tmp = My.Computer.FileSystem.ReadAllText(f)
            Dim Reg As Regex = New Regex("(?i)(Public|Private) .+As"), Fin As System.IO.FileInfo
            ' A file containing a "Public … As" or "Private … As" declaration is called by its
            ' file name without extension. Otherwise f receives the file text and "" is returned.
            If Reg.IsMatch(tmp) = True Then
                Fin = My.Computer.FileSystem.GetFileInfo(f)
                f = Mid(Fin.Name, 1, Fin.Name.Length - Fin.Extension.Length)
                If var Is Nothing Then
                    f = f & "(" & var0 & ")"
                Else
                    f = f & "("
                    ' Arguments are joined with commas in array order. When var is Nothing, var0
                    ' is used as the single argument.
                    For I = 0 To var.Length - 2
                        f = f & var(I) & ","
                    Next I
                    f = f & var(var.Length - 1) & ")"
                End If
            Else
                f = tmp
                Return ""
            End If
        Else
            ' Names that are not files are looked up in DefineFunction\VBNET, trying .vb before
            ' .txt. If neither exists, "" is returned and f is left unchanged.
            tmp = Me.ApplicationDirectoryName & "DefineFunction\VBNET\" & f
            If My.Computer.FileSystem.FileExists(tmp & ".vb") = True Then
                tmp = tmp & ".vb"
            ElseIf My.Computer.FileSystem.FileExists(tmp & ".txt") = True Then
                tmp = tmp & ".txt"
            Else
                Return ""
            End If
            If var Is Nothing Then
                f = f & "(" & var0 & ")"
            Else
                f = f & "("
                For I = 0 To var.Length - 2
                    f = f & var(I) & ","
                Next I
                f = f & var(var.Length - 1) & ")"
            End If
            tmp = My.Computer.FileSystem.ReadAllText(tmp, System.Text.Encoding.Default)
        End If
        Return tmp
    End Function
    Public Sub OpenForm(ByRef Obj As System.Windows.Forms.Form, ByRef OpacityValue As Double)
        ' Fades only when LoadOrCloseTime exceeds 100 ms. The form's opacity rises in 16 equal
        ' steps. Example: OpacityValue 0.9 and 800 ms give +0.05625 every 50 ms.
        If Me.LoadOrCloseTime > 100 Then
            Obj.TopMost = Me.TopMost
            Dim PerOpacity As Double, I As Integer, NumTimes As Integer = 16
            PerOpacity = OpacityValue / NumTimes
            Dim SleepTime As Integer = Me.LoadOrCloseTime \ NumTimes
            Obj.Show()
            Application.DoEvents()
            Try
                For I = 1 To NumTimes
                    Obj.Opacity += PerOpacity
                    ' DoEvents around each sleep lets the form repaint between steps. Any
                    ' exception ends the fade early.
                    Application.DoEvents() : System.Threading.Thread.Sleep(SleepTime) : Application.DoEvents()
                Next I
            Catch ex As Exception

            End Try
        End If
        ' Setting the exact value absorbs rounding from the steps and also covers the no-fade
        ' path, where the form is not shown here.
        Obj.Opacity = OpacityValue
        Obj.TopMost = Me.TopMost
        Obj.TopLevel = True
    End Sub
End Class
