' Sets up the plotting window and prepares the chart on load. The window is borderless-style:
' dialog keys are held back while IsDown is set, a click anywhere in the client area drags the
' window, and three buttons close, maximise or restore, and minimise it. Load first copies its
' look from FormNumber. It then records each series' x, y and z ranges, calls AddControl and
' GetMaxMin, and keeps the resulting axis ranges as the starting view. Margins come from measured
' text sizes, GetLabelSize sizes the legend box, and Draw2D draws before the legend box is placed
' from the Label_ bounds.
Partial Public Class FormDrawNew
    Inherits System.Windows.Forms.Form

    '左侧 y轴 信息
    '右侧 y轴 信息
    '下侧 x轴 信息
    '坐标名称 
    '坐标轴的名称
    '刻度线的数量
    '坐标字体
    '绘图边距
    '背景颜色
    '设置刷子样式 虚线，细线
    '坐标文本显示高度，用于计量是否显示刻度名称
    '画标签的坐标高度信息
    '双击窗口大小时，确定是最大还是最小

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Returning False while IsDown is True stops the form's default handling of keys such as
        ' Tab, Enter or the arrows.
        If IsDown = True Then Return False
        Return MyBase.ProcessDialogKey(keyData)
    End Function
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        ' &H84 is the Windows hit-test message. Turning a client-area answer (1) into a caption
        ' answer (2) lets the user drag the window from any point of its client area.
        If m.Msg = &H84 And m.Result = 1 Then m.Result = 2
    End Sub
    Private Sub Button_Close_Click(sender As Object, e As System.EventArgs) Handles Button_Close.Click
        Me.Close()
    End Sub

    Private Sub Button_Max_Click(sender As Object, e As System.EventArgs) Handles Button_Max.Click
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Maximized
        End If
        ' Redraws at once so the plot matches the new window size.
        Draw2D()
    End Sub

    Private Sub Button_Min_Click(sender As Object, e As System.EventArgs) Handles Button_Min.Click
        Me.WindowState = FormWindowState.Minimized

    End Sub

    Private Sub FormDrawNew_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        AxisNameFont = New Font(Me.Font.FontFamily, 12)
        Label1.Font = FormNumber.ContextMenuStrip11.Font
        ContextMenuStrip1.Font = Label1.Font
        ContextMenuStrip2.Font = Label1.Font
        AxisTitleFont = AxisNameFont
        AxisFont = New Font(Me.Font.FontFamily, 10)
        'Background
        Button_Close.BackgroundImage = FormNumber.Button_Close.BackgroundImage
        Button_Max.BackgroundImage = FormNumber.Button_Max.BackgroundImage
        Button_Min.BackgroundImage = FormNumber.Button_Min.BackgroundImage
        Me.TopMost = FormNumber.TopMost
        Me.BackColor = FormNumber.BackColor
        Me.Opacity = FormNumber.Opacity
        Me.TopLevel = True
        '初始化一些信息

        'AxisLeftValueStr和AxisRightValueStr，纵坐标的最大值、最小值、刻度线的数量

        '坐标的最大值和最小值
        Dim Obj1 As ClassDraw
        For Each Obj1 In Obj
            '获取左侧坐标系的最大值和最小值
            AxisLeft_Y_Max = Obj1.x(0) : AxisLeft_Y_Min = AxisLeft_Y_Max
            ' Each series starts from its first element, so an empty x, y or z array throws here.
            ' For x = {3, 7, 1}, max and min both start at 3, 7 raises the max and 1 lowers the
            ' min, which gives 7 and 1.
            For Each value In Obj1.x
                If value > AxisLeft_Y_Max Then AxisLeft_Y_Max = value Else If value < AxisLeft_Y_Min Then AxisLeft_Y_Min = value
            Next
            Obj1.X_Max = AxisLeft_Y_Max : Obj1.X_Min = AxisLeft_Y_Min

            AxisLeft_Y_Max = Obj1.y(0) : AxisLeft_Y_Min = AxisLeft_Y_Max
            For Each value In Obj1.y
                If value > AxisLeft_Y_Max Then AxisLeft_Y_Max = value Else If value < AxisLeft_Y_Min Then AxisLeft_Y_Min = value
            Next
            Obj1.Y_Max = AxisLeft_Y_Max : Obj1.Y_Min = AxisLeft_Y_Min

            AxisLeft_Y_Max = Obj1.z(0) : AxisLeft_Y_Min = AxisLeft_Y_Max
            For Each value In Obj1.z
                If value > AxisLeft_Y_Max Then AxisLeft_Y_Max = value Else If value < AxisLeft_Y_Min Then AxisLeft_Y_Min = value
            Next
            Obj1.Z_Max = AxisLeft_Y_Max : Obj1.Z_Min = AxisLeft_Y_Min
        Next
        '存储控件的最大值和最小值，GetMaxMin设置该值
        AddControl()
        GetMaxMin()
        ' These values are read after GetMaxMin, so the saved starting view reflects what that
        ' call leaves, not just the last series scanned above.
        AxisLeftMax0 = AxisLeft_Y_Max
        AxisLeftMin0 = AxisLeft_Y_Min
        AxisRightMax0 = AxisRight_Y_Max
        AxisRightMin0 = AxisRight_Y_Min
        AxisXMax0 = AxisXMax
        AxisXMin0 = AxisXMin
        '初始化刻度
        Call GetInterValue(5, 10, 0)
        AxisLeftGraduation = 2
        AxisRightGraduation = 2
        AxisXGraduation = 2
        '初始化 绘图边距
        'Draw_Left_Width Draw_Right_Width Draw_Top_Height Draw_Down_Height
        '图名的高度
        Draw_Top_Height = CInt(Me.GetHeightWeight("w", AxisTitleFont).Height)
        'Y坐标值的宽度加Y坐标名称的高度
        Draw_Left_Width = CInt(Me.GetHeightWeight(AxisLeftValueStr, AxisFont).Width)
        Draw_Left_Width = Draw_Left_Width + Me.GetHeightWeight(AxisLeftName, AxisNameFont).Height
        Draw_Right_Width = CInt(Me.GetHeightWeight(AxisRightValueStr, AxisFont).Width)
        Draw_Right_Width = Draw_Right_Width + Me.GetHeightWeight(AxisRightName, AxisNameFont).Height
        'X坐标名称的高度加X坐标值得高度
        Draw_Down_Height = CInt(Me.GetHeightWeight(AxisXValueStr(0), AxisFont).Height)
        ' Integer division, so a value text 15 pixels high gives 7.
        AxisValueFontHeight = Draw_Down_Height \ 2
        Draw_Down_Height = Draw_Down_Height + Me.GetHeightWeight(AxisXName, AxisNameFont).Height
        '颜色，画背景色
        Draw_Internal_BackColor = Color.White : Draw_External_BackColor = Color.White
        '设置缩小时 并没有开始放大或移动 坐标的最大最小值
        AxisLeftLocation = AxisXMin : AxisRightLocation = AxisXMax : AxisXLocation = AxisLeftMin
        Call GetLabelSize()
        '绘制图像
        Draw2D()
        '设置格子大小
        GridPen = New Pen(New SolidBrush(Color.FromArgb(0, 0, 0)), 1)
        ' A custom pattern of {1, 2} on a 1-pixel pen draws a 1-pixel dash followed by a 2-pixel
        ' gap.
        GridPen.DashStyle = Drawing2D.DashStyle.Custom
        GridPen.DashPattern = New Single() {1, 2}
        ' Label_x_max and Label_y_min are read after Draw2D has run. The legend box is aligned to
        ' the right edge and placed 40 pixels below the top value.
        PictureBox_Label.Left = Label_x_max - PictureBox_Label.Width
        PictureBox_Label.Top = 40 + Label_y_min
    End Sub
    Private Sub GetLabelSize()
        Dim ObjTemp As ClassDraw
        Dim TextSize As SizeF
        Dim Len As Integer, Len1 As Integer, Len2 As Integer
        For Each ObjTemp In Obj
            ' Only series that show points or a line get a legend row. If none do, or every name
            ' measures zero width, Len1 stays 0 and the legend is hidden.
            If ObjTemp.IsShowPoint Or ObjTemp.IsShowLine Then
                TextSize = Me.GetHeightWeight(ObjTemp.Name, AxisNameFont)
                If TextSize.Width > Len1 Then Len1 = CInt(TextSize.Width)
                Len = Len + (TextSize.Height + 3)
                If ObjTemp.IsShowLine Then
                    If ObjTemp.LineColor.Width > Len2 Then Len2 = CInt(ObjTemp.LineColor.Width)
                End If
            End If
        Next
        If Len1 = 0 Then
            PictureBox_Label.Visible = False
        Else
            Label_Line_Length = Len2 * 16
            Label_Line_Height = CInt(Me.GetHeightWeight("w", AxisNameFont).Height + 3)
            Len1 = Len1 + (Label_Line_Length + 2 + 1)
            ' Each row adds its text height plus 3, and the final 1 is then taken off. Two rows 16
            ' high give 19 + 19 - 1 = 37, and pen widths 1 and 2 give a 32-pixel line sample, so a
            ' widest name of 55 makes the box 55 + 35 = 90 wide.
            Len = Len - 1
            PictureBox_Label.Width = Len1
            PictureBox_Label.Height = Len
        End If

    End Sub
End Class
