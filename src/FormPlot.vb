' Displays one or more curves in a borderless window, drawn on Cartesian axes or in polar form,
' and lets the user restyle each curve, axis and background through a context menu. The caller
' fills the public fields (data matrices, optional ranges, styles) before showing the form.
' FormPlot_Load then fills in defaults, builds one menu entry per curve, computes tick values with
' SetCoordinateObj and calls Plot. Plot rebuilds the whole picture into a new bitmap, so each menu
' handler only edits shared state and then calls Plot. Plot also stores the plot-area geometry in
' PointMin and PointMax, which the mouse readout and the zoom selection use to turn pixels back
' into data values.
Imports System.Math
Imports System.Drawing.Drawing2D
Public Class FormPlot
    Dim IsInPic As Boolean = False
    ''' <summary>
    ''' Set by FormPlot_KeyDown when Ctrl (key code 17) goes down and cleared on any key release;
    ''' together with MouseLeftDown it turns mouse moves over the picture into dragging the whole
    ''' window.
    ''' </summary>
    Dim CtrlDown As Boolean = False    '控制键是否按下
    ''' <summary>
    ''' Screen position of the cursor when the drag started; the window's offset is the current
    ''' cursor position minus this value.
    ''' </summary>
    Dim MouseLocation As Point   '鼠标最初按下的位置
    ''' <summary>
    ''' Window position at the start of the drag, to which the cursor's travel is added.
    ''' </summary>
    Dim Melocation As Point '窗体的最初位置
    Dim MouseLeftDown As Boolean = False

    ''' <summary>
    ''' True makes FormPlot_Load draw Cartesian axes directly; False makes it call the polar toggle
    ''' handler instead of Plot.
    ''' </summary>
    Public IsPlotLine As Boolean '用直线或离散点绘图
    ''' <summary>
    ''' If Max_X equals Min_x or Max_X is 0 when the form loads, all four values are recomputed from
    ''' the matrices. Otherwise the caller's values are kept, which is how a zoomed window gets its
    ''' narrower range.
    ''' </summary>
    Public Max_Y, Max_X, Min_y, Min_x As Double '保存更大的坐标范围（初始，由算法分析的时候得出）

    ''' <summary>
    ''' One pair per curve with the same shape: element (m, n) of Matrix_y(i) is plotted against
    ''' element (m, n) of Matrix_x(i). In polar mode the x value is the angle in radians and the y
    ''' value sets the radius.
    ''' </summary>
    Public Matrix_x(0), Matrix_y(0) As Matrix
    ''' <summary>
    ''' PlotName and the per-curve style arrays below are indexed by curve number. FormPlot_Load
    ''' resizes them to the curve count when pens(0) is Nothing, and GetIndex maps a context-menu
    ''' item back to that index through the curve's name.
    ''' </summary>
    Public PlotName(0) As String
    ''' <summary>
    ''' Background inside the plot area (In) and around it (Out); an unset value becomes white at
    ''' load.
    ''' </summary>
    Public BackColorIn_Plot, BackColorOut_Plot As Color
    ''' <summary>
    ''' Fill for filled markers; Plot also builds the pen for plus and cross markers from it.
    ''' </summary>
    Public PointBrush(0) As Brush '图案底色
    ''' <summary>
    ''' Marker code per curve, as set by LinePoint_Click: 0 none, 1 circle, 2 square, 3 diamond, 4
    ''' to 7 triangles pointing up, down, right and left, 8 plus, 9 cross, 10 a circle on every raw
    ''' point.
    ''' </summary>
    Public PointType(0) As Integer '图案选择
    ''' <summary>
    ''' pens draws the curve line and its legend sample, and its width also scales every marker;
    ''' pensFill outlines hollow markers.
    ''' </summary>
    Public pens(0), pensFill(0) As Pen
    ''' <summary>
    ''' When True, Plot joins the points in pairs as separate segments, and FormPlot_Load hides the
    ''' polar and data-export menus.
    ''' </summary>
    Public IsImplicitFunction As Boolean = False '隐函数
    Public x_aisName, y_aiName, TitleName As String '坐标x名称,y名称，标题
    ''' <summary>
    ''' Tick labels, one per entry of x_Value or y_Value. Plot reads the value arrays at the label
    ''' arrays' last index, so each label array must keep the length of its value array;
    ''' SetCoordinateObj resizes both together.
    ''' </summary>
    Public xk(10), yk(10) As String '横坐标刻度值，纵坐标刻度值
    ''' <summary>
    ''' y_Length is the widest y tick label in pixels, reserved as left margin; CurveNameLength is
    ''' the widest curve name, reserved for the legend on the right.
    ''' </summary>
    Dim y_Length, CurveNameLength As Integer '纵坐标最长长度，曲线名字最长长度
    Public x_Value(10), y_Value(10) As Double '横坐标刻度值,纵坐标刻度值 | 保存坐标轴的基准值(用于绘图的)

    ''' <summary>
    ''' IsCourv True joins points with straight segments and False draws a smoothed curve; ShowLine
    ''' hides or shows the line; FillColor picks filled or outlined markers.
    ''' </summary>
    Public IsCourv(0), ShowLine(0), FillColor(0) As Boolean
    Public IsGrids, ShowMouse, PolorCoor As Boolean  '是否显示网格,是否移动鼠标显示坐标,是否转化为极坐标绘制

    ''' <summary>
    ''' Plot-area geometry from the last Plot. PointMin is its bottom-left corner in picture pixels
    ''' and PointMax its width and height, which is enough to map a pixel back to data. In polar
    ''' mode they hold the circle centre, the widened width and the radius instead.
    ''' </summary>
    Dim PointMin(1), PointMax(1) As Integer '保存最大点和最小点(用于鼠标取点)
    ''' <summary>
    ''' Screen coordinates where the context menu opened, used by the line-drawing items.
    ''' </summary>
    Dim Mouse_Position As Point  '保存鼠标右键展开时的值(用于绘制各种直线)
    Dim X_axis_Font, Y_axis_Font, TitleFont As Font
    ''' <summary>
    ''' Snapshot of the plot taken on entering zoom-selection mode; guide lines are drawn on copies
    ''' of it so the snapshot stays clean.
    ''' </summary>
    Dim BitImage As Bitmap '保存标题，刻度，等图片的
    ''' <summary>
    ''' Corners of the zoom rectangle in picture pixels; X = -1 marks a corner not yet clicked.
    ''' </summary>
    Dim Point1, Point2 As Point
    ''' <summary>
    ''' When a flag is False, Plot draws that axis at the matching Axis_*_Position value instead of
    ''' at the first tick.
    ''' </summary>
    Public Axis_X_PositionIsDefault, Axis_Y_PositionIsDefault As Boolean '保存是否坐标轴的起始值(指定位置)，以便于复原
    Public Axis_X_Position, Axis_Y_Position As Double
    ''' <summary>
    ''' CursorPoint is the cursor's screen position at the last applied resize step; OldPoint is its
    ''' value when the resize began, so MouseUp can tell whether anything changed.
    ''' </summary>
    Dim OldCursor As Cursor, CursorPoint, OldPoint As Point  '更改窗体大小时当时鼠标属性，输入值
    ''' <summary>
    ''' Form size at the last left-button press; X = 0 tells MouseUp not to compare sizes.
    ''' </summary>
    Dim PMove As Point
    Private Sub FormPlot_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Font family and button images come from FormNumber so this window matches it.
        Label1.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Label1.Font.Size)
        ContextMenuStrip1.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, ContextMenuStrip1.Font.Size)
        Button_Close.BackgroundImage = FormNumber.Button_Close.BackgroundImage
        Button_Max.BackgroundImage = FormNumber.Button_Max.BackgroundImage
        Button_Min.BackgroundImage = FormNumber.Button_Min.BackgroundImage
        Me.Axis_X_PositionIsDefault = True
        Me.Axis_Y_PositionIsDefault = True

        If IsImplicitFunction Then
            Me.极坐标ToolStripMenuItem.Visible = False
            Me.数据ToolStripMenuItem.Visible = False
        End If

        FormNumber.SetApplicationBackColorCall(Me, FormNumber.BackColor)
        ' The three fonts start as one shared Font object. SetFont later replaces a field with a
        ' new object rather than changing the shared one, so changing one font leaves the others
        ' alone.
        If Me.X_axis_Font Is Nothing Then Me.X_axis_Font = New Font(Me.Font.FontFamily, 12)
        If Me.Y_axis_Font Is Nothing Then Me.Y_axis_Font = Me.X_axis_Font
        If Me.TitleFont Is Nothing Then Me.TitleFont = Me.X_axis_Font
        Dim L, m, k, n, F As Integer

        ' Seeds the range with the first value of the first curve and widens it with every value
        ' of every curve. Each matrix is walked with F rows and K1.Length \ F columns, the same
        ' layout Plot uses.
        If Me.Max_X = Me.Min_x Or Me.Max_X = 0 Then
            L = Me.Matrix_x.Length '当前后曲线个数
            Me.Max_X = Me.Matrix_x(0).K1(0, 0) : Me.Max_Y = Me.Matrix_y(0).K1(0, 0)
            Me.Min_x = Me.Max_X : Me.Min_y = Me.Max_Y
            While L > 0
                L -= 1
                F = Me.Matrix_x(L).m
                ' Column count is the element total divided by the row count; for example 200
                ' values in 2 rows give k = 99, so n runs 0 to 99.
                k = (Me.Matrix_x(L).K1.Length \ F) - 1
                F -= 1
                For m = 0 To F
                    For n = 0 To k
                        If Me.Matrix_x(L).K1(m, n) > Me.Max_X Then
                            Me.Max_X = Me.Matrix_x(L).K1(m, n)
                        ElseIf Me.Matrix_x(L).K1(m, n) < Me.Min_x Then
                            Me.Min_x = Me.Matrix_x(L).K1(m, n)
                        End If
                        If Me.Matrix_y(L).K1(m, n) > Me.Max_Y Then
                            Me.Max_Y = Me.Matrix_y(L).K1(m, n)
                        ElseIf Me.Matrix_y(L).K1(m, n) < Me.Min_y Then
                            Me.Min_y = Me.Matrix_y(L).K1(m, n)
                        End If
                    Next
                Next
            End While
        End If

        L = Me.Matrix_x.Length

        ' Pads the name list so that every curve has a slot.
        If Me.PlotName.Length < Me.Matrix_x.Length Then Me.PlotName = New String(Me.Matrix_x.Length - 1) {}

        ' Graphics of the picture box, used here only to measure text widths.
        Dim G As Graphics = Me.PictureBox_Plot.CreateGraphics
        Dim SF As SizeF
        While L > 0
            L -= 1
            ' Unnamed curves are numbered from the end: with three curves, curve 0 becomes 曲线3 and
            ' curve 2 becomes 曲线1.
            If Me.PlotName(L) = "" Then Me.PlotName(L) = "曲线" & (Me.Matrix_x.Length - L).ToString
            SF = G.MeasureString(Me.PlotName(L), Me.Font)
            k = CInt(SF.Width)
            If k > Me.CurveNameLength Then Me.CurveNameLength = k
        End While

        ' Comparing a Color with Nothing compares it with the default empty Color, so only an
        ' unset colour is replaced.
        If Me.BackColorOut_Plot = Nothing Then Me.BackColorOut_Plot = Color.White
        If Me.BackColorIn_Plot = Nothing Then Me.BackColorIn_Plot = Color.White


        ' A caller that supplies its own pens, as the zoom confirmation does, keeps them.
        ' Otherwise every per-curve array is sized to the curve count here, which leaves every pen
        ' Nothing for the loop below to fill.
        If Me.pens(0) Is Nothing Then
            L = Me.Matrix_x.Length - 1
            ReDim Me.pens(L) : ReDim Me.pensFill(L) : ReDim Me.IsCourv(L)
            ReDim Me.PointBrush(L) : ReDim PointType(L)
            ReDim Me.ShowLine(L) : ReDim Me.FillColor(L)
        End If
        Dim RandomGen As New Random

        Dim Myitem, Mysubitem As ToolStripMenuItem
        For L = 0 To Me.pens.Length - 1
            If Me.pens(L) Is Nothing Then
                ' Random.Next excludes its upper bound, so each colour channel is 0 to 254.
                m = RandomGen.Next(0, 255) : k = RandomGen.Next(0, 255) : F = RandomGen.Next(0, 255)
                Me.pens(L) = New Pen(Color.FromArgb(m, k, F))
                Me.pens(L).Width = 2
                Me.pensFill(L) = Drawing.Pens.Black
                Me.PointBrush(L) = Brushes.Black
                ' Curves with more than 8192 values start with no line and a marker on every raw
                ' point (type 10).
                If Me.Matrix_x(L).K1.Length > 8192 Then
                    Me.ShowLine(L) = False : PointType(L) = 10
                Else
                    Me.ShowLine(L) = True
                End If
            End If

            ' Appends one item per curve in curve order. GetIndex relies on these items starting
            ' at menu index 8 and on their text matching PlotName.
            Myitem = New ToolStripMenuItem()
            Myitem.Text = Me.PlotName(L)
            ContextMenuStrip1.Items.Insert((Me.ContextMenuStrip1.Items.Count), Myitem)
            '添加颜色更改项
            Mysubitem = Myitem.DropDownItems.Add("颜色")
            AddHandler Mysubitem.Click, AddressOf Color_Click
            '添加名字更改
            Mysubitem = Myitem.DropDownItems.Add("名称")
            AddHandler Mysubitem.Click, AddressOf Name_Click

            '添加线宽
            Mysubitem = Myitem.DropDownItems.Add("线宽")
            AddHandler Mysubitem.Click, AddressOf LineWidth_Click
            '添加曲线连接方式
            Mysubitem = Myitem.DropDownItems.Add("折线")
            AddHandler Mysubitem.Click, AddressOf LineType_Click
            '添加点
            Mysubitem = Myitem.DropDownItems.Add("据点")
            ' Within each option list the disabled item marks the current choice; the click
            ' handlers re-enable the list and disable the clicked item.
            Dim MM As ToolStripMenuItem '专门用于保存新添加的子菜单
            MM = Mysubitem.DropDownItems.Add("颜色")
            AddHandler MM.Click, AddressOf PointColor_Click
            MM = Mysubitem.DropDownItems.Add("填充")
            AddHandler MM.Click, AddressOf PointFill_Click
            MM = Mysubitem.DropDownItems.Add("无")
            ' A curve with a line starts with PointType 0, so 无 is marked current; a curve without
            ' a line starts with type 10, so 原始数据 is marked instead.
            If ShowLine(L) = True Then MM.Enabled = False
            AddHandler MM.Click, AddressOf LinePoint_Click

            MM = Mysubitem.DropDownItems.Add("圆")
            AddHandler MM.Click, AddressOf LinePoint_Click
            MM = Mysubitem.DropDownItems.Add("加号")
            AddHandler MM.Click, AddressOf LinePoint_Click
            MM = Mysubitem.DropDownItems.Add("乘号")
            AddHandler MM.Click, AddressOf LinePoint_Click
            MM = Mysubitem.DropDownItems.Add("方形")
            AddHandler MM.Click, AddressOf LinePoint_Click
            MM = Mysubitem.DropDownItems.Add("菱形")
            AddHandler MM.Click, AddressOf LinePoint_Click
            MM = Mysubitem.DropDownItems.Add("三角形(上)")
            AddHandler MM.Click, AddressOf LinePoint_Click
            MM = Mysubitem.DropDownItems.Add("三角形(下)")
            AddHandler MM.Click, AddressOf LinePoint_Click
            MM = Mysubitem.DropDownItems.Add("三角形(右)")
            AddHandler MM.Click, AddressOf LinePoint_Click
            MM = Mysubitem.DropDownItems.Add("三角形(左)")
            AddHandler MM.Click, AddressOf LinePoint_Click
            MM = Mysubitem.DropDownItems.Add("原始数据")
            MM.ToolTipText = "本功能将把真实数据所在值用圆点表示出来.当数据很密的时候,注意和【圆】的区别."
            AddHandler MM.Click, AddressOf LinePoint_Click
            If ShowLine(L) = False Then MM.Enabled = False

            ' 设置线形
            Mysubitem = Myitem.DropDownItems.Add("线形")
            ' 无 is marked when no line shows and 实线 when a line shows, matching the initial
            ' ShowLine and the default solid pen.
            MM = Mysubitem.DropDownItems.Add("无")
            AddHandler MM.Click, AddressOf LineShap_Click
            If ShowLine(L) = False Then MM.Enabled = False
            MM = Mysubitem.DropDownItems.Add("点")
            AddHandler MM.Click, AddressOf LineShap_Click
            MM = Mysubitem.DropDownItems.Add("实线")
            If ShowLine(L) = True Then MM.Enabled = False
            AddHandler MM.Click, AddressOf LineShap_Click
            MM = Mysubitem.DropDownItems.Add("线段")
            AddHandler MM.Click, AddressOf LineShap_Click
            MM = Mysubitem.DropDownItems.Add("线段点")
            AddHandler MM.Click, AddressOf LineShap_Click
            MM = Mysubitem.DropDownItems.Add("自定义")
            AddHandler MM.Click, AddressOf LineShap_Click

        Next

        If Me.x_aisName = "" Then Me.x_aisName = "x"
        If Me.y_aiName = "" Then Me.y_aiName = "y"

        ' The starting tick step is a quarter of the data range, replaced by its rounded integer
        ' when that is nonzero. Range 13 gives 3.25; CInt gives 3 and 3 × 15 = 45 > 13, so the
        ' step is 3. Range 2 gives 0.5, which CInt rounds to 0 (to even), so 0.5 stays. Ranges of
        ' a million or more keep the fractional quarter.
        Dim DoublePosition As Double = (Me.Max_X - Me.Min_x) / 4
        If DoublePosition < 1000000 Then
            F = CInt(DoublePosition)
            If F <> 0 Then If F * 15 > (Me.Max_X - Me.Min_x) Then DoublePosition = F
        End If
        SetCoordinateObj(Me.Max_X, Me.Min_x, Me.x_Value, Me.xk, DoublePosition)

        DoublePosition = (Me.Max_Y - Me.Min_y) / 4
        If DoublePosition < 1000000 Then
            F = CInt(DoublePosition)
            If F <> 0 Then If F * 15 > (Me.Max_Y - Me.Min_y) Then DoublePosition = F
        End If
        If Me.IsPlotLine Then
            SetCoordinateObj(Me.Max_Y, Me.Min_y, Me.y_Value, Me.yk, DoublePosition)
        Else
            SetCoordinateObj(Me.Max_Y, Me.Min_y, Me.y_Value, Me.yk, DoublePosition)
        End If

        ' Widest y tick label, which Plot uses to reserve the left margin.
        Me.y_Length = Nothing
        For Each s As String In Me.yk
            SF = G.MeasureString(s, Me.Font)
            k = CInt(SF.Width)
            If k > Me.y_Length Then Me.y_Length = k
        Next
        G.Dispose()

        Me.ShowMouse = False
        Me.Label_showpoint.Hide()
        If Me.PolorCoor Then Me.ToolStripMenuItem3.Visible = False

        Me.IsGrids = True
        ' A start without IsPlotLine goes through the polar toggle handler, which flips PolorCoor,
        ' adjusts the menus and draws.
        If IsPlotLine Then
            Plot()
        Else
            极坐标ToolStripMenuItem_Click(Nothing, Nothing)
        End If

        ' Window settings are copied from FormNumber after the first drawing.
        Me.TopMost = FormNumber.TopMost
        Me.BackColor = FormNumber.BackColor
        Me.Opacity = FormNumber.Opacity
        Me.TopLevel = True

    End Sub

    ''' <summary>
    ''' The sender sits two levels below the curve's item (curve → 据点 → shape), so
    ''' OwnerItem.OwnerItem is the item whose text names the curve.
    ''' </summary>
    Private Sub LinePoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' ,通过此事件统一更改子菜单的选择状态
        Dim Myitem As ToolStripMenuItem = sender.OwnerItem.OwnerItem

        Dim Myindex As Integer = Me.GetIndex(Myitem)
        Dim DTI As ToolStripMenuItem
        ' Re-enabling every sibling and then disabling the sender leaves only the chosen item
        ' disabled as the current-choice mark; the 颜色 and 填充 items in the same list are re-enabled
        ' too.
        For Each DTI In sender.OwnerItem.DropDownItems
            DTI.Enabled = True
        Next

        ' Menu text maps to the codes Plot switches on; 无 and any unmatched text give 0, which
        ' draws no markers.
        If sender.text = "圆" Then
            PointType(Myindex) = 1
        ElseIf sender.text = "方形" Then
            PointType(Myindex) = 2
        ElseIf sender.text = "菱形" Then
            PointType(Myindex) = 3
        ElseIf sender.text = "三角形(上)" Then
            PointType(Myindex) = 4
        ElseIf sender.text = "三角形(下)" Then
            PointType(Myindex) = 5
        ElseIf sender.text = "三角形(右)" Then
            PointType(Myindex) = 6
        ElseIf sender.text = "三角形(左)" Then
            PointType(Myindex) = 7
        ElseIf sender.text = "加号" Then
            PointType(Myindex) = 8
        ElseIf sender.text = "乘号" Then
            PointType(Myindex) = 9
        ElseIf sender.text = "原始数据" Then
            PointType(Myindex) = 10
        Else
            PointType(Myindex) = 0
        End If
        sender.Enabled = False
        Me.Plot()

    End Sub

    ''' <summary>
    ''' Builds evenly spaced tick values covering Min to Max and their labels, writing both into the
    ''' caller's arrays. It returns False without touching either array when more than 30 steps
    ''' would be needed, so the old ticks survive a rejected call.
    ''' </summary>
    Public Function SetCoordinateObj(ByVal Max As Double, ByVal Min As Double, ByRef Value() As Double, ByRef xyk() As String, ByVal StepValue As Double, Optional ByVal StartValue As Double = 0.0) As Boolean
        '设置刻度间隔
        '最大值，最小值，保存刻度的值()，保存刻度名称()，每个刻度间隔数值,起始刻度值
        '返回设置刻度是否成功，默认为真
        StepValue = Abs(StepValue)
        Dim K As Integer = 0, L As Integer, J As Integer, d As Double
        ' A StartValue of exactly 0 counts as not given, so the ticks are placed automatically.
        If StartValue = 0 Then
            ' A flat range yields a single tick equal to that value.
            If Max = Min Then
                ReDim Value(0) : K = 0 : Value(0) = Max
            Else
                ' A zero step with a nonzero range is also rejected here.
                If Max - Min > (StepValue * 30.0) Then
                    '此时总的间隔大于30个
                    Return False
                Else
                    ' When the range reaches within one step of zero on both sides, ticks are laid
                    ' out from 0 in both directions so that 0 is always a tick. Max 10, Min -3,
                    ' step 4: counting up reaches 12 (K = 3), counting down reaches -4 (L = 1, K =
                    ' 4), giving -4, 0, 4, 8, 12.
                    If Max + StepValue >= 0 AndAlso Min - StepValue <= 0.0 Then
                        d = 0.0
                        While d < Max
                            d += StepValue : K += 1
                        End While
                        d = 0.0 : L = 0               '前一段K 包含L
                        While d > Min
                            d -= StepValue : L += 1 : K += 1
                        End While

                        ReDim Value(K)
                        J = L : d = 0.0
                        ' Negative ticks fill indices L-1 down to 0, and the ticks from 0 upward
                        ' fill L to K.
                        While d > Min
                            J -= 1 : d -= StepValue : Value(J) = d
                        End While
                        d = 0.0
                        For J = L To K
                            Value(J) = d : d += StepValue
                        Next
                    Else
                        ' Otherwise ticks are anchored on the range midpoint rounded to a whole
                        ' number. Max 100, Min 55, step 10: the midpoint 77.5 rounds to 78, three
                        ' steps down reach 48 (L = 3) and three steps up reach 108 (K = 6), giving
                        ' 48, 58, … 108.
                        Dim Ds As Double = CLng((Max + Min) / 2)
                        If Min - StepValue <= Ds Then
                            d = Ds
                            While d > Min
                                d -= StepValue : K += 1 : L += 1
                            End While
                            d = Ds
                            While d < Max
                                d += StepValue : K += 1
                            End While
                            ReDim Value(K)
                            J = L : d = Ds
                            While J > 0
                                J -= 1 : d -= StepValue : Value(J) = d
                            End While
                            d = Ds
                            For J = L To K
                                Value(J) = d : d += StepValue
                            Next

                        Else
                            ' Reached when rounding puts the midpoint more than one step below
                            ' Min, as with a narrow fractional range; ticks then start half a step
                            ' below Min. Min 5.3, Max 5.5, step 0.05: 5.4 rounds to 5, and 5.25 >
                            ' 5, so the ticks run from 5.275 upward in 0.05 steps until one passes
                            ' 5.5.
                            Ds = Min - StepValue / 2
                            d = Ds
                            While d < Max
                                d += StepValue : K += 1
                            End While
                            ReDim Value(K)
                            d = Ds : For J = 0 To K : Value(J) = d : d += StepValue : Next
                        End If
                    End If

                End If
            End If
        Else
            ' With an explicit start, the start must not lie above Min, and at most 30 steps may
            ' span from it to Max. Start -10, step 5, Max 12 gives -10, -5, 0, 5, 10, 15.
            If Min < StartValue Then Return False
            If Max - StartValue > StepValue * 30.0 Then Return False
            d = StartValue
            While d < Max
                d += StepValue : K += 1
            End While
            ReDim Value(K)
            d = StartValue : For J = 0 To K : Value(J) = d : d += StepValue : Next
        End If

        ' Labels are rebuilt one for one with the values; FormNumber.GetPlotXY formats each tick
        ' value.
        ReDim xyk(K)
        While K >= 0
            xyk(K) = FormNumber.GetPlotXY(Value(K))
            K -= 1
        End While
        Return True
    End Function

    ''' <summary>
    ''' Toggles filled markers and swaps the item's text so it names the other option (填充 fill, 中空
    ''' hollow). The redraw is skipped while the curve has no markers, since nothing visible
    ''' changes.
    ''' </summary>
    Private Sub PointFill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' ,通过此事件统一更改子菜单的选择状态
        Dim Myitem As ToolStripMenuItem = sender.OwnerItem.OwnerItem

        Dim Myindex As Integer = Me.GetIndex(Myitem)
        FillColor(Myindex) = Not FillColor(Myindex)
        If FillColor(Myindex) = True Then
            sender.Text = "中空"
        Else
            sender.Text = "填充"
        End If
        If PointType(Myindex) <> 0 Then Me.Plot()

    End Sub

    ''' <summary>
    ''' The chosen colour becomes a new fill brush and an outline pen built from it, so filled,
    ''' hollow, plus and cross markers all take it.
    ''' </summary>
    Private Sub PointColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Myitem As ToolStripMenuItem = sender.OwnerItem.OwnerItem

        Dim Myindex As Integer = Me.GetIndex(Myitem)
        Dim MyColor As New ColorDialog
        If MyColor.ShowDialog() = Windows.Forms.DialogResult.OK Then

            PointBrush(Myindex) = New SolidBrush(MyColor.Color)
            pensFill(Myindex) = New Pen(PointBrush(Myindex))
            If PointType(Myindex) <> 0 Then Me.Plot()
        End If

    End Sub

    Private Sub LineShap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '改变线形
        Dim Myitem As ToolStripMenuItem = sender.OwnerItem.OwnerItem
        ' TopMost is lifted while input or message boxes may show, so they aren't hidden behind
        ' this window; every exit path restores it.
        Dim NewTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim Myindex As Integer = Me.GetIndex(Myitem)
        ' 无 only hides the line; the pen keeps its dash style for when a line is chosen again.
        If sender.text = "无" Then
            ShowLine(Myindex) = False
        Else
            If sender.text = "实线" Then
                Me.pens(Myindex).DashStyle = DashStyle.Solid

            ElseIf sender.text = "自定义" Then
                Dim a1 As String, a2 As String()
                a1 = InputBox("请在文本框里输入2n个正整数[1-30],相邻数据以逗号分隔,其中奇数项代表短划线长度（像素），偶数项代表空白区域长度(像素)", "自定义线形")
                Try
                    a1 = a1.Replace(" ", "")
                    If a1 <> "" Then
                        a2 = a1.Split(",")
                        If a2.Length Mod 2 <> 0 Then
                            MessageBox.Show("数据个数不是偶数个")
                            Me.TopMost = NewTopMost
                            Exit Sub
                        Else
                            ' Each entry is rounded by CInt and must lie in 1 to 30, and a
                            ' non-number throws into the Catch. For example 4,2,1,2 becomes the
                            ' pattern {4, 2, 1, 2}, while 4,2,1 is refused for its odd count.
                            Dim k As Integer = a2.Length - 1, c(k) As Single
                            While k >= 0
                                c(k) = CInt(a2(k))
                                If c(k) < 1.0F Or c(k) > 30.0F Then
                                    MessageBox.Show("数据范围有误")
                                    Me.TopMost = NewTopMost
                                    Exit Sub
                                End If
                                k -= 1
                            End While
                            Me.pens(Myindex).DashStyle = DashStyle.Custom
                            Me.pens(Myindex).DashPattern = c
                        End If
                    Else
                        Me.TopMost = NewTopMost
                        Exit Sub
                    End If

                Catch ex As Exception
                    MessageBox.Show("数据有误")
                    Me.TopMost = NewTopMost
                    Exit Sub
                End Try


            Else
                Me.pens(Myindex).DashStyle = DashStyle.Custom
                If sender.text = "点" Then
                    Me.pens(Myindex).DashPattern = New Single() {1.0F, 2.0F}
                ElseIf sender.text = "线段" Then
                    Me.pens(Myindex).DashPattern = New Single() {5.0F, 5.0F}
                ElseIf sender.text = "线段点" Then
                    Me.pens(Myindex).DashPattern = New Single() {5.0F, 5.0F, 1.0F, 5.0F}
                End If

            End If
            ShowLine(Myindex) = True
        End If
        ' All line-style items are re-enabled, and then the chosen one is disabled to mark it.
        For Each DTI As ToolStripMenuItem In sender.OwnerItem.DropDownItems
            DTI.Enabled = True
        Next


        ' 自定义 stays enabled so a new pattern can be entered again.
        If sender.text <> "自定义" Then sender.Enabled = False

        Me.Plot()
        Me.TopMost = NewTopMost
    End Sub

    ''' <summary>
    ''' Redraws the complete picture: the legend, the curves with their markers, the axes or polar
    ''' grid, the labels and the rotated y name. It then swaps the result into PictureBox_Plot and
    ''' stores the plot geometry for pixel-to-data conversion.
    ''' </summary>
    Private Sub Plot()
        ' The picture is left unchanged while the picture box is under 100 pixels in either
        ' direction.
        If Me.PictureBox_Plot.Width < 100 Or Me.PictureBox_Plot.Height < 100 Then Exit Sub
        Dim mpx(0) As Point, mpx0(3), mpx1(2) As Point, Btemp As Bitmap, gtemp As Graphics
        Dim TempPen As Pen
        Dim SF As SizeF, SP As PointF, SS As StringFormat
        ' Drawing happens on a fresh bitmap the size of the picture box, which is swapped in at
        ' the end, so the shown image is never half drawn.
        Dim TempBitmap As Bitmap = New Bitmap(Me.PictureBox_Plot.Width, Me.PictureBox_Plot.Height) '新建一个图
        Dim MyGra As Graphics = Graphics.FromImage(TempBitmap)  '保存的图形
        Dim GraW, GraH, GraEx, GraEy, CurveIndex, CurveW, k, K_1, K_2, K_3, BigWidth, L, n, PointIndex As Integer
        Dim Ex, Ey, ex0 As Double
        Dim Pointa0 As Point
        Dim x_axis(), y_axis() As Integer
        SS = New StringFormat()
        MyGra.Clear(Me.BackColorOut_Plot)
        MyGra.SmoothingMode = SmoothingMode.HighQuality

        ' Legend: one row per curve at the top right, starting 30 px down and 18 px apart. Each
        ' row has a 30 px line sample if the line is shown, the marker centred 15 px into it, and
        ' the name at CurveW + 32.
        K_1 = Me.PlotName.Length - 1 '有多少条曲线
        CurveW = Me.PictureBox_Plot.Width - 40 - Me.CurveNameLength '曲线名称宽度，右边
        GraEx = 30 '缩进距离
        Dim GraNameH As Integer = 5
        For CurveIndex = 0 To K_1
            If Me.ShowLine(CurveIndex) Then MyGra.DrawLine(Me.pens(CurveIndex), CurveW, GraEx, CurveW + 30, GraEx)
            If Me.PointType(CurveIndex) = 1 Or PointType(CurveIndex) = 10 Then
                If FillColor(CurveIndex) Then
                    ' Circles and squares are 5 + pen width across. With width 2 that is a 7 px
                    ' box offset by 7 \ 2 = 3; VB's \ rounds the Single to a whole number first.
                    MyGra.FillEllipse(Me.PointBrush(CurveIndex), CurveW + 15 - (5.0F + Me.pens(CurveIndex).Width) \ 2, GraEx - (5.0F + Me.pens(CurveIndex).Width) \ 2, 5.0F + Me.pens(CurveIndex).Width, 5.0F + Me.pens(CurveIndex).Width)
                Else
                    MyGra.DrawEllipse(Me.pensFill(CurveIndex), CurveW + 15 - (5.0F + Me.pens(CurveIndex).Width) \ 2, GraEx - (5.0F + Me.pens(CurveIndex).Width) \ 2, 5.0F + Me.pens(CurveIndex).Width, 5.0F + Me.pens(CurveIndex).Width)
                End If

            ElseIf Me.PointType(CurveIndex) = 2 Then '长方形
                If FillColor(CurveIndex) = True Then
                    MyGra.FillRectangle(Me.PointBrush(CurveIndex), CurveW + 15 - (5.0F + Me.pens(CurveIndex).Width) \ 2, GraEx - (5.0F + Me.pens(CurveIndex).Width) \ 2, 5.0F + Me.pens(CurveIndex).Width, 5.0F + Me.pens(CurveIndex).Width)
                Else
                    MyGra.DrawRectangle(Me.pensFill(CurveIndex), CurveW + 15 - (5.0F + Me.pens(CurveIndex).Width) \ 2, GraEx - (5.0F + Me.pens(CurveIndex).Width) \ 2, 5.0F + Me.pens(CurveIndex).Width, 5.0F + Me.pens(CurveIndex).Width)
                End If
            ElseIf Me.PointType(CurveIndex) = 3 Then '菱形
                ' Diamonds and triangles use 8 + pen width. The diamond's corners go left, below,
                ' right and above the centre.
                mpx0(0).X = CurveW + 15 - (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx0(0).Y = GraEx
                mpx0(1).X = CurveW + 15
                mpx0(1).Y = GraEx + (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx0(2).X = mpx0(1).X + mpx0(1).X - mpx0(0).X
                mpx0(2).Y = GraEx
                mpx0(3).X = mpx0(1).X
                mpx0(3).Y = GraEx + GraEx - mpx0(1).Y
                If FillColor(CurveIndex) = True Then
                    MyGra.FillPolygon(Me.PointBrush(CurveIndex), mpx0)
                Else
                    MyGra.DrawPolygon(Me.pensFill(CurveIndex), mpx0)
                End If
            ElseIf Me.PointType(CurveIndex) = 4 Then '三角形(上)
                mpx1(0).X = CurveW + 15 - (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(0).Y = GraEx + (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(1).X = CurveW + 15 + (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(1).Y = mpx1(0).Y
                mpx1(2).X = CurveW + 15
                mpx1(2).Y = GraEx - (8.0F + Me.pens(CurveIndex).Width) \ 2
                If FillColor(CurveIndex) = True Then
                    MyGra.FillPolygon(Me.PointBrush(CurveIndex), mpx1)
                Else
                    MyGra.DrawPolygon(Me.pensFill(CurveIndex), mpx1)
                End If
            ElseIf Me.PointType(CurveIndex) = 5 Then ' 三角形(下)
                mpx1(0).X = CurveW + 15 - (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(0).Y = GraEx - (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(1).X = CurveW + 15 + (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(1).Y = mpx1(0).Y
                mpx1(2).X = CurveW + 15
                mpx1(2).Y = GraEx + (8.0F + Me.pens(CurveIndex).Width) \ 2
                If FillColor(CurveIndex) = True Then
                    MyGra.FillPolygon(Me.PointBrush(CurveIndex), mpx1)
                Else
                    MyGra.DrawPolygon(Me.pensFill(CurveIndex), mpx1)
                End If
            ElseIf Me.PointType(CurveIndex) = 6 Then ' 三角形(右)
                mpx1(0).X = CurveW + 15 - (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(0).Y = GraEx - (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(1).X = mpx1(0).X
                mpx1(1).Y = GraEx + (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(2).X = CurveW + 15 + (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(2).Y = GraEx
                If FillColor(CurveIndex) = True Then
                    MyGra.FillPolygon(Me.PointBrush(CurveIndex), mpx1)
                Else
                    MyGra.DrawPolygon(Me.pensFill(CurveIndex), mpx1)
                End If
            ElseIf Me.PointType(CurveIndex) = 7 Then ' 三角形(左)
                mpx1(0).X = CurveW + 15 - (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(0).Y = GraEx
                mpx1(1).X = CurveW + 15 + (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(1).Y = GraEx + (8.0F + Me.pens(CurveIndex).Width) \ 2
                mpx1(2).X = mpx1(1).X
                mpx1(2).Y = GraEx - (8.0F + Me.pens(CurveIndex).Width) \ 2
                If FillColor(CurveIndex) = True Then
                    MyGra.FillPolygon(Me.PointBrush(CurveIndex), mpx1)
                Else
                    MyGra.DrawPolygon(Me.pensFill(CurveIndex), mpx1)
                End If
            ElseIf Me.PointType(CurveIndex) = 8 Then '加号
                ' Plus and cross markers use a temporary pen made from the marker brush at the
                ' line width, with arms reaching width + 2 from the centre.
                TempPen = New Pen(Me.PointBrush(CurveIndex), Me.pens(CurveIndex).Width)
                mpx1(0).X = CInt(CurveW + 15 - (Me.pens(CurveIndex).Width + 2.0F))
                mpx1(1).X = CInt(CurveW + 15 + (Me.pens(CurveIndex).Width + 2.0F))
                mpx1(0).Y = GraEx : mpx1(1).Y = GraEx
                MyGra.DrawLine(TempPen, mpx1(0), mpx1(1))
                mpx1(0).X = CurveW + 15 : mpx1(1).X = CurveW + 15
                mpx1(0).Y = CInt(GraEx - (Me.pens(CurveIndex).Width + 2.0F))
                mpx1(1).Y = CInt(GraEx + (Me.pens(CurveIndex).Width + 2.0F))
                MyGra.DrawLine(TempPen, mpx1(0), mpx1(1))
                TempPen.Dispose()
            ElseIf Me.PointType(CurveIndex) = 9 Then '乘号
                TempPen = New Pen(Me.PointBrush(CurveIndex), Me.pens(CurveIndex).Width)
                mpx1(0).X = CInt(CurveW + 15 - (Me.pens(CurveIndex).Width + 2.0F))
                mpx1(1).X = CInt(CurveW + 15 + (Me.pens(CurveIndex).Width + 2.0F))
                mpx1(0).Y = CInt(GraEx + (Me.pens(CurveIndex).Width + 2.0F))
                mpx1(1).Y = CInt(GraEx - (Me.pens(CurveIndex).Width + 2.0F))
                MyGra.DrawLine(TempPen, mpx1(0), mpx1(1))
                mpx1(0).Y = mpx1(1).Y : mpx1(1).Y = CInt(GraEx + (Me.pens(CurveIndex).Width + 2.0F))
                MyGra.DrawLine(TempPen, mpx1(0), mpx1(1))
                TempPen.Dispose()
            End If

            MyGra.DrawString(Me.PlotName(CurveIndex), Me.Font, Brushes.Black, CurveW + 32, GraEx - 6)
            GraEx += 18
        Next


        ' GraH is the plot area's left edge, leaving room for the rotated y name and the widest y
        ' label. GraW is its bottom edge, above the x labels and x name. GraEy is its height below
        ' the title, and K_1 the width left after the legend. With a 600×400 picture, text 19 px
        ' high, y_Length 30 and CurveNameLength 40: GraH = 79, GraW = 336, GraEy = 297, K_1 = 431.
        SF = MyGra.MeasureString("y", Me.Y_axis_Font)
        GraH = CInt(GraNameH + SF.Height + 5 + Me.y_Length + 20)
        SF = MyGra.MeasureString("x", Me.X_axis_Font)
        GraW = CInt(Me.PictureBox_Plot.Height - SF.Height - 5 - 40)

        SF = MyGra.MeasureString("x", Me.TitleFont)
        GraEy = CInt((GraW - 20) - SF.Height)

        K_1 = Me.PictureBox_Plot.Width - 50 - Me.CurveNameLength - GraH
        ' Curves go on a separate bitmap the size of the plot area in its own background colour,
        ' which is pasted on later; points outside the tick range are clipped to it.
        Btemp = New Bitmap(K_1, GraEy)
        gtemp = Graphics.FromImage(Btemp)
        gtemp.SmoothingMode = SmoothingMode.HighQuality
        gtemp.Clear(Me.BackColorIn_Plot)

        ' Spans between the first and last tick; a single y tick gives span 0, which is replaced
        ' by 1 so the division below stays finite.
        Ex = Me.x_Value(Me.xk.Length - 1) - Me.x_Value(0) 'Ex为总长（数值）
        Ey = Me.y_Value(Me.yk.Length - 1) - Me.y_Value(0)
        If Ey = 0.0 Then Ey = 1.0
        K_3 = Me.Matrix_x.Length
        ' Polar: the radius GraEy is half the smaller of the widened width (K_1 + 100) and the
        ' plot height. Ey becomes pixels per radial unit, and GraH and GraW move to the circle's
        ' centre.
        If Me.PolorCoor Then
            K_1 += 100
            If K_1 < GraEy Then
                GraEy = CInt(K_1 / 2)
                Ey = GraEy / Ey
            Else
                GraEy = CInt(GraEy / 2)
                Ey = GraEy / Ey
            End If
            GraH += GraEy '增加点
            GraW -= GraEy
        Else
            ' Cartesian scale in pixels per data unit; ticks -4 to 12 across 431 px give Ex = 431
            ' / 16 ≈ 26.9.
            Ex = K_1 / Ex  'Ex = 每组间隔单位
            Ey = GraEy / Ey  'Ey = 每组间隔单位
        End If

        ' Curves are drawn from last to first, so curve 0 ends up on top.
        While K_3 > 0
            K_3 -= 1
            K_2 = Me.Matrix_x(K_3).m
            k = (Me.Matrix_x(K_3).K1.Length \ K_2) - 1 '多少列
            K_2 -= 1 '多少行
            PointIndex = Me.Matrix_x(K_3).K1.Length - 1
            ' Every element becomes one pixel point, in row order (row L, then column n).
            ReDim mpx(PointIndex) : PointIndex = 0 '保存点的总数，遍历计数
            If Me.PolorCoor Then
                For L = 0 To K_2
                    For n = 0 To k
                        ' The radius is the y value above the first tick times Ey, and the x value
                        ' is the angle in radians; the point is centre + r·(sin, cos). Screen y
                        ' grows downward, so angle 0 points straight down and π/2 points right,
                        ' matching the degree labels drawn later.
                        ex0 = (Me.Matrix_y(K_3).K1(L, n) - Me.y_Value(0)) * Ey
                        Ex = Me.Matrix_x(K_3).K1(L, n)
                        mpx(PointIndex).X = CInt(GraH + ex0 * Sin(Ex))
                        mpx(PointIndex).Y = CInt(GraW + ex0 * Cos(Ex))
                        PointIndex += 1
                    Next
                Next
                ' In polar mode the inner bitmap's Graphics is disposed on the first curve, and
                ' from then on points are drawn straight onto the main image.
                If gtemp IsNot MyGra Then gtemp.Dispose()
                gtemp = MyGra            '不建新图，直接在图上添加
            Else
                For L = 0 To K_2
                    For n = 0 To k
                        ' Positions are relative to the inner bitmap, with y flipped so that
                        ' larger values sit higher. For example x = 3 with first tick -4 and Ex
                        ' 26.9 gives column 188.
                        mpx(PointIndex).X = CInt((Me.Matrix_x(K_3).K1(L, n) - Me.x_Value(0)) * Ex)
                        mpx(PointIndex).Y = CInt(GraEy - (Me.Matrix_y(K_3).K1(L, n) - Me.y_Value(0)) * Ey)
                        PointIndex += 1
                    Next
                Next
            End If

            If ShowLine(K_3) Then
                ' Implicit-function points are joined in pairs (0–1, 2–3, …) as separate segments.
                ' Otherwise IsCourv picks straight segments through all points, and False a
                ' smoothed cardinal spline.
                If Me.IsImplicitFunction Then
                    K_2 = mpx.Length - 2
                    For L = 0 To K_2 Step 2
                        gtemp.DrawLine(Me.pens(K_3), mpx(L), mpx(L + 1))
                    Next
                ElseIf Me.IsCourv(K_3) Then
                    gtemp.DrawLines(Me.pens(K_3), mpx)
                Else
                    gtemp.DrawCurve(Me.pens(K_3), mpx)
                End If

            End If
            If PointType(K_3) <> 0 Then
                ' Points are walked from last to first, and a marker is drawn only when the point
                ' lies farther than BigWidth (pen width + 16) in city-block distance from the last
                ' marker drawn. The start at (-128, 0) lies far left, so the first point normally
                ' gets one. With width 2 (BigWidth 18) and points 10 px apart, every second point
                ' is marked.
                Pointa0.X = -128 : Pointa0.Y = 0
                BigWidth = CInt(pens(K_3).Width + 16.0F)
                If PointType(K_3) = 1 Then '绘制各种形状图案 | 1为圆，2为长方，3为菱形
                    K_2 = CInt(5.0F + pens(K_3).Width)
                    k = K_2 \ 2
                    If FillColor(K_3) Then
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                gtemp.FillEllipse(Me.PointBrush(K_3), mpx(PointIndex).X - k, mpx(PointIndex).Y - k, K_2, K_2)
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                            End If
                        End While
                    Else
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                gtemp.DrawEllipse(Me.pensFill(K_3), mpx(PointIndex).X - k, mpx(PointIndex).Y - k, K_2, K_2)
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                            End If
                        End While
                    End If
                ElseIf PointType(K_3) = 2 Then '长方形
                    K_2 = CInt(5.0F + pens(K_3).Width)
                    k = K_2 \ 2
                    If FillColor(K_3) Then
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                gtemp.FillRectangle(Me.PointBrush(K_3), mpx(PointIndex).X - k, mpx(PointIndex).Y - k, K_2, K_2)
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                            End If
                        End While
                    Else
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                gtemp.DrawRectangle(Me.pensFill(K_3), mpx(PointIndex).X - k, mpx(PointIndex).Y - k, K_2, K_2)
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                            End If
                        End While
                    End If
                ElseIf PointType(K_3) = 3 Then '菱形
                    K_2 = CInt(8.0F + pens(K_3).Width)
                    k = K_2 \ 2
                    If FillColor(K_3) Then
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                ' Each diamond uses the legend's corner layout around the point, k
                                ' pixels out.
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx0(0).X = mpx(PointIndex).X - k
                                mpx0(0).Y = mpx(PointIndex).Y
                                mpx0(1).X = mpx(PointIndex).X
                                mpx0(1).Y = mpx0(0).Y + k
                                mpx0(2).X = mpx(PointIndex).X + k
                                mpx0(2).Y = mpx0(0).Y
                                mpx0(3).X = mpx0(1).X
                                mpx0(3).Y = mpx0(2).Y - k
                                gtemp.FillPolygon(Me.PointBrush(K_3), mpx0)
                            End If
                        End While
                    Else
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx0(0).X = mpx(PointIndex).X - k
                                mpx0(0).Y = mpx(PointIndex).Y
                                mpx0(1).X = mpx(PointIndex).X
                                mpx0(1).Y = mpx0(0).Y + k
                                mpx0(2).X = mpx(PointIndex).X + k
                                mpx0(2).Y = mpx0(0).Y
                                mpx0(3).X = mpx0(1).X
                                mpx0(3).Y = mpx0(2).Y - k
                                gtemp.DrawPolygon(Me.pensFill(K_3), mpx0)
                            End If
                        End While
                    End If
                ElseIf PointType(K_3) = 4 Then '三角形(上)
                    K_2 = CInt(8.0F + pens(K_3).Width)
                    k = K_2 \ 2
                    If FillColor(K_3) Then
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx1(0).X = mpx(PointIndex).X - k
                                mpx1(0).Y = mpx(PointIndex).Y + k
                                mpx1(1).X = mpx(PointIndex).X + k
                                mpx1(1).Y = mpx1(0).Y
                                mpx1(2).X = mpx(PointIndex).X
                                mpx1(2).Y = mpx(PointIndex).Y - k
                                gtemp.FillPolygon(Me.PointBrush(K_3), mpx1)
                            End If
                        End While
                    Else
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx1(0).X = mpx(PointIndex).X - k
                                mpx1(0).Y = mpx(PointIndex).Y + k
                                mpx1(1).X = mpx(PointIndex).X + k
                                mpx1(1).Y = mpx1(0).Y
                                mpx1(2).X = mpx(PointIndex).X
                                mpx1(2).Y = mpx(PointIndex).Y - k
                                gtemp.DrawPolygon(Me.pensFill(K_3), mpx1)
                            End If
                        End While
                    End If
                ElseIf PointType(K_3) = 5 Then ' 三角形(下)
                    K_2 = CInt(8.0F + pens(K_3).Width)
                    k = K_2 \ 2
                    If FillColor(K_3) Then
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx1(0).X = mpx(PointIndex).X - k
                                mpx1(0).Y = mpx(PointIndex).Y - k
                                mpx1(1).X = mpx(PointIndex).X + k
                                mpx1(1).Y = mpx1(0).Y
                                mpx1(2).X = mpx(PointIndex).X
                                mpx1(2).Y = mpx(PointIndex).Y + k
                                gtemp.FillPolygon(Me.PointBrush(K_3), mpx1)
                            End If
                        End While
                    Else
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx1(0).X = mpx(PointIndex).X - k
                                mpx1(0).Y = mpx(PointIndex).Y - k
                                mpx1(1).X = mpx(PointIndex).X + k
                                mpx1(1).Y = mpx1(0).Y
                                mpx1(2).X = mpx(PointIndex).X
                                mpx1(2).Y = mpx(PointIndex).Y + k
                                gtemp.DrawPolygon(Me.pensFill(K_3), mpx1)
                            End If
                        End While
                    End If
                ElseIf PointType(K_3) = 6 Then '三角形(右)
                    K_2 = CInt(8.0F + pens(K_3).Width)
                    k = K_2 \ 2
                    If FillColor(K_3) Then
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx1(0).X = mpx(PointIndex).X - k
                                mpx1(0).Y = mpx(PointIndex).Y - k
                                mpx1(1).X = mpx1(0).X
                                mpx1(1).Y = mpx(PointIndex).Y + k
                                mpx1(2).X = mpx(PointIndex).X + k
                                mpx1(2).Y = mpx(PointIndex).Y
                                gtemp.FillPolygon(Me.PointBrush(K_3), mpx1)
                            End If
                        End While
                    Else
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx1(0).X = mpx(PointIndex).X - k
                                mpx1(0).Y = mpx(PointIndex).Y - k
                                mpx1(1).X = mpx1(0).X
                                mpx1(1).Y = mpx(PointIndex).Y + k
                                mpx1(2).X = mpx(PointIndex).X + k
                                mpx1(2).Y = mpx(PointIndex).Y
                                gtemp.DrawPolygon(Me.pensFill(K_3), mpx1)
                            End If
                        End While
                    End If
                ElseIf PointType(K_3) = 7 Then '三角形(左)
                    K_2 = CInt(8.0F + pens(K_3).Width)
                    k = K_2 \ 2
                    If FillColor(K_3) Then
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx1(0).X = mpx(PointIndex).X - k
                                mpx1(0).Y = mpx(PointIndex).Y
                                mpx1(1).X = mpx(PointIndex).X + k
                                mpx1(1).Y = mpx(PointIndex).Y + k
                                mpx1(2).X = mpx1(1).X
                                mpx1(2).Y = mpx(PointIndex).Y - k
                                gtemp.FillPolygon(Me.PointBrush(K_3), mpx1)
                            End If
                        End While
                    Else
                        While PointIndex > 0
                            PointIndex -= 1
                            If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                                Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                                mpx1(0).X = mpx(PointIndex).X - k
                                mpx1(0).Y = mpx(PointIndex).Y
                                mpx1(1).X = mpx(PointIndex).X + k
                                mpx1(1).Y = mpx(PointIndex).Y + k
                                mpx1(2).X = mpx1(1).X
                                mpx1(2).Y = mpx(PointIndex).Y - k
                                gtemp.DrawPolygon(Me.pensFill(K_3), mpx1)
                            End If
                        End While
                    End If
                ElseIf PointType(K_3) = 8 Then '加号
                    TempPen = New Pen(Me.PointBrush(K_3), Me.pens(K_3).Width)
                    K_2 = CInt(Me.pens(K_3).Width + 2.0F)
                    While PointIndex > 0
                        PointIndex -= 1
                        If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                            Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                            mpx1(0).X = mpx(PointIndex).X - K_2
                            mpx1(0).Y = mpx(PointIndex).Y
                            mpx1(1).X = mpx(PointIndex).X + K_2
                            mpx1(1).Y = mpx(PointIndex).Y
                            gtemp.DrawLine(TempPen, mpx1(0), mpx1(1))
                            mpx1(0).X = mpx(PointIndex).X
                            mpx1(0).Y = mpx(PointIndex).Y - K_2
                            mpx1(1).X = mpx(PointIndex).X
                            mpx1(1).Y = mpx(PointIndex).Y + K_2
                            gtemp.DrawLine(TempPen, mpx1(0), mpx1(1))
                        End If
                    End While
                    TempPen.Dispose()
                ElseIf PointType(K_3) = 9 Then '乘号
                    TempPen = New Pen(Me.PointBrush(K_3), Me.pens(K_3).Width)
                    K_2 = CInt(Me.pens(K_3).Width + 2.0F)
                    While PointIndex > 0
                        PointIndex -= 1
                        If Abs(mpx(PointIndex).X - Pointa0.X) + Abs(mpx(PointIndex).Y - Pointa0.Y) > BigWidth Then
                            Pointa0.X = mpx(PointIndex).X : Pointa0.Y = mpx(PointIndex).Y
                            mpx1(0).X = mpx(PointIndex).X - K_2
                            mpx1(0).Y = mpx(PointIndex).Y - K_2
                            mpx1(1).X = mpx(PointIndex).X + K_2
                            mpx1(1).Y = mpx(PointIndex).Y + K_2
                            gtemp.DrawLine(TempPen, mpx1(0), mpx1(1))
                            mpx1(0).Y = mpx1(1).Y
                            mpx1(1).Y = mpx(PointIndex).Y - K_2
                            gtemp.DrawLine(TempPen, mpx1(0), mpx1(1))
                        End If
                    End While
                    TempPen.Dispose()
                ElseIf PointType(K_3) = 10 Then
                    K_2 = CInt(5.0F + pens(K_3).Width)
                    k = K_2 \ 2
                    If FillColor(K_3) Then
                        While PointIndex > 0
                            PointIndex -= 1
                            gtemp.FillEllipse(Me.PointBrush(K_3), mpx(PointIndex).X - k, mpx(PointIndex).Y - k, K_2, K_2)
                        End While
                    Else
                        While PointIndex > 0
                            PointIndex -= 1
                            gtemp.DrawEllipse(Me.pensFill(K_3), mpx(PointIndex).X - k, mpx(PointIndex).Y - k, K_2, K_2)
                        End While
                    End If
                End If

            End If
        End While

        ' Cartesian only: the inner bitmap is pasted with its top-left corner at (GraH, GraW -
        ' GraEy); polar curves are already on the main image.
        If Not Me.PolorCoor Then MyGra.DrawImage(Btemp, GraH, GraW - GraEy, K_1, GraEy)
        If gtemp IsNot MyGra Then gtemp.Dispose()
        Btemp.Dispose()

        ' Stored for the mouse readout and the zoom confirmation.
        Me.PointMin(0) = GraH : Me.PointMin(1) = GraW : Me.PointMax(0) = K_1 : Me.PointMax(1) = GraEy
        K_1 = Me.xk.Length - 1 : K_2 = Me.yk.Length - 1
        ReDim x_axis(K_1) : ReDim y_axis(K_2)
        If Me.PolorCoor Then

            SS.Alignment = StringAlignment.Center
            If Me.TitleName <> "" Then MyGra.DrawString(Me.TitleName, TitleFont, Brushes.Black, GraH, 10, SS)

            ' One ring per y tick interval, with Ex as the pixel gap between rings; a radius of
            ' 148 with 5 ticks gives 37 px rings.
            K_2 = Me.yk.Length : K_2 -= 1 '每格间隔K
            Ex = (1.0 * GraEy) / K_2
            Ey = 0.0      '直接作为距离圆点的距离
            If Me.IsGrids Then
                Dim GridPen As New Pen(New SolidBrush(Color.FromArgb(0, 0, 0)), 1.0F)
                GridPen.DashStyle = DashStyle.Custom
                GridPen.DashPattern = New Single() {1.0F, 2.0F}
                For L = 1 To K_2
                    Ey += Ex
                    k = CInt(Ey)
                    MyGra.DrawEllipse(GridPen, GraH - k, GraW - k, k + k, k + k)
                Next
                Ey = 0.0 : n = 0
                mpx1(0).X = GraH : mpx1(0).Y = GraW
                ' Eight spokes at 45° steps (0 to 315), each labelled in degrees at its outer end.
                While n < 331
                    ex0 = Sin(Ey)
                    Pointa0.X = CInt(GraEy * ex0 + GraH)
                    ex0 = Cos(Ey)
                    Pointa0.Y = CInt(GraEy * (ex0) + GraW)

                    MyGra.DrawLine(GridPen, Pointa0, mpx1(0))
                    MyGra.DrawString(n.ToString & "°", Me.Font, Brushes.Black, Pointa0)
                    Ey += Math.PI / 4
                    n += 45
                End While
                GridPen.Dispose()
            End If
            SS.Alignment = StringAlignment.Far
            ' The radial scale is a vertical axis 10 px left of the circle. Each tick label
            ' appears both above and below the centre, since the radius is the same in both
            ' directions, and yk(0) sits level with the centre.
            GraH = GraH - GraEy - 10
            K_1 = GraH - 7
            ex0 = GraW
            Ey = ex0
            For L = 1 To K_2
                Ey += Ex : ex0 -= Ex
                Pointa0.X = GraH : Pointa0.Y = CInt(Ey)
                MyGra.DrawLine(Drawing.Pens.Black, Pointa0.X, Pointa0.Y, Pointa0.X - 5, Pointa0.Y)
                MyGra.DrawString(yk(L), Me.Font, Brushes.Black, K_1, Pointa0.Y - 5, SS)
                Pointa0.Y = CInt(ex0)
                MyGra.DrawLine(Drawing.Pens.Black, Pointa0.X, Pointa0.Y, Pointa0.X - 5, Pointa0.Y)
                MyGra.DrawString(yk(L), Me.Font, Brushes.Black, K_1, Pointa0.Y - 5, SS)
            Next
            MyGra.DrawLine(Drawing.Pens.Black, GraH, GraW, GraH - 5, GraW)
            MyGra.DrawString(yk(0), Me.Font, Brushes.Black, K_1, GraW - 5, SS)
            ' Vertical scale line from the lowest to the highest mark.
            MyGra.DrawLine(Drawing.Pens.Black, Pointa0.X, CInt(Ey), Pointa0.X, CInt(ex0))
            ' The y name is drawn on a small bitmap sized to its measured text plus 1 px, then
            ' pasted after a translation and a 270° rotation, so it reads bottom to top. The
            ' half-width offset centres it on the target height.
            SP = CType(MyGra.MeasureString(Me.y_aiName, Me.Y_axis_Font), PointF)
            SP.X += 1 : SP.Y += 1
            CurveW = CInt(SP.Y) : K_1 = CInt(SP.X)
            Btemp = New Bitmap(K_1, CurveW) : gtemp = Graphics.FromImage(Btemp)
            gtemp.DrawString(Me.y_aiName, Me.Y_axis_Font, Brushes.Black, 0, 0)
            MyGra.TranslateTransform(5, GraW + K_1 \ 2)
            MyGra.RotateTransform(270)
            MyGra.DrawImage(Btemp, 0, 0, K_1, CurveW)
            gtemp.Dispose() : Btemp.Dispose() : MyGra.Dispose()

            ' The old image is disposed only after the picture box holds the new one, so the
            ' control never refers to a disposed image.
            Dim OldImage As Image = Me.PictureBox_Plot.Image
            Me.PictureBox_Plot.Image = TempBitmap
            If OldImage IsNot Nothing Then OldImage.Dispose()

        Else

            '保存每个刻度值所在x轴的坐标，下面用到
            For n = 0 To K_1
                ' Pixel position of every tick; the first tick sits on the plot area's left or
                ' bottom edge.
                x_axis(n) = CInt((Me.x_Value(n) - Me.x_Value(0)) * Ex + GraH)
            Next

            For n = 0 To K_2
                y_axis(n) = CInt(GraW - (Me.y_Value(n) - Me.y_Value(0)) * Ey)
            Next

            ' The x axis is drawn at height L and the y axis at column K_3. By default each sits
            ' at the first tick; otherwise the value set by the user is mapped through the same
            ' scale, which may land outside the plot area.
            If Me.Axis_Y_PositionIsDefault Then
                K_3 = x_axis(0)
            Else
                K_3 = CInt(GraH + (Me.Axis_Y_Position - Me.x_Value(0)) * Ex)
            End If
            If Me.Axis_X_PositionIsDefault Then
                L = y_axis(0)
            Else
                L = CInt(GraW - (Me.Axis_X_Position - Me.y_Value(0)) * Ey)
            End If


            SS.Alignment = StringAlignment.Center
            MyGra.DrawLine(Drawing.Pens.Black, x_axis(0), L, x_axis(K_1), L)
            MyGra.DrawLine(Drawing.Pens.Black, K_3, y_axis(0), K_3, y_axis(K_2))

            ' Major ticks are 5 px long with labels centred 10 px below; a 3 px minor tick sits
            ' halfway between neighbours.
            For n = 0 To K_1 - 1
                k = (x_axis(n) + x_axis(n + 1)) \ 2
                MyGra.DrawLine(Drawing.Pens.Black, x_axis(n), L + 5, x_axis(n), L)
                MyGra.DrawLine(Drawing.Pens.Black, k, L + 3, k, L)
                MyGra.DrawString(Me.xk(n), Me.Font, Brushes.Black, x_axis(n), L + 10, SS)
            Next
            MyGra.DrawLine(Drawing.Pens.Black, x_axis(K_1), L + 5, x_axis(K_1), L)

            MyGra.DrawString(Me.xk(K_1), Me.Font, Brushes.Black, x_axis(K_1), L + 10, SS)

            SS.Alignment = StringAlignment.Far
            ' Y labels are right-aligned 7 px left of the y axis and raised 5 px to line up with
            ' their tick.
            GraH = K_3 - 7
            For n = 0 To K_2 - 1
                k = (y_axis(n) + y_axis(n + 1)) \ 2
                MyGra.DrawLine(Drawing.Pens.Black, K_3, y_axis(n), K_3 - 5, y_axis(n))
                MyGra.DrawLine(Drawing.Pens.Black, K_3, k, K_3 - 3, k)
                MyGra.DrawString(Me.yk(n), Me.Font, Brushes.Black, GraH, y_axis(n) - 5, SS)
            Next
            MyGra.DrawLine(Drawing.Pens.Black, K_3, y_axis(K_2), K_3 - 5, y_axis(K_2))
            MyGra.DrawString(Me.yk(K_2), Me.Font, Brushes.Black, GraH, y_axis(K_2) - 5, SS)

            SS.Alignment = StringAlignment.Center

            ' Dotted grid lines, one per tick, span the full tick range in both directions.
            If Me.IsGrids Then
                Dim GridPen As New Pen(New SolidBrush(Color.FromArgb(0, 0, 0)), 1.0F)
                GridPen.DashStyle = DashStyle.Custom
                GridPen.DashPattern = New Single() {1.0F, 2.0F}

                K_3 = y_axis(0) : L = y_axis(K_2)
                For n = 0 To K_1 : MyGra.DrawLine(GridPen, x_axis(n), K_3, x_axis(n), L) : Next
                K_3 = x_axis(0) : L = x_axis(K_1)
                For n = 0 To K_2 : MyGra.DrawLine(GridPen, K_3, y_axis(n), L, y_axis(n)) : Next
                GridPen.Dispose()
            End If

            ' The x name is centred under the x range 20 px below the bottom edge, and the title
            ' is centred above it at the top.
            n = Me.xk.Length - 1
            K_3 = (x_axis(n) + x_axis(0)) \ 2
            MyGra.DrawString(Me.x_aisName, Me.X_axis_Font, Brushes.Black, K_3, y_axis(0) + 20, SS)
            If Me.TitleName <> "" Then MyGra.DrawString(Me.TitleName, TitleFont, Brushes.Black, K_3, 10, SS)

            n = Me.yk.Length - 1
            L = (y_axis(n) + y_axis(0)) \ 2
            SS.FormatFlags = StringFormatFlags.DirectionVertical
            SP = CType(MyGra.MeasureString(Me.y_aiName, Me.Y_axis_Font), PointF)
            SP.X += 1 : SP.Y += 1
            CurveW = CInt(SP.Y) : K_1 = CInt(SP.X)

            Btemp = New Bitmap(K_1, CurveW) : gtemp = Graphics.FromImage(Btemp)
            gtemp.DrawString(Me.y_aiName, Me.Y_axis_Font, Brushes.Black, 0, 0)
            ' Same rotation as in polar mode, with the y name 20 px from the left edge and centred
            ' on the y range.
            MyGra.TranslateTransform(20, L + K_1 \ 2)  '这两步很重要
            MyGra.RotateTransform(270)
            MyGra.DrawImage(Btemp, 0, 0, K_1, CurveW)
            gtemp.Dispose() : Btemp.Dispose() : MyGra.Dispose()

            Dim OldImage As Image = Me.PictureBox_Plot.Image
            Me.PictureBox_Plot.Image = TempBitmap
            If OldImage IsNot Nothing Then OldImage.Dispose()
        End If

    End Sub


    ''' <summary>
    ''' 颜色 sits directly under the curve item, so one OwnerItem step reaches it. Only the line pen's
    ''' colour changes; markers keep their own brush.
    ''' </summary>
    Private Sub Color_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim Myitem As ToolStripMenuItem = sender.OwnerItem

        Dim MyColor As New ColorDialog
        If MyColor.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim t As Integer = Me.GetIndex(Myitem)
            Me.pens(t).Color = MyColor.Color
            Me.Plot()
        End If

    End Sub

    ''' <summary>
    ''' The new name replaces both the menu text and PlotName, and GetIndex runs after the rename,
    ''' so it finds the item by its new text. The legend width is then measured again over every
    ''' name, because the renamed curve may have been the widest.
    ''' </summary>
    Private Sub Name_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Myitem As ToolStripMenuItem = sender.OwnerItem
        Dim NewTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim nametemp As String = InputBox("", , Myitem.Text)
        If nametemp <> Myitem.Text And nametemp <> "" Then
            Myitem.Text = nametemp
            Dim index As Integer = Me.GetIndex(Myitem)
            Me.PlotName(index) = nametemp
            Dim G As Graphics = Me.PictureBox_Plot.CreateGraphics
            Me.CurveNameLength = 0
            For Each nametemp In Me.PlotName
                index = CInt(G.MeasureString(nametemp, Me.Font).Width)
                If index > Me.CurveNameLength Then Me.CurveNameLength = index
            Next
            G.Dispose()
            Me.Plot()
        End If
        Me.TopMost = NewTopMost
    End Sub


    ''' <summary>
    ''' Switches between straight segments and the smoothed curve. The label always names the mode
    ''' the next click selects (折线 straight, 曲线 smoothed).
    ''' </summary>
    Private Sub LineType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Myitem As ToolStripMenuItem = sender.OwnerItem

        Dim Myindex As Integer = Me.GetIndex(Myitem)
        Me.IsCourv(Myindex) = Not Me.IsCourv(Myindex)
        If sender.text = "折线" Then
            sender.text = "曲线"
        Else
            sender.text = "折线"
        End If
        Me.Plot()
    End Sub

    ''' <summary>
    ''' Assigning the text to an Integer rounds decimals (2.5 becomes 2) and throws on non-numbers,
    ''' which leaves the width unchanged. Widths outside 1 to 72, or equal to the current one, are
    ''' ignored; marker sizes follow the new width.
    ''' </summary>
    Private Sub LineWidth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Myitem As ToolStripMenuItem = sender.OwnerItem

        Dim NewTopMost As Boolean = Me.TopMost
        Me.TopMost = False

        Dim Myindex As Integer = Me.GetIndex(Myitem)
        Dim nametemp As String = InputBox("请输入线宽(1-72)的数值", "线宽", Me.pens(Myindex).Width.ToString).Replace(" ", "")
        If nametemp <> "" Then
            Dim LW As Integer
            Try
                LW = nametemp
                If LW < 1 Or LW > 72 Or LW = Me.pens(Myindex).Width Then Me.TopMost = NewTopMost : Exit Sub
            Catch ex As Exception
                Me.TopMost = NewTopMost
                Exit Sub
            End Try
            Me.pens(Myindex).Width = LW
            Me.Plot()
        End If
        Me.TopMost = NewTopMost
    End Sub


    ''' <summary>
    ''' Returns the curve number for a curve's menu item by matching its text against the menu items
    ''' from index 8 on, so item 8 is curve 0. This depends on eight fixed items coming first and on
    ''' FormPlot_Load appending curve items in curve order. With duplicate names the first match
    ''' wins, and no match gives 0.
    ''' </summary>
    Private Function GetIndex(ByVal f1) As Integer

        Dim Curve As String = f1.text, j As Integer
        For j = 8 To Me.ContextMenuStrip1.Items.Count - 1
            If Me.ContextMenuStrip1.Items(j).Text = Curve Then GetIndex = j - 8 : Exit Function
        Next
        Return 0

    End Function


    ''' <summary>
    ''' Also runs on a double-click on the picture. In zoom-selection mode (Button_Max disabled) the
    ''' clean snapshot in BitImage is saved instead of the image with blue guide lines. The format
    ''' follows the lower-cased file-name ending, and any ending not listed is written as TIFF.
    ''' </summary>
    Private Sub 保存ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox_Plot.DoubleClick, 图片ToolStripMenuItem.Click
        Dim saveF As New SaveFileDialog
        ' The default name combines the date with the tick count, so repeated saves get different
        ' names.
        saveF.FileName = "Plot_" & Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Environment.TickCount.ToString
        saveF.Filter = "*.png|*.png|*.jpeg,*jpg|*.jpeg|*.bmp|*.bmp|*.tiff|*.tiff|*.wmf|*.wmf|*.MemoryBmp|*.MemoryBmp|*.Emf|*.Emf|*.Exif|*.Exif"
        If saveF.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Picture As Bitmap

            If Me.Button_Max.Enabled = False Then
                Picture = Me.BitImage
            Else
                Picture = Me.PictureBox_Plot.Image
            End If

            Try
                If saveF.FileName.ToLower.EndsWith("jpeg") Then
                    Picture.Save(saveF.FileName, Drawing.Imaging.ImageFormat.Jpeg)
                ElseIf saveF.FileName.ToLower.EndsWith("bmp") Then
                    Picture.Save(saveF.FileName, Drawing.Imaging.ImageFormat.Bmp)
                ElseIf saveF.FileName.ToLower.EndsWith("png") Then
                    Picture.Save(saveF.FileName, Drawing.Imaging.ImageFormat.Png)
                ElseIf saveF.FileName.ToLower.EndsWith("wmf") Then
                    Picture.Save(saveF.FileName, Drawing.Imaging.ImageFormat.Wmf)
                ElseIf saveF.FileName.ToLower.EndsWith("exif") Then
                    Picture.Save(saveF.FileName, Drawing.Imaging.ImageFormat.Exif)
                ElseIf saveF.FileName.ToLower.EndsWith("emf") Then
                    Picture.Save(saveF.FileName, Drawing.Imaging.ImageFormat.Emf)
                ElseIf saveF.FileName.ToLower.EndsWith("memorybmp") Then
                    Picture.Save(saveF.FileName, Drawing.Imaging.ImageFormat.MemoryBmp)
                Else
                    Picture.Save(saveF.FileName, Drawing.Imaging.ImageFormat.Tiff)
                End If
                FormNumber.Run_Function.GotoFileAndSelectFile(saveF.FileName)
            Catch ex As Exception
                MessageBox.Show("保存文件出错:" & ex.Message)
                Exit Sub
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Toggles the dotted grid in both Cartesian and polar mode.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Me.IsGrids = Not Me.IsGrids
        Me.Plot()
    End Sub

    Private Sub PictureBox_Plot_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Plot.MouseMove

        ' Ctrl plus the left button drags the window: the new position is the starting position
        ' plus the cursor's travel since the drag began.
        If Me.MouseLeftDown And Me.CtrlDown = True Then
            Me.Left = Me.Melocation.X + Cursor.Position.X - Me.MouseLocation.X
            Me.Top = Me.Melocation.Y + Cursor.Position.Y - Me.MouseLocation.Y
            Exit Sub
        End If

        Dim xp, yp As Double, SmallImage As Bitmap, SmallGra As Graphics
        If Me.ShowMouse Then

            Dim Sx As New Point(e.X, e.Y)

            ' Reverses Plot's mapping with the geometry saved in PointMin and PointMax. With left
            ' edge 79, width 431 and x ticks -4 to 12, X = 294 gives (215 × 16) / 431 − 4 ≈ 3.98.
            ' For y, PointMin(1) − Y makes upward positive.
            xp = ((Sx.X - Me.PointMin(0)) * (Me.x_Value(Me.x_Value.Length - 1) - Me.x_Value(0))) / Me.PointMax(0) + Me.x_Value(0)
            yp = ((Me.PointMin(1) - Sx.Y) * (Me.y_Value(Me.y_Value.Length - 1) - Me.y_Value(0))) / Me.PointMax(1) + Me.y_Value(0)
            Me.Label_showpoint.Left = Sx.X
            Me.Label_showpoint.Top = Sx.Y + 24
            Me.Label_showpoint.Text = xp.ToString & "," & yp.ToString
        End If
        ' In selection mode, until the second corner is set, each move redraws a copy of the
        ' snapshot with blue cross-hairs at the cursor. Once the first corner is set, the
        ' rectangle from it to the cursor is drawn too.
        If Me.Button_Max.Enabled = False AndAlso Me.Point2.X = -1 Then

            SmallImage = New Bitmap(Me.BitImage)
            SmallGra = Graphics.FromImage(SmallImage)
            SmallGra.DrawLine(Drawing.Pens.Blue, 0, e.Y, SmallImage.Width, e.Y)
            SmallGra.DrawLine(Drawing.Pens.Blue, e.X, 0, e.X, SmallImage.Height)
            If Point1.X <> -1 Then
                SmallGra.DrawLine(Drawing.Pens.Blue, Point1.X, e.Y, Point1.X, Point1.Y)
                SmallGra.DrawLine(Drawing.Pens.Blue, e.X, e.Y, e.X, Point1.Y)
                SmallGra.DrawLine(Drawing.Pens.Blue, Point1.X, e.Y, e.X, e.Y)
                SmallGra.DrawLine(Drawing.Pens.Blue, Point1.X, Point1.Y, e.X, Point1.Y)
            End If
            SmallGra.Dispose()
            Dim OldImage As Image = Me.PictureBox_Plot.Image
            Me.PictureBox_Plot.Image = SmallImage
            If OldImage IsNot Nothing Then OldImage.Dispose()
        End If

        Dim TempK As Integer
        ' Edge resize, with the cursor shape set by MouseDown. Each move adds the cursor's travel
        ' since the last applied step to the width or height, and refuses steps that would leave
        ' 50 px or less. CursorPoint advances only on an applied step, so a refused step's travel
        ' carries over.
        If Cursors.SizeWE Is sender.Cursor Then
            TempK = Cursor.Position.X - CursorPoint.X
            TempK += Me.Width
            If TempK > 50 Then
                Me.Width = TempK
                CursorPoint.X = Cursor.Position.X
            End If
        ElseIf Cursors.SizeNS Is sender.Cursor Then
            TempK = Cursor.Position.Y - CursorPoint.Y
            TempK += Me.Height
            If TempK > 50 Then
                Me.Height = TempK
                CursorPoint.Y = Cursor.Position.Y
            End If

        Else
            ' When the cursor's picture-box x is within 7 px of the form width, or its y within 47
            ' px of the form height, SizeAll is shown as a resize hint and the previous cursor is
            ' kept. Leaving that zone restores the kept cursor.
            If sender.PointToClient(Cursor.Position).X + 7 > Me.Width Then
                If sender.Cursor IsNot Cursors.SizeAll Then

                    OldCursor = sender.Cursor
                    sender.Cursor = Cursors.SizeAll

                End If
            ElseIf sender.PointToClient(Cursor.Position).y + 47 > Me.Height Then
                If sender.Cursor IsNot Cursors.SizeAll Then
                    OldCursor = sender.Cursor
                    sender.Cursor = Cursors.SizeAll
                End If
            Else
                If sender.Cursor Is Cursors.SizeAll Or sender.Cursor Is Cursors.SizeWE Or sender.Cursor Is Cursors.SizeNS Then sender.Cursor = OldCursor
            End If
        End If


    End Sub

    ''' <summary>
    ''' Toggles the coordinate readout label and swaps the item's text and tip to offer the opposite
    ''' action.
    ''' </summary>
    Private Sub 启用ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 启用ToolStripMenuItem.Click
        If Me.ShowMouse = False Then
            Me.ShowMouse = True
            Me.Label_showpoint.Show()
            Me.Label_showpoint.Text = ""
            Me.启用ToolStripMenuItem.Text = "取消(示点)"
            Me.启用ToolStripMenuItem.ToolTipText = "取消鼠标移动时显示坐标值的功能."
        Else
            Me.ShowMouse = False
            Me.Label_showpoint.Hide()
            Me.启用ToolStripMenuItem.Text = "示点"
            Me.启用ToolStripMenuItem.ToolTipText = "开启鼠标移动时显示坐标值的功能."
        End If
    End Sub

    ''' <summary>
    ''' Copies the readout as last shown, that is, for the last mouse position over the picture.
    ''' </summary>
    Private Sub 取值ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 取值ToolStripMenuItem.Click
        Clipboard.SetText(Me.Label_showpoint.Text)
        MessageBox.Show("已经复制[" & Me.Label_showpoint.Text & "]到剪贴板!", "复制坐标值")
    End Sub

    ''' <summary>
    ''' Horizontal line at the height where the context menu was opened, drawn on a copy of the
    ''' current image; the next Plot call replaces it.
    ''' </summary>
    Private Sub 绘水平直线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘水平直线ToolStripMenuItem.Click
        Dim SmallImage As New Bitmap(Me.PictureBox_Plot.Image)
        Dim SmallGra As Graphics = Graphics.FromImage(SmallImage)
        Dim Sx As Point = Me.PictureBox_Plot.PointToClient(Me.Mouse_Position)
        SmallGra.DrawLine(Drawing.Pens.Black, 40, Sx.Y, Me.PictureBox_Plot.Width - 25, Sx.Y)
        Me.PictureBox_Plot.Image = SmallImage
    End Sub

    ''' <summary>
    ''' Vertical line at the column where the context menu was opened; like the horizontal line, it
    ''' lasts until the next Plot.
    ''' </summary>
    Private Sub 绘垂直直线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘垂直直线ToolStripMenuItem.Click
        Dim SmallImage As New Bitmap(Me.PictureBox_Plot.Image)
        Dim SmallGra As Graphics = Graphics.FromImage(SmallImage)
        Dim Sx As Point = Me.PictureBox_Plot.PointToClient(Me.Mouse_Position)
        SmallGra.DrawLine(Drawing.Pens.Black, Sx.X, 25, Sx.X, Me.PictureBox_Plot.Height - 25)
        Me.PictureBox_Plot.Image = SmallImage

    End Sub

    ''' <summary>
    ''' Records the cursor's screen position when the menu opens, before the cursor moves onto a
    ''' menu item.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        Me.Mouse_Position.Y = Cursor.Position.Y
        Me.Mouse_Position.X = Cursor.Position.X

    End Sub

    ''' <summary>
    ''' Draws both the vertical and horizontal lines through the point where the menu opened.
    ''' </summary>
    Private Sub 绘XY轴直线ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 绘XY轴直线ToolStripMenuItem.Click
        Dim SmallImage As New Bitmap(Me.PictureBox_Plot.Image)
        Dim SmallGra As Graphics = Graphics.FromImage(SmallImage)
        Dim Sx As Point = Me.PictureBox_Plot.PointToClient(Me.Mouse_Position)
        SmallGra.DrawLine(Drawing.Pens.Black, Sx.X, 25, Sx.X, Me.PictureBox_Plot.Height - 25)
        SmallGra.DrawLine(Drawing.Pens.Black, 40, Sx.Y, Me.PictureBox_Plot.Width - 25, Sx.Y)
        Me.PictureBox_Plot.Image = SmallImage
    End Sub

    Private Sub Button_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Close.Click
        Me.Close()
    End Sub

    Private Sub Button_Min_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Min.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' After default hit-testing, a WM_NCHITTEST (&amp;H84) answer of HTCLIENT (1) becomes
    ''' HTCAPTION (2), so pressing on the form's own client area drags the window like a title bar.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Msg = &H84 And m.Result = 1 Then
            m.Result = 2
        End If
    End Sub

    Private Sub Button_Max_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Max.Click
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub

    ''' <summary>
    ''' Any text that differs from the current x name, empty included, is taken and drawn.
    ''' </summary>
    Private Sub 名称ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 名称ToolStripMenuItem.Click

        Dim NewTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBox("请在下面输入文本", "X轴名称", Me.x_aisName)
        If s <> Me.x_aisName Then
            Me.x_aisName = s
            Plot()
        End If
        Me.TopMost = NewTopMost

    End Sub

    ''' <summary>
    ''' Y-axis counterpart of the x name prompt; the rotated name is rebuilt by the next Plot.
    ''' </summary>
    Private Sub 名称ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 名称ToolStripMenuItem1.Click
        Dim NewTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBox("请在下面输入文本", "Y轴名称", Me.y_aiName)
        If s <> Me.y_aiName Then
            Me.y_aiName = s
            Plot()
        End If
        Me.TopMost = NewTopMost
    End Sub

    Private Sub 字体ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 字体ToolStripMenuItem.Click
        SetFont(Me.X_axis_Font)

    End Sub

    ''' <summary>
    ''' Takes the font field ByRef so the chosen font replaces only that field. The dialog starts on
    ''' the current font, and a cancel changes nothing.
    ''' </summary>
    Private Sub SetFont(ByRef obj As Font)
        Dim fontDialog As New FontDialog
        fontDialog.Font = obj
        If fontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            obj = fontDialog.Font
            Me.Plot()
        End If
    End Sub

    Private Sub 字体ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 字体ToolStripMenuItem1.Click
        SetFont(Me.Y_axis_Font)
    End Sub

    ''' <summary>
    ''' Input made only of spaces clears the title, and Plot draws no title when it is empty.
    ''' </summary>
    Private Sub 文本ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 文本ToolStripMenuItem.Click
        Dim NewTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim s As String = InputBox("", "标题", Me.TitleName)
        If s.Replace(" ", "") = "" Then s = ""
        If s <> Me.TitleName Then
            Me.TitleName = s
            Plot()
        End If
        Me.TopMost = NewTopMost

    End Sub

    Private Sub 字体ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 字体ToolStripMenuItem2.Click
        SetFont(Me.TitleFont)
    End Sub

    ''' <summary>
    ''' Switching to polar disables what depends on the Cartesian pixel mapping: value readout and
    ''' copy, zoom selection and axis placement. It also turns an active readout off; switching back
    ''' restores these items.
    ''' </summary>
    Private Sub 极坐标ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 极坐标ToolStripMenuItem.Click
        Me.PolorCoor = Not Me.PolorCoor
        If Me.PolorCoor Then
            Me.取值ToolStripMenuItem.Enabled = False
            Me.极坐标ToolStripMenuItem.Text = "横纵坐标"
            Me.启用ToolStripMenuItem.Enabled = False
            Me.ToolStripMenuItem4.Enabled = False
            Me.位置ToolStripMenuItem.Visible = False
            Me.位置ToolStripMenuItem1.Visible = False
            If Me.ShowMouse Then 启用ToolStripMenuItem_Click(Nothing, Nothing)
            Me.ToolStripMenuItem3.Visible = False
        Else
            Me.位置ToolStripMenuItem.Visible = True
            Me.位置ToolStripMenuItem1.Visible = True
            Me.极坐标ToolStripMenuItem.Text = "极坐标"
            Me.启用ToolStripMenuItem.Enabled = True
            Me.取值ToolStripMenuItem.Enabled = True
            Me.ToolStripMenuItem4.Enabled = True
            Me.ToolStripMenuItem3.Visible = True
        End If
        Me.Plot()
    End Sub

    ''' <summary>
    ''' A step that would need more than 30 ticks makes SetCoordinateObj return False and leaves the
    ''' axis unchanged. On success the widest label is measured again, since the left margin depends
    ''' on it. Ticks are placed automatically, so a start value set earlier is dropped.
    ''' </summary>
    Private Sub 间距ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 间距ToolStripMenuItem.Click
        Dim NewTopMost As Boolean = Me.TopMost, Myvalue As String, Mydouble As Double

        Me.TopMost = False
        ' The suggested value is the current step, the gap between the first two ticks.
        Myvalue = InputBox("输入每个刻度的间隔值", "间隔", Me.y_Value(1) - Me.y_Value(0))
        Mydouble = 0.0
        Try
            Mydouble = CDbl(Myvalue)
        Catch ex As Exception
            MessageBox.Show("输入数据有误:" & ex.Message)
            Me.TopMost = NewTopMost
            Exit Sub
        End Try
        If Me.SetCoordinateObj(Me.Max_Y, Me.Min_y, Me.y_Value, Me.yk, Mydouble) = True Then
            Me.y_Length = Nothing
            Dim G As Graphics = Me.PictureBox_Plot.CreateGraphics
            For Each Myvalue In Me.yk
                Mydouble = CInt(G.MeasureString(Myvalue, Me.Font).Width)
                If Mydouble > Me.y_Length Then Me.y_Length = Mydouble
            Next
            G.Dispose()
            Me.Plot()
        End If
        Me.TopMost = NewTopMost
    End Sub

    ''' <summary>
    ''' Keeps the current step and starts the ticks at the entered value, which must not lie above
    ''' Min_y; an entry of 0 means automatic placement.
    ''' </summary>
    Private Sub 起始ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 起始ToolStripMenuItem.Click
        Dim NewTopMost As Boolean = Me.TopMost, Myvalue As String, Mydouble As Double

        Me.TopMost = False
        Myvalue = InputBox("输入起始值", "起始", Me.yk(0))
        Mydouble = 0.0
        Try
            Mydouble = CDbl(Myvalue)
        Catch ex As Exception
            MessageBox.Show("输入数据有误:" & ex.Message)
            Me.TopMost = NewTopMost
            Exit Sub
        End Try
        Me.TopMost = NewTopMost
        If Me.SetCoordinateObj(Me.Max_Y, Me.Min_y, Me.y_Value, Me.yk, Me.y_Value(1) - Me.y_Value(0), Mydouble) = True Then
            Me.y_Length = Nothing
            Dim G As Graphics = Me.PictureBox_Plot.CreateGraphics
            For Each Myvalue In Me.yk
                Mydouble = CInt(G.MeasureString(Myvalue, Me.Font).Width)
                If Mydouble > Me.y_Length Then Me.y_Length = Mydouble
            Next
            G.Dispose()
            Me.Plot()
        End If
    End Sub

    ''' <summary>
    ''' Replaces only the y label texts; tick values and positions stay. The count must equal the
    ''' current number of ticks, and on a mismatch the user may retry with the previous input shown
    ''' again. Empty input ends without change.
    ''' </summary>
    Private Sub 刻度值ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 刻度值ToolStripMenuItem.Click
        Dim NewTopMost As Boolean = Me.TopMost
        Dim Mystring As String = ""
        Me.TopMost = False
        While True
            Mystring = InputBox("输入" & Me.yk.Length.ToString & "刻度,每个刻度以逗号分隔", "刻度值", Mystring)
            If Mystring = "" Then
                Exit While
            Else
                Dim Mys() As String = Mystring.Split(","), k As Integer = Mys.Length
                If Mys.Length <> Me.yk.Length Then
                    If MessageBox.Show("必须输入" & Me.yk.Length.ToString & "个刻度,是否重新输入", "输入有误", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                        Exit While
                    End If
                Else

                    Dim G As Graphics = Me.PictureBox_Plot.CreateGraphics
                    Dim l As Integer
                    ' The left margin follows the new labels, so their widths are measured again.
                    Me.y_Length = Nothing

                    While k > 0
                        k -= 1
                        Me.yk(k) = Mys(k)
                        l = CInt(G.MeasureString(Me.yk(k), Me.Font).Width)
                        If l > Me.y_Length Then Me.y_Length = l
                    End While
                    G.Dispose()
                    Me.Plot()
                    Exit While

                End If
            End If

        End While
        Me.TopMost = NewTopMost
    End Sub

    ''' <summary>
    ''' X counterpart of the y step prompt; x labels don't affect the left margin, so nothing is
    ''' measured again.
    ''' </summary>
    Private Sub 间距ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 间距ToolStripMenuItem1.Click
        Dim NewTopMost As Boolean = Me.TopMost, Myvalue As String, Mydouble As Double

        Me.TopMost = False
        Myvalue = InputBox("输入每个刻度的间隔值", "间隔", Me.x_Value(1) - Me.x_Value(0))
        Mydouble = 0.0
        Try
            Mydouble = CDbl(Myvalue)
        Catch ex As Exception
            MessageBox.Show("输入数据有误:" & ex.Message)
            Me.TopMost = NewTopMost
            Exit Sub
        End Try
        Me.TopMost = NewTopMost
        If Me.SetCoordinateObj(Me.Max_X, Me.Min_x, Me.x_Value, Me.xk, Mydouble) = True Then
            Me.Plot()
        End If
    End Sub

    ''' <summary>
    ''' X counterpart of the y start prompt, keeping the current x step; the start must not lie
    ''' above Min_x.
    ''' </summary>
    Private Sub 起始ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 起始ToolStripMenuItem1.Click
        Dim NewTopMost As Boolean = Me.TopMost, Myvalue As String, Mydouble As Double

        Me.TopMost = False
        Myvalue = InputBox("输入起始值", "起始", Me.xk(0))
        Mydouble = 0.0
        Try
            Mydouble = CDbl(Myvalue)
        Catch ex As Exception
            MessageBox.Show("输入数据有误:" & ex.Message)
            Me.TopMost = NewTopMost
            Exit Sub
        End Try
        Me.TopMost = NewTopMost
        If Me.SetCoordinateObj(Me.Max_X, Me.Min_x, Me.x_Value, Me.xk, Me.x_Value(1) - Me.x_Value(0), Mydouble) = True Then
            Me.Plot()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the x label texts without moving the ticks, with the same count check and retry as
    ''' the y version.
    ''' </summary>
    Private Sub 刻度值ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 刻度值ToolStripMenuItem1.Click
        Dim NewTopMost As Boolean = Me.TopMost
        Dim Mystring As String = ""
        Me.TopMost = False
        While True
            Mystring = InputBox("输入" & Me.xk.Length.ToString & "刻度,每个刻度以逗号分隔", "刻度值", Mystring)
            If Mystring = "" Then
                Exit While
            Else
                Dim Mys() As String = Mystring.Split(","), k As Integer = Mys.Length
                If Mys.Length <> Me.xk.Length Then
                    If MessageBox.Show("必须输入" & Me.xk.Length.ToString & "个刻度,是否重新输入", "输入有误", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                        Exit While
                    End If
                Else
                    While k > 0
                        k -= 1
                        Me.xk(k) = Mys(k)

                    End While
                    Me.Plot()
                    Exit While

                End If
            End If

        End While
        Me.TopMost = NewTopMost
    End Sub

    ''' <summary>
    ''' Toggles zoom-selection mode, with Button_Max.Enabled as the mode flag (disabled means
    ''' selecting). Entering copies the current image into BitImage and clears both corners. Leaving
    ''' puts the snapshot back, which removes the guide lines. While selecting, polar mode and line
    ''' drawing are disabled and 重置 is enabled; 确定 is disabled on leaving.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click

        Dim f0 As Boolean

        If Me.Button_Max.Enabled Then
            f0 = False
            Me.BitImage = New Bitmap(Me.PictureBox_Plot.Image)
            Me.Point1.X = -1 : Me.Point2.X = -1

        Else
            Me.PictureBox_Plot.Image = Me.BitImage
            Me.BitImage = Nothing
            f0 = True
        End If
        Me.Button_Max.Enabled = f0
        Me.极坐标ToolStripMenuItem.Enabled = f0
        Me.绘XY轴直线ToolStripMenuItem.Enabled = f0
        Me.绘垂直直线ToolStripMenuItem.Enabled = f0
        Me.绘水平直线ToolStripMenuItem.Enabled = f0
        If f0 Then Me.确定ToolStripMenuItem.Enabled = False
        f0 = Not f0
        Me.重置ToolStripMenuItem.Enabled = f0



    End Sub

    ''' <summary>
    ''' Clears both corners so the next two clicks select again; the old rectangle disappears at the
    ''' next mouse move.
    ''' </summary>
    Private Sub 重置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 重置ToolStripMenuItem.Click
        Point1.X = -1 : Point2.X = -1
        Me.确定ToolStripMenuItem.Enabled = False
    End Sub

    ''' <summary>
    ''' The first click in selection mode sets Point1. The second sets Point2, draws the rectangle
    ''' on a copy of the snapshot and enables 确定. Further clicks do nothing until 重置.
    ''' </summary>
    Private Sub PictureBox_Plot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox_Plot.Click
        Dim SmallImage As Bitmap, SmallGra As Graphics
        If Me.Button_Max.Enabled = False AndAlso Me.Point2.X = -1 Then
            Dim Sx As Point = Me.PictureBox_Plot.PointToClient(Cursor.Position)

            If Me.Point1.X = -1 Then
                Point1.X = Sx.X
                Point1.Y = Sx.Y
            Else
                Point2.X = Sx.X : Point2.Y = Sx.Y
                Me.确定ToolStripMenuItem.Enabled = True
                SmallImage = New Bitmap(Me.BitImage)
                SmallGra = Graphics.FromImage(SmallImage)
                If Point1.X <> -1 Then
                    SmallGra.DrawLine(Drawing.Pens.Blue, Point1.X, Point2.Y, Point1.X, Point1.Y)
                    SmallGra.DrawLine(Drawing.Pens.Blue, Point2.X, Point2.Y, Point2.X, Point1.Y)
                    SmallGra.DrawLine(Drawing.Pens.Blue, Point1.X, Point2.Y, Point2.X, Point2.Y)
                    SmallGra.DrawLine(Drawing.Pens.Blue, Point1.X, Point1.Y, Point2.X, Point1.Y)
                End If
                Me.PictureBox_Plot.Image = SmallImage
            End If
        End If
    End Sub

    Private Sub 确定ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 确定ToolStripMenuItem.Click


        ' Both corners are converted with the readout's mapping and ordered so that Sx1 and Sy1
        ' hold the larger values.
        Dim Sx1 As Double = ((Me.Point1.X - Me.PointMin(0)) * (Me.x_Value(Me.x_Value.Length - 1) - Me.x_Value(0))) / Me.PointMax(0) + Me.x_Value(0)
        Dim Sx2 As Double = ((Me.Point2.X - Me.PointMin(0)) * (Me.x_Value(Me.x_Value.Length - 1) - Me.x_Value(0))) / Me.PointMax(0) + Me.x_Value(0)
        Dim temp As Double
        If Sx1 < Sx2 Then
            temp = Sx1 : Sx1 = Sx2 : Sx2 = temp
        End If

        Dim Sy1 As Double = ((Me.PointMin(1) - Me.Point1.Y) * (Me.y_Value(Me.y_Value.Length - 1) - Me.y_Value(0))) / Me.PointMax(1) + Me.y_Value(0)
        Dim Sy2 As Double = ((Me.PointMin(1) - Me.Point2.Y) * (Me.y_Value(Me.y_Value.Length - 1) - Me.y_Value(0))) / Me.PointMax(1) + Me.y_Value(0)
        If Sy1 < Sy2 Then
            temp = Sy1 : Sy1 = Sy2 : Sy2 = temp
        End If
        ' Refuses a selection lying entirely outside the data range on either axis.
        If Sx1 < Me.Min_x Or Sx2 > Me.Max_X Or Sy1 < Me.Min_y Or Sy2 > Me.Max_Y Then
            MessageBox.Show("选区范围没有任何数据", "失败")
        Else
            Dim MyForm As New FormPlot
            MyForm.IsPlotLine = True
            ' The new window shares this window's matrix array and its Pen and Brush objects,
            ' since array elements are references; a pen change made in either window shows in
            ' both after their next redraw. Boolean and integer settings are copied.
            MyForm.Matrix_x = Me.Matrix_x : MyForm.Matrix_y = Me.Matrix_y
            ' The new window's FormPlot_Load keeps these bounds because they differ; a Max_X of
            ' exactly 0 would make it scan the data again.
            MyForm.Max_X = Sx1 : MyForm.Min_x = Sx2
            MyForm.Max_Y = Sy1 : MyForm.Min_y = Sy2
            MyForm.x_aisName = Me.x_aisName : MyForm.y_aiName = Me.y_aiName : MyForm.TitleName = Me.TitleName
            MyForm.X_axis_Font = Me.X_axis_Font : MyForm.Y_axis_Font = Me.Y_axis_Font : MyForm.TitleFont = Me.TitleFont
            MyForm.BackColorOut_Plot = Me.BackColorOut_Plot : MyForm.BackColorIn_Plot = Me.BackColorIn_Plot
            Dim n As Integer = Me.Matrix_x.Length - 1
            MyForm.PlotName = New String(n) {}
            MyForm.PointType = New Integer(n) {}
            MyForm.PointBrush = New Brush(n) {}
            MyForm.pens = New Pen(n) {}
            MyForm.pensFill = New Pen(n) {}
            MyForm.IsCourv = New Boolean(n) {}
            MyForm.ShowLine = New Boolean(n) {}
            MyForm.FillColor = New Boolean(n) {}

            For n = 0 To Me.Matrix_y.Length - 1
                MyForm.PlotName(n) = Me.PlotName(n) : MyForm.PointType(n) = Me.PointType(n) : MyForm.PointBrush(n) = Me.PointBrush(n)
                MyForm.pens(n) = Me.pens(n) : MyForm.IsCourv(n) = Me.IsCourv(n) : MyForm.ShowLine(n) = Me.ShowLine(n)
                MyForm.pensFill(n) = Me.pensFill(n) : MyForm.FillColor(n) = Me.FillColor(n)
            Next
            MyForm.IsImplicitFunction = Me.IsImplicitFunction

            MyForm.Show()
        End If
        ' The selection is cleared and the mode is left whether or not a window opened.
        Me.Point1.X = -1 : Me.Point2.X = -1
        Me.ToolStripMenuItem4_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Temporarily appends each curve's x and y matrices to FormNumber.Math1 and records their
    ''' indices in Mylist_x (x then y for each curve). The list goes to the text or Excel writer,
    ''' and Math1 is then shrunk back. Math1 with 5 entries and 2 curves grows to 9, the curves fill
    ''' 5 to 8, and Mylist_x = {5, 6, 7, 8}.
    ''' </summary>
    Private Sub 数据ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 数据ToolStripMenuItem.Click
        Dim savefile As New SaveFileDialog
        savefile.Filter = "*.txt|*.txt|*.xls|*.xls"
        savefile.Title = "选择要保存的文件名"
        ' The default file name is the current time with spaces, colons, dashes and slashes
        ' replaced by underscores.
        Dim xyindex, K_I, K As Integer, Mystring As String = Now.ToString.Replace(" ", "_").Replace(":", "_").Replace("-", "_").Replace("/", "_")
        Dim Mylist_x(0) As Integer, mylist_Y(0) As Integer

        savefile.FileName = Mystring
        If savefile.ShowDialog = Windows.Forms.DialogResult.OK Then
            K_I = Me.Matrix_x.Length
            K = FormNumber.Math1.Length - 1
            ReDim Preserve FormNumber.Math1(K + K_I + K_I)
            ReDim Mylist_x(K_I + K_I - 1)
            mylist_Y = Nothing
            Dim index2 As Integer
            xyindex = K
            index2 = 0
            While index2 <= K_I - 1
                xyindex += 1
                FormNumber.Math1(xyindex) = Me.Matrix_x(index2)
                Mylist_x(xyindex - K - 1) = xyindex
                xyindex += 1
                FormNumber.Math1(xyindex) = Me.Matrix_y(index2)
                Mylist_x(xyindex - K - 1) = xyindex

                index2 = index2 + 1
            End While
            Mystring = savefile.FileName.ToLower
            If Mystring.EndsWith(".xls") Then
                FormNumber.SaveAsExcelFile(savefile.FileName, Mylist_x, mylist_Y, mylist_Y)
            Else
                FormNumber.Run_Function.Txt_Write(savefile.FileName, Mylist_x, mylist_Y, mylist_Y)
            End If
            ReDim Preserve FormNumber.Math1(K)
            FormNumber.Run_Function.GotoFileAndSelectFile(savefile.FileName)
        End If
    End Sub

    Private Sub FormPlot_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        FormNumber.CloseForm(Me, 384, -1)
    End Sub

    ''' <summary>
    ''' A press while the SizeAll hint shows starts an edge resize: near the right edge it resizes
    ''' the width (SizeWE), otherwise the height (SizeNS). The starting cursor position is recorded
    ''' for both.
    ''' </summary>
    Private Sub RichTextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Plot.MouseDown

        If sender.cursor Is Cursors.SizeAll Then
            If sender.PointToClient(Cursor.Position).X + 7 > Me.Width Then
                sender.cursor = Cursors.SizeWE
            Else
                sender.Cursor = Cursors.SizeNS
            End If

            Me.CursorPoint = Cursor.Position
            Me.OldPoint = Me.CursorPoint
        End If

        ' A left press records the form size and the drag start; any other button ends the Ctrl
        ' drag and sets PMove.X to 0, so MouseUp skips the size check.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.PMove.X = Me.Width
            Me.PMove.Y = Me.Height
            Me.MouseLeftDown = True
            Me.MouseLocation = Cursor.Position
            Me.Melocation.X = Me.Left
            Me.Melocation.Y = Me.Top
            If Me.CtrlDown Then Me.Cursor = Cursors.SizeAll
        Else
            Me.PMove.X = 0
            If Me.CtrlDown And Me.MouseLeftDown Then Me.Cursor = Cursors.Default
            Me.MouseLeftDown = False
        End If
    End Sub
    ''' <summary>
    ''' Ending an edge resize redraws only if the cursor moved, then returns the cursor to the
    ''' SizeAll hint. Separately, if the form size changed since the left press, the picture is
    ''' redrawn to fit.
    ''' </summary>
    Private Sub RichTextBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Plot.MouseUp
        If sender.Cursor Is Cursors.SizeNS Or sender.Cursor Is Cursors.SizeWE Then
            If Me.OldPoint <> Me.CursorPoint Then Me.Plot()
            sender.Cursor = Cursors.SizeAll
        Else
            If Me.CtrlDown And Me.CtrlDown Then Me.Cursor = Cursors.Default
            Me.MouseLeftDown = False
        End If

        If Me.PMove.X <> 0 Then
            If PMove.X <> Me.Width Or Me.PMove.Y <> Me.Height Then
                Me.Plot()
            End If
        End If
    End Sub

    Private Sub PictureBox_Plot_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Plot.MouseLeave
        Me.Cursor = Cursors.Default
        Me.IsInPic = False

    End Sub

    ''' <summary>
    ''' 设置X轴的值 sets the x value at which the vertical axis is drawn; the handler further down sets
    ''' the y value for the horizontal axis.
    ''' </summary>
    Private Sub 设置ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 设置ToolStripMenuItem1.Click
        Me.SetPosition("设置X轴的值", 默认ToolStripMenuItem1, Me.Axis_Y_Position, Me.Axis_Y_PositionIsDefault)
    End Sub

    ''' <summary>
    ''' Reads a number into the position field passed by reference and clears that axis's default
    ''' flag. It also enables the matching 默认 item, which undoes the change. Empty input changes
    ''' nothing, and a non-number shows an error.
    ''' </summary>
    Private Sub SetPosition(ByVal dispcont As String, ByRef h As Object, ByRef a As Double, ByRef Ish As Boolean)
        Dim NewTopMost As Boolean = Me.TopMost
        Me.TopMost = False
        Dim Mystring As String = InputBox(dispcont, "设置值", a.ToString).Replace(" ", "")
        If Mystring <> "" Then
            Dim temp As Double
            Try
                temp = Mystring
            Catch ex As Exception
                MessageBox.Show("输入数据有误", "出错")
                Me.TopMost = NewTopMost
                Exit Sub
            End Try
            a = temp
            h.Enabled = True : Ish = False
            Me.Plot()
        End If
        Me.TopMost = NewTopMost
    End Sub

    Private Sub 设置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 设置ToolStripMenuItem.Click
        Me.SetPosition("设置Y轴的值", 默认ToolStripMenuItem, Me.Axis_X_Position, Me.Axis_X_PositionIsDefault)
    End Sub

    ''' <summary>
    ''' Returns the y axis to the first x tick and disables 默认 until a position is set again.
    ''' </summary>
    Private Sub 默认ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 默认ToolStripMenuItem1.Click
        Me.Axis_Y_PositionIsDefault = True
        Me.默认ToolStripMenuItem1.Enabled = False
        Me.Plot()
    End Sub

    ''' <summary>
    ''' Returns the x axis to the first y tick and disables its 默认 item.
    ''' </summary>
    Private Sub 默认ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 默认ToolStripMenuItem.Click
        Me.Axis_X_PositionIsDefault = True
        Me.默认ToolStripMenuItem.Enabled = False
        Me.Plot()
    End Sub

    Private Sub 内景ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内景ToolStripMenuItem.Click
        Dim colord As New ColorDialog
        colord.Color = Me.BackColorIn_Plot
        If colord.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.BackColorIn_Plot = colord.Color
            Me.Plot()
        End If
    End Sub

    Private Sub 外景ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 外景ToolStripMenuItem.Click
        Dim colord As New ColorDialog
        colord.Color = Me.BackColorOut_Plot
        If colord.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.BackColorOut_Plot = colord.Color
            Me.Plot()
        End If
    End Sub

    ''' <summary>
    ''' Redraws only if either background is not already transparent.
    ''' </summary>
    Private Sub 透明ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 透明ToolStripMenuItem.Click
        If Me.BackColorIn_Plot <> Color.Transparent Or Me.BackColorOut_Plot <> Color.Transparent Then
            Me.BackColorIn_Plot = Color.Transparent
            Me.BackColorOut_Plot = Color.Transparent
            Me.Plot()
        End If
    End Sub



    ''' <summary>
    ''' Applies one chosen colour to both the inner and outer backgrounds.
    ''' </summary>
    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        Dim colord As New ColorDialog
        colord.Color = Me.BackColorIn_Plot
        If colord.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.BackColorIn_Plot = colord.Color
            Me.BackColorOut_Plot = colord.Color
            Me.Plot()
        End If
    End Sub

    Private Sub PictureBox_Plot_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Plot.MouseEnter
        Me.IsInPic = True
    End Sub



    ''' <summary>
    ''' Any key release ends Ctrl dragging and restores the default cursor if a drag was under way.
    ''' </summary>
    Private Sub FormPlot_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If MouseLeftDown And CtrlDown = True Then Me.Cursor = Cursors.Default
        CtrlDown = False
    End Sub

    ''' <summary>
    ''' Ctrl resets the drag origin to the current cursor and window position, so a drag started
    ''' with the button already down begins where Ctrl was pressed. Any other key ends the drag
    ''' mode.
    ''' </summary>
    Private Sub FormPlot_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyValue = 17 Then
            CtrlDown = True
            MouseLocation = Cursor.Position
            Melocation.X = Me.Left
            Melocation.Y = Me.Top
            If MouseLeftDown Then Me.Cursor = Cursors.SizeAll
        Else
            If MouseLeftDown And CtrlDown = True Then Me.Cursor = Cursors.Default
            CtrlDown = False
        End If

    End Sub


End Class
