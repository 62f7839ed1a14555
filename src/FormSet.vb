''' <summary>
''' Settings window for the main form FormNumber: the Load handler copies FormNumber's sizes,
''' colors, fonts, opacity, flags and timer state into this form's controls, and each control's
''' handler then writes its change straight back to FormNumber, with no separate apply step. Two
''' guards keep those write-backs quiet while loading: Me.Left is held at -1 until the form is
''' centered, which SetFont checks, and IsOKLoad stays False until the end of Load, which the size,
''' opacity and shutdown-timer handlers check. The window can be dragged by an empty spot through
''' WndProc. The key and mouse handlers share CtrlDown, MouseLeftDown, MouseLocation and MeLocation
''' so that holding Ctrl while left-dragging on the tab pages also moves it.
''' </summary>
Public Class FormSet
    ''' <summary>
    '''用于记录界面是否完成自身的加载
    ''' </summary>
    ''' <remarks></remarks>
    Dim IsOKLoad As Boolean = False
    ''' <summary>
    ''' 用于记录键盘Ctrl键是否按下
    ''' </summary>
    ''' <remarks></remarks>
    Dim CtrlDown As Boolean = False
    ''' <summary>
    ''' 用于记录鼠标左键是否按下
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseLeftDown As Boolean = False
    ''' <summary>
    ''' 记录当前鼠标的位置
    ''' </summary>
    ''' <remarks></remarks>
    Dim MouseLocation As System.Drawing.Point
    ''' <summary>
    ''' 记录当前窗体的位置
    ''' </summary>
    ''' <remarks></remarks>
    Dim MeLocation As System.Drawing.Point
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        '该方法实现鼠标的移动窗体，此处是双击窗体空的位置改变大小，
        '若想双击空位置不改变窗体大小，可以消除下面的If语句
        MyBase.WndProc(m)
        ' &H84 is WM_NCHITTEST. The base call must run first so m.Result holds the hit-test
        ' answer, and a client-area hit (HTCLIENT, 1) is rewritten as a caption hit (HTCAPTION,
        ' 2), so pressing on a spot with no control drags the window.
        If m.Msg = &H84 And m.Result = New IntPtr(1) Then
            m.Result = New IntPtr(2)
        End If
    End Sub
    ''' <summary>
    ''' 窗体最小化
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_Min_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Min.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    '关闭窗体
    Private Sub Button_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds one Font from FormNumber.ContextMenuStrip11's family at Label2's current size and
    ''' shares that same object across the labels, check boxes and combo boxes. GroupBox1, Label1
    ''' and the tab control take the family but keep their own sizes. Because it reads
    ''' ContextMenuStrip11, callers must update that menu's font first.
    ''' </summary>
    Private Sub SetF()
        Label2.Font = New System.Drawing.Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Label2.Font.Size)
        Label3.Font = Label2.Font
        Label4.Font = Label2.Font
        Label5.Font = Label2.Font
        Label6.Font = Label2.Font
        Label7.Font = Label2.Font
        Label8.Font = Label2.Font
        Label9.Font = Label2.Font
        Label10.Font = Label2.Font
        Label11.Font = Label2.Font
        Label12.Font = Label2.Font
        Label13.Font = Label2.Font
        Label14.Font = Label2.Font
        Label15.Font = Label2.Font
        Label16.Font = Label2.Font
        Label17.Font = Label2.Font
        Label18.Font = Label2.Font
        Label19.Font = Label2.Font
        ComboBox_Font2.Font = Label2.Font
        CheckBox_CloseSystem.Font = Label2.Font
        CheckBox_History.Font = Label2.Font
        CheckBox_ImpuintMethod.Font = Label2.Font
        CheckBox_IsHighlightF.Font = Label2.Font
        CheckBox_Key.Font = Label2.Font
        CheckBox_WindowTopMax.Font = Label2.Font
        CheckBox_Wordwap.Font = Label2.Font
        ComboBox_Font.Font = Label2.Font
        ComboBox_FontShape.Font = Label2.Font
        ComboBox_FontSize.Font = Label2.Font
        ' Label11 already holds Label2's new font from above, so only its family is borrowed here.
        GroupBox1.Font = New System.Drawing.Font(Label11.Font.FontFamily, GroupBox1.Font.Size)
        Label1.Font = New System.Drawing.Font(Label11.Font.FontFamily, Label1.Font.Size)
        Me.TabControl_Set.Font = New System.Drawing.Font(Label2.Font.FontFamily, Me.TabControl_Set.Font.Size)
    End Sub
    ''' <summary>
    ''' 窗体加载时执行
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '设置按钮
        Button_Close.BackgroundImage = FormNumber.Button_Close.BackgroundImage
        Button_Min.BackgroundImage = FormNumber.Button_Min.BackgroundImage
        '-------------------------------------------------------------------------
        '设置各项内容
        NumericUpDown_Width.Maximum = My.Computer.Screen.WorkingArea.Width
        ' The maxima must be raised to the working-area size before Value is set, because
        ' NumericUpDown rejects a Value outside Minimum..Maximum. IsOKLoad is still False, so
        ' these assignments do not resize FormNumber through the ValueChanged handlers.
        NumericUpDown_Height.Maximum = My.Computer.Screen.WorkingArea.Height
        NumericUpDown_Width.Value = FormNumber.Width
        NumericUpDown_Height.Value = FormNumber.Height
        ' SetF runs before the font loop so that Label12 already carries ContextMenuStrip11's
        ' family, which the loop then matches to preselect ComboBox_Font2.
        SetF()
        FormNumber.SetApplicationBackColorCall(Me, FormNumber.BackColor)
        If FormNumber.RichTextBox_math1.ImeMode = Windows.Forms.ImeMode.On Then
            CheckBox_ImpuintMethod.Checked = True
        End If
        ' Sentinel: SetFont does nothing while Left is -1, so the SelectedIndex assignments below,
        ' which raise SelectedIndexChanged, do not rebuild FormNumber's font during loading. The
        ' centering further down replaces the -1.
        Me.Left = -1
        Dim Fon As Font = FormNumber.RichTextBox_math1.Font
        Dim l As Integer = 0
        ' Items are added in FontFamily.Families order and l counts them, so l is the index of the
        ' item just added. If no family name matches, that combo box keeps no selection. Setting
        ' ComboBox_Font2.SelectedIndex here runs its handler at once, and that handler has no load
        ' guard.
        For Each f In FontFamily.Families
            Me.ComboBox_Font.Items.Add(f.Name)
            Me.ComboBox_Font2.Items.Add(f.Name)
            If Fon.FontFamily.Name = f.Name Then
                Me.ComboBox_Font.SelectedIndex = l
            End If
            If Label12.Font.Name = f.Name Then
                Me.ComboBox_Font2.SelectedIndex = l
            End If
            l += 1
        Next
        ' Maps the editor font size to the size combo index in the order listed, 7.5 to 0 up
        ' through 42 to 12; for example, 12 gives index 3. Any other size jumps past the
        ' assignment and leaves the combo empty, and SetFont then keeps the current size because
        ' SelectedItem is Nothing.
        If Fon.Size = 7.5 Then
            l = 0
        ElseIf Fon.Size = 9 Then
            l = 1
        ElseIf Fon.Size = 10.5 Then
            l = 2
        ElseIf Fon.Size = 12 Then
            l = 3
        ElseIf Fon.Size = 14.25 Then
            l = 4
        ElseIf Fon.Size = 15 Then
            l = 5
        ElseIf Fon.Size = 15.75 Then
            l = 6
        ElseIf Fon.Size = 18 Then
            l = 7
        ElseIf Fon.Size = 21.75 Then
            l = 8
        ElseIf Fon.Size = 24 Then
            l = 9
        ElseIf Fon.Size = 26.25 Then
            l = 10
        ElseIf Fon.Size = 36 Then
            l = 11
        ElseIf Fon.Size = 42 Then
            l = 12
        Else
            GoTo over
        End If
        Me.ComboBox_FontSize.SelectedIndex = l
over:
        ' Opacity 0.85 gives 85; clamping keeps the percentage within 0..100 before it reaches the
        ' NumericUpDown.
        l = CInt(FormNumber.Opacity * 100)
        If l > 100 Then
            l = 100
        ElseIf l < 0 Then
            l = 0
        End If
        Me.NumericUpDown_Opt.Value = l

        ' The shape index encodes the style: 0 regular, 1 italic, 2 bold, 3 bold italic.
        If Fon.Italic Then
            If Fon.Bold Then
                Me.ComboBox_FontShape.SelectedIndex = 3
            Else
                Me.ComboBox_FontShape.SelectedIndex = 1
            End If
        Else
            If Fon.Bold Then
                Me.ComboBox_FontShape.SelectedIndex = 2
            Else
                Me.ComboBox_FontShape.SelectedIndex = 0
            End If
        End If
        Me.Button_FontColor.BackColor = FormNumber.RichTextBox_math1.ForeColor
        Me.Label_Show.ForeColor = Me.Button_FontColor.BackColor
        Me.Label_Show.Font = Fon
        ' Centers the preview in GroupBox1. The / division yields a Double that VB rounds to an
        ' integer, so a 300-wide box and a 101-wide label give 99.5, stored as 100.
        Me.Label_Show.Left = (Me.GroupBox1.Width - Me.Label_Show.Width) / 2
        Me.Label_Show.Top = (Me.GroupBox1.Height - Me.Label_Show.Height) / 2
        Me.Button_ApplicationBack.BackColor = FormNumber.RichTextBox_express.BackColor
        Me.Button_LeftBack.BackColor = FormNumber.Label_Jiantou.BackColor
        Me.Button_Label_JianTou.BackColor = FormNumber.Label_Jiantou.ForeColor
        Me.TopMost = FormNumber.TopMost
        ' If this changes the check state, CheckBox_WindowTopMax_CheckedChanged runs and reapplies
        ' the same TopMost value to FormNumber and its owned forms.
        Me.CheckBox_WindowTopMax.Checked = Me.TopMost
        ' A non-empty FormNumber.History counts as history mode on. If the box was unchecked,
        ' checking it runs CheckBox_History_CheckedChanged, which rebuilds both file paths and
        ' appends a new timestamp separator to each file.
        If FormNumber.History <> "" Then
            Me.CheckBox_History.Checked = True
        End If
        Me.CheckBox_Key.Checked = FormNumber.Panel_Key.Visible
        Me.CheckBox_Wordwap.Checked = FormNumber.RichTextBox_math1.WordWrap
        ' Centers on FormNumber with integer division: a main form at Left 100 and 600 wide, with
        ' this form 400 wide, gives 100 + 100 = 200. This also ends the -1 sentinel, and a
        ' negative result is clamped to 0 just below.
        Me.Left = FormNumber.Left + (FormNumber.Width - Me.Width) \ 2
        Me.Top = FormNumber.Top + (FormNumber.Height - Me.Height) \ 2
        If Me.Left < 0 Then
            Me.Left = 0
        End If
        If Me.Top < 0 Then
            ' Top is reset to 0 when it is negative or greater than the primary working-area
            ' height minus 200; with a 1040-pixel working area, any Top above 840 becomes 0.
            Me.Top = 0
        ElseIf Me.Top > System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height - 100 * 2 Then
            Me.Top = 0
        End If

        '-------------------------------------------------------------------------
        '---------2013-2-3 添加内容
        Me.Button_ApplactionBackColor.BackColor = FormNumber.MatrixBack
        Me.Button_PluralBack.BackColor = FormNumber.PluralBack
        Me.CheckBox_IsHighlightF.Checked = FormNumber.IsHighlightF
        ' CheckedChanged fires only when the value actually changes, so the handler is called
        ' directly. This sets the color buttons' enabled state and colors even when the box keeps
        ' its designer value.
        CheckBox_IsHighlightF_CheckedChanged(Nothing, Nothing)
        Me.NumericUpDown_LoadTime.Value = FormNumber.LoadOrCloseTime
        ' TextChanged is wired to CheckBox_CloseSystem_CheckedChanged, but with IsOKLoad still
        ' False that handler only toggles the text box and skips SetCloseTimer.
        Me.TextBox_CloseSystem.Text = FormNumber.CloseTime
        ' When CloseTimer does not exist, the check box keeps its designer state.
        If FormNumber.CloseTimer IsNot Nothing Then
            CheckBox_CloseSystem.Checked = FormNumber.CloseTimer.Enabled
        End If
        FormNumber.OpenForm(Me, 1)
        ' Set last so handlers guarded by IsOKLoad start writing back only after every control has
        ' been filled from FormNumber.
        Me.IsOKLoad = True
    End Sub
    ''' <summary>
    ''' 设置函数颜色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_FunctionColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_FunctionColor.Click
        ' Seeds the dialog with the stored HighlightF color and, only on OK, writes the choice to
        ' FormNumber and to the button that previews it.
        Dim Con As New ColorDialog()
        Con.Color = FormNumber.HighlightF
        If Con.ShowDialog() = Windows.Forms.DialogResult.OK Then
            FormNumber.HighlightF = Con.Color
            Me.Button_FunctionColor.BackColor = Con.Color
        End If
    End Sub
    ''' <summary>
    ''' 设置窗体背景
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_ApplicationBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ApplicationBack.Click
        ' One color goes to both rich text boxes and both list boxes. Load restores this button
        ' from RichTextBox_express.BackColor.
        Dim Con As New ColorDialog()
        Con.Color = Me.Button_ApplicationBack.BackColor
        If Con.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Button_ApplicationBack.BackColor = Con.Color
            FormNumber.RichTextBox_math1.BackColor = Con.Color
            FormNumber.RichTextBox_express.BackColor = Con.Color
            FormNumber.ListBox1.BackColor = Con.Color
            FormNumber.ListBox2.BackColor = Con.Color
        End If
    End Sub
    ''' <summary>
    ''' 设置前景色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_FontColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_FontColor.Click
        ' The foreground color goes to the same four FormNumber controls and to the preview label.
        ' Load reads it back from RichTextBox_math1.ForeColor.
        Dim Con As New ColorDialog()
        Con.Color = Me.Button_FontColor.BackColor
        If Con.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Button_FontColor.BackColor = Con.Color
            FormNumber.RichTextBox_math1.ForeColor = Con.Color
            FormNumber.RichTextBox_express.ForeColor = Con.Color
            FormNumber.ListBox1.ForeColor = Con.Color
            FormNumber.ListBox2.ForeColor = Con.Color
            Me.Label_Show.ForeColor = Con.Color
        End If
    End Sub
    ''' <summary>
    ''' 设置字体格式
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetFont() Handles ComboBox_FontSize.SelectedIndexChanged, ComboBox_FontShape.SelectedIndexChanged, ComboBox_Font.SelectedIndexChanged
        ' Handles the family, size and shape combo boxes. While Left is -1, during Load, it skips
        ' the rebuild but still ends by focusing this form.
        If Me.Left <> -1 Then
            ' DoEvents processes pending window messages at each stage, so the hide, the font
            ' change and the show each get handled before the next step.
            Application.DoEvents()
            Dim f As System.Drawing.Font
            Dim Pral As System.Drawing.GraphicsUnit
            Try
                ' The default unit is World; shape indexes 1, 2 and 3 select Pixel, Display and
                ' Point for the FindFont call.
                Pral = GraphicsUnit.World
                If Me.ComboBox_FontShape.SelectedIndex = 1 Then
                    Pral = GraphicsUnit.Pixel
                ElseIf Me.ComboBox_FontShape.SelectedIndex = 2 Then
                    Pral = GraphicsUnit.Display
                ElseIf Me.ComboBox_FontShape.SelectedIndex = 3 Then
                    Pral = GraphicsUnit.Point
                End If
                Dim size As Single = 0
                ' With no size selected, as after loading a font size outside the list, the
                ' editor's current size is kept.
                If Me.ComboBox_FontSize.SelectedItem Is Nothing Then
                    size = FormNumber.RichTextBox_math1.Font.Size
                Else
                    size = FormNumber.GetFontSize(Me.ComboBox_FontSize.SelectedIndex)
                End If
                ' FindFont receives the selected family name, the size and the unit. Any exception
                ' from this or from applying the font is caught and reported with the failure
                ' message.
                f = FormNumber.FindFont(Me.ComboBox_Font.SelectedItem, size, Pral)
                ' The arrow label stays hidden while FormNumber.SetFont restyles the editor. It is
                ' shown again after the preview label has been updated and recentered.
                FormNumber.Label_Jiantou.Hide()
                Application.DoEvents()
                FormNumber.SetFont(f)
                Me.Label_Show.Font = f
                Me.Label_Show.Left = (Me.GroupBox1.Width - Me.Label_Show.Width) / 2
                Me.Label_Show.Top = (Me.GroupBox1.Height - Me.Label_Show.Height) / 2
                Application.DoEvents()
                FormNumber.Label_Jiantou.Show()
            Catch ex As Exception
                MessageBox.Show("设置失败")
            End Try

        End If
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Form置前
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_WindowTopMax_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_WindowTopMax.CheckedChanged
        ' The same flag goes to the main form, every form it owns and this form, keeping them all
        ' on one TopMost setting.
        FormNumber.TopMost = Me.CheckBox_WindowTopMax.Checked
        For Each f In FormNumber.OwnedForms
            f.TopMost = Me.CheckBox_WindowTopMax.Checked
        Next
        Me.TopMost = CheckBox_WindowTopMax.Checked
    End Sub
    ''' <summary>
    ''' 历史记录模式
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_History_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_History.CheckedChanged
        If Me.CheckBox_History.Checked Then
            ' The files live in a Calculator folder beside the executable, created on first use.
            ' They are Plural.sk and HistoryMatrix.sk, because "History" is prefixed to the file
            ' name rather than added as a folder.
            Dim dir = Application.ExecutablePath
            dir = My.Computer.FileSystem.GetFileInfo(dir).DirectoryName + "\Calculator\"
            If My.Computer.FileSystem.DirectoryExists(dir) = False Then
                '如果目录不存在，则创建该目录
                My.Computer.FileSystem.CreateDirectory(dir)
            End If
            FormNumber.HistoryPlural = dir + "Plural.sk"
            dir = dir + "History"
            FormNumber.History = dir + "Matrix.sk"
            ' The separator is a new line starting with // followed by the local date and time.
            ' Fields are not zero-padded, so 9:05:07 is written as 9:5:7. WriteAllText with append
            ' True adds it to the end of each file, creating the file if it is missing.
            dir = vbCrLf + "//" + Now.Year.ToString + "/" + Now.Month.ToString + "/" + Now.Day.ToString + " " + Now.Hour.ToString + ":" + Now.Minute.ToString + ":" _
            + Now.Second.ToString
            My.Computer.FileSystem.WriteAllText(FormNumber.History, dir, True)
            My.Computer.FileSystem.WriteAllText(FormNumber.HistoryPlural, dir, True)
        Else
            ' Empty paths are what Load treats as history mode off.
            FormNumber.History = ""
            FormNumber.HistoryPlural = ""
        End If
    End Sub
    ''' <summary>
    ''' 自动换行
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_Wordwap_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Wordwap.CheckedChanged
        FormNumber.RichTextBox_math1.WordWrap = Me.CheckBox_Wordwap.Checked
        FormNumber.RichTextBox_express.WordWrap = Me.CheckBox_Wordwap.Checked
        ' Changing wrap reflows the text, so the arrow label is moved to the Y of the position
        ' just past the last character, plus ArrowTop. This uses the active box: math1 while
        ' Button_Matrix is enabled, otherwise the expression box.
        If FormNumber.Button_Matrix.Enabled Then
            FormNumber.Label_Jiantou.Top = FormNumber.RichTextBox_math1.GetPositionFromCharIndex(FormNumber.RichTextBox_math1.TextLength).Y + FormNumber.ArrowTop
        Else
            FormNumber.Label_Jiantou.Top = FormNumber.RichTextBox_express.GetPositionFromCharIndex(FormNumber.RichTextBox_express.TextLength).Y + FormNumber.ArrowTop
        End If
        ' The arrow is never placed above RichTextBox3's top edge.
        If FormNumber.Label_Jiantou.Top < FormNumber.RichTextBox3.Top Then
            FormNumber.Label_Jiantou.Top = FormNumber.RichTextBox3.Top
        End If
    End Sub
    ''' <summary>
    ''' 显示键盘
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_Key_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Key.CheckedChanged
        ' Load reads this check state back from the panel's visibility.
        FormNumber.Panel_Key.Visible = CheckBox_Key.Checked
    End Sub
    ''' <summary>
    ''' 设置矩阵左侧的背景色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_LeftBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_LeftBack.Click
        ' The arrow label's background and RichTextBox3 share this color. Load restores the button
        ' from Label_Jiantou.BackColor.
        Dim Con As New ColorDialog()
        Con.Color = Me.Button_LeftBack.BackColor
        If Con.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Button_LeftBack.BackColor = Con.Color
            FormNumber.Label_Jiantou.BackColor = Con.Color
            FormNumber.RichTextBox3.BackColor = Con.Color
        End If
    End Sub
    ''' <summary>
    ''' 设置箭头颜色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_Label_JianTou_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Label_JianTou.Click
        ' Only the arrow glyph's foreground changes; Load reads it from Label_Jiantou.ForeColor.
        Dim Con As New ColorDialog()
        Con.Color = Me.Button_Label_JianTou.BackColor
        If Con.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Button_Label_JianTou.BackColor = Con.Color
            FormNumber.Label_Jiantou.ForeColor = Con.Color
        End If
    End Sub
    ''' <summary>
    ''' 设置矩阵输入背景色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_ApplactionBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_ApplactionBackColor.Click
        ' The main form's background is set through SetApplicationBackColor, and this form and its
        ' close and minimize buttons take the same color. The color is stored in MatrixBack, which
        ' Load shows on this button. Button_PluralBack_Click does the same but stores PluralBack,
        ' so this form shows whichever color was picked last.
        Dim Con As New ColorDialog()
        Con.Color = Me.Button_ApplactionBackColor.BackColor
        If Con.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Button_ApplactionBackColor.BackColor = Con.Color
            FormNumber.SetApplicationBackColor(Con.Color)
            Me.BackColor = Con.Color
            Button_Close.BackColor = Con.Color
            Button_Min.BackColor = Con.Color
            FormNumber.MatrixBack = Con.Color
        End If

    End Sub
    ''' <summary>
    ''' 设置是否高亮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_IsHighlightF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_IsHighlightF.CheckedChanged
        ' The three color buttons are enabled only while highlighting is on. When it is off they
        ' are painted with TabPage2's color so they look empty. FormNumber's HighlightN,
        ' HighlightC and HighlightF keep their values and reappear when the box is checked again.
        Me.Button_FunctionColor.Enabled = CheckBox_IsHighlightF.Checked
        Me.Button_FunctionN.Enabled = CheckBox_IsHighlightF.Checked
        Me.Button_FunctionC.Enabled = CheckBox_IsHighlightF.Checked
        FormNumber.IsHighlightF = Me.CheckBox_IsHighlightF.Checked
        If Me.CheckBox_IsHighlightF.Checked Then
            Button_FunctionN.BackColor = FormNumber.HighlightN
            Button_FunctionC.BackColor = FormNumber.HighlightC
            Button_FunctionColor.BackColor = FormNumber.HighlightF
        Else
            Button_FunctionN.BackColor = TabPage2.BackColor
            Button_FunctionC.BackColor = TabPage2.BackColor
            Button_FunctionColor.BackColor = TabPage2.BackColor
        End If
    End Sub
    ''' <summary>
    ''' 设置 单位颜色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_FunctionN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_FunctionN.Click
        ' The button is clickable only while highlighting is on, and then its BackColor holds
        ' HighlightN, so the dialog opens on the stored color.
        Dim Con As New ColorDialog()
        Con.Color = Me.Button_FunctionN.BackColor
        If Con.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Button_FunctionN.BackColor = Con.Color
            FormNumber.HighlightN = Con.Color
        End If
    End Sub
    ''' <summary>
    ''' 设置常数颜色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_FunctionC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_FunctionC.Click
        ' The same holds here: the enabled button's BackColor is HighlightC when the dialog opens.
        Dim Con As New ColorDialog()
        Con.Color = Me.Button_FunctionC.BackColor
        If Con.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Button_FunctionC.BackColor = Con.Color
            FormNumber.HighlightC = Con.Color
        End If
    End Sub
    ''' <summary>
    ''' 设置加载时候的时间
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NumericUpDown_LoadTime_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_LoadTime.ValueChanged
        ' There is no IsOKLoad guard, so Load's own assignment writes the same value straight
        ' back, and each later change is stored immediately.
        FormNumber.LoadOrCloseTime = NumericUpDown_LoadTime.Value
    End Sub
    ''' <summary>
    ''' 设置临时文件个数
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NumericUpDown_TempFile_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_TempFile.ValueChanged
        ' Stores the value on every change; Load does not fill this control from FormNumber.
        FormNumber.TempFileNumber = NumericUpDown_TempFile.Value
    End Sub
    ''' <summary>
    ''' 设置算式背景色
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Button_PluralBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_PluralBack.Click
        ' Stores PluralBack and recolors the main form and this window the same way as the matrix
        ' background button.
        Dim Con As New ColorDialog()
        Con.Color = Me.Button_PluralBack.BackColor
        If Con.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.Button_PluralBack.BackColor = Con.Color
            FormNumber.SetApplicationBackColor(Con.Color)
            FormNumber.PluralBack = Con.Color
            Me.BackColor = Con.Color
            Button_Close.BackColor = Con.Color
            Button_Min.BackColor = Con.Color
        End If
    End Sub
    ''' <summary>
    ''' 设置输入法
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_ImpuintMethod_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_ImpuintMethod.CheckedChanged
        ' The IME is switched On or Disable for both input boxes together. Load checks only
        ' RichTextBox_math1 to set this box.
        If Me.CheckBox_ImpuintMethod.Checked Then
            FormNumber.RichTextBox_math1.ImeMode = Windows.Forms.ImeMode.On
            FormNumber.RichTextBox_express.ImeMode = Windows.Forms.ImeMode.On
        Else
            FormNumber.RichTextBox_math1.ImeMode = Windows.Forms.ImeMode.Disable
            FormNumber.RichTextBox_express.ImeMode = Windows.Forms.ImeMode.Disable
        End If
    End Sub
    ''' <summary>
    ''' 定时关机
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CheckBox_CloseSystem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_CloseSystem.CheckedChanged, TextBox_CloseSystem.TextChanged
        ' The time box is editable only while the shutdown option is checked. This handler also
        ' runs on every edit of that box.
        Me.TextBox_CloseSystem.Enabled = CheckBox_CloseSystem.Checked
        ' Hands the time back once loaded, which starts or stops FormNumber.CloseTimer.
        If IsOKLoad Then FormNumber.SetCloseTimer(TextBox_CloseSystem.Text, CheckBox_CloseSystem.Checked)
    End Sub
    ''' <summary>
    ''' 当按下Ctrl键的时候，可以移动程序
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormSet_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' 17 is the Ctrl key code. Pressing it records the cursor and window positions as the drag
        ' origin, and any other key ends Ctrl mode.
        If e.KeyValue = 17 Then
            CtrlDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If MouseLeftDown Then
                Me.Cursor = Cursors.SizeAll
            End If
        Else
            CtrlDown = False
            If MouseLeftDown Then
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub
    ''' <summary>
    ''' 同时按下Ctrl键的时候，可以和鼠标搭配，实现程序的移动
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FormSet_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Releasing any key, not only Ctrl, ends Ctrl mode. The cursor is reset only if the mouse
        ' button is still held.
        If MouseLeftDown Then
            Me.Cursor = Cursors.Default
        End If
        CtrlDown = False
    End Sub

    ''' <summary>
    ''' A left press on the tab control or a page records the drag origin. The SizeAll cursor
    ''' appears only if Ctrl is already down, and any other button cancels the drag.
    ''' </summary>
    Private Sub TabControl_Set_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabControl_Set.MouseDown, TabPage1.MouseDown, TabPage2.MouseDown, TabPage3.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MouseLeftDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If CtrlDown Then
                Me.Cursor = Cursors.SizeAll
            End If
        Else
            If CtrlDown Then
                Me.Cursor = Cursors.Default
            End If
            MouseLeftDown = False
        End If
    End Sub

    Private Sub FormSet_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove, TabPage1.MouseMove, TabPage2.MouseMove, TabPage3.MouseMove
        ' The window follows the cursor's offset from the recorded origin. Started at (200, 150)
        ' with the cursor at (500, 400), moving the cursor to (530, 390) puts the form at (230,
        ' 140). TabControl_Set itself is not in this Handles list, only the form and its pages.
        If MouseLeftDown And CtrlDown Then
            Me.Left = Me.MeLocation.X + Cursor.Position.X - Me.MouseLocation.X
            Me.Top = Me.MeLocation.Y + Cursor.Position.Y - Me.MouseLocation.Y
        End If
    End Sub

    Private Sub TabControl_Set_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabControl_Set.MouseUp, TabPage1.MouseUp, TabPage2.MouseUp, TabPage3.MouseUp
        ' Ends the drag. CtrlDown stays set, so a new left press while Ctrl is held starts another
        ' drag.
        MouseLeftDown = False
        If CtrlDown Then
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub NumericUpDown_Width_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_Width.ValueChanged
        ' Ignored during Load so that filling the control from FormNumber.Width does not resize
        ' the main form. The Maximum set in Load caps it at the working-area width.
        If IsOKLoad Then
            FormNumber.Width = NumericUpDown_Width.Value
        End If
    End Sub

    Private Sub NumericUpDown_Height_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_Height.ValueChanged
        ' The same guard applies to height, which is capped at the working-area height.
        If IsOKLoad Then
            FormNumber.Height = NumericUpDown_Height.Value
        End If
    End Sub

    Private Sub NumericUpDown_Opt_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown_Opt.ValueChanged
        ' Converts percent to a fraction: 85 becomes 0.85.
        If IsOKLoad Then
            FormNumber.Opacity = NumericUpDown_Opt.Value / 100
        End If
    End Sub

    ''' <summary>
    ''' Runs at load when ComboBox_Font2 is preselected, as well as on a user choice. The chosen
    ''' family is set at 14.25 points on both context menus, and the two mode buttons get it at
    ''' Button_Matrix's size, sharing one Font object.
    ''' </summary>
    Private Sub ComboBox_Font2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Font2.SelectedIndexChanged
        Try
            Dim Fon As Font
            Dim Str2 As String = Me.ComboBox_Font2.SelectedItem
            Fon = New Font(Str2, 14.25F)
            FormNumber.ContextMenuStrip11.Font = Fon
            FormNumber.ContextMenuStrip13.Font = Fon
            FormNumber.Button_Matrix.Font = New System.Drawing.Font(Fon.FontFamily, FormNumber.Button_Matrix.Font.Size)
            FormNumber.Button_Express.Font = FormNumber.Button_Matrix.Font
            ' SetF must follow the ContextMenuStrip11 update because it takes its family from that
            ' menu.
            SetF()
        Catch ex As Exception
            ' Any exception is caught and shown as the failure message; steps done before it stay
            ' applied.
            MessageBox.Show("设置失败")
        End Try
    End Sub
End Class
