' Runs the window that shows a loaded image, lets the user zoom it, and lets the user pick points,
' rectangle corners or pixel colours on it with the mouse or with step buttons. Picked points go
' into ListView_data and can be drawn back over the image as a curve or polyline with dots. Four
' bitmaps are shared. BitOld is the loaded source. BitTemp3 is a clean copy at the current zoom.
' BitTemp2 is that copy plus the drawn curve. BitTemp is the displayed frame, rebuilt from
' BitTemp2 with crosshairs added. MouseShow selects the picking mode read by every mouse and
' button handler.
Imports System.Drawing.Imaging

Partial Public Class FormPlotData

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 132 is the Win32 WM_NCHITTEST message. Turning an HTCLIENT answer (1) into HTCAPTION (2)
    ''' makes Windows treat a press anywhere in the client area as a title-bar press, so the
    ''' borderless form can be dragged.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = 132 And m.Result = New IntPtr(1) Then
            m.Result = New IntPtr(2)
        End If
    End Sub


    Private Sub FormPlotData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Label1 gets FormNumber's font family at its own size, and most of the other controls
        ' below then reuse Label1's font. This keeps the whole form in the main form's typeface.
        Label1.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Label1.Font.Size)
        ButtonOpen.Font = New Font(Label1.Font.FontFamily, ButtonOpen.Font.Size)
        Button_Paste.Font = ButtonOpen.Font

        Label10.Font = Label1.Font
        Label11.Font = Label1.Font
        Label12.Font = Label1.Font
        Label13.Font = Label1.Font
        Label14.Font = Label1.Font
        Label15.Font = Label1.Font
        Label16.Font = Label1.Font
        Label2.Font = Label1.Font
        Label3.Font = Label1.Font
        Label4.Font = Label1.Font
        Label5.Font = Label1.Font
        Label6.Font = Label1.Font
        Label7.Font = Label1.Font
        Label8.Font = Label1.Font
        Label9.Font = Label1.Font
        CheckBox_Append.Font = Label1.Font
        CheckBox_Draw.Font = Label1.Font
        RadioButton_Mouse.Font = Label1.Font
        RadioButton_SelectID.Font = Label1.Font

        ListView_data.Font = New Font(Label1.Font.FontFamily, ListView_data.Font.Size)
        ContextMenuStrip1.Font = New Font(Label1.Font.FontFamily, ContextMenuStrip1.Font.Size)
        ContextMenuStrip2.Font = ContextMenuStrip1.Font

        Button_Close.BackgroundImage = FormNumber.Button_Close.BackgroundImage
        Button_Max.BackgroundImage = FormNumber.Button_Max.BackgroundImage
        Button_Min.BackgroundImage = FormNumber.Button_Min.BackgroundImage

        '设定背景颜色
        FormNumber.SetApplicationBackColorCall(Me, FormNumber.BackColor)

        MouseIsMove = True

        Me.Text = FormNumber.Text
        ' Centres this form over FormNumber. For example, FormNumber.Left 100 and Width 800 with
        ' Me.Width 400 give Left = 100 + 200 = 300.
        Me.Left = FormNumber.Left + (FormNumber.Width - Me.Width) \ 2
        Me.Top = FormNumber.Top + (FormNumber.Height - Me.Height) \ 2
        If Me.Left < 0 Then Me.Left = 0

        If Me.Top < 0 Then
            Me.Top = 0
        Else
            ' A top edge within 200 pixels of the bottom of the primary working area is moved to
            ' 0, so the form cannot open mostly off screen.
            If Me.Top > Screen.PrimaryScreen.WorkingArea.Height - 200 Then
                Me.Top = 0
            End If
        End If

        Value_Inter = 20
        Value_Inter_Max = 20

        Me.TopMost = FormNumber.TopMost
        FormNumber.OpenForm(Me, FormNumber.Opacity)

        ' The weights sum to 1.0 (0.6 + 0.1 + 0.3); they are set on every load.
        Brightness_Weight = 0.6
        Saturation_Weight = 0.1
        Hue_Weight = 0.3
        Color_MaxValue = 0.01
    End Sub

    Private Sub Button_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Close.Click
        FormNumber.CloseForm(Me, 384, 384)
        Close()
    End Sub

    Private Sub Button_Max_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Max.Click
        If WindowState = FormWindowState.Maximized Then
            WindowState = FormWindowState.Normal
        Else
            WindowState = FormWindowState.Maximized
        End If
    End Sub

    Private Sub Button_Min_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Min.Click
        WindowState = FormWindowState.Minimized
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOpen.Click, 打开ToolStripMenuItem.Click
        Dim ofd As New OpenFileDialog
        ' The first filter entry lists the image extensions; the second entry matches any file.
        ofd.Filter = "图片文件|*.jpg;*.jpeg;*.bmp;*.png;*.gif;*.tiff;*.emf;*.wmf;*.icon|*.*|*.*"
        If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If OpenFile(ofd.FileName) = False Then
                MessageBox.Show("打开的文件无法识别。请检查是否是合格的图片文件!")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Returns False on any exception, such as an unreadable file or a file that is not an image.
    ''' In that case BitOld is only replaced if the load itself succeeded, and the old image is not
    ''' disposed.
    ''' </summary>
    Private Function OpenFile(ByRef FileName As String) As Boolean
        Try
            Dim OldImage As Image = BitOld
            BitOld = Image.FromFile(FileName)
            ' All three working bitmaps start as full-size copies of the source, so zoom and
            ' overlay edits never touch BitOld.
            BitTemp = New Bitmap(BitOld)
            BitTemp2 = New Bitmap(BitOld)
            BitTemp3 = New Bitmap(BitOld)
            PictureBox_obj.SizeMode = PictureBoxSizeMode.AutoSize
            PictureBox_obj.Image = BitTemp
            ' The previous source is disposed only after the new one loaded. The identity check
            ' stops the method disposing the image it just assigned.
            If OldImage IsNot Nothing AndAlso OldImage IsNot BitOld Then OldImage.Dispose()

            ' -1 marks "no corner picked" and "no search marker", clearing any selection left from
            ' the previous image.
            Color_x = -1
            Color_x2 = -1
            Search_X = -1
            Search_Y = -1
            SearchApplay = False

            ToolStripMenuItem16.Enabled = False

            导入数据ToolStripMenuItem.Enabled = True

            ListView_data.Items.Clear()

            ' MouseShow 0 turns off every mouse overlay; the menu captions are reset to match.
            MouseShow = 0
            开启ToolStripMenuItem.Text = "开启"
            启用ToolStripMenuItem.Text = "开启"

            Return True

        Catch ex As System.Exception
            Return False
        End Try
    End Function

    Private Sub 保存ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 保存ToolStripMenuItem.Click
        If PictureBox_obj.Image IsNot Nothing Then
            Dim SaveFile As New SaveFileDialog

            SaveFile.Filter = "*.PNG|*.PNG|*.BMP|*.BMP|*.JPEG|*.JPEG|*.TIFF|*.TIFF"

            If SaveFile.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The extension is matched case-insensitively by suffix. Any other name, ".jpeg"
                ' and ".jpg" included, is saved as JPEG.
                If SaveFile.FileName.ToLower.EndsWith(".png") Then
                    ' Saves the displayed frame, so any crosshair or marker currently drawn on
                    ' BitTemp is saved with the image.
                    PictureBox_obj.Image.Save(SaveFile.FileName, ImageFormat.Png)
                ElseIf SaveFile.FileName.ToLower.EndsWith(".bmp") Then
                    PictureBox_obj.Image.Save(SaveFile.FileName, ImageFormat.Bmp)
                ElseIf SaveFile.FileName.ToLower.EndsWith(".tiff") Then
                    PictureBox_obj.Image.Save(SaveFile.FileName, ImageFormat.Tiff)
                Else
                    PictureBox_obj.Image.Save(SaveFile.FileName, ImageFormat.Jpeg)
                End If
                FormNumber.Run_Function.GotoFileAndSelectFile(SaveFile.FileName)
            End If
        End If
    End Sub

    Private Sub Zooms(ByVal h As Double)
        ' The factor is applied to the current displayed width, not the original, so repeated
        ' zooms compound. Example: source width 1000 shown at 500 with h = 1.1 gives 500 * 1.1 /
        ' 1000 = 0.55, so the new image is 550 wide and 0.55 times the source height.
        h = PictureBox_obj.Width * h / BitOld.Width
        Dim l As Integer = BitOld.Width * h
        Dim m As Integer = BitOld.Height * h

        ' The image is always resampled from BitOld rather than from the previous zoom, so
        ' repeated zooming does not blur. Any drawn curve is dropped, and points already in the
        ' list keep their old pixel coordinates.
        BitTemp2 = New Bitmap(BitOld, l, m)
        BitTemp3 = New Bitmap(BitTemp2)
        BitTemp = New Bitmap(BitTemp2)

        PictureBox_obj.Image = BitTemp
    End Sub

    Private Sub 还原ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 还原ToolStripMenuItem.Click
        ' Restores the unscaled source into all three working bitmaps; AutoSize then shrinks or
        ' grows the picture box to the image.
        BitTemp = New Bitmap(BitOld)
        BitTemp2 = New Bitmap(BitOld)
        BitTemp3 = New Bitmap(BitOld)
        PictureBox_obj.SizeMode = PictureBoxSizeMode.AutoSize
        PictureBox_obj.Image = BitTemp
    End Sub

    Private Sub PictureBox_obj_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_obj.SizeChanged
        ' The coordinate inputs are bounded by the picture-box size, which follows the image under
        ' AutoSize.
        NumericUpDown_x1.Maximum = PictureBox_obj.Width
        NumericUpDown_x2.Maximum = PictureBox_obj.Width

        NumericUpDown_y1.Maximum = PictureBox_obj.Height
        NumericUpDown_y2.Maximum = PictureBox_obj.Height

        NumericUpDown_x3.Maximum = PictureBox_obj.Width
        NumericUpDown_y3.Maximum = PictureBox_obj.Height
        Application.DoEvents()
    End Sub

    Private Sub ContextMenuStrip2_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip2.Opening
        ' With no points the whole menu is disabled; otherwise each item depends on the selection
        ' and the point count.
        If ListView_data.Items.Count = 0 Then
            ContextMenuStrip2.Enabled = False
        Else
            ContextMenuStrip2.Enabled = True
            If ListView_data.SelectedItems.Count = 1 Then
                上移ToolStripMenuItem.Enabled = True
            Else
                上移ToolStripMenuItem.Enabled = False
            End If

            ' Drawing a curve is offered only with two or more points.
            If ListView_data.Items.Count > 1 Then
                绘制曲线ToolStripMenuItem.Enabled = True
            Else
                绘制曲线ToolStripMenuItem.Enabled = False
            End If

            If ListView_data.Items.Count = 0 Then
                获取数据ToolStripMenuItem.Enabled = False
            Else
                获取数据ToolStripMenuItem.Enabled = True
            End If

        End If

        If ListView_data.SelectedItems.Count = 0 Then
            ToolStripMenuItem24.Enabled = False
        Else
            ToolStripMenuItem24.Enabled = True
        End If
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Zooms(1.05)
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        Zooms(1.1)
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Zooms(1.15)
    End Sub

    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        Zooms(1.2)
    End Sub

    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        Zooms(0.95)
    End Sub

    Private Sub ToolStripMenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        Zooms(0.9)
    End Sub

    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        Zooms(0.85)
    End Sub

    Private Sub ToolStripMenuItem11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem11.Click
        Zooms(0.8)
    End Sub

    Private Sub 启用ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 启用ToolStripMenuItem.Click
        ' The caption shows the action the next click will take. "关闭" means crosshair mode
        ' (MouseShow 1) is on. Either way the rectangle-area items are reset to off.
        If 启用ToolStripMenuItem.Text = "关闭" Then
            启用ToolStripMenuItem.Text = "开启"
            MouseShow = 0
        Else
            启用ToolStripMenuItem.Text = "关闭"
            MouseShow = 1
        End If
        取值区域ToolStripMenuItem.Text = "开启取值区域"
        开启ToolStripMenuItem.Text = "开启"
        起点ToolStripMenuItem.Enabled = False
        终点ToolStripMenuItem.Enabled = False
    End Sub

    Private Sub PictureBox_obj_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_obj.MouseMove
        Dim X, Y As Integer
        ' Ctrl plus left drag moves the form. The new position is the stored form location plus
        ' the distance the cursor has moved from its stored location.
        If MouseLeftDown And CtrlDown Then
            Me.Left = (Melocation.X + Cursor.Position.X - MouseLocation.X)
            Me.Top = (Melocation.Y + Cursor.Position.Y - MouseLocation.Y)
            Exit Sub
        End If

        ' The displayed frame is remembered so it can be disposed once a new one replaces it.
        Dim OldTemp As Image = BitTemp
        If MouseShow = 1 Then
            Dim G As Graphics
            ' The crosshair sits 8 pixels up and left of the pointer so the cursor does not hide
            ' it. At or past the top or left edge the handler returns with nothing redrawn.
            X = e.X - 8
            If X <= 0 Then Exit Sub
            Y = e.Y - 8
            If Y <= 0 Then Exit Sub
            NumericUpDown_x3.Value = X
            NumericUpDown_y3.Value = Y
            ' Each frame starts from BitTemp2, so the previous crosshair is erased rather than
            ' built up.
            BitTemp = New Bitmap(BitTemp2)
            G = Graphics.FromImage(BitTemp)
            DrawSearch(G)
            G.DrawLine(Draw10Pen, 0, Y, PictureBox_obj.Width, Y)
            G.DrawLine(Draw10Pen, X, 0, X, PictureBox_obj.Height)
            PictureBox_obj.Image = BitTemp
            G.Dispose()
        ElseIf MouseShow = 2 Then
            NumericUpDown_x3.Value = e.X
            NumericUpDown_y3.Value = e.Y
            Dim G As Graphics
            ' Mode 2 draws a rubber-band rectangle. With only the first corner (Color_x) set, it
            ' runs from that corner to the pointer. With neither corner set, a full crosshair is
            ' drawn. With only the second corner set, the rectangle runs from that corner. With
            ' both corners set, nothing is redrawn.
            If Color_x <> -1 Then
                If Color_x2 = -1 Then
                    BitTemp = New Bitmap(BitTemp2)
                    G = Graphics.FromImage(BitTemp)
                    DrawSearch(G)
                    G.DrawLine(Draw10Pen, Color_x, Color_y, e.X, Color_y)
                    G.DrawLine(Draw10Pen, Color_x, e.Y, e.X, e.Y)
                    G.DrawLine(Draw10Pen, e.X, Color_y, e.X, e.Y)
                    G.DrawLine(Draw10Pen, Color_x, Color_y, Color_x, e.Y)
                    PictureBox_obj.Image = BitTemp
                    G.Dispose()
                End If
            Else
                If Color_x2 = -1 Then
                    BitTemp = New Bitmap(BitTemp2)
                    G = Graphics.FromImage(BitTemp)
                    DrawSearch(G)
                    G.DrawLine(Draw10Pen, 0, e.Y, PictureBox_obj.Width, e.Y)
                    G.DrawLine(Draw10Pen, e.X, 0, e.X, PictureBox_obj.Height)
                    PictureBox_obj.Image = BitTemp
                    G.Dispose()
                Else
                    BitTemp = New Bitmap(BitTemp2)
                    G = Graphics.FromImage(BitTemp)
                    DrawSearch(G)
                    G.DrawLine(Draw10Pen, Color_x2, Color_y2, e.X, Color_y2)
                    G.DrawLine(Draw10Pen, Color_x2, e.Y, e.X, e.Y)
                    G.DrawLine(Draw10Pen, e.X, Color_y2, e.X, e.Y)
                    G.DrawLine(Draw10Pen, Color_x2, Color_y2, Color_x2, e.Y)
                    PictureBox_obj.Image = BitTemp
                    G.Dispose()
                End If
            End If
        ElseIf MouseShow = 3 And MouseIsMove Then
            ' Mode 3 is a colour picker using the same 8-pixel offset as mode 1. MouseIsMove must
            ' also be true.
            Dim xx As Integer = e.X - 8
            Dim yy As Integer = e.Y - 8
            If xx <= 0 Or yy <= 0 Then Exit Sub
            Dim G As Graphics
            Try
                NumericUpDown_x3.Value = xx
                NumericUpDown_y3.Value = yy
                ' The colour is read from BitTemp2, so it includes any drawn curve but no
                ' crosshair. A point outside the bitmap throws and the handler exits without
                ' redrawing.
                Label_Color.BackColor = BitTemp2.GetPixel(xx, yy)
            Catch ex As Exception
                Exit Sub
            End Try
            BitTemp = New Bitmap(BitTemp2)
            G = Graphics.FromImage(BitTemp)
            DrawSearch(G)

            ' Draws a 20-pixel cross centred on the sampled pixel.
            G.DrawLine(Draw10Pen, xx, yy + 10, xx, yy - 10)
            G.DrawLine(Draw10Pen, xx + 10, yy, xx - 10, yy)
            PictureBox_obj.Image = BitTemp
            G.Dispose()
        End If
        ' The old frame is disposed only if it is not one of the shared bitmaps still in use.
        If OldTemp IsNot Nothing AndAlso OldTemp IsNot BitTemp AndAlso OldTemp IsNot BitTemp2 AndAlso OldTemp IsNot BitTemp3 Then OldTemp.Dispose()
        PictureBox_obj.Refresh()
    End Sub

    Private Sub DrawSearch(ByRef g As Graphics)
        ' Search_X > 0 is part of the test so that the -1 reset value hides the marker.
        If SearchApplay And Search_X > 0 Then
            Dim at(2) As Point
            ' The triangle points right, with its tip at (Search_X, Search_Y); it is 10 pixels
            ' long and 12 pixels tall.
            at(0).X = Search_X - 10
            at(0).Y = Search_Y + 6
            at(1).X = Search_X
            at(1).Y = Search_Y
            at(2).X = Search_X - 10
            at(2).Y = Search_Y - 6
            g.FillPolygon(SearchColor, at)
        End If
    End Sub

    Private Sub 取点ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 取点ToolStripMenuItem.Click
        ' The new item's label is the count before adding, so labels stay zero-based and in order.
        Dim c As Integer = ListView_data.Items.Count
        ' Other rows are deselected so that the new point becomes the only selection, which the
        ' step buttons then act on.
        For Each i As ListViewItem In ListView_data.SelectedItems
            i.Selected = False
        Next
        Dim l As ListViewItem = New ListViewItem
        l.Text = c.ToString
        l.SubItems.Add(NumericUpDown_x3.Value.ToString)
        l.SubItems.Add(NumericUpDown_y3.Value.ToString)
        ListView_data.Items.Add(l)
        l.Selected = True
        If RadioButton_SelectID.Checked And CheckBox_Draw.Checked Then 绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
    End Sub

    Private Sub 移除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 移除ToolStripMenuItem.Click
        If ListView_data.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim i As Integer = 0
        ' The first selected index is kept so a neighbouring row can be selected after removal.
        Dim index As Integer = ListView_data.SelectedItems(0).Index
        For Each l As ListViewItem In ListView_data.SelectedItems
            ListView_data.Items.Remove(l)
        Next
        ' Labels are renumbered 0 to n-1 so they keep matching each row's position.
        For Each l As ListViewItem In ListView_data.Items
            l.Text = i.ToString
            i += 1
        Next
        ' Selects the row that moved into the removed position, or the new last row if the removal
        ' was at the end. Example: with rows 0 to 4, removing row 4 selects row 3. An emptied list
        ' selects nothing.
        If index < ListView_data.Items.Count Then
            ListView_data.Items(index).Selected = True
        ElseIf index > 0 Then
            ListView_data.Items(index - 1).Selected = True
        End If
    End Sub

    Private Sub 清空ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空ToolStripMenuItem.Click
        ListView_data.Items.Clear()
        If RadioButton_SelectID.Checked And CheckBox_Draw.Checked Then ToolStripMenuItem14_Click(Nothing, Nothing)
    End Sub

    Private Sub 绘制曲线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘制ToolStripMenuItem.Click
        ' Starting from the clean copy BitTemp3 erases any curve drawn before, so the result
        ' reflects only the current list.
        BitTemp2 = New Bitmap(BitTemp3)
        Dim G As Graphics = Graphics.FromImage(BitTemp2)
        ' With an empty list c is -1 and p has no elements. A line needs at least two points.
        Dim c As Integer = ListView_data.Items.Count - 1
        Dim p(c) As Point
        If c >= 0 Then
            While c >= 0
                ' The sub-item text is converted implicitly to integer coordinates; non-numeric
                ' text would throw here.
                p(c).X = ListView_data.Items(c).SubItems(1).Text
                p(c).Y = ListView_data.Items(c).SubItems(2).Text
                c -= 1
            End While
            If p.Length < 2 Then
                ' A single point has no line; only its dot is drawn below.
            ElseIf 折线ToolStripMenuItem.Text = "折线" Then
                G.DrawCurve(PenDraw, p)
            Else
                G.DrawLines(PenDraw, p)
            End If
        End If
        If IsShowPoint Then
            c = p.Length - 1
            ' Each dot is a circle of diameter 2 * PointSize centred on its point. For example,
            ' PointSize 3 fills a 6-by-6 box starting at (x - 3, y - 3).
            Dim l As Integer = PointSize + PointSize
            While c >= 0
                G.FillEllipse(PointBrush, p(c).X - PointSize, p(c).Y - PointSize, l, l)
                c -= 1
            End While
        End If
        ' The displayed frame is a copy, so later crosshairs drawn on BitTemp do not get baked
        ' into BitTemp2.
        BitTemp = New Bitmap(BitTemp2)
        PictureBox_obj.Image = BitTemp
    End Sub

    Private Sub Button_x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_x.Click
        If MouseShow = 3 Then
            ' Colour-picker mode moves the sample point by the x step, leaving the list and
            ' crosshair logic aside.
            DrawPointS(NumericUpDown_x3.Value + NumericUpDown_x_Int.Value, NumericUpDown_y3.Value)
        Else
            If RadioButton_Mouse.Checked Then
                ' Mouse mode moves the current point right by the step, which may be negative. The
                ' input is updated only if DrawLine accepts the new position.
                Dim X As Integer = NumericUpDown_x_Int.Value + NumericUpDown_x3.Value, Y As Integer = NumericUpDown_y3.Value
                If DrawLine(X, Y) Then NumericUpDown_x3.Value = X
            Else
                If ListView_data.SelectedItems.Count() = 0 Then
                    ' Selected-row mode with no selected row falls back to mouse mode.
                    RadioButton_SelectID.Checked = False
                    RadioButton_Mouse.Checked = True
                    Dim X As Integer = NumericUpDown_x_Int.Value + NumericUpDown_x3.Value, Y As Integer = NumericUpDown_y3.Value
                    If DrawLine(X, Y) Then NumericUpDown_x3.Value = X
                Else
                    ' Shifts the selected row's x by the step and writes it back only if it stays
                    ' in bounds. Example: x 120 with step 5 becomes 125, checked against the
                    ' picture width.
                    Dim X As Integer = CInt(ListView_data.SelectedItems(0).SubItems(1).Text) + NumericUpDown_x_Int.Value, Y As Integer = ListView_data.SelectedItems(0).SubItems(2).Text
                    If DrawLine(X, Y) Then ListView_data.SelectedItems(0).SubItems(1).Text = X.ToString
                    ListView_data.Focus()
                End If
            End If
        End If
    End Sub

    Private Function DrawLine(ByRef x As Integer, ByRef y As Integer) As Boolean

        ' Bounds are inclusive: x equal to the width or y equal to the height is accepted. The
        ' ByRef arguments are not changed.
        If x > PictureBox_obj.Width Then
            MessageBox.Show("x坐标值大于图片的宽度了")
            Return False
        End If

        If x < 0 Then
            MessageBox.Show("x坐标值小于0了")
            Return False
        End If

        If y > PictureBox_obj.Height Then
            MessageBox.Show("y坐标值大于图片的高度了")
            Return False
        End If

        If y < 0 Then
            MessageBox.Show("y坐标值小于0了")
            Return False
        End If

        ' The curve is redrawn first, so the crosshair below is layered over the updated point
        ' positions when automatic drawing is on.
        If CheckBox_Draw.Enabled And CheckBox_Draw.Checked Then 绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)

        BitTemp = New Bitmap(BitTemp2)
        Dim G As Graphics = Graphics.FromImage(BitTemp)
        ' The crosshair spans the full picture box and is drawn on a fresh copy of BitTemp2,
        ' replacing any earlier one.
        G.DrawLine(Draw10Pen, 0, y, PictureBox_obj.Width, y)
        G.DrawLine(Draw10Pen, x, 0, x, PictureBox_obj.Height)

        DrawSearch(G)

        PictureBox_obj.Image = BitTemp
        Return True
    End Function


    Private Sub Button_y_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_y.Click
        If MouseShow = 3 Then
            ' Same as Button_x_Click, but on the y axis: the step is added to y, and x is
            ' unchanged.
            DrawPointS(NumericUpDown_x3.Value, NumericUpDown_y3.Value + NumericUpDown_y_int.Value)
        Else
            If RadioButton_Mouse.Checked Then
                Dim X As Integer = NumericUpDown_x3.Value, Y As Integer = NumericUpDown_y3.Value + NumericUpDown_y_int.Value
                If DrawLine(X, Y) Then NumericUpDown_y3.Value = Y
            Else
                If ListView_data.SelectedItems.Count() = 0 Then
                    RadioButton_SelectID.Checked = False
                    RadioButton_Mouse.Checked = True
                    Dim X As Integer = NumericUpDown_x3.Value, Y As Integer = NumericUpDown_y3.Value + NumericUpDown_y_int.Value
                    If DrawLine(X, Y) Then NumericUpDown_y3.Value = Y
                Else
                    ' Shifts the selected row's y by the step and stores it only if DrawLine finds
                    ' it in bounds. Focus returns to the list so the row stays visibly selected.
                    Dim X As Integer = ListView_data.SelectedItems(0).SubItems(1).Text, Y As Integer = CInt(ListView_data.SelectedItems(0).SubItems(2).Text) + NumericUpDown_y_int.Value
                    If DrawLine(X, Y) Then ListView_data.SelectedItems(0).SubItems(2).Text = Y.ToString
                    ListView_data.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub 像素值ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 像素值ToolStripMenuItem.Click
        ExportData(0)
    End Sub

End Class
