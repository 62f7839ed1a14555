' Implements a set of commands on FormNumber: regex search over text, files or file names; regex
' replacement driven by a rule file; export of matrices and symbols to tab-separated text; slicing
' a matrix by start, step and count; loading a file into a symbol; opening 3D plots; and opening
' links listed in an ini file. Most commands first look up their string arguments in the symbol
' table, where SymsMath(1, i) holds a symbol's value, and write results back into a named symbol
' that DispSyms echoes into RichTextBox_math1. Matrices come from Math1, where m is the row count
' and K1 the 2D element array, so K1.Length \ m is the column count. Most failures are reported
' through DispContant and end the command.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Globalization 'RegionInfo
Imports System.Text 'StringBuilder
Imports System.Runtime.InteropServices



Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the clicked menu item in OnlineCalculator.ini by its Text and ToolTipText and opens
    ''' the matching link; each entry is a name= line, a tip= line and a link= line.
    ''' </summary>
    Private Sub ToolStripMenuItemAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim FilePath As String = ApplicationDirectoryName & "OnlineCalculator.ini"
        If My.Computer.FileSystem.FileExists(FilePath) Then
            Try

                Dim FileTxt As String
                ' A block is a name line, a tip that may span lines but holds no "=", then a link
                ' line; Reg2 to Reg4 then pull each field out of one matched block.
                Dim Reg1 As New Regex("(?i)name\=.+\ntip\=[^=]*\nlink\=.+")
                Dim Reg2 As New Regex("(?i)(?<=name\=).+")
                Dim Reg3 As New Regex("(?i)(?<=tip\=)[^=]*(?=\nlink\=)")
                Dim Reg4 As New Regex("(?i)(?<=link\=).+")
                ' Every space in the file is removed before matching, so field values are compared
                ' and launched without spaces.
                FileTxt = My.Computer.FileSystem.ReadAllText(FilePath, System.Text.Encoding.Default).Replace(" ", "")
                ' Blank lines are collapsed so that consecutive entries still line up with the
                ' newline-separated pattern in Reg1.
                FileTxt = RegReplace(FileTxt, "\n{2,}", vbCrLf)
                For Each Mats As Match In Reg1.Matches(FileTxt)
                    Dim Str As String
                    Dim NameTemp As String
                    Str = Mats.Value
                    NameTemp = Reg2.Match(Str).Value

                    ' The name capture runs up to the newline and so still carries the line's
                    ' trailing carriage return; the last character is cut off before comparing.
                    NameTemp = Mid(NameTemp, 1, NameTemp.Length - 1)
                    If NameTemp = sender.text AndAlso Reg3.Match(Str).Value = sender.ToolTipText Then
                        Str = Reg4.Match(Str).Value
                        Try
                            ' The link is quoted so a path or URL is passed to xdg-open as one
                            ' argument; if launching fails the click ends silently.
                            System.Diagnostics.Process.Start("xdg-open", """" & Str & """")
                            Return
                        Catch ex As Exception
                            Return
                        End Try
                    End If
                Next
                ' Reached only when no block matched both the text and the tooltip of the menu
                ' item.
                MessageBox.Show("无法在文件" & FilePath & "里找到本链接休息")
            Catch ex As Exception
                MessageBox.Show(ex.Message, "打开出错")
            End Try
        Else
            MessageBox.Show("目录文件" & FilePath & "被删除.无法打开具体链接")
        End If
    End Sub
    ''' <summary>
    ''' Applies the color to this form and to each form it currently owns, each through
    ''' SetApplicationBackColorCall.
    ''' </summary>
    Public Sub SetApplicationBackColor(ByRef BackColorf As Color)
        SetApplicationBackColorCall(Me, BackColorf)
        For Each Fx As Form In OwnedForms
            SetApplicationBackColorCall(Fx, BackColorf)
        Next
    End Sub
    ''' <summary>
    ''' Besides the form itself, only direct child controls whose runtime type is exactly that of
    ''' Button_Close are recolored; nested controls and subclasses are left unchanged.
    ''' </summary>
    Public Sub SetApplicationBackColorCall(ByRef FormM As Form, ByRef BackColorf As Color)
        Dim Object1 As Object
        Dim TypeAA As Type

        FormM.BackColor = BackColorf
        Dim TypeB As Type = Button_Close.GetType

        For Each Object1 In FormM.Controls
            TypeAA = Object1.GetType
            If TypeAA Is TypeB Then
                Object1.BackColor = BackColorf
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs the pattern Regs against a file, a directory or the screen text, numbers every match as
    ''' "n:value" lines and stores the joined list in the symbol Name_.
    ''' </summary>
    Public Sub RegularExpressions(ByVal Regs As String, ByVal Path As String, ByVal Types As String, ByVal Name_ As String)
        Dim i As Integer
        Dim Mat As Match
        Dim Reg As Regex
        ' Each of the first three arguments may be a symbol name; when it resolves, the symbol's
        ' value is used in its place.
        i = GetSymIndex(Regs)
        If i > -1 Then
            Regs = SymsMath(1, i)
        End If
        i = GetSymIndex(Path)
        If i > -1 Then
            Path = SymsMath(1, i)
        End If
        i = GetSymIndex(Types)
        If i > -1 Then
            Types = SymsMath(1, i)
        End If
        Try
            Reg = New Regex(Regs)
        Catch ex As Exception
            DispContant("错误的正则表达式:" & ex.Message)
            Exit Sub
        End Try
        ' Regs and i are reused from here on as the result text and the running match number, and
        ' are passed ByRef to the directory searches so they fill them in.
        Regs = ""
        i = 0
        ' An existing file is searched by its contents, whatever Types says.
        If My.Computer.FileSystem.FileExists(Path) Then
            Path = My.Computer.FileSystem.ReadAllText(Path, System.Text.Encoding.Default)
        ElseIf My.Computer.FileSystem.DirectoryExists(Path) Then
            ' For a directory, Types picks the mode: "screen" searches the editor text, the
            ' searchfile and searchfilename modes look only at the top folder, and the searchall
            ' modes also descend into subfolders.
            If Types = "screen" Then
                Path = RichTextBox_math1.Text
            ElseIf Types = "searchfile" Then
                RegularExpressions_SearchFile(Reg, Path, Regs, i, False)
                GoTo DispRet
            ElseIf Types = "searchfilename" Then
                RegularExpressions_SearchFileName(Reg, Path, Regs, i, False)
                GoTo DispRet
            ElseIf Types = "searchallfile" Then
                RegularExpressions_SearchFile(Reg, Path, Regs, i, True)
                GoTo DispRet
            ElseIf Types = "searchallfilename" Then
                RegularExpressions_SearchFileName(Reg, Path, Regs, i, True)
                GoTo DispRet
            Else
                DispContant("第三个参数有误" & vbCrLf)
                Exit Sub
            End If
        ElseIf Types = "screen" Then
            Path = RichTextBox_math1.Text
        End If
        For Each Mat In Reg.Matches(Path)
            i += 1
            ' Two matches "ab" and "cd" give "1:ab" & vbCrLf & "2:cd" & vbCrLf.
            Regs = Regs & i.ToString & ":" & Mat.Value & vbCrLf
        Next
DispRet:

        If Regs = "" Then
            DispContant("Find Nothing!" & vbCrLf)
            Exit Sub
        End If

        ' Drops the final vbCrLf, so the stored symbol value has no trailing line break.
        Regs = Mid(Regs, 1, Regs.Length - 2)
        i = SymIndex(Name_)
        SymsMath(1, i) = Regs
        DispSyms(i)
    End Sub
    ''' <summary>
    ''' Appends every match in each file's text to ret; because ret and n are ByRef, numbering
    ''' continues across files and through recursion into subfolders.
    ''' </summary>
    Private Sub RegularExpressions_SearchFile(ByRef Reg As Regex, ByRef Path As String, ByRef ret As String, ByRef n As Integer, ByRef IsAll As Boolean)
        Dim FilePath As String
        Dim Contexts As String
        Dim Mat As Match
        For Each FilePath In My.Computer.FileSystem.GetFiles(Path)
            Contexts = My.Computer.FileSystem.ReadAllText(FilePath, System.Text.Encoding.Default)
            For Each Mat In Reg.Matches(Contexts)
                n += 1
                ret = ret & n.ToString & ":" & Mat.Value & vbCrLf
            Next
        Next
        ' Files of a folder are listed before any of its subfolders are searched.
        If IsAll Then
            For Each FilePath In My.Computer.FileSystem.GetDirectories(Path)
                RegularExpressions_SearchFile(Reg, FilePath, ret, n, True)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Tests the pattern against the file name only, not the folder part, and records the full path
    ''' of each file that matches.
    ''' </summary>
    Private Sub RegularExpressions_SearchFileName(ByRef Reg As Regex, ByRef Path As String, ByRef ret As String, ByRef n As Integer, ByRef IsAll As Boolean)
        Dim FilePath As String
        Dim Infos As IO.FileInfo
        For Each FilePath In My.Computer.FileSystem.GetFiles(Path)
            Infos = My.Computer.FileSystem.GetFileInfo(FilePath)
            If Reg.IsMatch(Infos.Name) Then
                n += 1
                ret = ret & n.ToString & ":" & FilePath & vbCrLf
            End If
        Next
        If IsAll Then
            For Each FilePath In My.Computer.FileSystem.GetDirectories(Path)
                RegularExpressions_SearchFileName(Reg, FilePath, ret, n, True)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Appends the chosen matrices, symbols and complex values to SaveFileName as tab-separated
    ''' text and returns False if any step throws; text flushed before the error stays in the file.
    ''' </summary>
    Public Function SaveAsExcelFile(ByVal SaveFileName As String, ByRef MathIndex() As Integer, ByRef SymIndex() As Integer, ByRef PluralIndex() As Integer) As Boolean
        Try
            Dim RowI, Rows, Cols, ColI As Integer
            Dim Numb As Integer
            Dim SaveString As String = ""
            Dim Math1 As Matrix
            ' Numb counts written items across all three sections; once it passes 512 the buffered
            ' text is appended to the file and the buffer is emptied, so the string never grows
            ' without bound.
            Numb = 0
            If Not MathIndex Is Nothing Then
                For RowI = 0 To MathIndex.Length - 1
                    Math1 = Me.Math1(MathIndex(RowI))
                    Rows = Math1.m
                    ' Column count comes from the total element count; for example 6 elements with
                    ' m = 2 give 3 columns, and both bounds then drop by one for the zero-based
                    ' loops.
                    Cols = Math1.K1.Length \ Rows
                    Rows -= 1
                    Cols -= 1
                    ' The matrix name fills the first cell of its first row; every row begins with
                    ' a tab, so the values sit from the second column onward, and a blank line
                    ' follows each matrix.
                    SaveString = SaveString & Math1.Name
                    For CowRowI = 0 To Rows
                        SaveString = SaveString & vbTab
                        For CowColI = 0 To Cols
                            SaveString = SaveString & Math1.K1(CowRowI, CowColI).ToString & vbTab
                            Numb += 1
                            If Numb > 512 Then
                                Numb = 0
                                File.AppendAllText(SaveFileName, SaveString)
                                SaveString = ""
                            End If
                        Next
                        SaveString = SaveString & vbCrLf
                    Next
                    SaveString = SaveString & vbCrLf
                Next
            End If
            If Not SymIndex Is Nothing Then
                For RowI = 0 To SymIndex.Length - 1
                    ColI = SymIndex(RowI)
                    ' Each symbol becomes one row: name, "=", value.
                    SaveString = SaveString & SymsMath(0, ColI) & vbTab & "=" & vbTab & SymsMath(1, ColI) & vbCrLf
                    Numb += 1
                    If Numb > 512 Then
                        Numb = 0
                        File.AppendAllText(SaveFileName, SaveString)
                        SaveString = ""
                    End If
                Next

            End If
            If Not PluralIndex Is Nothing Then
                ' A header row is written once before the complex values; each following row is
                ' name, real part, imaginary part.
                SaveString = SaveString & vbTab & vbTab & "shi" & vbTab & vbCrLf
                For RowI = 0 To PluralIndex.Length - 1
                    ColI = PluralIndex(RowI)
                    SaveString = SaveString & PluralRunData(ColI).Name & vbTab & PluralRunData(ColI).Real.ToString & vbTab & PluralRunData(ColI).Imag.ToString & vbCrLf
                    Numb += 1
                    If Numb > 512 Then
                        Numb = 0
                        File.AppendAllText(SaveFileName, SaveString)
                        SaveString = ""
                    End If
                Next
            End If

            ' Appends whatever remains in the buffer; the file is never truncated, so saving to an
            ' existing file adds to its end.
            File.AppendAllText(SaveFileName, SaveString)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds a one-row matrix named name_ from the elements of matrix p taken from a 1-based start
    ''' index with a fixed step, up to a requested count.
    ''' </summary>
    Private Sub GetDataByIndex(ByVal p As String, ByVal start1 As String, ByVal interal As String, ByVal loopn As String, ByVal name_ As String)
        Dim n As Integer
        Dim i As Integer
        Dim Line As Integer
        Dim MaxLine As Integer
        Dim Matrixs As Matrix = Nothing
        Dim DataArr As Double(,)
        i = GetMathIndex(p)
        If i = -1 Then
            DispContant("无法识别的矩阵变量:" & p)
            Exit Sub
        Else
            Matrixs = Math1(i)
        End If
        ' Start, step and count may each be given as symbols or expressions; GetSymMatrix turns
        ' them into text that CInt must accept.
        start1 = GetSymMatrix(start1)
        interal = GetSymMatrix(interal)
        loopn = GetSymMatrix(loopn)
        Try
            i = CInt(start1)
            n = CInt(interal)
            Line = CInt(loopn)
        Catch ex As Exception
            DispContant("参数有误:" & ex.Message)
            Exit Sub
        End Try
        ' The start index is 1-based and must lie within the total element count of the matrix.
        If i < 1 Or i > Matrixs.K1.Length Then
            DispContant("第二个参数[开始索引]有误:" & start1)
            Exit Sub
        End If
        ' A step of zero or less is treated as 1.
        If n <= 0 Then n = 1

        ' Counts how many elements the stride can reach; with 10 elements, start 3 and step 3 this
        ' is (10 - 3) \ 3 + 1 = 3, picking elements 3, 6 and 9.
        MaxLine = (Matrixs.K1.Length - i) \ n + 1
        ' A count of zero or less, or one larger than MaxLine, both take every reachable element.
        If Line <= 0 Then
            Line = MaxLine
        ElseIf Line > MaxLine Then
            Line = MaxLine
        End If

        ' Converted to a zero-based start for Run_Function.GetDataByIndex.
        i -= 1

        DataArr = Run_Function.GetDataByIndex(Matrixs, i, Line, n)


        ' The target matrix is found or created by name, then set to one row holding the extracted
        ' data.
        i = MathIndex(name_)
        Matrixs = Math1(i)
        Matrixs.m = 1
        Matrixs.K1 = DataArr
        显示矩阵(DataArr, 1, i)


    End Sub
    ''' <summary>
    ''' Reads a whole text file into the symbol Name_; the path may itself be the value of a symbol.
    ''' </summary>
    Private Sub SymFromFile(ByVal FilePath As String, ByRef Name_ As String)
        Dim Str As String
        Dim i As Integer
        i = GetSymIndex(FilePath)
        If i > 0 Then
            FilePath = SymsMath(1, i)
        End If
        ' A missing file opens a file picker only while IsDispConstant is set; otherwise, or when
        ' the dialog is cancelled, the command does nothing.
        If Not My.Computer.FileSystem.FileExists(FilePath) Then
            If IsDispConstant Then
                Dim f As New OpenFileDialog
                f.Filter = "*.txt|*.txt|*.*|*.*"
                If f.ShowDialog = DialogResult.OK Then
                    FilePath = f.FileName
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
        Try
            Str = My.Computer.FileSystem.ReadAllText(FilePath, System.Text.Encoding.Default)
        Catch ex As Exception
            DispContant("数据文件导入出错:" & ex.Message)
            Exit Sub
        End Try

        i = SymIndex(Name_)
        SymsMath(1, i) = Str
        DispSyms(i)
    End Sub

    ''' <summary>
    ''' Opens a FormPlot3D window drawing one surface or curve per X, Y, Z triple of matrix names,
    ''' all with the same DrawType.
    ''' </summary>
    Private Sub Plot3D(ByVal var() As String, ByVal DrawType As Integer)
        Dim i, j, y As Integer
        Dim Indexs(0) As Integer
        j = var.Length
        If j Mod 3 <> 0 Then
            DispContant("此函数接收的参数个数必须是3的整数倍")
            Exit Sub
        End If
        j -= 1
        ReDim Indexs(j)

        For i = 0 To j
            y = GetMathIndex(var(i))
            If y = -1 Then
                DispContant("第" & (i + 1).ToString & "个参数非矩阵变量")
                Exit Sub
            End If
            Indexs(i) = y
        Next

        ' y holds the index of the first matrix of the current triple; every matrix in the triple
        ' must match it in row count and element count, and y moves to the next triple after every
        ' third argument, so with six arguments indices 0 to 2 are checked against 0 and indices 3
        ' to 5 against 3.
        y = 0
        For i = 0 To j
            If Math1(Indexs(i)).m <> Math1(Indexs(y)).m Or Math1(Indexs(i)).K1.Length <> Math1(Indexs(y)).K1.Length Then
                DispContant("第" & (y + 1).ToString & "参数" & "与第" & (i + 1).ToString & "个参数的矩阵维数不一致")
                Exit Sub
            End If
            If Math1(Indexs(i)).K1.Length = 1 Then
                DispContant("第" & (y + 1).ToString & "参数" & "与第" & (i + 1).ToString & "矩阵元素个数不能为1")
                Exit Sub
            End If
            If DrawType > 7 Then
                ' Column count is element count divided by rows as a floating value, so below 2.5
                ' means fewer than 3 columns for draw types above 7.
                If Math1(Indexs(i)).K1.Length / Math1(Indexs(i)).m < 2.5 Then
                    DispContant("第" & (y + 1).ToString & "矩阵变量的列数不能少于3")
                    Exit Sub
                End If
            End If
            If (i + 1) Mod 3 = 0 Then
                y = i + 1
            End If
        Next
        ' y now becomes the triple count minus one and sizes the per-plot arrays of the plot form.
        y = (var.Length \ 3) - 1
        Dim Fp3d As New FormPlot3D
        ReDim Fp3d.DrawType(y)
        ReDim Fp3d.Matrix_X(y)
        ReDim Fp3d.Matrix_Y(y)
        ReDim Fp3d.Matrix_Z(y)
        j = 0
        For i = 0 To y
            Fp3d.Matrix_X(i) = Math1(Indexs(j))
            j += 1
            Fp3d.Matrix_Y(i) = Math1(Indexs(j))
            j += 1
            Fp3d.Matrix_Z(i) = Math1(Indexs(j))
            j += 1

            Fp3d.DrawType(i) = DrawType
            If DrawType <> 0 Then
                ' For any nonzero DrawType, the X matrix of each triple needs more than one row (m
                ' = 1 fails) and more than one column (element count equal to m fails).
                If Fp3d.Matrix_X(i).m = 1 Or Fp3d.Matrix_X(i).K1.Length = Fp3d.Matrix_X(i).m Then
                    DispContant("第" & (i * 3 + 1).ToString & "矩阵的列数或行数必须大于1")
                    Exit Sub
                End If
            End If
        Next
        ' A single triple drawn with type 1 or 4, or any plot with type 8 or 16, starts with the
        ' view angles Look1 = -90 and Look2 = 0.
        If ((DrawType = 1 Or DrawType = 4) And y = 0) Or DrawType = 8 Or DrawType = 16 Then
            Fp3d.Look1 = -90
            Fp3d.Look2 = 0
        End If
        Fp3d.Show()
    End Sub
    ''' <summary>
    ''' Applies a rule file of regex replacements: each section names a source file, a new file and
    ''' a list of keyword/replace pairs, and the rewritten text is appended to the new file.
    ''' </summary>
    Private Sub RegularExpressionReplace(ByVal RegFilePath As String)

        Dim i As Integer
        i = GetSymIndex(RegFilePath)
        If i <> -1 Then
            RegFilePath = Me.SymsMath(1, i)
        End If
        If Not My.Computer.FileSystem.FileExists(RegFilePath) Then
            If IsDispConstant Then
                Dim FilePaths As New OpenFileDialog
                FilePaths.Filter = "*.txt|*.txt|*.*|*.*"
                FilePaths.Title = "选择正则表达式文件"
                If FilePaths.ShowDialog = Windows.Forms.DialogResult.OK Then
                    RegFilePath = FilePaths.FileName
                Else : Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If

        Dim Regs() As String
        Dim Mats As Match
        Dim NewFileName, ContentText, FileName As String
        Dim Reg As Regex
        Dim Reg1 As Regex
        Dim Reg2 As Regex
        Dim Reg3 As Regex
        Try
            RegFilePath = My.Computer.FileSystem.ReadAllText(RegFilePath, System.Text.Encoding.Default)
            ' These rewrites normalize the rule file: blank lines are collapsed, each "reg:"
            ' marker becomes "&" to separate sections, and each "replace =" line start becomes
            ' "@=" so that Reg1 can take a keyword line together with its replacement line.
            RegFilePath = RegReplace(RegFilePath, "^2+", "")
            RegFilePath = RegReplace(RegFilePath, "\n{2,}", Chr(13) & Chr(10))
            RegFilePath = RegReplace(RegFilePath, "(?i) *reg *:", "&")
            RegFilePath = RegReplace(RegFilePath, "(?i)\n *replace *=", Chr(13) & Chr(10) & "@=")
            ReDim Regs(1)
            Reg3 = New Regex("(?i)(?<=Source *File *=).+")
            Reg2 = New Regex("(?i)(?<=New *File *=).+")
            Reg1 = New Regex("(?i)(?<=key *word *=).+\n@=.*")
            ' Sections are split on "&", so a literal "&" anywhere in the rule file also starts a
            ' new section.
            For Each FileName In RegFilePath.Split(Chr(38)) '"&"
                ContentText = Reg3.Match(FileName).Value
                ' The captured path runs to the end of the line, so a trailing carriage return is
                ' removed before the file check.
                If ContentText.EndsWith(Chr(13)) Then ContentText = Mid(ContentText, 1, ContentText.Length - 1)
                If My.Computer.FileSystem.FileExists(ContentText) Then
                    NewFileName = Reg2.Match(FileName).Value
                    If NewFileName.EndsWith(Chr(13)) Then NewFileName = Mid(NewFileName, 1, NewFileName.Length - 1)
                    ' The new file's folder is everything up to the last backslash and must
                    ' already exist; a path with no backslash or ending in one skips the section.
                    i = InStrRev(NewFileName, "\")
                    If i > 0 And i < NewFileName.Length Then
                        If My.Computer.FileSystem.DirectoryExists(Mid(NewFileName, 1, i)) Then
                            ContentText = My.Computer.FileSystem.ReadAllText(ContentText, System.Text.Encoding.Default)
                            ' Rules run in file order on the same text, so each replacement sees
                            ' the output of the ones before it.
                            For Each Mats In Reg1.Matches(FileName)
                                ' With CRLF lines, the replace= rewriting above leaves each match as
                                ' "pattern\r\r\n@=text\r", so splitting on CR puts the pattern in
                                ' Regs(0) and "\n@=text" in Regs(2). The three characters "\n@="
                                ' are dropped below, and a bare "\n@=" means an empty replacement.
                                Regs = Mats.Value.Split(Chr(13))
                                ' A pair with an empty pattern is skipped.
                                If Regs(0) <> "" Then
                                    If Regs(2).Length = 3 Then
                                        Regs(2) = ""
                                    Else
                                        ' Cuts the leading three characters, the newline and "@=",
                                        ' leaving only the replacement text.
                                        Regs(2) = Mid(Regs(2), 4, Regs(2).Length - 3)
                                    End If

                                    Reg = New Regex(Regs(0))
                                    ContentText = Reg.Replace(ContentText, Regs(2))
                                End If
                            Next
                            ' The third argument appends, so running the same rules twice adds the
                            ' rewritten text twice to the new file.
                            My.Computer.FileSystem.WriteAllText(NewFileName, ContentText, True)
                        End If
                    End If
                End If
            Next
            DispContant("替换完毕")
        Catch ex As Exception
            DispContant("出错:" & ex.Message)
            Exit Sub
        End Try

    End Sub
    ''' <summary>
    ''' Echoes a symbol as name = "value" into RichTextBox_math1, only while IsDispConstant is set.
    ''' </summary>
    Public Sub DispSyms(ByRef i As Integer)
        If IsDispConstant Then
            ' In highlight mode the line is built in the scratch box
            ' RichTextBox_HighlightFunction, colored there, and its RTF is then pasted at the end
            ' of the main box.
            If IsHighlightF Then
                RichTextBox_HighlightFunction.Clear()
                RichTextBox_HighlightFunction.SelectionColor = RichTextBox_math1.ForeColor
                RichTextBox_HighlightFunction.AppendText(vbCrLf & SymsMath(0, i) & " = """)
                Dim ts As Integer
                ' ts is the offset of the opening quote, so the coloring covers the quoted value
                ' and both quotes; for a symbol x holding ab, the text "ab" with its quotes gets
                ' HighlightC.
                ts = RichTextBox_HighlightFunction.TextLength - 1
                RichTextBox_HighlightFunction.AppendText(SymsMath(1, i) & """")
                RichTextBox_HighlightFunction.SelectionStart = ts
                RichTextBox_HighlightFunction.SelectionLength = RichTextBox_HighlightFunction.TextLength - ts
                RichTextBox_HighlightFunction.SelectionColor = HighlightC
                RichTextBox_HighlightFunction.SelectionStart = 0
                RichTextBox_HighlightFunction.SelectionLength = RichTextBox_HighlightFunction.TextLength
                ' IsHighlightF is cleared only while the RTF is inserted into the main box and set
                ' again right after.
                IsHighlightF = False
                RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                RichTextBox_math1.SelectedRtf = RichTextBox_HighlightFunction.SelectedRtf
                IsHighlightF = True
            Else
                RichTextBox_math1.AppendText(vbCrLf & SymsMath(0, i) & " = """ & SymsMath(1, i) & """")
            End If
        End If
    End Sub
End Class
