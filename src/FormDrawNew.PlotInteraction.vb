' Handles the mouse, keyboard and menu interaction of a plot window. This covers editing
' right-axis tick labels, resetting axis ranges and margins, and changing pen widths. It also
' covers resizing the form by dragging near the plot's right or bottom edge, moving the form with
' Ctrl plus a left drag, dragging a label picture box, a crosshair mode, and saving the plot as an
' image. The mouse handlers share state: MouseDown records the size in PMove, the screen cursor in
' MouseLocation and CursorPoint, and the form position in MeLocation; MouseMove moves or resizes
' from these; MouseUp compares them to decide whether Draw2D runs. The sender's cursor shape works
' as the mode flag: SizeAll marks an edge hover, and SizeWE or SizeNS marks an active resize. The
' crosshair mode snapshots the plot into BitOld when switched on, and the other crosshair handlers
' draw either on copies of it or into it.
Partial Public Class FormDrawNew
    Inherits System.Windows.Forms.Form

    '---左轴范围  显示的范围和可拖动的范围
    '---左轴范围  双击重置的目标范围
    '---左轴范围  相对于右纵轴的位置
    '---右轴范围  显示的范围和可拖动的范围
    '---右轴范围  双击重置的目标范围
    '---右轴范围  相对于右纵轴的位置
    '---底轴范围  显示的范围和可拖动的范围
    '---底轴范围  双击重置的目标范围
    '---底轴范围  相对于右纵轴的位置
    '---右纵轴所有刻度的值
    '---右纵轴所有刻度的值字符串
    '---底轴所有刻度的显示
    '---左轴的名称
    '---右轴的名称
    '---底轴的名称
    '---左轴的刻度点数
    '---右轴的刻度点数
    '---底轴的刻度点数
    '---坐标轴上的字体，包括三个纵轴一个底轴
    '---坐标轴名 的字体
    '---本图像的名称
    '---坐标轴上直线的样式
    '---左纵轴的坐标值到左边窗口边界的距离
    '---右纵轴的坐标值到右边窗口边界的距离
    '---图像到窗口顶端的距离
    '---图像到窗口底端的距离
    '---坐标轴上字体的高度的一半
    '---底轴相对于左纵轴
    '---水平方向的最大最小值，分别指整个Form 水平方向最大最小的可拖动的坐标
    '---竖直方向的最大最小值，分别指整个Form 竖直方向最大最小的可拖动的坐标

    '************
    '下面是添加光标功能后添加的内容，为了显示出十字绘制线，故把背景作为线条的颜色
    '*******************
    '---是否允许十字画线显现
    '---十字画线的绝对位置

    '---判断单双击时的所用变量
    '---判断Ctrl被按下
    '---  记录按下鼠标位置
    '--记录当前窗口在坐标
    '---保存改变之前的光标
    '---获取光标到窗口边缘之间的距离
    '---保存拖动之前窗口边缘的坐标，拖动之后和拖动之前差不-1时就不需要重新绘图了
    '-----保存窗口的大小，用大小是否改变判断是否重新设置大小


    '---给分析界面、数据查询界面传送数据，这样当前窗口改变时所有图像也跟随改变
    '---  记录文字框当前位置  用在移动文字时
    '---判断单双击时的所用变量


    Private Sub 刻度值ToolStripMenuItem2_Click(sender As System.Object, e As System.EventArgs) Handles 刻度值ToolStripMenuItem2.Click
        Dim str As String
        ' The prompt asks for exactly as many values as AxisRightValue has entries.
        str = InputBox("请输入" + AxisRightValue.Length.ToString() + "个刻度是数据,每个数据以逗号分隔", , )

        ' Cancelling or entering nothing leaves the labels as they were.
        If str = "" Then
            Exit Sub
        End If




        Dim bb As String()
        ' Pieces are not trimmed, so spaces typed after commas become part of the labels.
        bb = str.Split(",")
        ' Fewer pieces than ticks aborts the whole edit; extra pieces are ignored, e.g. with 5
        ' ticks, "a,b,c,d,e,f" uses a to e.
        If bb.Length < AxisRightValue.Length Then
            Exit Sub
        End If

        Dim i As Integer

        ' The counter is decremented before use, so indexes run from Length-1 down to 0, e.g.
        ' Length 3 gives 2, 1, 0.
        i = AxisRightValue.Length
        While i >= 1
            i = i - 1
            ' Only the displayed strings change; the numeric AxisRightValue entries are untouched.
            AxisRightValueStr(i) = bb(i)
        End While

        Draw2D()

    End Sub

    Private Sub 重置ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 重置ToolStripMenuItem.Click

        ' Copies the full axis extents into the 0-suffixed range fields for all three axes.
        AxisLeftMax0 = AxisLeft_Y_Max
        AxisLeftMin0 = AxisLeft_Y_Min

        AxisRightMax0 = AxisRight_Y_Max
        AxisRightMin0 = AxisRight_Y_Min

        AxisXMax0 = AxisXMax
        AxisXMin0 = AxisXMin

        GetInterValue(5, 10, 0)

        ' Each axis goes back to a graduation count of 2.
        AxisLeftGraduation = 2
        AxisRightGraduation = 2
        AxisXGraduation = 2

        Dim size1 As SizeF

        ' The margins are recomputed from text sizes; the top margin is the height of one "w" in
        ' the title font.
        size1 = GetHeightWeight("w", AxisTitleFont)
        Draw_Top_Height = size1.Height

        ' The left margin is the width of the left tick label text plus the height of the left
        ' axis name text; the right and bottom margins are built the same way.
        size1 = GetHeightWeight(AxisLeftValueStr, AxisFont)
        Draw_Left_Width = size1.Width

        size1 = GetHeightWeight(AxisLeftName, AxisNameFont)
        Draw_Left_Width = Draw_Left_Width + size1.Height


        size1 = GetHeightWeight(AxisRightValueStr, AxisFont)
        Draw_Right_Width = size1.Width

        size1 = GetHeightWeight(AxisRightName, AxisNameFont)
        Draw_Right_Width = Draw_Right_Width + size1.Height

        size1 = GetHeightWeight(AxisXValueStr(0), AxisFont)
        Draw_Down_Height = size1.Height
        ' Half the tick label height with integer division, e.g. a height of 15 gives 7.
        AxisValueFontHeight = Draw_Down_Height \ 2


        size1 = GetHeightWeight(AxisXName, AxisNameFont)
        Draw_Down_Height = Draw_Down_Height + size1.Height


        ' The left axis sits at the x minimum, the right axis at the x maximum, and the x axis at
        ' the left axis minimum.
        AxisLeftLocation = AxisXMin
        AxisRightLocation = AxisXMax
        AxisXLocation = AxisLeftMin

        Draw2D()

    End Sub

    ''' <summary>
    ''' Shared by three menu items; all of them set the width of AxisPen.
    ''' </summary>
    Private Sub ToolStripMenuItem7_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem7.Click, ToolStripMenuItem8.Click, ToolStripMenuItem9.Click
        Dim str As String
        Dim value As Integer
        str = InputBox("刻度线的厚度", "厚度", AxisPen.Width.ToString())
        Try
            ' CInt rounds decimals; non-numeric text throws and is treated as a cancel.
            value = CInt(str)
            ' Only widths from 1 to 72 are accepted.
            If value <= 0 Or value > 72 Then
                Exit Sub
            End If

        Catch ex As Exception
            Exit Sub
        End Try
        ' Draw2D runs only when the width actually changes.
        If value <> AxisPen.Width Then
            AxisPen.Width = value
            Draw2D()
        End If
    End Sub

    Private Sub PictureBox_Plot_MouseLeave(sender As Object, e As System.EventArgs) Handles PictureBox_Plot.MouseLeave
        ' Restores the form's cursor, not the picture box's own cursor.
        Cursor = Cursors.Default

    End Sub

    Private Sub PictureBox_Plot_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Plot.MouseDown
        '---记录鼠标在窗口边缘，便于拖动有边缘大小

        If sender.Cursor = Cursors.SizeAll Then

            '---刚开始判断在水平边缘还是竖直边缘，这样，鼠标不会从水平边缘拖动到竖直边缘
            If (sender.PointToClient(Cursor.Position).X + 7) > Width Then
                ' Within 7 pixels of the form's width means a horizontal resize, and anything else
                ' a vertical one. E.g. Width 800 and client X 795 gives 802 > 800, so SizeWE.
                sender.Cursor = Cursors.SizeWE
            Else
                sender.Cursor = Cursors.SizeNS
            End If
            ' CursorPoint advances as MouseMove resizes; OldPoint keeps the start so MouseUp can
            ' tell whether anything moved.
            CursorPoint = Cursor.Position
            OldPoint = CursorPoint
        End If


        '--- 如果按下左键
        If e.Button = Windows.Forms.MouseButtons.Left Then
            '---  记录鼠标按下
            PMove.X = Width
            ' The size at press time is kept so MouseUp can redraw only if the size changed.
            PMove.Y = Height
            MouseLeftDown = True
            '---  记录鼠标位置
            MouseLocation = Cursor.Position
            MeLocation.X = Left
            MeLocation.Y = Top
            ' If Ctrl is already held, the form shows the move cursor at once.
            If CtrlDown Then Cursor = Cursors.SizeAll
        Else
            '--- 不是按下左键
            MouseLeftDown = False
            If CtrlDown Then Cursor = Cursors.Default
            ' A zero PMove.X tells MouseUp to skip the size comparison.
            PMove.X = 0
        End If
    End Sub


    '-------- MouseUp       当鼠标抬起时，
    Private Sub PictureBox_Plot_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Plot.MouseUp

        ' A Ctrl drag only moves the form, so no redraw is needed, just the cursor reset.
        If MouseLeftDown And CtrlDown Then
            Cursor = Cursors.Default
        Else

            '---  记录图片边缘的变化情况
            '---如果鼠标为变化大小，则绘图，显示拖动大小后的结果
            If (sender.Cursor = Cursors.SizeNS Or sender.Cursor = Cursors.SizeWE) Then
                '---如果移动后的位置和移动之前的位置之间距离为1，则不需要再绘图了
                If OldPoint <> CursorPoint Then Draw2D()
                '--- 显示形式恢复原来状态
                sender.Cursor = Cursors.SizeAll
            End If


            If (PMove.X <> 0) Then
                '---如果窗口的大小发生变化，则重新绘制，否则不需要绘制了
                If (PMove.X <> Width) Or (PMove.Y <> Height) Then Draw2D()
            End If
        End If

        ' Cleared on every release, whichever branch ran.
        MouseLeftDown = False

    End Sub

    Private Sub PictureBox_Plot_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Plot.MouseMove

        ' Crosshair mode takes over mouse movement; the Return skips all move and resize handling.
        If Draw_IsEnable Then
            '---把原数据中的点取出传送到新的bitmap中，这样不会覆盖原先的数据
            Dim bit As Bitmap
            Dim graph As Graphics
            ' Each frame starts from a fresh copy of BitOld so earlier crosshairs don't
            ' accumulate.
            bit = New Bitmap(BitOld)
            graph = Graphics.FromImage(bit)
            ' The centre sits 10 px up and left of the pointer, and each arm reaches 10 px either
            ' side. E.g. a pointer at (100,50) gives a vertical arm from (90,30) to (90,50).
            Draw_Position.X = e.X - 10
            Draw_Position.Y = e.Y - 10
            graph.DrawLine(Draw_LineColor, Draw_Position.X, Draw_Position.Y - 10, Draw_Position.X, Draw_Position.Y + 10)
            graph.DrawLine(Draw_LineColor, Draw_Position.X - 10, Draw_Position.Y, Draw_Position.X + 10, Draw_Position.Y)
            graph.Dispose()
            Dim oldImage As Image = PictureBox_Plot.Image
            PictureBox_Plot.Image = bit
            ' The previous frame is freed unless it is BitOld itself, which must survive as the
            ' base image.
            If oldImage IsNot Nothing AndAlso oldImage IsNot BitOld Then oldImage.Dispose()
            Return
        End If

        '--- 先检验CTrl按下时鼠标位置，如果不再按下并且不是拖动状态，则恢复原来窗口状态
        If MouseLeftDown And CtrlDown Then
            '---  记录按下鼠标位置，拖动时窗口位置变化判断
            Left = MeLocation.X + Cursor.Position.X - MouseLocation.X
            ' The form moves by the cursor travel since the press. E.g. a press at (300,200) with
            ' the form at (50,40), and the cursor now at (320,190), gives Left 70 and Top 30.
            Top = MeLocation.Y + Cursor.Position.Y - MouseLocation.Y
        ElseIf Cursors.SizeWE = sender.Cursor Then
            Dim x As Integer
            '---  记录水平拖拽的位置
            x = Cursor.Position.X - CursorPoint.X
            ' The new width is the current width plus the travel since CursorPoint, e.g. 400 + 12
            ' = 412. Results of 50 or less are rejected without advancing CursorPoint, so the
            ' travel keeps accumulating.
            x = x + Width
            If x > 50 Then
                Width = x
                CursorPoint.X = Cursor.Position.X
            End If
        ElseIf Cursors.SizeNS = sender.Cursor Then
            Dim y As Integer
            '---  记录竖直拖拽的位置，
            y = Cursor.Position.Y - CursorPoint.Y
            ' Same rule as the width: the height plus the vertical travel, applied only above 50
            ' px.
            y = y + Height
            If y > 50 Then
                Height = y
                CursorPoint.Y = Cursor.Position.Y
            End If
        Else
            '--- 不然就转入普通模式，根据Sizeall的区域来改变鼠标的样式，实现随外层边缘来改变鼠标的功能
            If (sender.PointToClient(Cursor.Position).X + 7) > Width Then
                ' Hovering within 7 px of the right edge or 47 px of the bottom switches to
                ' SizeAll. The earlier cursor is saved only once, so it can be restored.
                If sender.Cursor <> Cursors.SizeAll Then
                    OldCursor = sender.Cursor
                    sender.Cursor = Cursors.SizeAll
                End If

            ElseIf (sender.PointToClient(Cursor.Position).y + 47) > Height Then
                If sender.Cursor <> Cursors.SizeAll Then
                    OldCursor = sender.Cursor
                    sender.Cursor = Cursors.SizeAll
                End If
            ElseIf sender.Cursor = Cursors.SizeAll Or sender.Cursor = Cursors.SizeWE Or sender.Cursor = Cursors.SizeNS Then
                ' Away from both edges, any resize-style cursor reverts to the saved one.
                sender.Cursor = OldCursor
            End If
        End If
    End Sub

    Private Sub 相对于左纵轴ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 相对于左纵轴ToolStripMenuItem.Click
        Dim str1 As String
        Dim value As Double
        str1 = ""
        ' The hint about the current reference axis appears only when the right-axis option is
        ' visible.
        If 相对于右纵轴ToolStripMenuItem.Visible Then
            If Axis_X_IsLeft Then
                str1 = "目前相对于左纵轴"
            Else
                str1 = "目前相对于右纵轴"
            End If
        End If

        str1 = InputBox(str1, "相对位置", AxisXLocation.ToString())
        Try
            value = CDbl(str1)
        Catch ex As Exception
            Exit Sub
        End Try
        ' The value must lie inclusively within AxisLeftMin..AxisLeftMax; anything outside is
        ' silently ignored.
        If value > AxisLeftMax Or value < AxisLeftMin Then Exit Sub
        AxisXLocation = value
        Axis_X_IsLeft = True
        Draw2D()

    End Sub

    Private Sub 相对于右纵轴ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 相对于右纵轴ToolStripMenuItem.Click
        Dim str1 As String
        Dim value As Double
        str1 = ""
        If Axis_X_IsLeft Then
            str1 = "目前相对于左纵轴"
        Else
            str1 = "目前相对于右纵轴"
        End If
        str1 = InputBox(str1, "相对位置", AxisXLocation.ToString())
        Try
            value = CDbl(str1)
        Catch ex As Exception
            Exit Sub
        End Try
        ' Here the value is checked against the right axis range instead, and the x axis becomes
        ' relative to the right axis.
        If value > AxisRightMax Or value < AxisRightMin Then Exit Sub
        AxisXLocation = value
        Axis_X_IsLeft = False
        Draw2D()
    End Sub

    Private Sub PictureBox_Label_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Label.MouseDown
        Dim bit As Bitmap
        Dim graph As Graphics
        ' OldBit keeps the plain label image. The copy gets a 1 px black border as feedback that
        ' the label was pressed.
        OldBit = New Bitmap(PictureBox_Label.Image)
        bit = New Bitmap(OldBit)

        graph = Graphics.FromImage(bit)
        graph.DrawLine(Pens.Black, 0, 0, 0, bit.Height - 1)
        graph.DrawLine(Pens.Black, 0, 0, bit.Width - 1, 0)
        graph.DrawLine(Pens.Black, bit.Width - 1, bit.Height - 1, 1, bit.Height - 1)
        graph.DrawLine(Pens.Black, bit.Width - 1, bit.Height - 1, bit.Width - 1, 0)
        PictureBox_Label.Image = bit

        '---如果按下右键，则使文字还原成原来的位置和样式
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right click flashes the border: DoEvents lets it paint, and after 32 ms the plain
            ' copy returns. IsDown stays unset, so no drag starts.
            Application.DoEvents()
            Threading.Thread.Sleep(32)
            PictureBox_Label.Image = New Bitmap(OldBit)
        Else

            ' Stores the gap between the screen cursor and the label's Left/Top, so MouseMove can
            ' keep that gap fixed while dragging.
            LabelPoint.X = Cursor.Position.X - PictureBox_Label.Left
            LabelPoint.Y = Cursor.Position.Y - PictureBox_Label.Top
            IsDown = True
        End If
    End Sub

    Private Sub PictureBox_Label_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Label.MouseUp
        ' Restores the unbordered image when the button is released.
        PictureBox_Label.Image = OldBit
        IsDown = False
    End Sub

    Private Sub PictureBox_Label_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Label.MouseMove
        If IsDown Then

            PictureBox_Label.Left = Cursor.Position.X - LabelPoint.X
            PictureBox_Label.Top = Cursor.Position.Y - LabelPoint.Y
            ' The left edge is clamped to Label_x_min and the right edge to Label_x_max. The
            ' vertical limits are shifted by 40, e.g. Label_y_min 0 keeps Top at 40 or more.
            If PictureBox_Label.Left < Label_x_min Then
                PictureBox_Label.Left = Label_x_min
            ElseIf PictureBox_Label.Left + PictureBox_Label.Width > Label_x_max Then
                PictureBox_Label.Left = Label_x_max - PictureBox_Label.Width
            End If
            If PictureBox_Label.Top < 40 + Label_y_min Then
                PictureBox_Label.Top = 40 + Label_y_min
            ElseIf PictureBox_Label.Top + PictureBox_Label.Height > Label_y_max + 40 Then
                PictureBox_Label.Top = Label_y_max + 40 - PictureBox_Label.Height
            End If
        End If
    End Sub


    Private Sub ToolStripMenuItem11_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem11.Click

        Dim strarray() As String
        Dim nWidth, nHeight, nDialogWidth, nDialogHeight As Integer
        Dim str1 As String

        nWidth = PictureBox_Plot.Width
        nHeight = PictureBox_Plot.Height
        nDialogWidth = Width
        nDialogHeight = Height


        str1 = InputBox("输入界面窗口图像尺寸(像素)" & vbCrLf & "格式:宽度,高度", "尺寸", nWidth.ToString + "," + nHeight.ToString())
        ' Input must be exactly two comma-separated parts, width first.
        strarray = str1.Split(",")
        If strarray.Length <> 2 Then
            '---如果没有输入到正确结果则退出
            Exit Sub
        End If
        Try
            nWidth = CInt(strarray(0))
            nHeight = CInt(strarray(1))
        Catch ex As Exception
            Exit Sub
        End Try
        ' Each dimension must exceed 1, and an unchanged size does nothing.
        If nWidth <= 1 Or nHeight <= 1 Then Exit Sub
        '---如果没有改变就退出
        If nWidth = PictureBox_Plot.Width And nHeight = PictureBox_Plot.Height Then Exit Sub
        '---否则按输入的数据改变显示尺寸大小
        Width = nWidth - PictureBox_Plot.Width + nDialogWidth
        ' The form grows by the same amount the plot must grow. E.g. a form 820 wide with the plot
        ' at 800, asked for 1000, gets Width 1020.
        Height = nHeight - PictureBox_Plot.Height + nDialogHeight
        Draw2D()


    End Sub

    Private Sub FormDrawNew_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        '--------下面实现方向键移动文字
        If IsDown Then
            ' While the label is being dragged, the arrow keys (37 left, 39 right, 38 up, 40 down)
            ' nudge it by 1 px. FormNumber.SetCursorPos gets the mouse position shifted by the
            ' same pixel, keeping the LabelPoint gap consistent.
            If e.KeyValue = 37 Then
                If PictureBox_Label.Left > 0 Then
                    PictureBox_Label.Left -= 1
                    FormNumber.SetCursorPos(MousePosition.X - 1, MousePosition.Y)

                End If
            ElseIf e.KeyValue = 39 Then
                If PictureBox_Label.Left + PictureBox_Label.Width < Me.Width Then
                    PictureBox_Label.Left += 1
                    FormNumber.SetCursorPos(MousePosition.X + 1, MousePosition.Y)
                End If
            ElseIf e.KeyValue = 38 Then
                ' The top limit of 40 matches the 40-pixel vertical offset used for the label
                ' elsewhere.
                If PictureBox_Label.Top > 40 Then
                    PictureBox_Label.Top -= 1
                    FormNumber.SetCursorPos(MousePosition.X, MousePosition.Y - 1)

                End If
            ElseIf e.KeyValue = 40 Then
                If PictureBox_Label.Top + PictureBox_Label.Height < Me.Height Then
                    PictureBox_Label.Top += 1
                    FormNumber.SetCursorPos(MousePosition.X, MousePosition.Y + 1)

                End If
            End If
        End If


        '--- 检验CTrl按下还是放开
        If e.KeyValue = 17 Then
            ' Ctrl (key code 17) snapshots the cursor and form position, so a Ctrl press in the
            ' middle of a drag moves the form from that moment.
            CtrlDown = True
            '---  记录按下鼠标位置，拖动时窗口位置变化判断
            MouseLocation = Cursor.Position
            MeLocation.X = Left
            MeLocation.Y = Top
            '--- 将界面显示拖动形状
            If MouseLeftDown Then Cursor = Cursors.SizeAll
        Else
            '--- 将界面显示普通状态
            If MouseLeftDown And CtrlDown Then
                Cursor = Cursors.Default
            End If
            ' Any other key clears CtrlDown, even if Ctrl is still physically held.
            CtrlDown = False
        End If
    End Sub

    Private Sub ToolStripMenuItem10_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem10.Click
        ' Visibility also decides whether the label is merged into saved images.
        PictureBox_Label.Visible = Not PictureBox_Label.Visible
        Draw2D()
    End Sub

    ''' <summary>
    ''' Also runs on a double click of the plot.
    ''' </summary>
    Private Sub 位图ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PictureBox_Plot.DoubleClick, 位图ToolStripMenuItem.Click
        Dim SaveFileDlg1 As New SaveFileDialog()
        SaveFileDlg1.Filter = "*.png|*.png|*.bmp|*.bmp|*.Jpeg|*.Jpeg|*.Tiff|*.Tiff|*.Exif|*.Exif|*.Emf|*.Emf|*.wmf|*.wmf"
        With SaveFileDlg1
            ' The default name joins the time parts without zero padding, e.g. 9:05:03 ends in
            ' "_9_5_3".
            .FileName = Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Now.Hour.ToString & "_" & Now.Minute.ToString & "_" & Now.Second.ToString()
        End With

        If SaveFileDlg1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Dim gh As Graphics
        ' OldBit is overwritten here with the export copy of the plot.
        OldBit = New Bitmap(PictureBox_Plot.Image)
        If PictureBox_Label.Visible Then
            gh = Graphics.FromImage(OldBit)
            ' Subtracting 40 converts the label's Top into plot image coordinates.
            gh.DrawImage(PictureBox_Label.Image, PictureBox_Label.Left, PictureBox_Label.Top - 40, PictureBox_Label.Width, PictureBox_Label.Height)
            gh.Dispose()
        End If
        ' The format is chosen by extension, case-insensitively; ".Jpeg" and any unmatched
        ' extension save as JPEG.
        If SaveFileDlg1.FileName.ToLower().EndsWith(".png") Then
            OldBit.Save(SaveFileDlg1.FileName, System.Drawing.Imaging.ImageFormat.Png)
        ElseIf SaveFileDlg1.FileName.ToLower().EndsWith(".bmp") Then
            OldBit.Save(SaveFileDlg1.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
        ElseIf SaveFileDlg1.FileName.ToLower().EndsWith(".tiff") Then
            OldBit.Save(SaveFileDlg1.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
        ElseIf SaveFileDlg1.FileName.ToLower().EndsWith(".emf") Then
            OldBit.Save(SaveFileDlg1.FileName, System.Drawing.Imaging.ImageFormat.Emf)
        ElseIf SaveFileDlg1.FileName.ToLower().EndsWith(".exif") Then
            OldBit.Save(SaveFileDlg1.FileName, System.Drawing.Imaging.ImageFormat.Exif)
        ElseIf SaveFileDlg1.FileName.ToLower().EndsWith(".wmf") Then
            OldBit.Save(SaveFileDlg1.FileName, System.Drawing.Imaging.ImageFormat.Wmf)
        Else
            OldBit.Save(SaveFileDlg1.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
        End If
        ' After saving, xdg-open is launched with the quoted file path.
        Diagnostics.Process.Start("xdg-open", """" & SaveFileDlg1.FileName & """")

    End Sub

    Private Sub FormDrawNew_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        '---  检验CTrl按下还是抬起
        If CtrlDown And MouseLeftDown Then Cursor = Cursors.Default
        ' Releasing any key clears CtrlDown; if a Ctrl drag was in progress, the cursor is reset
        ' first.
        CtrlDown = False
    End Sub

    Private Sub 开启ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 开启ToolStripMenuItem.Click
        '打开后，十字绘线封闭了鼠标的其他职能
        Draw_IsEnable = Not Draw_IsEnable

        If Draw_IsEnable Then
            开启ToolStripMenuItem.Text = "关闭"
            ' Turning the mode on snapshots the current plot as the base for crosshair frames.
            BitOld = New Bitmap(PictureBox_Plot.Image)
        Else
            开启ToolStripMenuItem.Text = "开启"
            ' Turning it off shows BitOld again, dropping the crosshair but keeping any lines
            ' drawn into BitOld.
            PictureBox_Plot.Image = BitOld
        End If

    End Sub

    Private Sub 颜色ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 颜色ToolStripMenuItem.Click

        Dim dialog As ColorDialog = New ColorDialog
        ' The chosen colour appears on the next crosshair frame.
        dialog.Color = Draw_LineColor.Color
        If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Draw_LineColor.Color = dialog.Color
        End If

    End Sub


    Private Sub 线宽ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 线宽ToolStripMenuItem.Click
        Dim hou As String
        Dim kk As Integer

        ' Only whole widths from 1 to 10 are accepted; anything else leaves the width as it was.
        hou = InputBox("范围[1,10]", "线宽", Draw_LineColor.Width.ToString)
        Try

            kk = CInt(hou)
            If kk < 1 Or kk > 10 Then
                Return
            End If
        Catch ex As Exception
            Return
        End Try
        Draw_LineColor.Width = kk
    End Sub

    Private Sub 水平绘制ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 水平绘制ToolStripMenuItem.Click
        If Draw_IsEnable Then
            Dim graph As Graphics

            ' Draws a permanent black line into BitOld at the last crosshair Y, inset 20 px from
            ' each side. Later frames copy BitOld, so the line persists. Outside crosshair mode,
            ' nothing happens.
            graph = Graphics.FromImage(BitOld)
            graph.DrawLine(Pens.Black, 20, Draw_Position.Y, BitOld.Width - 20, Draw_Position.Y)
            graph.Dispose()

            PictureBox_Plot.Image = BitOld
            Return

        End If
    End Sub

    Private Sub 竖直绘制ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 竖直绘制ToolStripMenuItem.Click
        If Draw_IsEnable Then

            Dim graph As Graphics

            graph = Graphics.FromImage(BitOld)
            ' The vertical counterpart: a line at the last crosshair X, inset 20 px from the top
            ' and bottom.
            graph.DrawLine(Pens.Black, Draw_Position.X, 20, Draw_Position.X, BitOld.Height - 20)
            graph.Dispose()

            PictureBox_Plot.Image = BitOld
            Return
        End If
    End Sub
End Class
