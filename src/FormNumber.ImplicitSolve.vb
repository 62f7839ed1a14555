' Solves implicit equations by filling placeholders in a script template and running it, and also
' handles editor highlighting, command-history and option menus, external code runs and covariance
' matrices. SolveImplicitFunction reads positional arguments and extra matrix parameters, then
' writes start values, bounds and parameters to a temp file. It substitutes counts, names and the
' expression into the template picked by Type1, runs it with RunCode, and copies the
' semicolon-separated result blocks into the matrices listed in the shared Names array.
' HighlightFunction recolors only the caret line on a hidden RichTextBox copy, guarded by the
' IsHighlightF flag.
Imports System.Text
Imports System.Math
Imports System.IO
Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    '隐函数求根
    Private Sub SolveImplicitFunction(ByRef arry() As String, ByRef Type1 As Short)
        ' fname first holds the template path, later its full text after placeholder substitution,
        ' and is reused again for the result text.
        Dim fname As String
        ' Type1 picks one of four template files; the rest of the routine is the same for all of
        ' them.
        If Type1 = 0 Then
            fname = ApplicationDirectoryName & "SolveImplicitGA.sym"
        ElseIf Type1 = 1 Then
            fname = ApplicationDirectoryName & "SolveImplicitPSO.sym"
        ElseIf Type1 = 2 Then
            fname = ApplicationDirectoryName & "SolveImplicitSF.sym"
        ElseIf Type1 = 3 Then
            fname = ApplicationDirectoryName & "SolveImplicitDichotomy.sym"
        End If
        ' A missing template aborts before any temp file is written.
        If My.Computer.FileSystem.FileExists(fname) = False Then
            DispContant("文件丢失:" & fname)
            Exit Sub
        End If
        Dim k, i, j As Integer
        Dim n, m As Double(,)
        Dim isconst As Boolean
        Dim Functionname, UpFunctionName, symy As String
        Dim y0(0, 0) As Double
        ReDim m(0, 0), n(0, 0)
        Dim w0 As Integer
        Dim rd As New System.Random(Environment.TickCount)
        Dim tmp33 As Double
        Dim Mu As Integer
        Dim t As Double
        Dim MathIndextmp As Integer
        Dim Math2(0) As Matrix
        Dim ypos As Integer
        Dim SramPath As String

        ' Argument layout by index: 0 expression, 1 unknown's name, 2 start value, 3 ypos, 4 w0, 5
        ' tolerance, 6 upper bound, 7 lower bound, 8 and later extra matrix parameters.
        Mu = arry.Length
        ' j and k start as a 1x1 shape (rows, total elements) until an extra matrix parameter
        ' replaces it.
        j = 1
        k = 1
        ' Each extra parameter must be a matrix variable; the first one that is not 1x1 fixes the
        ' shape, and any later one must match it or be 1x1.
        If Mu > 8 Then
            i = Mu - 9
            ReDim Math2(i)
            For zz = 0 To i
                MathIndextmp = GetMathIndex(arry(zz + 8))
                If MathIndextmp = -1 Then
                    DispContant("第" & (zz + 9).ToString & "个参数必须为矩阵变量")
                    Exit Sub
                End If
                Math2(zz) = Math1(MathIndextmp)
                If j = 1 And k = 1 Then
                    j = Math2(zz).m
                    k = Math2(zz).K1.Length
                ElseIf (Math2(zz).m <> 1 Or Math2(zz).K1.Length <> 1) And (Math2(zz).m <> j Or Math2(zz).K1.Length <> k) Then
                    DispContant("第" & (zz + 9).ToString & "个矩阵变量维数不对应")
                    Exit Sub
                End If
            Next
        End If
        ' k holds the total element count, so dividing by rows gives columns; both then become
        ' upper array bounds. Example: a 3x2 parameter gives j=3,k=6, then k=2, so k=1, j=2,
        ' arrays (2,1).
        k \= j
        k = k - 1
        j = j - 1
        ReDim y0(j, k)
        ReDim m(j, k)
        ReDim n(j, k)

        ' The lower bound n is either copied from a same-shaped matrix, or parsed as a number and
        ' broadcast to every cell, with -1000 used when parsing fails or the argument is absent.
        If Mu >= 8 Then
            MathIndextmp = GetMathIndex(arry(7))
            If MathIndextmp = -1 Then
                Try
                    t = CDbl(arry(7))
                Catch ex As Exception
                    t = -1000
                End Try
            Else
                ' The matrix must have j+1 rows and the same total element count as the shape
                ' fixed above.
                If Math1(MathIndextmp).m <> j + 1 Or Math1(MathIndextmp).K1.Length <> (j + 1) * (k + 1) Then
                    DispContant("第8个矩阵变量维数不对应")
                    Exit Sub
                End If
                For r = 0 To j
                    For c = 0 To k
                        n(r, c) = Math1(MathIndextmp).K1(r, c)
                    Next
                Next
                GoTo L1
            End If
        Else
            t = -1000
        End If
        For r = 0 To j
            For c = 0 To k
                n(r, c) = t
            Next
        Next
L1:
        ' The upper bound m follows the same rules as n, with 1000 as its default.
        If Mu >= 7 Then
            MathIndextmp = GetMathIndex(arry(6))
            If MathIndextmp = -1 Then
                Try
                    t = CDbl(arry(6))
                Catch ex As Exception
                    t = 1000
                End Try
            Else
                If Math1(MathIndextmp).m <> j + 1 Or Math1(MathIndextmp).K1.Length <> (j + 1) * (k + 1) Then
                    DispContant("第7个矩阵变量维数不对应")
                    Exit Sub
                End If
                For r = 0 To j
                    For c = 0 To k
                        m(r, c) = Math1(MathIndextmp).K1(r, c)
                    Next
                Next
                GoTo L3
            End If
        Else
            t = 1000
        End If
        For r = 0 To j
            For c = 0 To k
                m(r, c) = t
            Next
        Next
L3:
        ' Tolerance is the absolute value of the converted argument, falling back to 1E-12 on
        ' failure or absence.
        If Mu >= 6 Then
            Try
                tmp33 = Abs(CDbl(GetSymMatrix(arry(5))))
            Catch ex As Exception
                tmp33 = 0.000000000001
            End Try
        Else
            tmp33 = 0.000000000001
        End If
        ' w0 and ypos default to 3000; Abs drops any sign, and CInt rounds a fractional value.
        If Mu >= 5 Then
            Try
                w0 = Abs(CInt(GetSymMatrix(arry(4))))
            Catch ex As Exception
                w0 = 3000
            End Try
        Else
            w0 = 3000
        End If
        If Mu >= 4 Then
            Try
                ypos = Abs(CInt(GetSymMatrix(arry(3))))
            Catch ex As Exception
                ypos = 3000
            End Try
        Else
            ypos = 3000
        End If
        ' Start value y0: a number is broadcast, a matrix is copied, and an unparseable text or a
        ' missing argument falls through to the random start at L4.
        If Mu >= 3 Then
            MathIndextmp = GetMathIndex(arry(2))
            If MathIndextmp = -1 Then
                Try
                    t = CDbl(arry(2))
                Catch ex As Exception
                    GoTo L4
                End Try
                For r = 0 To j
                    For c = 0 To k
                        y0(r, c) = t
                    Next
                Next
                GoTo L5
            Else
                If Math1(MathIndextmp).m <> j + 1 Or Math1(MathIndextmp).K1.Length <> (j + 1) * (k + 1) Then
                    DispContant("第3个矩阵变量维数不对应")
                    Exit Sub
                End If
                For r = 0 To j
                    For c = 0 To k
                        y0(r, c) = Math1(MathIndextmp).K1(r, c)
                    Next
                Next
                GoTo L5
            End If
        End If
L4:
        For r = 0 To j
            For c = 0 To k
                ' Random start inside the middle 40% of the range: midpoint plus up to ±0.2 of the
                ' width. With n=-1000 and m=1000 the value lies in [-400, 400).
                y0(r, c) = (m(r, c) + n(r, c)) / 2.0 + (m(r, c) - n(r, c)) * (rd.NextDouble - 0.5) * 0.4
            Next
        Next
L5:
        ' The unknown's name comes from a stored symbol's value if arry(1) names one, otherwise
        ' from the literal text, and defaults to x.
        If Mu >= 2 Then
            MathIndextmp = GetSymIndex(arry(1))
            If MathIndextmp <> -1 Then
                UpFunctionName = SymsMath(1, MathIndextmp)
            Else
                UpFunctionName = arry(1) '符号
            End If
        Else
            UpFunctionName = "x"
        End If
        MathIndextmp = GetSymIndex(arry(0))
        If MathIndextmp <> -1 Then
            Functionname = SymsMath(1, MathIndextmp)
        Else
            Functionname = arry(0)
        End If
        Functionname = Run_Function.GetShortFunctionExpress(Functionname)
        ' Bounds are swapped per cell so m is the upper and n the lower one, then y0 is clamped
        ' into them. Example: bounds 5 and -5 with y0=7 give m=5, n=-5, y0=5.
        For r = 0 To j
            For c = 0 To k
                If m(r, c) < n(r, c) Then
                    t = m(r, c)
                    m(r, c) = n(r, c)
                    n(r, c) = t
                End If
                If y0(r, c) > m(r, c) Then
                    y0(r, c) = m(r, c)
                ElseIf y0(r, c) < n(r, c) Then
                    y0(r, c) = n(r, c)
                End If
            Next
        Next
        ' The temp file gets y0, m, n and then each extra parameter, each row-major with a comma
        ' after every value and a ';' after every block. The buffer is flushed every 256 values so
        ' the string stays short; the counter runs on across blocks.
        symy = ""
        SramPath = Run_Function.GetTempFilePath()
        MathIndextmp = 0
        For r = 0 To j
            For c = 0 To k
                symy += y0(r, c).ToString & ","
                MathIndextmp += 1
                If MathIndextmp >= 256 Then
                    MathIndextmp = 0
                    File.AppendAllText(SramPath, symy, Encoding.UTF8)
                    symy = ""
                End If
            Next
        Next
        symy += ";"
        For r = 0 To j
            For c = 0 To k
                symy += m(r, c).ToString & ","
                MathIndextmp += 1
                If MathIndextmp >= 256 Then
                    MathIndextmp = 0
                    File.AppendAllText(SramPath, symy, Encoding.UTF8)
                    symy = ""
                End If
            Next
        Next
        symy += ";"
        For r = 0 To j
            For c = 0 To k
                symy += n(r, c).ToString & ","
                MathIndextmp += 1
                If MathIndextmp >= 256 Then
                    MathIndextmp = 0
                    File.AppendAllText(SramPath, symy, Encoding.UTF8)
                    symy = ""
                End If
            Next
        Next
        symy += ";"
        If Math2(0) IsNot Nothing Then
            For i = 0 To Math2.Length - 1
                For r = 0 To j
                    For c = 0 To k
                        ' A 1x1 parameter is broadcast by repeating its single value for every
                        ' cell of the shape.
                        symy += If(Math2(i).K1.Length = 1, Math2(i).K1(0, 0), Math2(i).K1(r, c)).ToString & ","
                        MathIndextmp += 1
                        If MathIndextmp >= 256 Then
                            MathIndextmp = 0
                            File.AppendAllText(SramPath, symy, Encoding.UTF8)
                            symy = ""
                        End If
                    Next
                Next
                symy += ";"
            Next
        End If
        File.AppendAllText(SramPath, symy, Encoding.UTF8)
        fname = My.Computer.FileSystem.ReadAllText(fname, Encoding.UTF8)
        fname = RegReplace(fname, "@Nb", ypos.ToString)
        fname = RegReplace(fname, "@LS", w0.ToString)
        fname = RegReplace(fname, "@Er", tmp33.ToString)
        ' @Nx receives the last zero-based element index, e.g. 5 for a 3x2 shape.
        fname = RegReplace(fname, "@Nx", (n.Length - 1).ToString)
        ' Whole-word renaming to an sk_ prefix keeps the unknown distinct from other names.
        ' Example: unknown x turns sin(x)+exp(x) into sin(sk_x)+exp(sk_x) and leaves exp
        ' untouched.
        Functionname = RegReplace(Functionname, "\b" & UpFunctionName & "\b", "sk_" & UpFunctionName)
        fname = RegReplace(fname, "@x", "sk_" & UpFunctionName)
        fname = RegReplace(fname, "@PH", SramPath)
        ' Without extra parameters the declaration and assignment placeholders become empty and
        ' the @Ny placeholders get fixed values.
        If Math2(0) Is Nothing Then
            fname = RegReplace(fname, "@A", "")
            fname = RegReplace(fname, "@B", "")
            fname = RegReplace(fname, "@Ny2", "-1")
            fname = RegReplace(fname, "@Ny1", "0")
            fname = RegReplace(fname, "@Ny", "0")
            GoTo L7
        End If
        ' @Ny2 and @Ny1 are replaced before @Ny because the pattern @Ny would also match the start
        ' of those longer placeholders.
        fname = RegReplace(fname, "@Ny2", (Math2.Length - 1).ToString)
        fname = RegReplace(fname, "@Ny1", (n.Length - 1).ToString)
        fname = RegReplace(fname, "@Ny", (Math2.Length - 1).ToString)

        ' S becomes one Dim line declaring every parameter with the sk_ prefix as Double; A gets
        ' one line per parameter assigning Ky(i,k). Each parameter name in the expression is
        ' renamed to match.
        Dim S, A As String
        S = "Dim "
        For i = 0 To Math2.Length - 2
            S &= "sk_" & Math2(i).Name & ","
        Next
        S &= "sk_" & Math2(Math2.Length - 1).Name & " As Double"
        S = Run_Function.GetShortFunctionExpress(S)
        A = ""
        For i = 0 To Math2.Length - 1
            A &= "sk_" & Math2(i).Name & "=Ky(" & i.ToString & ",k)" & vbCrLf
            Functionname = RegReplace(Functionname, "\b" & Math2(i).Name & "\b", "sk_" & Math2(i).Name)
        Next
        fname = RegReplace(fname, "@A", A)
        fname = RegReplace(fname, "@B", S)
L7:
        fname = RegReplace(fname, "@f", Functionname)
        ' A non-empty return from RunCode is treated as the path of the result file; an empty one
        ' means the run failed.
        Functionname = RunCode(fname, isconst)
        If Functionname = "" Then
            DispContant("运算出错,请检查输入参数是否有误")
            Exit Sub
        End If
        fname = My.Computer.FileSystem.ReadAllText(Functionname, Encoding.UTF8)
        ' Result blocks are split on ';', and each block's values are split on ','. Block 0 goes
        ' to Names(0), and blocks 1 and 2 go to Names(1) and Names(2) when present. Each block
        ' must hold at least the shape's element count.
        arry = fname.Split(";")
        Dim tmpArry() As String
        ReDim tmpArry(0)
        tmpArry = arry(0).Split(",")
        MathIndextmp = MathIndex(Names(0))
        ' The target is reshaped to the input shape before being filled row-major, so earlier
        ' contents and size are discarded.
        Math1(MathIndextmp).m = j + 1
        ReDim Math1(MathIndextmp).K1(j, k)
        i = 0
        For r = 0 To j
            For c = 0 To k
                Math1(MathIndextmp).K1(r, c) = CDbl(tmpArry(i))
                i += 1
            Next
        Next
        显示矩阵(Math1(MathIndextmp).K1, j + 1, MathIndextmp)

        If Names.Length > 1 Then
            tmpArry = arry(1).Split(",")
            MathIndextmp = MathIndex(Names(1))
            Math1(MathIndextmp).m = j + 1
            ReDim Math1(MathIndextmp).K1(j, k)
            i = 0
            For r = 0 To j
                For c = 0 To k
                    Math1(MathIndextmp).K1(r, c) = CDbl(tmpArry(i))
                    i += 1
                Next
            Next
            显示矩阵(Math1(MathIndextmp).K1, j + 1, MathIndextmp)
            If Names.Length > 2 Then
                tmpArry = arry(2).Split(",")
                MathIndextmp = MathIndex(Names(2))
                Math1(MathIndextmp).m = j + 1
                ReDim Math1(MathIndextmp).K1(j, k)
                i = 0
                For r = 0 To j
                    For c = 0 To k
                        Math1(MathIndextmp).K1(r, c) = CDbl(tmpArry(i))
                        i += 1
                    Next
                Next
                显示矩阵(Math1(MathIndextmp).K1, j + 1, MathIndextmp)
            End If
        End If
        ' Only the result file is removed here; SramPath is left as written.
        My.Computer.FileSystem.DeleteFile(Functionname)
    End Sub

    '高亮函数
    Private Sub HighlightFunction(ByRef obj As RichTextBox)
        ' Runs only when highlighting is on and the text is under 40000 characters. The flag is
        ' cleared during the work so any nested call skips straight to PopUpSk.
        If IsHighlightF = True AndAlso obj.TextLength < 40000 Then
            IsHighlightF = False
            Dim selectionIndex As Integer, currentIndex As Integer, lineCount As Integer, line As String, lineIndex As Integer
            ' Work happens on a hidden copy so the visible box is rewritten once, via CopyRtf
            ' back, after recoloring.
            CopyRtf(obj, RichTextBox_HighlightFunction)
            lineIndex = RichTextBox_HighlightFunction.GetLineFromCharIndex(obj.SelectionStart)
            lineCount = RichTextBox_HighlightFunction.Lines.Count
            If lineIndex >= 0 And lineIndex < lineCount Then
                selectionIndex = obj.SelectionStart
                currentIndex = RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(lineIndex)
                line = RichTextBox_HighlightFunction.Lines(lineIndex)
                ' Alternatives in order: // comment to end of line, quoted string, string left
                ' unclosed up to ';' or line end, and a case-insensitive identifier followed by
                ' '('. In y=sin(x) //f(a), sin is a function and //f(a) a comment.
                Dim r As New Regex("//.*|""[^;""]*""|""[^;""]*|(?i)\b[a-z][a-z\d]*(?=\()")
                Dim item As Match
                ' The whole line is reset to the default foreground first, so text that no longer
                ' matches loses its old color.
                RichTextBox_HighlightFunction.SelectionStart = currentIndex
                RichTextBox_HighlightFunction.SelectionLength = line.Length
                RichTextBox_HighlightFunction.SelectionColor = RichTextBox_math1.ForeColor
                For Each item In r.Matches(line)
                    RichTextBox_HighlightFunction.SelectionStart = item.Index + currentIndex
                    RichTextBox_HighlightFunction.SelectionLength = item.Length
                    If item.Value.StartsWith("""") Then
                        RichTextBox_HighlightFunction.SelectionColor = HighlightC
                    ElseIf item.Value.StartsWith("//") Then
                        RichTextBox_HighlightFunction.SelectionColor = HighlightN
                    Else
                        RichTextBox_HighlightFunction.SelectionColor = HighlightF
                    End If
                Next
                CopyRtf(RichTextBox_HighlightFunction, obj)
                ListBox1.Focus()
                ' The caret is put back at the saved position with no selection, since the
                ' copy-back replaced the content.
                obj.SelectionStart = selectionIndex
                obj.SelectionLength = 0
                obj.Focus()
            End If
            IsHighlightF = True
        End If
        ' PopUpSk runs whether or not the recoloring happened.
        PopUpSk(obj)
    End Sub
    '查看命令
    Private Sub 查看ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 查看ToolStripMenuItem.Click, 打开ToolStripMenuItem.Click
        Dim obj1 As RichTextBox
        Dim str As String
        ' An empty History path means command recording was never switched on.
        If History = "" Then
            MessageBox.Show("因为之前没有设置记录命令,因此无法查看。请先右键勾选【选项设置/其它设置/记录命令】")
            Exit Sub
        End If
        If My.Computer.FileSystem.FileExists(History) Then
            ' The enabled state of Button_Matrix selects the editor and file: the expression box
            ' with HistoryPlural, otherwise the math box with History. The History file must exist
            ' in either case.
            If Button_Matrix.Enabled Then
                obj1 = RichTextBox_express
                If Not My.Computer.FileSystem.FileExists(HistoryPlural) Then Exit Sub
                str = My.Computer.FileSystem.ReadAllText(HistoryPlural)
            Else
                obj1 = RichTextBox_math1
                str = My.Computer.FileSystem.ReadAllText(History)
            End If
            PopIsTrue = True
            ' Highlighted loading goes through the hidden box and HighlitRichTextBox over all
            ' lines, but only for texts up to 10000 characters; longer ones are set as plain text.
            If IsHighlightF AndAlso str.Length <= 10000 Then
                RichTextBox_HighlightFunction.Text = str
                HighlitRichTextBox(RichTextBox_HighlightFunction, obj1, 0, RichTextBox_HighlightFunction.Lines.Count - 1)
            Else
                obj1.Text = str
            End If
            obj1.AppendText(vbCrLf)
            PopIsTrue = False
        End If
    End Sub
    '清空命令
    Private Sub 清空ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空ToolStripMenuItem.Click
        ' The file is overwritten, not appended to or deleted, leaving only a comment line with
        ' the current timestamp.
        If My.Computer.FileSystem.FileExists(History) Then
            Dim ss As String
            ss = vbCrLf & "//" & Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString & " " & Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString
            My.Computer.FileSystem.WriteAllText(History, ss, False)
        End If
    End Sub
    ''' <summary>
    ''' Same reset as above, applied to the HighlightPlural file.
    ''' </summary>
    Private Sub 清空ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空ToolStripMenuItem1.Click
        If My.Computer.FileSystem.FileExists(HistoryPlural) Then
            Dim ss As String
            ss = vbCrLf & "//" & Now.Year.ToString & "/" & Now.Month.ToString & "/" & Now.Day.ToString & " " & Now.Hour.ToString & ":" & Now.Minute.ToString & ":" & Now.Second.ToString
            My.Computer.FileSystem.WriteAllText(HistoryPlural, ss, False)
        End If
    End Sub
    '选项设置
    Private Sub 选项ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 选项ToolStripMenuItem.Click, 选项ToolStripMenuItem1.Click
        ' An already visible options form is matched to this form's TopMost setting and restored
        ' from minimized before Show brings it up.
        If FormSet.Visible = True Then
            FormSet.TopMost = TopMost
            FormSet.TopLevel = True
            If FormSet.WindowState = FormWindowState.Minimized Then FormSet.WindowState = FormWindowState.Normal
        End If
        FormSet.Show()
    End Sub
    '程序开发专用
    Private Sub RunVBNETCode(ByVal f As String, ByVal name_ As String)
        ' f resolves to a symbol's stored text if it names a symbol. An empty f opens a file
        ' dialog, and any other value is taken as a file path.
        Dim MathIndextmp As Integer
        Dim isconst As Boolean
        MathIndextmp = GetSymIndex(f)
        If MathIndextmp > -1 Then
            f = SymsMath(1, MathIndextmp)
        Else
            If f = "" Then
                Dim brower As New OpenFileDialog
                brower.Filter = "*.txt|*.txt|*.vb|*.vb|*.*|*.*"
                If brower.ShowDialog() = DialogResult.OK Then
                    f = brower.FileName
                    ' A file picked in the dialog skips the existence check and is read directly.
                    GoTo L0
                Else
                    Exit Sub
                End If
            End If
        End If
        If My.Computer.FileSystem.FileExists(f) = False Then
            DispContant("参数有误!请确认文件存在")
            Exit Sub
        End If
L0:
        ' The file is read with the system default encoding; only a non-empty result is stored in
        ' symbol name_ and displayed.
        f = RunCode(My.Computer.FileSystem.ReadAllText(f, Encoding.Default), isconst)
        If f <> "" Then
            MathIndextmp = SymIndex(name_)
            SymsMath(1, MathIndextmp) = f
            DispSyms(MathIndextmp)
        End If
    End Sub
    ''' <summary>
    ''' This box never keeps focus; it passes it to whichever editor is active, chosen by
    ''' Button_Matrix.Enabled as elsewhere.
    ''' </summary>
    Private Sub RichTextBox3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox3.Enter
        If Button_Matrix.Enabled Then
            RichTextBox_express.Focus()
        Else
            RichTextBox_math1.Focus()
        End If
    End Sub
    '跳转到小程序网站
    Private Sub MathicsToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MathicsToolStripMenuItem.Click, MathicsToolStripMenuItem1.Click
        ' Opens the site via xdg-open; any launch failure is ignored.
        Try
            Process.Start("xdg-open", "http://www.mathics.net/")
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Each argument must be a matrix variable with the same row count and element count as the
    ''' first. The result is an (n+1)x(n+1) symmetric matrix: the diagonal pairs each variable with
    ''' itself, and each off-diagonal entry is computed once and mirrored. Three vectors give a 3x3
    ''' result with three off-diagonal calls.
    ''' </summary>
    Private Sub Cov_(ByVal var() As String, ByVal name_ As String)
        Dim j, n, t As Integer
        Dim Indexes() As Integer
        '求向量的协方差
        n = var.Length - 1
        ReDim Indexes(n)
        Indexes(0) = GetMathIndex(var(0))
        If Indexes(0) = -1 Then
            DispContant("无法识别的矩阵变量:" & var(0))
            Exit Sub
        End If
        t = Math1(Indexes(0)).m
        For j = 1 To n
            Indexes(j) = GetMathIndex(var(j))
            If Indexes(j) = -1 Then
                DispContant("无法识别的矩阵变量:" & var(j))
                Exit Sub
            End If
            If Math1(Indexes(j)).m <> t Or Math1(Indexes(j)).K1.Length <> Math1(Indexes(0)).K1.Length Then
                DispContant("矩阵变量" & var(j) & "与" & var(0) & "维数不一致.")
                Exit Sub
            End If
        Next
        Dim c(,) As Double
        ReDim c(n, n)
        For j = 0 To n
            c(j, j) = Cov(Math1(Indexes(j)).K1, Math1(Indexes(j)).K1, t)
            For k = j + 1 To n
                c(j, k) = Cov(Math1(Indexes(j)).K1, Math1(Indexes(k)).K1, t)
                c(k, j) = c(j, k)
            Next
        Next
        ' t is reused: first the shared row count, then the result's dimension written into name_.
        j = MathIndex(name_)
        t = n + 1
        Math1(j).m = t
        显示矩阵(c, t, j)
    End Sub
End Class
