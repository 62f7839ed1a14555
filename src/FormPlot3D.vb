''' <summary>
''' Renders one or more gridded data sets, each a set of X, Y and Z matrices, as curves,
''' colour-filled surfaces, meshes, row polygons or contour lines on PictureBox_3D, with a legend,
''' title and corner axis glyph. Loading sizes the per-object style arrays and builds the context
''' menu. It then runs GetMaxMin, GetDrawData and Plot3D in that order: global ranges, then
''' normalised projection through the Look1/Look2 view matrix, then rasterising. Menu handlers edit
''' the shared per-object arrays, chiefly the DrawType flags, and redraw; any view-angle change must
''' call GetDrawData before Plot3D. Mouse handlers rotate the view, move the window and resize it.
''' </summary>
Public Class FormPlot3D
    '关于视角
    Public Look1, Look2, Lookw As Double
    '记录最大最小值
    Public Max_X, Min_X, Max_Y, Min_Y, Max_Z, Min_Z As Double, Min_ZZ(0) As Double, Max_ZZ(0) As Double
    ''' <summary>
    ''' After GetMaxMin, MinX0/MinY0/MinZ0 hold the smallest coordinate over all objects and
    ''' MaxX0/MaxY0/MaxZ0 hold the span (max minus min), not the maximum; GetDrawData divides by
    ''' these spans. Scale_X and Scale_Y are pixels per projected unit, set by Plot3D first for the
    ''' plot and then overwritten for the axis glyph.
    ''' </summary>
    Public MaxX0, MinX0, MaxY0, MinY0, MaxZ0, MinZ0, Scale_X, Scale_Y As Double
    ''' <summary>
    ''' One Matrix per plotted object, all three arrays indexed by the same object number and
    ''' expected to share a shape. K1 is read as a two-dimensional grid, and for these input
    ''' matrices K1.Length \ m is used as the column count, so m is taken as the row count.
    ''' </summary>
    Public Matrix_X() As Matrix = New Matrix(0) {}, Matrix_Y() As Matrix = New Matrix(0) {}, Matrix_Z() As Matrix = New Matrix(0) {}
    ''' <summary>
    ''' Draw_X and Draw_Y are allocated in the load handler with the same grid shape as the inputs
    ''' but with m set to the last row index, and GetDrawData refills them. Each Contour_Z entry,
    ''' once GetContour has built it, holds contour levels in row 0 and a 0–255 colour index per
    ''' level in row 1.
    ''' </summary>
    Dim Draw_X() As Matrix = New Matrix(0) {}, Draw_Y() As Matrix = New Matrix(0) {}, Contour_Z() As Matrix = New Matrix(0) {} '传入的二维数组（固定数值）,显示的二维数组,云图等高线数据
    ''' <summary>
    ''' Scratch references shared by several methods. The implicit-plot branch of Plot3D reads
    ''' P_Draw_X, P_Draw_Y and P_matrix_Z without assigning them, relying on GetDrawData having left
    ''' them on object 0 (its loops count down to 0). The contour branch borrows P_Matrix_X for the
    ''' level matrix.
    ''' </summary>
    Dim P_Matrix_X, P_matrix_Y, P_matrix_Z, P_Draw_X, P_Draw_Y As Matrix '根据上面的五个数组显示的数组
    '数据属性
    Public DrawType() As Integer = New Integer(0) {}, DrawCurvePointType() As Integer = New Integer(0) {}, DrawObjNameLength, TitleHeight As Integer
    ''' <summary>
    ''' DrawCurveIsHide suppresses a curve's line but not its markers; DrawCurveIsCurve chooses a
    ''' smoothed spline over a closed polyline. IsMouseRotate makes a left drag on the picture
    ''' rotate the view.
    ''' </summary>
    Public DrawCurveIsHide() As Boolean = New Boolean(0) {}, DrawCurveIsCurve() As Boolean = New Boolean(0) {}, IsMouseRotate As Boolean
    ''' <summary>
    ''' True only between a mouse-up and the next mouse-down on the picture. Resize redraws only
    ''' while it is set, so a drag-resize does not redraw on every size step; the mouse-up handler
    ''' redraws once instead. It starts False, so resizes before the first click do not redraw.
    ''' </summary>
    Public IsCloseNo As Boolean
    ''' <summary>
    ''' When True, the plot's X and Y scales are chosen independently to fill the area. When False,
    ''' both use the smaller one so projected units keep a 1:1 aspect. The load handler sets it
    ''' True.
    ''' </summary>
    Public DrawIsExtrude As Boolean
    ''' <summary>
    ''' DrawCurvePen draws curves and sets the size of their markers. DrawGridPen draws meshes, row
    ''' outlines and the outlines of implicit-plot triangles.
    ''' </summary>
    Public DrawCurvePen() As Pen = New Pen(0) {}, DrawGridPen() As Pen = New Pen(0) {} '网格颜色
    Public DrawObjName() As String = New String(0) {}, DrawTitle As String
    Public DrawObjFont() As Font = New Font(0) {}, DrawTitleFont As Font
    ''' <summary>
    ''' Colour scheme per object, read by GetColor: 0 red, 1 green, 2 blue, 3 grey, anything else
    ''' the default multi-hue ramp (the load handler sets 4).
    ''' </summary>
    Public DrawColorType() As Short = New Short(0) {}
    ''' <summary>
    ''' DrawObjColor paints the legend name and swatch; DrawCurvePointColor fills curve markers.
    ''' </summary>
    Public DrawObjColor() As Brush = New Brush(0) {}, DrawCurvePointColor() As Brush = New Brush(0) {}, DrawTitleColor As Brush
    ''' <summary>
    ''' FormColor holds each surface object's colour-scale window and PictureColor the bitmap behind
    ''' it, which Plot3D draws the scale into. FormLocation keeps the cursor offset recorded when
    ''' that window is grabbed. DrawBackColor fills the inner plot area and DrawBackColor2 the whole
    ''' image around it.
    ''' </summary>
    Private FormLocation(0) As Point, FormColor(0) As Form, PictureColor(0) As Image, DrawBackColor As Color = Color.White, DrawBackColor2 As Color = Color.White
    '旋转
    Public IsPlotImplicit As Boolean
    ''' <summary>
    ''' Rotation_R is the virtual sphere's radius in pixels. Rotation_Vector is the sphere point of
    ''' the previous rotation step, which each mouse move compares against.
    ''' </summary>
    Dim Rotation_R As Double, Rotation_Vector(2) As Double
    ''' <summary>
    ''' Centre of the virtual sphere, set to the picture box's centre when rotation is switched on
    ''' and again on every resize.
    ''' </summary>
    Dim Rotation_x0, Rotation_y0 As Integer
    ''' <summary>
    ''' Screen position of the last applied rotation step. The mouse-up handler sets MouseRotate_X
    ''' to -1 so the next move only records a fresh start point.
    ''' </summary>
    Public MouseRotate_X, MouseRotate_Y As Integer
    '云图数值
    Public Draw_Cloud_Red(0) As Integer, Draw_Cloud_Green(0) As Integer, Draw_Cloud_Blue(0) As Integer, Draw_Cloud_Black(0) As Integer
    '鼠标运动
    Private MouseLeftDown As Boolean = False, MouseLocation, MeLocation As Point, CtrlDown As Boolean = False
    ''' <summary>
    ''' Axis_Draw rows 0–3 are the projected origin and the projected ends of the x, y and z axes.
    ''' After GetDrawData, AxisMax_X and AxisMax_Y hold the glyph's spans rather than maxima.
    ''' </summary>
    Private Axis_Draw(3, 1) As Double, AxisMax_X, AxisMin_X, AxisMax_Y, AxisMin_Y As Double
    ''' <summary>
    ''' IsShowAxis toggles the corner axis glyph; AxisFont labels its x, y and z ends.
    ''' </summary>
    Public IsShowAxis As Boolean = True, AxisFont As New Font(Me.Font.FontFamily, 14.5!)
    ''' <summary>
    ''' OldCursor restores the cursor after edge-resize hints. CursorPoint is the screen point of
    ''' the last applied resize step and OldPoint the point where the resize began; the mouse-up
    ''' handler compares them to decide whether to redraw.
    ''' </summary>
    Private OldCursor As System.Windows.Forms.Cursor, CursorPoint, OldPoint As Point

    ''' <summary>
    ''' Arcball mapping: scales the offset from the centre by R and lifts it onto a unit sphere.
    ''' Inside the circle the point gets z = -sqrt(1 - d²); outside it is pulled onto the rim with z
    ''' = 0. With centre (200,150) and R = 100, the point (260,150) gives (0.6, 0, -0.8) and
    ''' (400,150) gives (1, 0, 0). The ByRef arguments are only read.
    ''' </summary>
    Function ScreenToVector(ByVal x As Integer, ByVal y As Integer, ByRef x0 As Integer, ByRef y0 As Integer, ByRef R As Double) As Double()
        '将屏幕点转化成球面上点
        Dim x1(2) As Double
        x1(0) = (x - x0) / R
        ' Screen y grows downward, so the sign is flipped to make up positive.
        x1(1) = (y0 - y) / R
        x1(2) = x1(0) * x1(0) + x1(1) * x1(1)
        ' Here x1(2) temporarily holds the squared distance d²; above 1 the point lies outside the
        ' sphere's circle.
        If x1(2) > 1 Then
            ' Dividing by d normalises (x, y) onto the unit circle.
            x1(2) = Math.Sqrt(x1(2))
            x1(0) /= x1(2)
            x1(1) /= x1(2)
            x1(2) = 0
        Else
            ' Points inside the circle get z ≤ 0, so the elevation the rotation handler derives is
            ' -90° at the centre and 0° on the rim.
            x1(2) = -Math.Sqrt(1 - x1(2))
        End If
        Return x1
    End Function 'x1是转化后的坐标
    ''' <summary>
    ''' Builds contour levels from the values in P_Contour_Z (the source Z grid) and writes them
    ''' into P_Z. Number_ equal divisions of the data range give Number_ - 1 interior levels in row
    ''' 0, with colour indices stepping by 255 \ (Number_ - 1) in row 1, and P_Z.m is set to the
    ''' last level index. With Number_ = 6 and data from 0 to 12, the levels are 2, 4, 6, 8, 10, the
    ''' colours 0, 51, 102, 153, 204, and m = 4.
    ''' </summary>
    Private Sub GetContour(ByVal Number_ As Integer, ByRef P_Z As Matrix, ByRef P_Contour_Z As Matrix)
        'Number_等分数
        '取P_Z=云图节点的值,取P_Contour_Z
        Dim Max_0, Min_0, Scale_Color As Double, i, j, Index_j, Index_i As Integer
        Max_0 = P_Contour_Z.K1(0, 0)
        Min_0 = Max_0
        ' The source grid's m is used as its row count and K1.Length \ m as its column count.
        Index_i = P_Contour_Z.m - 1
        Index_j = P_Contour_Z.K1.Length \ P_Contour_Z.m - 1
        For i = 0 To Index_i
            For j = 0 To Index_j

                ' The ElseIf is enough here because both bounds start at the first element.
                If P_Contour_Z.K1(i, j) > Max_0 Then
                    Max_0 = P_Contour_Z.K1(i, j)
                ElseIf P_Contour_Z.K1(i, j) < Min_0 Then
                    Min_0 = P_Contour_Z.K1(i, j)
                End If
            Next
        Next
        ' The step uses the caller's division count, before that count is reduced to the last
        ' level index below.
        Scale_Color = (Max_0 - Min_0) / Number_
        ' Number_ now becomes the last level index, because the endpoints min and max are not
        ' levels. ContoursNumber shows m + 2 to recover the division count.
        Number_ -= 2
        P_Z.m = Number_
        '        注意这里，最大值+最小值/等分数-2，因为因为只取中间的值
        P_Z.K1 = New Double(1, Number_) {}
        Max_0 -= Min_0
        ' Colour index step. With 2 divisions there is one level, at the midpoint, and the step is
        ' 255.
        Index_j = 255 \ (Number_ + 1)
        j = 0
        For i = 0 To Number_
            ' Levels accumulate from the minimum, so level i is min + (i + 1) × step.
            Min_0 += Scale_Color
            P_Z.K1(0, i) = Min_0
            P_Z.K1(1, i) = j
            j += Index_j
        Next
    End Sub

    ''' <summary>
    ''' Builds the view matrix from two angles in degrees, f = frontz and t = topz. Row 0 is (cos t,
    ''' sin t, 0, 0) and row 1 is (-sin f·sin t, sin f·cos t, cos f, 0). Mul reads only these two
    ''' rows, so row 2 and k(3,3) do not affect the drawing. For f = 180 and t = 0 the rows are (1,
    ''' 0, 0) and about (0, 0, -1).
    ''' </summary>
    Private Function GetLookPosition(ByVal frontz As Double, ByVal topz As Double) As Double(,)
        Dim k(3, 3) As Double, x, ax, y, ay As Double
        frontz = frontz * Math.PI / 180
        topz = topz * Math.PI / 180
        x = Math.Sin(frontz)
        ax = Math.Cos(frontz)
        y = Math.Sin(topz)
        ay = Math.Cos(topz)
        k(0, 0) = ay
        k(0, 1) = y
        k(1, 0) = -x * y
        k(1, 1) = x * ay
        k(1, 2) = ax
        k(2, 0) = ax * y
        k(2, 1) = -ax * ay
        k(2, 2) = x
        k(3, 3) = 1
        Return k
    End Function
    ''' <summary>
    ''' Orthographic projection: returns the first two components of k times (x1, y1, z1, w). There
    ''' is no perspective divide, and the third row of k is never read.
    ''' </summary>
    Private Function Mul(ByVal k(,) As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal w As Double) As Double()
        '得到投影坐标
        Dim xyz(1) As Double
        xyz(0) = k(0, 0) * x1 + k(0, 1) * y1 + k(0, 2) * z1 + k(0, 3) * w
        xyz(1) = k(1, 0) * x1 + k(1, 1) * y1 + k(1, 2) * z1 + k(1, 3) * w
        Return xyz
    End Function
    ''' <summary>
    ''' Normalises every input point by the global ranges from GetMaxMin and projects it with the
    ''' current Look1/Look2 matrix into Draw_X and Draw_Y. It then projects the axis glyph and
    ''' computes the bounding box of all projected points. It must run after GetMaxMin and before
    ''' Plot3D, and again whenever the view angles change.
    ''' </summary>
    Public Sub GetDrawData()
        Dim p(,) As Double = GetLookPosition(Look1, Look2), i, j, ObjectNumber, index_i, index_j As Integer, k As Double, g(1) As Double, scalex As Double
        ObjectNumber = Matrix_X.Length
        ' Objects are visited from last to first, so the scratch references end on object 0.
        Do While ObjectNumber > 0
            ObjectNumber -= 1

            P_Matrix_X = Matrix_X(ObjectNumber)
            P_matrix_Y = Matrix_Y(ObjectNumber)
            P_matrix_Z = Matrix_Z(ObjectNumber)
            P_Draw_X = Draw_X(ObjectNumber)
            P_Draw_Y = Draw_Y(ObjectNumber)
            index_i = P_Matrix_X.m - 1
            ' m is the row count of the input grid; the Draw matrices share its shape.
            index_j = P_Matrix_X.K1.Length \ P_Matrix_X.m - 1
            For i = 0 To index_i
                For j = 0 To index_j
                    ' A nonzero span converts to True, and each coordinate maps to (value - min) /
                    ' span, so X from 2 to 6 turns 5 into 0.75. A zero span (all X equal) skips
                    ' normalisation and uses the raw value.
                    If MaxX0 Then
                        scalex = (P_Matrix_X.K1(i, j) - MinX0) / MaxX0
                    Else
                        scalex = P_Matrix_X.K1(i, j)
                    End If
                    If MaxY0 Then
                        k = (P_matrix_Y.K1(i, j) - MinY0) / MaxY0
                    Else
                        k = P_matrix_Y.K1(i, j)
                    End If
                    If MaxZ0 Then
                        g(1) = (P_matrix_Z.K1(i, j) - MinZ0) / MaxZ0
                    Else
                        g(1) = P_matrix_Z.K1(i, j)
                    End If
                    ' g(1) carries the normalised z into the call; g is then replaced by the
                    ' two-element result.
                    g = Mul(p, scalex, k, g(1), Lookw)
                    P_Draw_X.K1(i, j) = g(0)
                    P_Draw_Y.K1(i, j) = g(1)
                Next j
            Next i
        Loop


        ' The glyph uses axis lengths of 10 in normalised units. Only its shape matters, because
        ' Plot3D rescales it to 58 pixels.
        g = Mul(p, 0, 0, 0, Lookw)
        Axis_Draw(0, 0) = g(0)
        Axis_Draw(0, 1) = g(1)
        g = Mul(p, 10, 0, 0, Lookw)
        Axis_Draw(1, 0) = g(0)
        Axis_Draw(1, 1) = g(1)
        g = Mul(p, 0, 10, 0, Lookw)
        Axis_Draw(2, 0) = g(0)
        Axis_Draw(2, 1) = g(1)
        g = Mul(p, 0, 0, 10, Lookw)
        Axis_Draw(3, 0) = g(0)
        Axis_Draw(3, 1) = g(1)
        ' The origin always projects to (0, 0) since all its inputs are zero, and the maxima start
        ' there.
        AxisMax_X = Axis_Draw(0, 0)
        AxisMax_Y = Axis_Draw(0, 1)
        For i = 1 To 3
            If AxisMax_X < Axis_Draw(i, 0) Then
                AxisMax_X = Axis_Draw(i, 0)
            ElseIf AxisMin_X > Axis_Draw(i, 0) Then
                AxisMin_X = Axis_Draw(i, 0)
            End If
            If AxisMax_Y < Axis_Draw(i, 1) Then
                AxisMax_Y = Axis_Draw(i, 1)
            ElseIf AxisMin_Y > Axis_Draw(i, 1) Then
                AxisMin_Y = Axis_Draw(i, 1)
            End If
        Next
        ' The max fields become spans for Plot3D's glyph scaling.
        AxisMax_X -= AxisMin_X
        AxisMax_Y -= AxisMin_Y

        ' After the projection loop, P_Draw_X and P_Draw_Y point at object 0, so the bounding box
        ' is seeded with its first projected point.
        Max_X = P_Draw_X.K1(0, 0)
        Min_X = Max_X
        Max_Y = P_Draw_Y.K1(0, 0)
        Min_Y = Max_Y
        ObjectNumber = Matrix_X.Length
        Do While ObjectNumber > 0
            ObjectNumber -= 1
            P_Draw_X = Draw_X(ObjectNumber)
            P_Draw_Y = Draw_Y(ObjectNumber)
            ' In the Draw matrices m is the last row index, so rows run 0..m and the column count
            ' is K1.Length \ (m + 1).
            index_i = P_Draw_X.m
            index_j = P_Draw_Y.K1.Length \ (index_i + 1) - 1
            For i = 0 To index_i
                For j = 0 To index_j
                    scalex = P_Draw_X.K1(i, j)
                    If scalex > Max_X Then
                        Max_X = scalex
                    ElseIf scalex < Min_X Then
                        Min_X = scalex
                    End If
                    scalex = P_Draw_Y.K1(i, j)
                    If scalex > Max_Y Then
                        Max_Y = scalex
                    ElseIf scalex < Min_Y Then
                        Min_Y = scalex
                    End If
                Next
            Next
        Loop
        ' Max_X and Max_Y become spans of the projected points, the denominators of Plot3D's pixel
        ' scale.
        Max_X -= Min_X
        Max_Y -= Min_Y
        ' A zero span (every point projecting to the same x) is replaced by 1 so the scale in
        ' Plot3D stays finite.
        If Max_X = 0 Then
            Max_X = 1
        End If
        If Max_Y = 0 Then
            Max_Y = 1
        End If
    End Sub
    ''' <summary>
    ''' Rasterises the current Draw_X/Draw_Y data into a new bitmap for PictureBox_3D. The outer
    ''' area (DrawBackColor2) holds a title band on top, a legend column of width DrawObjNameLength
    ''' on the right and the axis glyph at the bottom right. Geometry goes into an inner bitmap,
    ''' NameArea (DrawBackColor), which is copied in at the end. Points map to pixels as 10 + (x -
    ''' Min_X) × Scale_X and BottomY - (y - Min_Y) × Scale_Y. It does not reproject, so angle
    ''' changes need GetDrawData first.
    ''' </summary>
    Public Sub Plot3D()
        Dim P(0, 0) As Point, P2(0) As Point, sp(3) As Point, PName As Point
        Dim DrawArea, NameArea As Bitmap
        Dim TitleLength, si, sj, ObjectNumber, zeroLeft, BottomY As Integer
        Dim g, g2, g3 As Graphics
        Dim CurveIndex, CurveIndex_start, CurveIndex_end, LinePointNumber, ColumnIndex, LastI, MinSpace, PointSize, n, LegendY, DrawKind As Integer
        Dim myPen As Pen, Scale_Color, ColorValue, ColorStep As Double
        Dim IsFill, IsLine As Boolean
        DrawArea = New Bitmap(PictureBox_3D.Width, PictureBox_3D.Height)
        g = Graphics.FromImage(DrawArea)
        g.Clear(DrawBackColor2)
        ' TitleLength is the title band height. Later it doubles as the legend's y cursor, growing
        ' by one text line per object.
        TitleLength = g.MeasureString("s", DrawTitleFont).Height + 10
        si = PictureBox_3D.Height - 10 - TitleLength
        sj = PictureBox_3D.Width - 20 - DrawObjNameLength
        ' Inner plot size: sj = width - 20 - legend width and si = height - 10 - title band.
        ' Bitmap rejects a non-positive size, so the picture box must be wider than the legend
        ' column plus 20 and taller than the title band plus 10.
        NameArea = New Bitmap(sj, si)
        g2 = Graphics.FromImage(NameArea)
        g2.Clear(DrawBackColor)
        ' Left edge of the legend, 11 pixels right of the inner plot.
        zeroLeft = sj + 11
        ObjectNumber = Matrix_X.Length

        ' Pixels per projected unit, leaving a 10-pixel margin on each side: sj = 400 and a span
        ' of 2 give 190.
        Scale_X = (sj - 20) / Max_X
        Scale_Y = (si - 20) / Max_Y
        If Not DrawIsExtrude Then
            ' Equal-scale mode keeps the smaller scale for both axes.
            If Scale_X > Scale_Y Then
                Scale_X = Scale_Y
            Else
                Scale_Y = Scale_X
            End If
        End If
        BottomY = si - 10
        ' In implicit mode, object 0's projected points are read from row 0 as a flat list of
        ' triangles, three consecutive points each, which are filled and/or outlined. No legend
        ' entry is drawn in this mode.
        If IsPlotImplicit Then
            '如果是隐函数作图的话
            If DrawType(0) Mod 2 = 1 Then
                IsFill = True
                CurveIndex_start = DrawType(0) - 1
            Else
                CurveIndex_start = DrawType(0)
            End If
            If CurveIndex_start = 2 Then
                IsLine = True
            End If
            ' Scale_Color maps the summed Z range onto GetColor's input range for the scheme: 510
            ' plus the channel value for red, green and blue, the channel value for grey, and 1402
            ' for the default ramp. A zero range uses 1. CurveIndex_start is only a temporary
            ' here.
            If Max_ZZ(0) = 0 Then
                Scale_Color = 1
            Else
                If DrawColorType(0) = 0 Then
                    CurveIndex_start = Draw_Cloud_Red(0)
                    Scale_Color = (510 + CurveIndex_start) / Max_ZZ(0)
                ElseIf DrawColorType(0) = 1 Then
                    CurveIndex_start = Draw_Cloud_Green(0)
                    Scale_Color = (510 + CurveIndex_start) / Max_ZZ(0)
                ElseIf DrawColorType(0) = 2 Then
                    CurveIndex_start = Draw_Cloud_Blue(0)
                    Scale_Color = (510 + CurveIndex_start) / Max_ZZ(0)
                ElseIf DrawColorType(0) = 3 Then
                    CurveIndex_start = Draw_Cloud_Black(0)
                    Scale_Color = CurveIndex_start / Max_ZZ(0)
                Else
                    Scale_Color = 1402 / Max_ZZ(0)
                End If
            End If

            ' The loop consumes three entries per pass, so the point count must be a multiple of
            ' three.
            CurveIndex_end = P_Draw_X.K1.Length - 1
            CurveIndex = 0
            ' sp shrinks to three points here; the axis code further down grows it back to four.
            ReDim sp(2)
            myPen = DrawGridPen(0)
            Do While CurveIndex <= CurveIndex_end

                ColorValue = 0
                LinePointNumber = 0
                Do
                    ' The colour value is the sum of the triangle's three Z values, less
                    ' Min_ZZ(0).
                    ColorValue += P_matrix_Z.K1(0, CurveIndex)

                    sp(LinePointNumber).X = 10 + (P_Draw_X.K1(0, CurveIndex) - Min_X) * Scale_X
                    sp(LinePointNumber).Y = BottomY - (P_Draw_Y.K1(0, CurveIndex) - Min_Y) * Scale_Y
                    CurveIndex += 1
                    LinePointNumber += 1
                Loop While LinePointNumber <= 2
                ColorValue -= Min_ZZ(0)
                If IsFill Then
                    g2.FillPolygon(GetColor(ColorValue * Scale_Color, DrawColorType(0), 0), sp)
                End If

                If IsLine Then
                    g2.DrawPolygon(myPen, sp)
                End If
            Loop
        Else
            ' Objects are drawn from last to first, so object 0 ends up on top and the legend
            ' lists the highest index first. Each pass draws the legend entry, then the geometry.
            Do While ObjectNumber > 0
                ObjectNumber -= 1
                ' The name text starts 38 pixels right of the legend edge; the 36 pixels before it
                ' hold the line sample or swatch.
                g.DrawString(DrawObjName(ObjectNumber), DrawObjFont(ObjectNumber), DrawObjColor(ObjectNumber), zeroLeft + 38, TitleLength)

                ' LinePointNumber briefly holds the legend font's line height.
                LinePointNumber = g.MeasureString("s", DrawObjFont(ObjectNumber)).Height
                If DrawType(ObjectNumber) <= 0 Then

                    ' Curve legend: a line sample across the 36-pixel slot, with the marker at its
                    ' middle.
                    PName.Y = TitleLength + LinePointNumber \ 2
                    g.DrawLine(DrawCurvePen(ObjectNumber), zeroLeft + 36, PName.Y, zeroLeft, PName.Y)
                    If DrawCurvePointType(ObjectNumber) Then
                        PName.X = zeroLeft + 18
                        ' Types above 9 (the every-point mode) also show a circle in the legend.
                        If DrawCurvePointType(ObjectNumber) = 1 Or DrawCurvePointType(ObjectNumber) > 9 Then
                            '画圆
                            PointSize = 5 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            g.FillEllipse(DrawCurvePointColor(ObjectNumber), PName.X - n, PName.Y - n, PointSize, PointSize)
                        ElseIf DrawCurvePointType(ObjectNumber) = 2 Then
                            '画加号
                            myPen = New Pen(DrawCurvePointColor(ObjectNumber), DrawCurvePen(ObjectNumber).Width)
                            PointSize = DrawCurvePen(ObjectNumber).Width + 2
                            sp(0).X = PName.X - PointSize
                            sp(0).Y = PName.Y
                            sp(1).X = PName.X + PointSize
                            sp(1).Y = PName.Y
                            g.DrawLine(myPen, sp(0), sp(1))
                            sp(0).X = PName.X
                            sp(0).Y = PName.Y - PointSize
                            sp(1).X = PName.X
                            sp(1).Y = PName.Y + PointSize
                            g.DrawLine(myPen, sp(0), sp(1))
                        ElseIf DrawCurvePointType(ObjectNumber) = 3 Then
                            '画乘号
                            myPen = New Pen(DrawCurvePointColor(ObjectNumber), DrawCurvePen(ObjectNumber).Width)
                            PointSize = DrawCurvePen(ObjectNumber).Width + 2
                            sp(0).X = PName.X - PointSize
                            sp(0).Y = PName.Y - PointSize
                            sp(1).X = PName.X + PointSize
                            sp(1).Y = PName.Y + PointSize
                            g.DrawLine(myPen, sp(0), sp(1))
                            sp(0).Y = sp(1).Y
                            sp(1).Y = PName.Y - PointSize
                            g.DrawLine(myPen, sp(0), sp(1))
                        ElseIf DrawCurvePointType(ObjectNumber) = 4 Then
                            '画方型
                            PointSize = 5 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            g.FillRectangle(DrawCurvePointColor(ObjectNumber), PName.X - n, PName.Y - n, PointSize, PointSize)
                        ElseIf DrawCurvePointType(ObjectNumber) = 5 Then
                            '画菱形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ' sp is resized for the diamond's four corners; the triangle branches
                            ' resize it to three.
                            ReDim sp(3)
                            sp(0).X = PName.X - n
                            sp(0).Y = PName.Y
                            sp(1).X = PName.X
                            sp(1).Y = sp(0).Y + n
                            sp(2).X = PName.X + n
                            sp(2).Y = sp(0).Y
                            sp(3).X = sp(1).X
                            sp(3).Y = sp(2).Y - n
                            g.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                        ElseIf DrawCurvePointType(ObjectNumber) = 6 Then
                            '画上三角形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ReDim sp(2)
                            sp(0).X = PName.X - n
                            sp(0).Y = PName.Y + n
                            sp(1).X = PName.X + n
                            sp(1).Y = sp(0).Y
                            sp(2).X = PName.X
                            sp(2).Y = PName.Y - n
                            g.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                        ElseIf DrawCurvePointType(ObjectNumber) = 8 Then
                            '画左三角形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ReDim sp(2)
                            sp(0).X = PName.X - n
                            sp(0).Y = PName.Y - n
                            sp(1).X = sp(0).X
                            sp(1).Y = PName.Y + n
                            sp(2).X = PName.X + n
                            sp(2).Y = PName.Y
                            g.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                        ElseIf DrawCurvePointType(ObjectNumber) = 9 Then
                            '画下三角形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ReDim sp(2)
                            sp(0).X = PName.X - n
                            sp(0).Y = PName.Y - n
                            sp(1).X = PName.X + n
                            sp(1).Y = sp(0).Y
                            sp(2).X = PName.X
                            sp(2).Y = PName.Y + n
                            g.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                        ElseIf DrawCurvePointType(ObjectNumber) = 7 Then
                            '画右三角形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ReDim sp(2)
                            sp(0).X = PName.X - n
                            sp(0).Y = PName.Y
                            sp(1).X = PName.X + n
                            sp(1).Y = PName.Y + n
                            sp(2).X = sp(1).X
                            sp(2).Y = PName.Y - n
                            g.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                        End If
                    End If
                Else
                    ' Surface objects get a filled swatch instead of a line sample.
                    g.FillRectangle(DrawObjColor(ObjectNumber), zeroLeft, TitleLength + 2, 36, LinePointNumber - 2)
                End If
                ' Move the legend cursor down one line for the next object.
                TitleLength += LinePointNumber

                P_Draw_X = Draw_X(ObjectNumber)
                P_Draw_Y = Draw_Y(ObjectNumber)
                ' CurveIndex is the last row index (the Draw matrices store it in m), and
                ' CurveIndex_end is the last column index.
                CurveIndex = P_Draw_X.m
                CurveIndex_end = P_Draw_X.K1.Length \ (CurveIndex + 1) - 1
                ' Curve: every row is flattened into one point list in row order, so a multi-row
                ' matrix becomes a single path.
                If DrawType(ObjectNumber) <= 0 Then
                    '画曲线
                    LastI = P_Draw_X.K1.Length - 1
                    ReDim P2(LastI)
                    LastI = 0
                    For LinePointNumber = 0 To CurveIndex
                        For ColumnIndex = 0 To CurveIndex_end
                            P2(LastI).X = 10 + (P_Draw_X.K1(LinePointNumber, ColumnIndex) - Min_X) * Scale_X
                            P2(LastI).Y = BottomY - (P_Draw_Y.K1(LinePointNumber, ColumnIndex) - Min_Y) * Scale_Y
                            LastI += 1
                        Next
                    Next
                    ' Hidden curves skip the line but still get markers below.
                    If DrawCurveIsHide(ObjectNumber) = False Then
                        If DrawCurveIsCurve(ObjectNumber) Then
                            ' DrawCurve draws a cardinal spline through all points; DrawPolygon
                            ' joins them with straight segments and closes back to the first
                            ' point.
                            g2.DrawCurve(DrawCurvePen(ObjectNumber), P2)
                        Else
                            g2.DrawPolygon(DrawCurvePen(ObjectNumber), P2)
                        End If
                    End If

                    ' Markers are thinned: one is drawn only when the Manhattan distance from the
                    ' last drawn marker exceeds pen width + 16. The start position sits MinSpace +
                    ' 4 pixels left of the first point, so the first point always gets a marker.
                    ' With a width-2 pen (MinSpace 18) and points 5 pixels apart along x, every
                    ' fourth point is marked.
                    If DrawCurvePointType(ObjectNumber) Then
                        '画曲线的点
                        LastI = P2.Length
                        MinSpace = DrawCurvePen(ObjectNumber).Width + 16
                        PName.X = P2(0).X - MinSpace - 4
                        PName.Y = P2(0).Y
                        LinePointNumber = 0
                        If DrawCurvePointType(ObjectNumber) = 1 Then
                            PointSize = 5 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            Do While LinePointNumber < LastI
                                If Math.Abs(P2(LinePointNumber).X - PName.X) + Math.Abs(P2(LinePointNumber).Y - PName.Y) > MinSpace Then
                                    PName.X = P2(LinePointNumber).X
                                    PName.Y = P2(LinePointNumber).Y
                                    g2.FillEllipse(DrawCurvePointColor(ObjectNumber), PName.X - n, PName.Y - n, PointSize, PointSize)
                                End If
                                LinePointNumber += 1
                            Loop
                        ElseIf DrawCurvePointType(ObjectNumber) = 2 Then
                            '画加号
                            myPen = New Pen(DrawCurvePointColor(ObjectNumber), DrawCurvePen(ObjectNumber).Width)
                            PointSize = DrawCurvePen(ObjectNumber).Width + 2
                            Do While LinePointNumber < LastI
                                If Math.Abs(P2(LinePointNumber).X - PName.X) + Math.Abs(P2(LinePointNumber).Y - PName.Y) > MinSpace Then
                                    PName.X = P2(LinePointNumber).X
                                    PName.Y = P2(LinePointNumber).Y
                                    sp(0).X = PName.X - PointSize
                                    sp(0).Y = PName.Y
                                    sp(1).X = PName.X + PointSize
                                    sp(1).Y = PName.Y
                                    g2.DrawLine(myPen, sp(0), sp(1))
                                    sp(0).X = PName.X
                                    sp(0).Y = PName.Y - PointSize
                                    sp(1).X = PName.X
                                    sp(1).Y = PName.Y + PointSize
                                    g2.DrawLine(myPen, sp(0), sp(1))
                                End If
                                LinePointNumber += 1
                            Loop
                        ElseIf DrawCurvePointType(ObjectNumber) = 3 Then
                            '画乘号
                            myPen = New Pen(DrawCurvePointColor(ObjectNumber), DrawCurvePen(ObjectNumber).Width)
                            PointSize = DrawCurvePen(ObjectNumber).Width + 2
                            Do While LinePointNumber < LastI
                                If Math.Abs(P2(LinePointNumber).X - PName.X) + Math.Abs(P2(LinePointNumber).Y - PName.Y) > MinSpace Then
                                    PName.X = P2(LinePointNumber).X
                                    PName.Y = P2(LinePointNumber).Y
                                    sp(0).X = PName.X - PointSize
                                    sp(0).Y = PName.Y - PointSize
                                    sp(1).X = PName.X + PointSize
                                    sp(1).Y = PName.Y + PointSize
                                    g2.DrawLine(myPen, sp(0), sp(1))
                                    sp(0).Y = sp(1).Y
                                    sp(1).Y = PName.Y - PointSize
                                    g2.DrawLine(myPen, sp(0), sp(1))
                                End If
                                LinePointNumber += 1
                            Loop
                        ElseIf DrawCurvePointType(ObjectNumber) = 4 Then
                            '画方形
                            PointSize = 5 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            Do While LinePointNumber < LastI
                                If Math.Abs(P2(LinePointNumber).X - PName.X) + Math.Abs(P2(LinePointNumber).Y - PName.Y) > MinSpace Then
                                    PName.X = P2(LinePointNumber).X
                                    PName.Y = P2(LinePointNumber).Y
                                    g2.FillRectangle(DrawCurvePointColor(ObjectNumber), PName.X - n, PName.Y - n, PointSize, PointSize)
                                End If
                                LinePointNumber += 1
                            Loop
                        ElseIf DrawCurvePointType(ObjectNumber) = 5 Then
                            '画菱形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ReDim sp(3)
                            Do While LinePointNumber < LastI
                                If Math.Abs(P2(LinePointNumber).X - PName.X) + Math.Abs(P2(LinePointNumber).Y - PName.Y) > MinSpace Then
                                    PName.X = P2(LinePointNumber).X
                                    PName.Y = P2(LinePointNumber).Y
                                    sp(0).X = PName.X - n
                                    sp(0).Y = PName.Y
                                    sp(1).X = PName.X
                                    sp(1).Y = sp(0).Y + n
                                    sp(2).X = PName.X + n
                                    sp(2).Y = sp(0).Y
                                    sp(3).X = sp(1).X
                                    sp(3).Y = sp(2).Y - n
                                    g2.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                                End If
                                LinePointNumber += 1
                            Loop
                        ElseIf DrawCurvePointType(ObjectNumber) = 6 Then
                            '画上三角形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ReDim sp(2)
                            Do While LinePointNumber < LastI
                                If Math.Abs(P2(LinePointNumber).X - PName.X) + Math.Abs(P2(LinePointNumber).Y - PName.Y) > MinSpace Then
                                    PName.X = P2(LinePointNumber).X
                                    PName.Y = P2(LinePointNumber).Y
                                    sp(0).X = PName.X - n
                                    sp(0).Y = PName.Y + n
                                    sp(1).X = PName.X + n
                                    sp(1).Y = sp(0).Y
                                    sp(2).X = PName.X
                                    sp(2).Y = PName.Y - n
                                    g2.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                                End If
                                LinePointNumber += 1
                            Loop
                        ElseIf DrawCurvePointType(ObjectNumber) = 8 Then
                            '画左三角形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ReDim sp(2)
                            Do While LinePointNumber < LastI
                                If Math.Abs(P2(LinePointNumber).X - PName.X) + Math.Abs(P2(LinePointNumber).Y - PName.Y) > MinSpace Then
                                    PName.X = P2(LinePointNumber).X
                                    PName.Y = P2(LinePointNumber).Y
                                    sp(0).X = PName.X - n
                                    sp(0).Y = PName.Y - n
                                    sp(1).X = sp(0).X
                                    sp(1).Y = PName.Y + n
                                    sp(2).X = PName.X + n
                                    sp(2).Y = PName.Y
                                    g2.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                                End If
                                LinePointNumber += 1
                            Loop
                        ElseIf DrawCurvePointType(ObjectNumber) = 9 Then
                            '画下三角形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ReDim sp(2)
                            Do While LinePointNumber < LastI
                                If Math.Abs(P2(LinePointNumber).X - PName.X) + Math.Abs(P2(LinePointNumber).Y - PName.Y) > MinSpace Then
                                    PName.X = P2(LinePointNumber).X
                                    PName.Y = P2(LinePointNumber).Y
                                    sp(0).X = PName.X - n
                                    sp(0).Y = PName.Y - n
                                    sp(1).X = PName.X + n
                                    sp(1).Y = sp(0).Y
                                    sp(2).X = PName.X
                                    sp(2).Y = PName.Y + n
                                    g2.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                                End If
                                LinePointNumber += 1
                            Loop
                        ElseIf DrawCurvePointType(ObjectNumber) = 7 Then
                            '画右三角形
                            PointSize = 8 + DrawCurvePen(ObjectNumber).Width
                            n = PointSize \ 2
                            ReDim sp(2)
                            Do While LinePointNumber < LastI
                                If Math.Abs(P2(LinePointNumber).X - PName.X) + Math.Abs(P2(LinePointNumber).Y - PName.Y) > MinSpace Then
                                    PName.X = P2(LinePointNumber).X
                                    PName.Y = P2(LinePointNumber).Y
                                    sp(0).X = PName.X - n
                                    sp(0).Y = PName.Y
                                    sp(1).X = PName.X + n
                                    sp(1).Y = PName.Y + n
                                    sp(2).X = sp(1).X
                                    sp(2).Y = PName.Y - n
                                    g2.FillPolygon(DrawCurvePointColor(ObjectNumber), sp)
                                End If
                                LinePointNumber += 1
                            Loop
                        Else
                            '画圆
                            PointSize = 5 + DrawCurvePen(ObjectNumber).Width
                            ' Type 10, and any other value not handled above, marks every point
                            ' with no thinning.
                            n = PointSize \ 2
                            Do While LinePointNumber < LastI
                                g2.FillEllipse(DrawCurvePointColor(ObjectNumber), P2(LinePointNumber).X - n, P2(LinePointNumber).Y - n, PointSize, PointSize)
                                LinePointNumber += 1
                            Loop
                        End If
                    End If
                Else
                    '画面
                    ReDim P(CurveIndex, CurveIndex_end)
                    For LinePointNumber = 0 To CurveIndex
                        For ColumnIndex = 0 To CurveIndex_end
                            '计算点
                            P(LinePointNumber, ColumnIndex).X = 10 + (P_Draw_X.K1(LinePointNumber, ColumnIndex) - Min_X) * Scale_X
                            P(LinePointNumber, ColumnIndex).Y = BottomY - (P_Draw_Y.K1(LinePointNumber, ColumnIndex) - Min_Y) * Scale_Y
                        Next
                    Next
                    DrawKind = DrawType(ObjectNumber)
                    ' Values below 8 are flag combinations drawn per grid cell; 8, 16 and 24 work
                    ' row by row.
                    If DrawKind < 8 Then
                        ' Odd means cloud fill. Each cell is coloured by the sum of its four
                        ' corner Z values minus Min_ZZ. The load handler multiplied Min_ZZ and the
                        ' span Max_ZZ by 4, so the result lands in 0..Max_ZZ.
                        If DrawKind Mod 2 = 1 Then
                            '面图,云图
                            ReDim P2(3)
                            ' Clear the cloud bit so the checks for 2, 4 and 6 below see only grid
                            ' and contour.
                            DrawKind -= 1
                            P_matrix_Z = Matrix_Z(ObjectNumber)
                            If Max_ZZ(ObjectNumber) = 0 Then
                                Scale_Color = 1
                            Else
                                If DrawColorType(ObjectNumber) = 0 Then
                                    CurveIndex_start = Draw_Cloud_Red(ObjectNumber)
                                    Scale_Color = (510 + CurveIndex_start) / Max_ZZ(ObjectNumber)
                                ElseIf DrawColorType(ObjectNumber) = 1 Then
                                    CurveIndex_start = Draw_Cloud_Green(ObjectNumber)
                                    Scale_Color = (510 + CurveIndex_start) / Max_ZZ(ObjectNumber)
                                ElseIf DrawColorType(ObjectNumber) = 2 Then
                                    CurveIndex_start = Draw_Cloud_Blue(ObjectNumber)
                                    Scale_Color = (510 + CurveIndex_start) / Max_ZZ(ObjectNumber)
                                ElseIf DrawColorType(ObjectNumber) = 3 Then
                                    CurveIndex_start = Draw_Cloud_Black(ObjectNumber)
                                    Scale_Color = CurveIndex_start / Max_ZZ(ObjectNumber)
                                Else
                                    Scale_Color = 1402 / Max_ZZ(ObjectNumber)
                                End If
                            End If
                            ' Worked case, default scheme: corners 1, 2, 3 and 5 with Z from 0 to
                            ' 10 give Max_ZZ = 40, Scale_Color = 35.05 and a sum of 11. GetColor
                            ' then receives 386 (its Integer parameter rounds 385.55) and returns
                            ' RGB (0, 131, 255).
                            For LinePointNumber = 0 To CurveIndex - 1
                                For ColumnIndex = 0 To CurveIndex_end - 1
                                    '画四边形
                                    P2(0) = P(LinePointNumber, ColumnIndex)
                                    P2(1) = P(LinePointNumber, ColumnIndex + 1)
                                    P2(2) = P(LinePointNumber + 1, ColumnIndex + 1)
                                    P2(3) = P(LinePointNumber + 1, ColumnIndex)
                                    '计算颜色
                                    ColorValue = P_matrix_Z.K1(LinePointNumber, ColumnIndex) + P_matrix_Z.K1(LinePointNumber, ColumnIndex + 1) + P_matrix_Z.K1(LinePointNumber + 1, ColumnIndex) + P_matrix_Z.K1(LinePointNumber + 1, ColumnIndex + 1)
                                    ColorValue -= Min_ZZ(ObjectNumber)
                                    '用云图设定的颜色画四边形
                                    g2.FillPolygon(GetColor(ColorValue * Scale_Color, DrawColorType(ObjectNumber), ObjectNumber), P2)
                                Next
                            Next
                            '颜色表
                            g3 = Graphics.FromImage(PictureColor(ObjectNumber))
                            g3.Clear(Color.White)
                            g3.DrawString(DrawObjName(ObjectNumber), Me.Font, DrawObjColor(ObjectNumber), 5.0!, 5.0!)
                            ' Max_ZZ holds the span, so span + min is the top of the summed range.
                            ColorValue = Max_ZZ(ObjectNumber) + Min_ZZ(ObjectNumber)
                            ColorStep = Max_ZZ(ObjectNumber) / 21
                            LegendY = 20
                            If P2.Length <> 4 Then ReDim P2(3)
                            P2(0).X = 5
                            P2(1).X = 5
                            P2(2).X = 45
                            P2(3).X = 45
                            P2(2).Y = LegendY
                            P2(1).Y = LegendY
                            Do
                                LegendY += 10
                                P2(0).Y = P2(1).Y
                                P2(3).Y = P2(1).Y
                                P2(1).Y = LegendY
                                P2(2).Y = LegendY
                                g3.FillPolygon(GetColor((ColorValue - Min_ZZ(ObjectNumber)) * Scale_Color, DrawColorType(ObjectNumber), ObjectNumber), P2)
                                g3.DrawString((ColorValue / 4.0#).ToString(), Me.Font, Brushes.Black, P2(3).X + 2, LegendY - 11)
                                ColorValue -= ColorStep
                                LegendY += 10
                                ' Stop once the next value would be within half a step of the
                                ' minimum; the closing band below covers it.
                                If Not (ColorValue > Min_ZZ(ObjectNumber) + ColorStep / 2) Then Exit Do
                                P2(0).Y = P2(1).Y
                                P2(3).Y = P2(1).Y
                                P2(1).Y = LegendY
                                P2(2).Y = LegendY
                                g3.FillPolygon(GetColor((ColorValue - Min_ZZ(ObjectNumber)) * Scale_Color, DrawColorType(ObjectNumber), ObjectNumber), P2)
                                ColorValue -= ColorStep
                            Loop
                            LegendY += 10
                            P2(0).Y = P2(1).Y
                            P2(3).Y = P2(1).Y
                            P2(1).Y = LegendY
                            P2(2).Y = LegendY
                            g3.FillPolygon(GetColor(0, DrawColorType(ObjectNumber), ObjectNumber), P2)
                            g3.DrawString((Min_ZZ(ObjectNumber) / 4.0#).ToString(), Me.Font, Brushes.Black, P2(3).X + 2, LegendY - 11)
                            g3.Save()
                        End If

                        ' Grid: segments along each row, then along each column, between
                        ' neighbouring grid points.
                        If DrawKind = 2 Or DrawKind = 6 Then
                            '画网格
                            myPen = DrawGridPen(ObjectNumber)
                            For LinePointNumber = 0 To CurveIndex
                                For ColumnIndex = 0 To CurveIndex_end - 1
                                    g2.DrawLine(myPen, P(LinePointNumber, ColumnIndex), P(LinePointNumber, ColumnIndex + 1))
                                Next
                            Next

                            For ColumnIndex = 0 To CurveIndex_end
                                For LinePointNumber = 0 To CurveIndex - 1
                                    g2.DrawLine(myPen, P(LinePointNumber, ColumnIndex), P(LinePointNumber + 1, ColumnIndex))
                                Next
                            Next
                        End If
                        ' Contours: each cell is split along its (i, j)–(i+1, j+1) diagonal into
                        ' two triangles, and DrawContour traces each one against the object's
                        ' levels.
                        If DrawKind = 4 Or DrawKind = 6 Then
                            '画等高线
                            P_matrix_Z = Matrix_Z(ObjectNumber)
                            ' P_Matrix_X is borrowed to hold the level matrix; GetDrawData
                            ' reassigns it on the next projection.
                            P_Matrix_X = Contour_Z(ObjectNumber)
                            For LinePointNumber = 0 To CurveIndex - 1
                                For ColumnIndex = 0 To CurveIndex_end - 1
                                    DrawContour(P(LinePointNumber, ColumnIndex).X, P(LinePointNumber, ColumnIndex).Y, P_matrix_Z.K1(LinePointNumber, ColumnIndex), P(LinePointNumber, ColumnIndex + 1).X, P(LinePointNumber, ColumnIndex + 1).Y, P_matrix_Z.K1(LinePointNumber, ColumnIndex + 1), P(LinePointNumber + 1, ColumnIndex + 1).X, P(LinePointNumber + 1, ColumnIndex + 1).Y, P_matrix_Z.K1(LinePointNumber + 1, ColumnIndex + 1), P_Matrix_X, g2)

                                    DrawContour(P(LinePointNumber, ColumnIndex).X, P(LinePointNumber, ColumnIndex).Y, P_matrix_Z.K1(LinePointNumber, ColumnIndex), P(LinePointNumber + 1, ColumnIndex + 1).X, P(LinePointNumber + 1, ColumnIndex + 1).Y, P_matrix_Z.K1(LinePointNumber + 1, ColumnIndex + 1), P(LinePointNumber + 1, ColumnIndex).X, P(LinePointNumber + 1, ColumnIndex).Y, P_matrix_Z.K1(LinePointNumber + 1, ColumnIndex), P_Matrix_X, g2)
                                Next
                            Next
                        End If
                    Else
                        ' Row modes: each grid row is a closed polygon, filled for 8 or 24 and
                        ' outlined for 16 or 24.
                        ReDim P2(CurveIndex_end)
                        If DrawKind = 8 Or DrawKind = 24 Then
                            '画面
                            P_matrix_Z = Matrix_Z(ObjectNumber)
                            If Max_ZZ(ObjectNumber) = 0 Then
                                Scale_Color = 1
                            Else
                                If DrawColorType(ObjectNumber) = 0 Then
                                    CurveIndex_start = Draw_Cloud_Red(ObjectNumber)
                                    Scale_Color = (510 + CurveIndex_start) / Max_ZZ(ObjectNumber)
                                ElseIf DrawColorType(ObjectNumber) = 1 Then
                                    CurveIndex_start = Draw_Cloud_Green(ObjectNumber)
                                    Scale_Color = (510 + CurveIndex_start) / Max_ZZ(ObjectNumber)
                                ElseIf DrawColorType(ObjectNumber) = 2 Then
                                    CurveIndex_start = Draw_Cloud_Blue(ObjectNumber)
                                    Scale_Color = (510 + CurveIndex_start) / Max_ZZ(ObjectNumber)
                                ElseIf DrawColorType(ObjectNumber) = 3 Then
                                    CurveIndex_start = Draw_Cloud_Black(ObjectNumber)
                                    Scale_Color = CurveIndex_start / Max_ZZ(ObjectNumber)
                                Else
                                    Scale_Color = 1402 / Max_ZZ(ObjectNumber)
                                End If
                            End If
                            ' The fill colour is the sum of the row's Z values minus Min_ZZ. For
                            ' these types the load handler scaled Max_ZZ and Min_ZZ by the column
                            ' count to match this sum.
                            For LinePointNumber = 0 To CurveIndex
                                ColorValue = 0
                                For ColumnIndex = 0 To CurveIndex_end
                                    P2(ColumnIndex).X = P(LinePointNumber, ColumnIndex).X
                                    P2(ColumnIndex).Y = P(LinePointNumber, ColumnIndex).Y
                                    ColorValue += P_matrix_Z.K1(LinePointNumber, ColumnIndex)
                                Next
                                ColorValue -= Min_ZZ(ObjectNumber)
                                g2.FillPolygon(GetColor(ColorValue * Scale_Color, DrawColorType(ObjectNumber), ObjectNumber), P2)
                            Next

                            g3 = Graphics.FromImage(PictureColor(ObjectNumber))
                            g3.Clear(Color.White)
                            g3.DrawString(DrawObjName(ObjectNumber), Me.Font, DrawObjColor(ObjectNumber), 5.0!, 5.0!)
                            ColorValue = Max_ZZ(ObjectNumber) + Min_ZZ(ObjectNumber)
                            ColorStep = Max_ZZ(ObjectNumber) / 21
                            LegendY = 20
                            If P2.Length <> 4 Then ReDim P2(3)
                            P2(0).X = 5
                            P2(1).X = 5
                            P2(2).X = 45
                            P2(3).X = 45
                            P2(2).Y = LegendY
                            P2(1).Y = LegendY
                            Do
                                LegendY += 10
                                P2(0).Y = P2(1).Y
                                P2(3).Y = P2(1).Y
                                P2(1).Y = LegendY
                                P2(2).Y = LegendY
                                g3.FillPolygon(GetColor((ColorValue - Min_ZZ(ObjectNumber)) * Scale_Color, DrawColorType(ObjectNumber), ObjectNumber), P2)
                                ' Labels divide by the column count to show plain Z values.
                                g3.DrawString((ColorValue / (CurveIndex_end + 1)).ToString(), Me.Font, Brushes.Black, P2(3).X + 2, LegendY - 11)
                                ColorValue -= ColorStep
                                LegendY += 10
                                If Not (ColorValue > Min_ZZ(ObjectNumber) + ColorStep / 2) Then Exit Do
                                P2(0).Y = P2(1).Y
                                P2(3).Y = P2(1).Y
                                P2(1).Y = LegendY
                                P2(2).Y = LegendY
                                g3.FillPolygon(GetColor((ColorValue - Min_ZZ(ObjectNumber)) * Scale_Color, DrawColorType(ObjectNumber), ObjectNumber), P2)
                                ColorValue -= ColorStep
                            Loop
                            LegendY += 10
                            P2(0).Y = P2(1).Y
                            P2(3).Y = P2(1).Y
                            P2(1).Y = LegendY
                            P2(2).Y = LegendY
                            g3.FillPolygon(GetColor(0, DrawColorType(ObjectNumber), ObjectNumber), P2)
                            g3.DrawString((Min_ZZ(ObjectNumber) / (CurveIndex_end + 1)).ToString(), Me.Font, Brushes.Black, P2(3).X + 2, LegendY - 11)
                            g3.Save()
                        End If
                        If DrawKind = 16 Or DrawKind = 24 Then
                            '画网格
                            myPen = DrawGridPen(ObjectNumber)
                            ' The colour scale above may have shrunk P2 to four points.
                            If P2.Length <> CurveIndex_end + 1 Then ReDim P2(CurveIndex_end)
                            For LinePointNumber = 0 To CurveIndex
                                For ColumnIndex = 0 To CurveIndex_end
                                    P2(ColumnIndex).X = P(LinePointNumber, ColumnIndex).X
                                    P2(ColumnIndex).Y = P(LinePointNumber, ColumnIndex).Y
                                Next
                                g2.DrawPolygon(myPen, P2)
                            Next
                        End If
                    End If
                End If
            Loop
        End If

        ' Place the inner plot flush with the bottom margin, leaving the title band above it.
        g.DrawImage(NameArea, 10, DrawArea.Height - 10 - si, sj, si)
        If DrawTitle <> "" Then
            ' ObjectNumber is reused as the title's centre x, just right of the inner plot's
            ' midpoint.
            ObjectNumber = sj \ 2 + 25
            Dim CenterString As New StringFormat()
            CenterString.Alignment = StringAlignment.Center
            g.DrawString(DrawTitle, DrawTitleFont, DrawTitleColor, ObjectNumber, 2, CenterString)
        End If
        If IsShowAxis Then
            g = Graphics.FromImage(DrawArea)
            sj = 58
            ' The glyph fits a 58-pixel box whose corner is 78 pixels from the right and bottom
            ' edges. The same stretch rule as the plot decides whether the two scales are
            ' equalised.
            Scale_X = sj / AxisMax_X
            Scale_Y = sj / AxisMax_Y
            If Not DrawIsExtrude Then
                If Scale_X > Scale_Y Then
                    Scale_X = Scale_Y
                Else
                    Scale_Y = Scale_X
                End If
            End If
            ' The implicit path and the triangle markers leave sp with three points; the glyph
            ' needs four.
            If sp.Length = 3 Then ReDim sp(3)
            si = sj + 20
            sj = 0
            Do
                ' sp(0) becomes the origin and sp(1)–sp(3) the x, y and z ends, offset from the
                ' glyph corner by their distance from the glyph minimum.
                sp(sj).X = DrawArea.Width - si + (Axis_Draw(sj, 0) - AxisMin_X) * Scale_X
                sp(sj).Y = DrawArea.Height - si + (Axis_Draw(sj, 1) - AxisMin_Y) * Scale_Y
                sj += 1
            Loop While sj <= 3
            g.DrawLine(Pens.Black, sp(0), sp(1))
            g.DrawLine(Pens.Black, sp(0), sp(2))
            g.DrawLine(Pens.Black, sp(0), sp(3))
            si = 4
            sj = 16
            ' Label placement: when an axis end lies left of the origin, the letter goes 4 pixels
            ' to its left. It sits just below the end if the origin is higher on screen, and 16
            ' pixels above otherwise. When the end lies to the right, the letter sits just right
            ' of it, raised 10 pixels.
            If sp(0).X > sp(1).X Then
                CurveIndex = sp(1).X - si
                If sp(0).Y < sp(1).Y + 2 Then
                    ObjectNumber = sp(1).Y + 1
                Else
                    ObjectNumber = sp(1).Y - sj
                End If
            Else
                CurveIndex = sp(1).X + 1
                ObjectNumber = sp(1).Y - sj \ 2 - 2
            End If
            g.DrawString("x", AxisFont, Brushes.Black, CurveIndex, ObjectNumber)

            If sp(0).X > sp(2).X Then
                CurveIndex = sp(2).X - si
                If sp(0).Y < sp(2).Y + 2 Then
                    ObjectNumber = sp(2).Y + 1
                Else
                    ObjectNumber = sp(2).Y - sj
                End If
            Else
                CurveIndex = sp(2).X + 1
                ObjectNumber = sp(2).Y - sj \ 2 - 2
            End If
            g.DrawString("y", AxisFont, Brushes.Black, CurveIndex, ObjectNumber)

            If sp(0).X > sp(3).X Then
                CurveIndex = sp(3).X - si
                If sp(0).Y < sp(3).Y + 2 Then
                    ObjectNumber = sp(3).Y + 1
                Else
                    ObjectNumber = sp(3).Y - sj
                End If
            Else
                CurveIndex = sp(3).X + 1
                ObjectNumber = sp(3).Y - sj \ 2 - 2
            End If
            g.DrawString("z", AxisFont, Brushes.Black, CurveIndex, ObjectNumber)
        End If
        ' Show the finished bitmap; double-clicking the picture saves this image.
        PictureBox_3D.Image = DrawArea
    End Sub
    ''' <summary>
    ''' Draws the contour segments that cross one triangle. The three vertices are sorted by Z into
    ''' Max, Mid and Min. For every level between Min_ and Max_, one endpoint lies on the Max–Min
    ''' edge and the other on the Min–Mid or Mid–Max edge, each found by linear interpolation. Each
    ''' segment is coloured (255 - c, 50, c) from the level's colour index c.
    ''' </summary>
    Private Sub DrawContour(ByVal x1 As Integer, ByVal y1 As Integer, ByVal z1 As Double, ByVal x2 As Integer, ByVal y2 As Integer, ByVal z2 As Double, ByVal x3 As Integer, ByVal y3 As Integer, ByVal z3 As Double, ByRef P_Contour As Matrix, ByRef g As Graphics)
        Dim Max_index, Min_index, k4 As Integer, scalex As Double
        Dim MaxX, MaxY, MidX, MidY, MinX, MinY As Integer, Max_, Mid_, Min_ As Double
        ' Order the first two vertices; on a tie the second becomes Max.
        If z1 > z2 Then
            MaxX = x1 : MaxY = y1 : Max_ = z1
            MidX = x2 : MidY = y2 : Mid_ = z2
        Else
            MaxX = x2 : MaxY = y2 : Max_ = z2
            MidX = x1 : MidY = y1 : Mid_ = z1
        End If
        ' Insert the third vertex above, below or between the first two.
        If z3 > Max_ Then
            MinX = MidX : MinY = MidY : Min_ = Mid_
            MidX = MaxX : MidY = MaxY : Mid_ = Max_
            MaxX = x3 : MaxY = y3 : Max_ = z3
        ElseIf z3 < Mid_ Then
            MinX = x3 : MinY = y3 : Min_ = z3
        Else
            MinX = MidX : MinY = MidY : Min_ = Mid_
            MidX = x3 : MidY = y3 : Mid_ = z3
        End If
        ' Skip triangles wholly at or below the lowest level, wholly at or above the highest, or
        ' flat. The flat check also keeps Max_ - Min_ nonzero for the division below.
        If Max_ <= P_Contour.K1(0, 0) Or Min_ >= P_Contour.K1(0, P_Contour.m) Or Max_ = Min_ Then Exit Sub
        Min_index = 0
        ' Min_index becomes the first level at or above Min_.
        Do While Min_index <= P_Contour.m
            If Min_ <= P_Contour.K1(0, Min_index) Then Exit Do
            Min_index += 1
        Loop
        ' Max_index becomes the last level at or below Max_; the loop below draws every level from
        ' Min_index to Max_index.
        Max_index = P_Contour.m
        Do While Max_index >= 0
            If Max_ >= P_Contour.K1(0, Max_index) Then
                Exit Do
            End If
            Max_index -= 1
        Loop
        Do While Min_index <= Max_index
            ' scalex is the negative fraction of the way from Max_ toward Min_. Example: Max z =
            ' 10 at (0, 0), Min z = 0 at (10, 0), level 4 gives scalex = -0.6 and x1 = -0.6 × (0 -
            ' 10) + 0 = 6.
            scalex = (P_Contour.K1(0, Min_index) - Max_) / (Max_ - Min_)
            x1 = scalex * (MaxX - MinX) + MaxX
            y1 = scalex * (MaxY - MinY) + MaxY
            scalex = P_Contour.K1(0, Min_index)
            ' The second endpoint lies on the Min_–Mid_ edge when the level is below Mid_ or Mid_
            ' equals Max_ (the level is then Max_, and the endpoint is the Mid_ vertex), and on
            ' the Mid_–Max_ edge otherwise. These formulas rely on the vertices being ordered Max_
            ' ≥ Mid_ ≥ Min_.
            If Mid_ > scalex Or Mid_ = Max_ Then
                scalex = (scalex - Mid_) / (Mid_ - Min_)
                x2 = scalex * (MidX - MinX) + MidX
                y2 = scalex * (MidY - MinY) + MidY
            Else
                scalex = (scalex - Max_) / (Max_ - Mid_)
                x2 = scalex * (MaxX - MidX) + MaxX
                y2 = scalex * (MaxY - MidY) + MaxY
            End If
            ' Row 1 holds the level's colour index from GetContour, in 0..255.
            k4 = CInt(P_Contour.K1(1, Min_index))
            ' With 6 divisions, the first level draws (255, 50, 0) and the last (51, 50, 204).
            g.DrawLine(New Pen(Color.FromArgb(255 - k4, 50, k4)), x1, y1, x2, y2)
            Min_index += 1
        Loop
    End Sub
    ''' <summary>
    ''' Maps an integer position to a brush for the chosen scheme. Red (0): blue rises 0→255 with
    ''' red held at the channel value, then red falls to 0, then green rises, so the input spans 510
    ''' + channel value. Green and blue permute the same shape, grey returns (z, z, z), and the
    ''' default runs magenta, blue, cyan, green, yellow, red, darker red. With red value 255: z =
    ''' 100 gives (255, 0, 100), 300 gives (210, 0, 255), 600 gives (0, 90, 255).
    ''' </summary>
    Private Function GetColor(ByVal z As Integer, ByRef ColorType As Short, ByRef i As Integer) As Brush
        If ColorType = 0 Then
            If z < 256 Then
                Return New SolidBrush(Color.FromArgb(Draw_Cloud_Red(i), 0, z))
            Else
                z -= 255
                If z <= Draw_Cloud_Red(i) Then
                    z = Draw_Cloud_Red(i) - z
                    Return New SolidBrush(Color.FromArgb(z, 0, 255))
                Else
                    z -= Draw_Cloud_Red(i)
                    Return New SolidBrush(Color.FromArgb(0, z, 255))
                End If
            End If
        ElseIf ColorType = 1 Then
            If z < 256 Then
                Return New SolidBrush(Color.FromArgb(z, Draw_Cloud_Green(i), 0))
            Else
                z -= 255
                If z <= Draw_Cloud_Green(i) Then
                    z = Draw_Cloud_Green(i) - z
                    Return New SolidBrush(Color.FromArgb(255, z, 0))
                Else
                    z -= Draw_Cloud_Green(i)
                    Return New SolidBrush(Color.FromArgb(255, 0, z))
                End If
            End If
        ElseIf ColorType = 2 Then
            If z < 256 Then
                Return New SolidBrush(Color.FromArgb(0, z, Draw_Cloud_Blue(i)))
            Else
                z -= 255
                If z <= Draw_Cloud_Blue(i) Then
                    z = Draw_Cloud_Blue(i) - z
                    Return New SolidBrush(Color.FromArgb(0, 255, z))
                Else
                    z -= Draw_Cloud_Blue(i)
                    Return New SolidBrush(Color.FromArgb(z, 255, 0))
                End If
            End If
        ElseIf ColorType = 3 Then
            ' Grey: Scale_Color for this scheme is the channel value over the range, so z stays
            ' within 0..channel value.
            Return New SolidBrush(Color.FromArgb(z, z, z))
        Else
            ' Default ramp in 255-wide segments: 0 gives (255, 0, 255), and the maximum of 1402
            ' used by Plot3D falls in the last segment as (128, 0, 0).
            If z < 256 Then
                Return New SolidBrush(Color.FromArgb(255 - z, 0, 255))
            Else
                z -= 255
                If z < 256 Then
                    Return New SolidBrush(Color.FromArgb(0, z, 255))
                Else
                    z -= 255
                    If z < 256 Then
                        Return New SolidBrush(Color.FromArgb(0, 255, 255 - z))
                    Else
                        z -= 255
                        If z < 256 Then
                            Return New SolidBrush(Color.FromArgb(z, 255, 0))
                        Else
                            z -= 255
                            If z < 255 Then
                                Return New SolidBrush(Color.FromArgb(255, 255 - z, 0))
                            Else
                                z = 510 - z
                                Return New SolidBrush(Color.FromArgb(z, 0, 0))
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' 132 is the Windows hit-test message. Turning a client-area result (1) into a caption result
    ''' (2) lets the borderless form be dragged by its background like a title bar.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Msg = 132 And m.Result = CType(1, IntPtr) Then
            m.Result = CType(2, IntPtr)
        End If
    End Sub

    ''' <summary>
    ''' Prepares per-object state and the context menu, then draws. Matrix_X/Y/Z, DrawType and
    ''' IsPlotImplicit must be set by the caller before the form loads, since they are read here and
    ''' not resized.
    ''' </summary>
    Private Sub FormPlot3D_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Match fonts and button images to the main FormNumber window.
        Label1.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, Label1.Font.Size)
        ContextMenuStrip1.Font = New Font(FormNumber.ContextMenuStrip11.Font.FontFamily, ContextMenuStrip1.Font.Size)
        Button_Close.BackgroundImage = FormNumber.Button_Close.BackgroundImage
        Button_Max.BackgroundImage = FormNumber.Button_Max.BackgroundImage
        Button_Min.BackgroundImage = FormNumber.Button_Min.BackgroundImage

        ' Both angles at zero means none was supplied, so use the default view.
        If Look1 = 0 And Look2 = 0 Then
            Look1 = -30
            Look2 = 135
        End If
        Lookw = 1

        Dim ObjectNumber As Integer = Matrix_X.Length - 1, J, Row_End, i, k As Integer
        P_matrix_Z = Matrix_Z(0)
        Max_Z = P_matrix_Z.K1(0, 0)
        Min_Z = Max_Z
        ' ReDim without Preserve resets every listed array to one slot per object, so names and
        ' styles are rebuilt below.
        ReDim Draw_X(ObjectNumber), Draw_Y(ObjectNumber), DrawObjColor(ObjectNumber), DrawCurvePointColor(ObjectNumber), DrawObjFont(ObjectNumber), DrawCurvePen(ObjectNumber), DrawGridPen(ObjectNumber), DrawCurveIsHide(ObjectNumber), DrawCurveIsCurve(ObjectNumber), DrawObjName(ObjectNumber), DrawCurvePointType(ObjectNumber), Contour_Z(ObjectNumber), DrawColorType(ObjectNumber), Draw_Cloud_Black(ObjectNumber), Draw_Cloud_Blue(ObjectNumber), Draw_Cloud_Green(ObjectNumber), Draw_Cloud_Red(ObjectNumber), Max_ZZ(ObjectNumber), Min_ZZ(ObjectNumber), FormColor(ObjectNumber), PictureColor(ObjectNumber), FormLocation(ObjectNumber)

        ' One Random instance is used for all colours so successive picks differ.
        Dim myRandom As New Random()
        Do While ObjectNumber >= 0

            ' Channel values start at 255, the widest middle segment in GetColor.
            Draw_Cloud_Red(ObjectNumber) = 255
            Draw_Cloud_Green(ObjectNumber) = 255
            Draw_Cloud_Blue(ObjectNumber) = 255
            Draw_Cloud_Black(ObjectNumber) = 255
            ' Random.Next excludes its upper bound, so each component is 0..254; green is fixed at
            ' 0.
            DrawCurvePointColor(ObjectNumber) = New SolidBrush(Color.FromArgb(myRandom.Next(0, 255), 0, myRandom.Next(0, 255)))

            DrawObjFont(ObjectNumber) = New Font(Me.Font.FontFamily, 10.0!)
            DrawCurvePen(ObjectNumber) = New Pen(New SolidBrush(Color.FromArgb(myRandom.Next(0, 255), 0, myRandom.Next(0, 255))), 2.0!)
            DrawGridPen(ObjectNumber) = New Pen(New SolidBrush(Color.FromArgb(myRandom.Next(0, 255), 0, myRandom.Next(0, 255))), 1.0!)
            DrawCurveIsHide(ObjectNumber) = False
            DrawCurveIsCurve(ObjectNumber) = True
            DrawColorType(ObjectNumber) = 4
            Contour_Z(ObjectNumber) = New Matrix

            ' Contour levels with 6 divisions are built up front only for these initial types;
            ' other objects get them when contours are first switched on.
            If DrawType(ObjectNumber) = 4 Or DrawType(ObjectNumber) = 8 Or DrawType(ObjectNumber) = 16 Then
                DrawObjColor(ObjectNumber) = New SolidBrush(Color.FromArgb(myRandom.Next(0, 255), 50, myRandom.Next(0, 255)))
                GetContour(6, Contour_Z(ObjectNumber), Matrix_Z(ObjectNumber))
            ElseIf DrawType(ObjectNumber) = 0 Then
                DrawObjColor(ObjectNumber) = New SolidBrush(DrawCurvePen(ObjectNumber).Color)
            ElseIf DrawType(ObjectNumber) = 1 Then
                DrawObjColor(ObjectNumber) = GetColor(myRandom.Next(0, 255), DrawColorType(ObjectNumber), ObjectNumber)
            ElseIf DrawType(ObjectNumber) = 2 Then
                DrawObjColor(ObjectNumber) = New SolidBrush(DrawGridPen(ObjectNumber).Color)
            End If
            ' Every non-curve object gets its own hidden colour-scale window. The window's Text
            ' stores the object index that the drag handlers look up.
            If DrawType(ObjectNumber) <> 0 And IsPlotImplicit = False Then
                AddForm(FormColor(ObjectNumber), PictureColor(ObjectNumber))
                FormColor(ObjectNumber).Text = ObjectNumber.ToString
            End If


            P_Matrix_X = Matrix_X(ObjectNumber)
            Row_End = P_Matrix_X.m - 1
            ' Row_End is the last row index and J the last column index of the input grid.
            J = P_Matrix_X.K1.Length \ (Row_End + 1) - 1
            P_Draw_X = New Matrix
            P_Draw_Y = New Matrix

            ' The projection targets share the input grid's shape.
            ReDim P_Draw_X.K1(Row_End, J), P_Draw_Y.K1(Row_End, J)
            Draw_X(ObjectNumber) = P_Draw_X
            Draw_Y(ObjectNumber) = P_Draw_Y
            ' Unlike the inputs, the Draw matrices store the last row index in m; GetDrawData and
            ' Plot3D rely on this.
            P_Draw_X.m = Row_End
            P_Draw_Y.m = Row_End

            P_matrix_Z = Matrix_Z(ObjectNumber)
            ' Per-object Z range; Max_Z and Min_Z accumulate the range over all objects.
            Max_ZZ(ObjectNumber) = P_matrix_Z.K1(0, 0)
            Min_ZZ(ObjectNumber) = Max_ZZ(ObjectNumber)
            For i = 0 To Row_End
                For k = 0 To J
                    If Max_ZZ(ObjectNumber) < P_matrix_Z.K1(i, k) Then
                        Max_ZZ(ObjectNumber) = P_matrix_Z.K1(i, k)
                    ElseIf Min_ZZ(ObjectNumber) > P_matrix_Z.K1(i, k) Then
                        Min_ZZ(ObjectNumber) = P_matrix_Z.K1(i, k)
                    End If
                Next
            Next
            If Max_ZZ(ObjectNumber) > Max_Z Then
                Max_Z = Max_ZZ(ObjectNumber)
            End If
            If Min_ZZ(ObjectNumber) < Min_Z Then
                Min_Z = Min_ZZ(ObjectNumber)
            End If
            ' Max_ZZ becomes the span, and both values are scaled to match the sums Plot3D colours
            ' with: four corners per cell below type 8, one row of J + 1 values otherwise.
            ' Example, type 1 with Z from 2 to 7: Max_ZZ = 20 and Min_ZZ = 8, and a cell with
            ' corners 2, 2, 3, 3 sums to 10, giving 2.
            Max_ZZ(ObjectNumber) -= Min_ZZ(ObjectNumber)
            If DrawType(ObjectNumber) < 8 Then
                Max_ZZ(ObjectNumber) *= 4
                Min_ZZ(ObjectNumber) *= 4
            Else
                Max_ZZ(ObjectNumber) *= (J + 1)
                Min_ZZ(ObjectNumber) *= (J + 1)
            End If
            ObjectNumber -= 1
        Loop


        ' The second pass builds one menu entry per object and measures each name to size the
        ' legend column.
        Dim mObj As Graphics = PictureBox_3D.CreateGraphics(), si As Integer, Item, Item1, Item2, Item3, Item4, Item5 As System.Windows.Forms.ToolStripMenuItem
        si = 0

        For ObjectNumber = 0 To Matrix_X.Length - 1
            ' Unnamed objects get a default name with their index.
            If DrawObjName(ObjectNumber) = "" Then DrawObjName(ObjectNumber) = "对象" & ObjectNumber.ToString
            Item = ContextMenuStrip1.Items.Add(DrawObjName(ObjectNumber))
            ' The top-level item's ToolTipText carries the object index; GetCurveIndex climbs from
            ' any submenu item to find it.
            Item.ToolTipText = ObjectNumber.ToString
            If IsPlotImplicit = True Then
                ' Implicit plots force cloud fill on object 0 and fall through to the surface
                ' submenu.
                DrawType(0) = 1
            Else
                J = mObj.MeasureString(DrawObjName(ObjectNumber), DrawObjFont(ObjectNumber)).Width
                If si < J Then si = J
                Item1 = Item.DropDownItems.Add("名称")
                AddHandler Item1.Click, AddressOf CurveName
                Item1 = Item.DropDownItems.Add("颜色")
                AddHandler Item1.Click, AddressOf ObjectColorFunction
                ' Curve objects get the curve submenu, and Continue For then skips the surface
                ' submenu.
                If DrawType(ObjectNumber) = 0 Then
                    Item1 = Item.DropDownItems.Add("曲线")
                    ' The enable toggle is offered only for matrices with more than one row and
                    ' more than one column (m < K1.Length means more than one column).
                    If (Matrix_X(ObjectNumber).m > 1 And Matrix_X(ObjectNumber).m < Matrix_X(ObjectNumber).K1.Length) Then
                        ' DrawType is 0 in this branch, so the first label is the one used.
                        If DrawType(ObjectNumber) <= 0 Then
                            Item2 = Item1.DropDownItems.Add("关闭")
                        Else
                            Item2 = Item1.DropDownItems.Add("开启")
                        End If
                        AddHandler Item2.Click, AddressOf CurveEnable
                    End If
                    Item2 = Item1.DropDownItems.Add("颜色")
                    AddHandler Item2.Click, AddressOf DrawCurveColorFunction
                    Item2 = Item1.DropDownItems.Add("线宽")
                    AddHandler Item2.Click, AddressOf DrawCurveWidthFunction
                    Item2 = Item1.DropDownItems.Add("折线")
                    AddHandler Item2.Click, AddressOf DrawCurveIsCurveFunction
                    Item2 = Item1.DropDownItems.Add("据点")
                    Item3 = Item2.DropDownItems.Add("颜色")
                    AddHandler Item3.Click, AddressOf DrawCurvePointColorFunction
                    Item3 = Item2.DropDownItems.Add("无")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("圆")
                    ' For more than 5000 values the line starts hidden and circle markers are used
                    ' instead.
                    If Matrix_X(ObjectNumber).K1.Length > 5000 AndAlso DrawType(ObjectNumber) = 0 Then
                        DrawCurveIsHide(ObjectNumber) = True
                        DrawCurvePointType(ObjectNumber) = 1
                        Item3.Enabled = Me.Enabled
                    End If
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("加号")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("乘号")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("方形")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("菱形")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("三角形(上)")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("三角形(下)")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("三角形(左)")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("三角形(右)")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item3 = Item2.DropDownItems.Add("原始数据")
                    AddHandler Item3.Click, AddressOf DrawCurvePointTypeFunction
                    Item2 = Item1.DropDownItems.Add("线形")
                    Item3 = Item2.DropDownItems.Add("无")
                    AddHandler Item3.Click, AddressOf DrawCurveTypeFunction
                    Item3 = Item2.DropDownItems.Add("点")
                    AddHandler Item3.Click, AddressOf DrawCurveTypeFunction
                    Item3 = Item2.DropDownItems.Add("实线")
                    AddHandler Item3.Click, AddressOf DrawCurveTypeFunction
                    Item3 = Item2.DropDownItems.Add("线段")
                    AddHandler Item3.Click, AddressOf DrawCurveTypeFunction
                    Item3 = Item2.DropDownItems.Add("线段点")
                    AddHandler Item3.Click, AddressOf DrawCurveTypeFunction
                    Item3 = Item2.DropDownItems.Add("自定义")
                    AddHandler Item3.Click, AddressOf DrawCurveTypeFunction
                    Continue For
                End If
            End If
            Item1 = Item.DropDownItems.Add("面图")
            Item2 = Item1.DropDownItems.Add("云图")
            ' The label reflects the current state: a cloud type (odd) or row fill (8) starts with
            ' the off label.
            If DrawType(ObjectNumber) Mod 2 = 1 Or DrawType(ObjectNumber) = 8 Then
                Item3 = Item2.DropDownItems.Add("关闭")
            Else
                Item3 = Item2.DropDownItems.Add("开启")
            End If
            AddHandler Item3.Click, AddressOf CloudDraw
            Item3 = Item2.DropDownItems.Add("方案")

            Item4 = Item3.DropDownItems.Add("红色")
            Item5 = Item4.DropDownItems.Add("开启")
            AddHandler Item5.Click, AddressOf CloudColorRed
            Item5 = Item4.DropDownItems.Add("设置值")
            AddHandler Item5.Click, AddressOf CloudValueRed

            Item4 = Item3.DropDownItems.Add("绿色")
            Item5 = Item4.DropDownItems.Add("开启")
            AddHandler Item5.Click, AddressOf CloudColorGreen
            Item5 = Item4.DropDownItems.Add("设置值")
            AddHandler Item5.Click, AddressOf CloudValueGreen

            Item4 = Item3.DropDownItems.Add("蓝色")
            Item5 = Item4.DropDownItems.Add("开启")
            AddHandler Item5.Click, AddressOf CloudColorBlue
            Item5 = Item4.DropDownItems.Add("设置值")
            AddHandler Item5.Click, AddressOf CloudValueBlue

            Item4 = Item3.DropDownItems.Add("灰度")
            Item5 = Item4.DropDownItems.Add("开启")
            AddHandler Item5.Click, AddressOf CloudColorBlack
            Item5 = Item4.DropDownItems.Add("设置值")
            AddHandler Item5.Click, AddressOf CloudValueBlack

            Item4 = Item3.DropDownItems.Add("默认")
            Item5 = Item4.DropDownItems.Add("开启")
            AddHandler Item5.Click, AddressOf CloudColorDefault

            '添加云图颜色表
            Item3 = Item2.DropDownItems.Add("颜色表")
            AddHandler Item3.Click, AddressOf ColorClick
            '添加网格
            Item2 = Item1.DropDownItems.Add("网格")
            ' The grid label likewise starts as off when the grid is the only mode (2 or 16).
            If DrawType(ObjectNumber) = 2 Or DrawType(ObjectNumber) = 16 Then
                Item3 = Item2.DropDownItems.Add("关闭")
            Else
                Item3 = Item2.DropDownItems.Add("开启")
            End If
            AddHandler Item3.Click, AddressOf GridEnable

            Item3 = Item2.DropDownItems.Add("颜色")
            AddHandler Item3.Click, AddressOf GridColor

            Item3 = Item2.DropDownItems.Add("线宽")
            AddHandler Item3.Click, AddressOf GridWidth
            ' Contours are offered for types up to 8, and never in implicit mode.
            If DrawType(ObjectNumber) <= 8 AndAlso IsPlotImplicit = False Then
                Item2 = Item1.DropDownItems.Add("等高线")
                If DrawType(ObjectNumber) = 4 Then
                    Item3 = Item2.DropDownItems.Add("关闭")
                Else
                    Item3 = Item2.DropDownItems.Add("开启")
                End If
                AddHandler Item3.Click, AddressOf ContoursEnable
                Item3 = Item2.DropDownItems.Add("等分数")
                AddHandler Item3.Click, AddressOf ContoursNumber
            End If
        Next
        ' 40 pixels for the line sample and gap, plus the widest name.
        DrawObjNameLength = 40 + si
        TitleHeight = 25
        DrawTitleFont = New Font(Me.Font.FontFamily, 10.0!)
        DrawTitleColor = New SolidBrush(Color.Black)
        DrawIsExtrude = True

        ' Order matters: GetDrawData normalises with GetMaxMin's ranges, and Plot3D draws
        ' GetDrawData's projections and bounding box.
        GetMaxMin()
        GetDrawData()
        Plot3D()


        ' Copy window behaviour from the main FormNumber window.
        TopMost = FormNumber.TopMost
        BackColor = FormNumber.BackColor
        Opacity = FormNumber.Opacity
    End Sub
    ''' <summary>
    ''' Finds, over every object and every grid point, the minimum and span of X, Y and Z for
    ''' GetDrawData's normalisation. The seeds come from the last object's first point, matching the
    ''' downward loop.
    ''' </summary>
    Private Sub GetMaxMin()
        Dim i, ObjectNumber, j, k, g As Integer
        ObjectNumber = Matrix_X.Length - 1
        P_Matrix_X = Matrix_X(ObjectNumber)
        P_matrix_Y = Matrix_Y(ObjectNumber)
        P_matrix_Z = Matrix_Z(ObjectNumber)
        MaxX0 = P_Matrix_X.K1(0, 0)
        MaxY0 = P_matrix_Y.K1(0, 0)
        MaxZ0 = P_matrix_Z.K1(0, 0)
        MinX0 = MaxX0
        MinY0 = MaxY0
        MinZ0 = MaxZ0
        Do While ObjectNumber >= 0
            P_Matrix_X = Matrix_X(ObjectNumber)
            P_matrix_Y = Matrix_Y(ObjectNumber)
            P_matrix_Z = Matrix_Z(ObjectNumber)
            j = P_Matrix_X.m - 1
            ' Input grids: m is the row count and K1.Length \ m the column count.
            k = P_Matrix_X.K1.Length \ P_Matrix_X.m - 1
            For i = 0 To j
                For g = 0 To k
                    '得到最大最小的二维数组
                    If P_Matrix_X.K1(i, g) > MaxX0 Then
                        MaxX0 = P_Matrix_X.K1(i, g)
                    ElseIf P_Matrix_X.K1(i, g) < MinX0 Then
                        MinX0 = P_Matrix_X.K1(i, g)
                    End If
                    If P_matrix_Y.K1(i, g) > MaxY0 Then
                        MaxY0 = P_matrix_Y.K1(i, g)
                    ElseIf P_matrix_Y.K1(i, g) < MinY0 Then
                        MinY0 = P_matrix_Y.K1(i, g)
                    End If
                    If P_matrix_Z.K1(i, g) > MaxZ0 Then
                        MaxZ0 = P_matrix_Z.K1(i, g)
                    ElseIf P_matrix_Z.K1(i, g) < MinZ0 Then
                        MinZ0 = P_matrix_Z.K1(i, g)
                    End If
                Next
            Next
            ObjectNumber -= 1
        Loop

        ' Stored as spans: MaxX0 = max - min.
        MaxX0 -= MinX0
        MaxY0 -= MinY0
        MaxZ0 -= MinZ0
    End Sub

    ''' <summary>
    ''' Picks a new legend colour to match DrawType after a mode change, replacing any colour chosen
    ''' through ObjectColorFunction. Curves take the pen colour, and types with the grid flag (2, 3,
    ''' 6, 7) the grid pen colour. Other odd types get a random cloud colour; the rest get a random
    ''' colour with green fixed at 50.
    ''' </summary>
    Private Sub SetObjColor(ByRef k As Integer)
        Dim m As New Random()
        Select Case DrawType(k)
            Case Is <= 0
                '如果是要画曲线
                DrawObjColor(k) = New SolidBrush(DrawCurvePen(k).Color)
            Case 2, 3, 6, 7
                '如果是网格
                DrawObjColor(k) = New SolidBrush(DrawGridPen(k).Color)
            Case Else
                If DrawType(k) Mod 2 = 1 Then
                    '如果是云图
                    DrawObjColor(k) = GetColor(m.Next(0, 510), DrawColorType(k), k)
                Else
                    '如果是面图
                    DrawObjColor(k) = New SolidBrush(Color.FromArgb(m.Next(0, 255), 50, m.Next(0, 255)))
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Late-bound recursion from a menu item up its OwnerItem chain to the first item with a
    ''' non-empty ToolTipText. That text, the object index set in the load handler, is converted to
    ''' Integer.
    ''' </summary>
    Private Function GetCurveIndex(ByVal obj As Object) As Integer
        If obj.ToolTipText <> "" Then
            Return obj.ToolTipText
        Else
            Return GetCurveIndex(obj.OwnerItem)
        End If
    End Function
    ''' <summary>
    ''' Renames an object from an input box, trimming spaces. It then recomputes the legend width
    ''' from all names and redraws, but only when the name changed.
    ''' </summary>
    Private Sub CurveName(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '修改名称
        Dim index_i As Integer = GetCurveIndex(sender), objdata As String, MaxWidth, NameWidth As Integer, k As Boolean, mObj As Graphics
        k = TopMost
        ' TopMost is dropped while the input box is open so this form does not cover it, then
        ' restored.
        TopMost = False
        objdata = InputBox("输入对象名称", "名称", DrawObjName(index_i))
        TopMost = k
        '输入名字
        If objdata.Replace(" ", "") = "" Then
            objdata = ""
        Else
            Do While objdata.EndsWith(" ")
                objdata = Mid(objdata, 1, objdata.Length - 1)
            Loop
            Do While objdata.StartsWith(" ")
                objdata = Mid(objdata, 2, objdata.Length - 1)
            Loop
        End If
        '去掉前后空格
        If objdata <> DrawObjName(index_i) Then
            DrawObjName(index_i) = objdata
            ' The top-level object item shows the new name.
            sender.OwnerItem.Text = objdata
            index_i = Matrix_X.Length
            mObj = PictureBox_3D.CreateGraphics
            Do While index_i > 0
                index_i -= 1
                NameWidth = mObj.MeasureString(DrawObjName(index_i), DrawObjFont(index_i)).Width
                If NameWidth > MaxWidth Then MaxWidth = NameWidth
            Loop
            DrawObjNameLength = 40 + MaxWidth
            Plot3D()
        End If
    End Sub
    ''' <summary>
    ''' Sets the curve's line style. The clicked item is disabled and its siblings enabled, so the
    ''' disabled item marks the current choice. 无 hides the line and the preset patterns set
    ''' DashPattern. The last item asks for a custom pattern and stays enabled for reuse.
    ''' </summary>
    Private Sub DrawCurveTypeFunction(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_i As Integer = GetCurveIndex(sender), Item2 As ToolStripMenuItem, item As ToolStripMenuItem
        item = sender.OwnerItem
        For Each Item2 In item.DropDownItems
            Item2.Enabled = True
        Next

        sender.Enabled = False

        ' Any choice other than 无 shows the line again.
        DrawCurveIsHide(index_i) = False
        If sender.Text = "无" Then
            DrawCurveIsHide(index_i) = True
        ElseIf sender.Text = "点" Then
            DrawCurvePen(index_i).DashPattern = New Single() {1, 2}
        ElseIf sender.Text = "实线" Then
            DrawCurvePen(index_i).DashStyle = Drawing2D.DashStyle.Solid
        ElseIf sender.Text = "线段" Then
            DrawCurvePen(index_i).DashPattern = New Single() {5, 5}
        ElseIf sender.Text = "线段点" Then
            DrawCurvePen(index_i).DashPattern = New Single() {5, 5, 1, 5}
        Else
            sender.Enabled = True
            Dim k As Boolean = TopMost
            TopMost = False
            ' Custom pattern: an even count of whole numbers from 1 to 30, alternating dash and
            ' gap lengths.
            Dim data As String = InputBox("请在文本框里输入2n个正整数[1-30],相邻数据以逗号分隔,其中奇数项代表短划线长度（像素），偶数项代表空白区域长度(像素)", "自定义线形")
            Try
                '设置自定义
                data = data.Replace(" ", "")
                If data <> "" Then
                    Dim Numbers() As String = data.Split(","c), NumberArray() As Single, i As Integer
                    '得到数组
                    If Numbers.Length Mod 2 <> 0 Then
                        MessageBox.Show("数据个数不是偶数个")
                        TopMost = k
                        Exit Sub
                    End If
                    '判断数据个数
                    i = Numbers.Length - 1
                    ReDim NumberArray(i)
                    '创建新的数组
                    Do While i >= 0
                        ' CInt throws on non-numeric text, which the Catch below reports as bad
                        ' data.
                        NumberArray(i) = CInt(Numbers(i))
                        If NumberArray(i) < 1 Or NumberArray(i) > 30 Then
                            MessageBox.Show("数据范围有误")
                            TopMost = k
                            Exit Sub
                        End If
                        i -= 1
                    Loop
                    '将得到的新数组赋给符号线形
                    DrawCurvePen(index_i).DashStyle = Drawing2D.DashStyle.Custom
                    DrawCurvePen(index_i).DashPattern = NumberArray
                Else
                    TopMost = k
                    Exit Sub
                End If
            Catch ex As Exception
                MessageBox.Show("数据有误")
                TopMost = k
                Exit Sub
            End Try
            TopMost = k
        End If
        Plot3D()
    End Sub
    ''' <summary>
    ''' Toggles the contour flag (4) for flag-combination types, building 6-division levels the
    ''' first time. Curves and the contours-only type 4 are left alone, so type 4 cannot switch off
    ''' its only mode.
    ''' </summary>
    Private Sub ContoursEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim i = GetCurveIndex(sender)
        If DrawType(i) <= 0 Then Exit Sub
        If DrawType(i) = 4 Then Exit Sub
        If sender.Text = "开启" Then
            ' m = 0 together with K1(0,0) = 0 is treated as never computed.
            If Contour_Z(i).m = 0 And Contour_Z(i).K1(0, 0) = 0 Then GetContour(6, Contour_Z(i), Matrix_Z(i))
            sender.Text = "关闭"
            DrawType(i) += 4
        Else
            sender.Text = "开启"
            DrawType(i) -= 4
        End If
        SetObjColor(i)
        Plot3D()
    End Sub
    ''' <summary>
    ''' Rebuilds contour levels with a new division count from 2 to 16 and redraws when the count
    ''' changed. The prompt shows the current count, m + 2.
    ''' </summary>
    Private Sub ContoursNumber(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim data As String, k As Boolean = TopMost, i, Number_ As Integer
        TopMost = False
        i = GetCurveIndex(sender)
        If Contour_Z(i).m = 0 And Contour_Z(i).K1(0, 0) = 0 Then
            MessageBox.Show("请先点击[开启]功能")
        Else
            data = InputBox("输入云图等分数[2,16]", "等分数", Contour_Z(i).m + 2)
            If GetDataFromString(data, 16, 2, Number_) Then
                If Number_ <> Contour_Z(i).m + 2 Then
                    GetContour(Number_, Contour_Z(i), Matrix_Z(i))
                    Plot3D()
                End If
            End If
        End If
        TopMost = k
    End Sub
    ''' <summary>
    ''' Maps the clicked marker item's text to a DrawCurvePointType code; the disabled item marks
    ''' the current choice. Any text not listed (原始数据) gives 10, circles on every point.
    ''' </summary>
    Private Sub DrawCurvePointTypeFunction(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_i As Integer = GetCurveIndex(sender), Item As ToolStripMenuItem

        Item = sender.OwnerItem
        For Each Item2 As ToolStripMenuItem In Item.DropDownItems
            Item2.Enabled = True
        Next
        sender.Enabled = False
        If sender.Text = "无" Then
            DrawCurvePointType(index_i) = 0
        ElseIf sender.Text = "圆" Then
            DrawCurvePointType(index_i) = 1
        ElseIf sender.Text = "加号" Then
            DrawCurvePointType(index_i) = 2
        ElseIf sender.Text = "乘号" Then
            DrawCurvePointType(index_i) = 3
        ElseIf sender.Text = "方形" Then
            DrawCurvePointType(index_i) = 4
        ElseIf sender.Text = "菱形" Then
            DrawCurvePointType(index_i) = 5
        ElseIf sender.Text = "三角形(上)" Then
            DrawCurvePointType(index_i) = 6
        ElseIf sender.Text = "三角形(下)" Then
            DrawCurvePointType(index_i) = 7
        ElseIf sender.Text = "三角形(左)" Then
            DrawCurvePointType(index_i) = 8
        ElseIf sender.Text = "三角形(右)" Then
            DrawCurvePointType(index_i) = 9
        Else
            DrawCurvePointType(index_i) = 10
        End If
        Plot3D()
    End Sub
    ''' <summary>
    ''' The new brush colours this object's markers only; the line keeps its pen.
    ''' </summary>
    Private Sub DrawCurvePointColorFunction(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim index_i As Integer = GetCurveIndex(sender), FG As New ColorDialog()
        If FG.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawCurvePointColor(index_i) = New SolidBrush(FG.Color)
            Plot3D()
        End If
    End Sub
    ''' <summary>
    ''' Toggles an object between shown and hidden by negating DrawType and flips the item's label.
    ''' When the object's top menu has four entries, the first item under the fourth one gets the
    ''' opposite label.
    ''' </summary>
    Private Sub CurveEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_i = GetCurveIndex(sender), Item As System.Windows.Forms.ToolStripMenuItem
        If sender.Text = "开启" Then
            sender.Text = "关闭"
        Else
            sender.Text = "开启"
        End If
        Item = sender.OwnerItem
        Item = Item.OwnerItem
        If Item.DropDownItems.Count = 4 Then
            Item = Item.DropDownItems(3)
            Item = Item.DropDownItems(0)
            If sender.Text = "关闭" Then
                Item.Text = "开启"
            Else
                Item.Text = "关闭"
            End If
        End If
        ' Negating DrawType hides or shows the curve while keeping its type. A curve object has
        ' type 0, which negating leaves unchanged, so its line is hidden or shown instead.
        If DrawType(index_i) = 0 Then DrawCurveIsHide(index_i) = (sender.Text = "开启")
        DrawType(index_i) = 0 - DrawType(index_i)
        SetObjColor(index_i)
        Plot3D()
    End Sub

    ''' <summary>
    ''' Sets the red scheme's channel value, 0..255. The value widens or narrows GetColor's middle
    ''' segment and enters Scale_Color, so the plot is redrawn and a visible colour-scale window
    ''' refreshed. The other three channel handlers work the same way.
    ''' </summary>
    Private Sub CloudValueRed(ByVal Obj As ToolStripMenuItem, ByVal e As EventArgs)
        Dim data As String, index_i, k As Integer
        index_i = GetCurveIndex(Obj.OwnerItem)

        data = InputBox("", "设置值范围[0,255]", Draw_Cloud_Red(index_i).ToString())

        Try
            k = CInt(data)
            If k < 0 Or k > 255 Then
                MessageBox.Show("错误的数据")
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("错误的数据")
            Exit Sub
        End Try
        If k <> Draw_Cloud_Red(index_i) Then
            Draw_Cloud_Red(index_i) = k
            Plot3D()
            If FormColor(index_i).Visible Then FormColor(index_i).Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Blue counterpart of CloudValueRed; non-numeric input is caught and reported.
    ''' </summary>
    Private Sub CloudValueBlue(ByVal Obj As ToolStripMenuItem, ByVal e As EventArgs)
        Dim data As String, index_i, k As Integer
        index_i = GetCurveIndex(Obj.OwnerItem)

        data = InputBox("", "设置值范围[0,255]", Draw_Cloud_Blue(index_i).ToString())

        Try
            k = CInt(data)
            If k < 0 Or k > 255 Then
                MessageBox.Show("错误的数据")
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("错误的数据")
            Exit Sub
        End Try
        If k <> Draw_Cloud_Blue(index_i) Then
            Draw_Cloud_Blue(index_i) = k
            Plot3D()
            If FormColor(index_i).Visible Then FormColor(index_i).Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Green counterpart of CloudValueRed.
    ''' </summary>
    Private Sub CloudValueGreen(ByVal Obj As ToolStripMenuItem, ByVal e As EventArgs)
        Dim data As String, index_i, k As Integer
        index_i = GetCurveIndex(Obj.OwnerItem)
        data = InputBox("", "设置值范围[0,255]", Draw_Cloud_Green(index_i).ToString())
        Try
            k = CInt(data)
            If k < 0 Or k > 255 Then
                MessageBox.Show("错误的数据")
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("错误的数据")
            Exit Sub
        End Try
        If k <> Draw_Cloud_Green(index_i) Then
            Draw_Cloud_Green(index_i) = k
            Plot3D()
            If FormColor(index_i).Visible Then FormColor(index_i).Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Grey counterpart: the value is also the top of the grey range, since Scale_Color is this
    ''' value over the Z range.
    ''' </summary>
    Private Sub CloudValueBlack(ByVal Obj As ToolStripMenuItem, ByVal e As EventArgs)
        Dim data As String, index_i, k As Integer
        index_i = GetCurveIndex(Obj.OwnerItem)
        data = InputBox("", "设置值范围[0,255]", Draw_Cloud_Black(index_i).ToString())
        Try
            k = CInt(data)
            If k < 0 Or k > 255 Then
                MessageBox.Show("错误的数据")
                Exit Sub
            End If
        Catch ex As Exception
            MessageBox.Show("错误的数据")
            Exit Sub
        End Try
        If k <> Draw_Cloud_Black(index_i) Then
            Draw_Cloud_Black(index_i) = k
            Plot3D()
            If FormColor(index_i).Visible Then FormColor(index_i).Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Switches the object to the red scheme and redraws; picking the current scheme does nothing.
    ''' </summary>
    Private Sub CloudColorRed(ByVal Obj As ToolStripMenuItem, ByVal e As EventArgs)
        Dim index_i As Integer
        index_i = GetCurveIndex(Obj.OwnerItem)
        If DrawColorType(index_i) = 0 Then Exit Sub
        DrawColorType(index_i) = 0
        Plot3D()
        If FormColor(index_i).Visible Then FormColor(index_i).Refresh()
    End Sub
    ''' <summary>
    ''' Switches to the green scheme.
    ''' </summary>
    Private Sub CloudColorGreen(ByVal Obj As ToolStripMenuItem, ByVal e As EventArgs)
        Dim index_i As Integer
        index_i = GetCurveIndex(Obj.OwnerItem)
        If DrawColorType(index_i) = 1 Then Exit Sub
        DrawColorType(index_i) = 1
        Plot3D()
        If FormColor(index_i).Visible Then FormColor(index_i).Refresh()
    End Sub
    ''' <summary>
    ''' Switches to the blue scheme.
    ''' </summary>
    Private Sub CloudColorBlue(ByVal Obj As ToolStripMenuItem, ByVal e As EventArgs)
        Dim index_i As Integer
        index_i = GetCurveIndex(Obj.OwnerItem)
        If DrawColorType(index_i) = 2 Then Exit Sub
        DrawColorType(index_i) = 2
        Plot3D()
        If FormColor(index_i).Visible Then FormColor(index_i).Refresh()
    End Sub
    ''' <summary>
    ''' Switches to the grey scheme.
    ''' </summary>
    Private Sub CloudColorBlack(ByVal Obj As ToolStripMenuItem, ByVal e As EventArgs)
        Dim index_i As Integer
        index_i = GetCurveIndex(Obj.OwnerItem)
        If DrawColorType(index_i) = 3 Then Exit Sub
        DrawColorType(index_i) = 3
        Plot3D()
        If FormColor(index_i).Visible Then FormColor(index_i).Refresh()
    End Sub

    ''' <summary>
    ''' Switches to the default multi-hue ramp.
    ''' </summary>
    Private Sub CloudColorDefault(ByVal Obj As ToolStripMenuItem, ByVal e As EventArgs)
        Dim index_i As Integer
        index_i = GetCurveIndex(Obj.OwnerItem)
        If DrawColorType(index_i) = 4 Then Exit Sub
        DrawColorType(index_i) = 4
        Plot3D()
        If FormColor(index_i).Visible Then FormColor(index_i).Refresh()
    End Sub
    ''' <summary>
    ''' Toggles grid drawing. Row types switch 8 ↔ 24, while 16 (outline only) is left alone. For
    ''' flag types the grid flag (2) is added or removed, except that curves and type 2 alone are
    ''' left. Example: type 5 (cloud plus contour) strips to 4, has no grid, and becomes 7.
    ''' </summary>
    Private Sub GridEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_i = GetCurveIndex(sender)
        If DrawType(index_i) >= 8 Then
            If DrawType(index_i) = 16 Then Exit Sub
            If DrawType(index_i) = 8 Then
                DrawType(index_i) = 24
                sender.Text = "关闭"
            ElseIf DrawType(index_i) = 24 Then
                DrawType(index_i) = 8
                sender.Text = "开启"
            End If
            SetObjColor(index_i)
            Plot3D()
        Else
            If DrawType(index_i) <= 0 Then Exit Sub
            If DrawType(index_i) = 2 Then Exit Sub
            Dim i = DrawType(index_i)
            ' Drop the cloud bit so that 2 and 6 mean the grid is on.
            If i Mod 2 = 1 Then i -= 1
            If i = 2 Or i = 6 Then
                DrawType(index_i) -= 2
                sender.Text = "开启"
            Else
                DrawType(index_i) += 2
                sender.Text = "关闭"
            End If
            SetObjColor(index_i)
            Plot3D()
        End If

    End Sub
    ''' <summary>
    ''' Toggles cloud fill. The colour-scale window is hidden first, since its contents may no
    ''' longer apply. Flag types above 1 flip the odd bit. Types 0 and 1 act only on the 开启 label,
    ''' adding 1 when the negated type is even (0 becomes 1). Row types switch 16 ↔ 24 and leave 8.
    ''' </summary>
    Private Sub CloudDraw(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_i = GetCurveIndex(sender.OwnerItem), K As Integer
        'K  IsCurve,IsCloud,IsGrid,IsContour
        K = DrawType(index_i)
        FormColor(index_i).Visible = False
        If K < 8 Then
            If K > 1 Then
                '画云图
                If K Mod 2 = 1 Then
                    DrawType(index_i) -= 1
                    sender.Text = "开启"
                Else
                    DrawType(index_i) += 1
                    sender.Text = "关闭"
                End If
                SetObjColor(index_i)
                Plot3D()
            ElseIf sender.Text = "开启" Then
                sender.Text = "关闭"
                K = 0 - K
                If K Mod 2 <> 1 Then
                    DrawType(index_i) += 1
                End If

                SetObjColor(index_i)
                Plot3D()
            End If
        ElseIf K <> 8 Then
            If K = 16 Then
                DrawType(index_i) = 24
                sender.Text = "关闭"
            ElseIf K = 24 Then
                DrawType(index_i) = 16
                sender.Text = "开启"
            End If
            SetObjColor(index_i)
            Plot3D()
        End If
    End Sub
    ''' <summary>
    ''' Switches between spline and polyline; the label names the mode a click would switch to.
    ''' </summary>
    Private Sub DrawCurveIsCurveFunction(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_i As Integer = GetCurveIndex(sender)
        If DrawCurveIsCurve(index_i) Then
            sender.Text = "曲线"
            DrawCurveIsCurve(index_i) = False
        Else
            DrawCurveIsCurve(index_i) = True
            sender.Text = "折线"
        End If
        Plot3D()
    End Sub
    ''' <summary>
    ''' Edits the grid pen in place; the dialog starts on the current colour.
    ''' </summary>
    Private Sub GridColor(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_i As Integer = GetCurveIndex(sender), ColorBox As New ColorDialog()
        ColorBox.Color = DrawGridPen(index_i).Color
        If ColorBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawGridPen(index_i).Color = ColorBox.Color
            Plot3D()
        End If
    End Sub
    ''' <summary>
    ''' Edits the curve pen in place. The legend keeps its colour until SetObjColor runs again.
    ''' </summary>
    Private Sub DrawCurveColorFunction(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_i As Integer = GetCurveIndex(sender), ColorBox As New ColorDialog()
        ColorBox.Color = DrawCurvePen(index_i).Color
        If ColorBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawCurvePen(index_i).Color = ColorBox.Color
            Plot3D()
        End If
    End Sub
    ''' <summary>
    ''' Sets only the legend colour; the next mode change through SetObjColor replaces it.
    ''' </summary>
    Private Sub ObjectColorFunction(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim index_i As Integer = GetCurveIndex(sender), ColorBox As New ColorDialog()
        If ColorBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawObjColor(index_i) = New SolidBrush(ColorBox.Color)
            Plot3D()
        End If
    End Sub
    ''' <summary>
    ''' Width range is 1..20, applied only when it differs from the current width.
    ''' </summary>
    Private Sub GridWidth(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '设置网格线宽
        Dim oIsTop As Boolean = TopMost, strdata As String, Width_i As Integer, index_i As Integer
        TopMost = False
        index_i = GetCurveIndex(sender)
        strdata = InputBox("输入线宽1-20", "线宽", DrawGridPen(index_i).Width.ToString)
        If GetDataFromString(strdata, 20, 1, Width_i) AndAlso Width_i <> DrawGridPen(index_i).Width Then
            DrawGridPen(index_i).Width = Width_i
            Plot3D()
        End If
        TopMost = oIsTop
    End Sub
    Private Sub DrawCurveWidthFunction(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oIsTop As Boolean = TopMost, strdata As String, Width_i As Integer, index_i As Integer
        TopMost = False
        index_i = GetCurveIndex(sender)
        strdata = InputBox("输入线宽1-20", "线宽", DrawCurvePen(index_i).Width.ToString)
        If GetDataFromString(strdata, 20, 1, Width_i) AndAlso Width_i <> DrawCurvePen(index_i).Width Then
            DrawCurvePen(index_i).Width = Width_i
            Plot3D()
        End If
        TopMost = oIsTop
    End Sub
    ''' <summary>
    ''' Parses a number after removing spaces and checks MIn_ ≤ value ≤ Max_, reporting out-of-range
    ''' or unparsable input in a message box. An empty string returns False silently. After a parse
    ''' failure the function reaches its end and returns the default False.
    ''' </summary>
    Function GetDataFromString(ByVal f As String, ByVal Max_ As Double, ByVal MIn_ As Double, ByRef ret As Double) As Boolean
        '从字符串中获取数据
        f = f.Replace(" ", "")
        If f <> "" Then
            Try
                ' CDbl follows the current culture's number format.
                ret = CDbl(f)
                If ret < MIn_ Or ret > Max_ Then
                    MessageBox.Show("输入的参数超出设置范围", "出粗")
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                MessageBox.Show("输入的数据有误", "错误")
            End Try
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Stores a new Lookw in 0.1..10 and reprojects before redrawing.
    ''' </summary>
    Private Sub 缩放比ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 缩放比ToolStripMenuItem.Click
        Dim k As Boolean = TopMost, f As String, tmp As Double
        TopMost = False
        f = InputBox("缩放比范围0.1到10", "缩放比", Lookw.ToString).Replace(" ", "")
        If GetDataFromString(f, 10, 0.1, tmp) Then
            If tmp <> Lookw Then
                Lookw = tmp
                GetDrawData()
                Plot3D()
            End If
        End If
        TopMost = k
    End Sub

    ''' <summary>
    ''' Sets the title; input of only spaces clears it, which removes the title from the image.
    ''' </summary>
    Private Sub 文本ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 文本ToolStripMenuItem.Click
        Dim j As String, oIsTop As Boolean = TopMost
        TopMost = False
        j = InputBox("请输入标题", "标题", DrawTitle)
        TopMost = oIsTop
        If j.Replace(" ", "") = "" Then
            DrawTitle = ""
        Else
            DrawTitle = j
        End If
        Plot3D()
    End Sub
    ''' <summary>
    ''' Changes the title font. Plot3D measures DrawTitleFont itself, so the band height follows the
    ''' new font on the next draw.
    ''' </summary>
    Private Sub 字体ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 字体ToolStripMenuItem.Click
        Dim g As New FontDialog()
        g.Font = DrawTitleFont
        If g.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawTitleFont = g.Font
            If DrawTitle <> "" Then
                TitleHeight = PictureBox_3D.CreateGraphics().MeasureString("s", g.Font).Height + 10
                Plot3D()
            Else
                TitleHeight = 25
            End If
        End If
    End Sub
    ''' <summary>
    ''' Redraws only when a title is shown, since this colour is used for nothing else.
    ''' </summary>
    Private Sub 颜色ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 颜色ToolStripMenuItem.Click
        Dim ColorBox As New ColorDialog()
        If ColorBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawTitleColor = New SolidBrush(ColorBox.Color)
            If DrawTitle <> "" Then
                Plot3D()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Saves the current plot image; also bound to double-clicking the picture.
    ''' </summary>
    Private Sub 图片ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 图片ToolStripMenuItem.Click, PictureBox_3D.DoubleClick
        SavePic(PictureBox_3D.Image)
    End Sub
    ''' <summary>
    ''' Asks for a file name, defaulting to the current time joined by underscores. It saves in the
    ''' format matching the extension, JPEG for anything unrecognised. On success it offers to show
    ''' the file through FormNumber.Run_Function.
    ''' </summary>
    Private Sub SavePic(ByRef pc As Image)
        Dim f As New SaveFileDialog()
        f.Filter = "*.png|*.png|*.bmp|*.bmp|*.tiff|*.tiff|*.jpeg|*.jpeg|*.MemoryBmp|*.MemoryBmp|*.Exif|*.Exif|*.Emf|*.Emf|*.Wmf|*.Wmf"
        f.FileName = Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Now.Hour.ToString & "_" & Now.Minute.ToString & "_" & Now.Second.ToString

        If f.ShowDialog = Windows.Forms.DialogResult.OK Then
            Try
                If f.FileName.ToLower.EndsWith(".png") Then
                    pc.Save(f.FileName, System.Drawing.Imaging.ImageFormat.Png)
                ElseIf f.FileName.ToLower.EndsWith(".bmp") Then
                    pc.Save(f.FileName, System.Drawing.Imaging.ImageFormat.Bmp)
                ElseIf f.FileName.ToLower.EndsWith(".tiff") Then
                    pc.Save(f.FileName, System.Drawing.Imaging.ImageFormat.Tiff)
                ElseIf f.FileName.ToLower.EndsWith(".memorybmp") Then
                    pc.Save(f.FileName, System.Drawing.Imaging.ImageFormat.MemoryBmp)
                ElseIf f.FileName.ToLower.EndsWith(".exif") Then
                    pc.Save(f.FileName, System.Drawing.Imaging.ImageFormat.Exif)
                ElseIf f.FileName.ToLower.EndsWith(".emf") Then
                    pc.Save(f.FileName, System.Drawing.Imaging.ImageFormat.Emf)
                ElseIf f.FileName.ToLower.EndsWith(".wmf") Then
                    pc.Save(f.FileName, System.Drawing.Imaging.ImageFormat.Wmf)
                Else
                    pc.Save(f.FileName, System.Drawing.Imaging.ImageFormat.Jpeg)
                End If
            Catch ed As Exception
                MessageBox.Show("保存文件出错:" & ed.Message)
                Exit Sub
            End Try
            If MessageBox.Show("文件已经保存,是否查看", "成功", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                FormNumber.Run_Function.GotoFileAndSelectFile(f.FileName)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Toggles mouse rotation. The sphere's centre is the picture box centre and its radius is half
    ''' the diagonal plus 1, so every point in the box lies inside the sphere's circle.
    ''' </summary>
    Private Sub 随鼠标旋转ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 随鼠标旋转ToolStripMenuItem.Click
        IsMouseRotate = Not IsMouseRotate
        If IsMouseRotate Then

            随鼠标旋转ToolStripMenuItem.Text = "取消随鼠标旋转"
            Cursor = Cursors.NoMove2D
            '改为旋转定点
            Rotation_R = Math.Sqrt(Math.Pow(PictureBox_3D.Width, 2) + Math.Pow(PictureBox_3D.Height, 2)) / 2 + 1
            Rotation_x0 = PictureBox_3D.Width \ 2
            Rotation_y0 = PictureBox_3D.Height \ 2
        Else
            随鼠标旋转ToolStripMenuItem.Text = "随鼠标旋转"
            Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Handles three drags: Ctrl plus left moves the window, a left drag in rotation mode turns the
    ''' view, and the cursor near the right or bottom edge resizes the form.
    ''' </summary>
    Private Sub PictureBox_3D_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_3D.MouseMove
        If MouseLeftDown And CtrlDown Then
            '如果是移动窗口
            Me.Left = MeLocation.X + Cursor.Position.X - MouseLocation.X
            Me.Top = MeLocation.Y + Cursor.Position.Y - MouseLocation.Y
            Exit Sub
        End If
        If IsMouseRotate And e.Button = Windows.Forms.MouseButtons.Left Then
            ' After a mouse-up, the first move only records the start point.
            If MouseRotate_X < 0 Then
                MouseRotate_X = Control.MousePosition.X
                MouseRotate_Y = Control.MousePosition.Y
            Else
                Dim ix = Control.MousePosition.X - MouseRotate_X, iy = Control.MousePosition.Y - MouseRotate_Y
                ' Ignore moves of 2 pixels or less (squared distance 4).
                If ix ^ 2 + iy ^ 2 > 4 Then
                    Dim VectorB() As Double = ScreenToVector(Control.MousePosition.X, Control.MousePosition.Y, Rotation_x0, Rotation_y0, Rotation_R)
                    ' Look1 changes by the change in the sphere point's azimuth and Look2 by the
                    ' change in its elevation, in degrees. Example: an azimuth moving from 0° to
                    ' 90° lowers Look1 by 90.
                    Look1 -= (Math.Atan2(VectorB(1), VectorB(0)) - Math.Atan2(Rotation_Vector(1), Rotation_Vector(0))) * 180 / Math.PI
                    Look2 -= (Math.Atan2(VectorB(2), Math.Sqrt(Math.Pow(VectorB(0), 2) + Math.Pow(VectorB(1), 2))) - Math.Atan2(Rotation_Vector(2), Math.Sqrt(Math.Pow(Rotation_Vector(0), 2) + Math.Pow(Rotation_Vector(1), 2)))) * 180 / Math.PI
                    ' Wrap both angles back into -180..180.
                    If Look2 < -180 Then
                        Look2 += 360
                    ElseIf Look2 > 180 Then
                        Look2 -= 360
                    End If
                    If Look1 < -180 Then
                        Look1 += 360
                    ElseIf Look1 > 180 Then
                        Look1 -= 360
                    End If
                    ' The new point becomes the reference for the next step; the angle change
                    ' needs a reprojection before the redraw.
                    Rotation_Vector(0) = VectorB(0)
                    Rotation_Vector(1) = VectorB(1)
                    Rotation_Vector(2) = VectorB(2)
                    MouseRotate_X = Control.MousePosition.X
                    MouseRotate_Y = Control.MousePosition.Y
                    GetDrawData()
                    Plot3D()
                End If
            End If
        End If


        Dim c As Point = PictureBox_3D.PointToClient(Cursor.Position), index_x, index_y As Integer
        ' During an active resize, width or height follows the cursor but never drops to 384
        ' pixels or below; CursorPoint moves only when a step is applied.
        If Cursors.SizeWE = Me.Cursor Then
            index_x = Cursor.Position.X - CursorPoint.X
            index_x += Me.Width
            If index_x > 384 Then
                Me.Width = index_x
                '改变窗口大小
                CursorPoint.X = Cursor.Position.X
            End If
        ElseIf Cursors.SizeNS = Me.Cursor Then
            index_y = Cursor.Position.Y - CursorPoint.Y
            index_y += Me.Height
            If index_y > 384 Then
                Me.Height = index_y
                '改变窗口大小
                CursorPoint.Y = Cursor.Position.Y
            End If
        ElseIf (c.X + 7) > sender.Width Then
            If Me.Cursor <> Cursors.SizeAll Then
                OldCursor = Me.Cursor
                Me.Cursor = Cursors.SizeAll
            End If
        ElseIf (c.Y + 7) > sender.Height Then
            If Me.Cursor <> Cursors.SizeAll Then
                OldCursor = Me.Cursor
                Me.Cursor = Cursors.SizeAll
            End If
        ElseIf Me.Cursor = Cursors.SizeAll Or Me.Cursor = Cursors.SizeWE Or Me.Cursor = Cursors.SizeNS Then
            Me.Cursor = OldCursor
        End If
    End Sub
    ''' <summary>
    ''' Starts a rotation, resize or window drag. Clearing IsCloseNo keeps Resize from redrawing
    ''' until the mouse-up.
    ''' </summary>
    Private Sub PictureBox_3D_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_3D.MouseDown
        IsCloseNo = False
        If IsMouseRotate Then
            MouseRotate_X = Control.MousePosition.X
            MouseRotate_Y = Control.MousePosition.Y
            ' Reference sphere point for the first rotation step.
            Rotation_Vector = ScreenToVector(MouseRotate_X, MouseRotate_Y, Rotation_x0, Rotation_y0, Rotation_R)
        End If

        ' A press in the edge zone chooses horizontal or vertical resize by which edge is near.
        If Me.Cursor = Cursors.SizeAll Then
            Dim k = sender.PointToClient(Cursor.Position)
            If (k.X + 7) > sender.Width Then
                Me.Cursor = Cursors.SizeWE
            Else
                Me.Cursor = Cursors.SizeNS
            End If
            CursorPoint = Cursor.Position
            OldPoint = CursorPoint
        End If
        ' Record the press position and the form position for a Ctrl-drag move.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MouseLeftDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If CtrlDown Then Me.Cursor = Cursors.SizeAll
        Else
            ' Any other button ends a Ctrl-drag.
            If CtrlDown And MouseLeftDown Then Me.Cursor = Cursors.Default
            MouseLeftDown = False
        End If
    End Sub
    ''' <summary>
    ''' Hands the form to FormNumber.CloseForm, then disposes it.
    ''' </summary>
    Private Sub Button_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Close.Click
        IsCloseNo = False
        FormNumber.CloseForm(Me, 384, 384)
        Me.Dispose()
    End Sub
    Private Sub Button_Max_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Max.Click
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        Else
            Me.WindowState = FormWindowState.Maximized
        End If
    End Sub
    Private Sub Button_Min_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Min.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub PictureBox_3D_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_3D.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub PictureBox_3D_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_3D.MouseEnter
        If IsMouseRotate Then Cursor = Cursors.NoMove2D
    End Sub

    ''' <summary>
    ''' Ends drags: re-enables redraw on resize, resets the rotation start and redraws once if a
    ''' resize moved the edge. It then returns to the edge-zone cursor.
    ''' </summary>
    Private Sub PictureBox_3D_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_3D.MouseUp
        IsCloseNo = True
        MouseRotate_X = -1
        If Cursors.SizeNS = Me.Cursor Or Cursors.SizeWE = Me.Cursor Then
            If OldPoint <> CursorPoint Then
                Plot3D()
            End If
            Me.Cursor = Cursors.SizeAll
        End If

        If MouseLeftDown And CtrlDown Then Me.Cursor = Cursors.Default
        MouseLeftDown = False
    End Sub
    ''' <summary>
    ''' During a drag-resize IsCloseNo is False, so the redraw waits for the mouse-up. The rotation
    ''' sphere follows the new size, here without the extra pixel added when rotation is switched
    ''' on.
    ''' </summary>
    Private Sub FormPlot3D_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If IsCloseNo Then Plot3D()
        If IsMouseRotate Then
            Rotation_x0 = PictureBox_3D.Width \ 2
            Rotation_y0 = PictureBox_3D.Height \ 2
            Rotation_R = Math.Sqrt(Math.Pow(PictureBox_3D.Width, 2) + Math.Pow(PictureBox_3D.Height, 2)) / 2
        End If
    End Sub
    ''' <summary>
    ''' Inner plot background.
    ''' </summary>
    Private Sub 内景ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内景ToolStripMenuItem.Click
        Dim ColorBox As New ColorDialog()
        ColorBox.Color = DrawBackColor
        If ColorBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawBackColor = ColorBox.Color
            Plot3D()
        End If
    End Sub
    ''' <summary>
    ''' Outer image background, around the plot, legend and title.
    ''' </summary>
    Private Sub 外景ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 外景ToolStripMenuItem.Click
        Dim ColorBox As New ColorDialog()
        ColorBox.Color = DrawBackColor2
        If ColorBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawBackColor2 = ColorBox.Color
            Plot3D()
        End If
    End Sub
    ''' <summary>
    ''' Sets both backgrounds to one colour.
    ''' </summary>
    Private Sub 内外景ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内外景ToolStripMenuItem.Click
        Dim ColorBox As New ColorDialog()
        ColorBox.Color = DrawBackColor2
        If ColorBox.ShowDialog = Windows.Forms.DialogResult.OK Then
            DrawBackColor2 = ColorBox.Color
            DrawBackColor = ColorBox.Color
            Plot3D()
        End If
    End Sub
    ''' <summary>
    ''' Writes each object's X, Y and Z matrices to the chosen text file through
    ''' FormNumber.Run_Function.Write_Text. The matrices are first renamed x0, y0, z0, x1 and so on,
    ''' and those names remain on them afterwards.
    ''' </summary>
    Private Sub 数据ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 数据ToolStripMenuItem.Click
        Dim dlg As New SaveFileDialog()
        dlg.Title = "保存数据"
        dlg.Filter = "*.txt|*.txt"
        dlg.FileName = Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Now.Hour.ToString & "_" & Now.Minute.ToString & "_" & Now.Second.ToString & "_"
        If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim i As Integer, ii As Integer
            Try
                ii = Matrix_X.Length - 1
                For i = 0 To ii
                    Matrix_X(i).Name = "x" & i.ToString
                    FormNumber.Run_Function.Write_Text(dlg.FileName, Matrix_X(i))
                    Matrix_Y(i).Name = "y" & i.ToString
                    FormNumber.Run_Function.Write_Text(dlg.FileName, Matrix_Y(i))
                    Matrix_Z(i).Name = "z" & i.ToString
                    FormNumber.Run_Function.Write_Text(dlg.FileName, Matrix_Z(i))
                Next
            Catch ex As Exception
                MessageBox.Show("数据保存出错:" & ex.Message, "失败")
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Stretched mode uses independent X and Y scales; the two menu items act as a two-way switch.
    ''' </summary>
    Private Sub 拉伸ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 拉伸ToolStripMenuItem.Click

        DrawIsExtrude = True
        拉伸ToolStripMenuItem.Enabled = False
        常规ToolStripMenuItem.Enabled = True
        Plot3D()
    End Sub

    ''' <summary>
    ''' Equal-scale mode.
    ''' </summary>
    Private Sub 常规ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 常规ToolStripMenuItem.Click
        DrawIsExtrude = False
        拉伸ToolStripMenuItem.Enabled = True
        常规ToolStripMenuItem.Enabled = False
        Plot3D()
    End Sub

    ''' <summary>
    ''' Makes both backgrounds transparent, redrawing only if either was not already.
    ''' </summary>
    Private Sub 透明ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 透明ToolStripMenuItem.Click
        If DrawBackColor <> Color.Transparent Or DrawBackColor2 <> Color.Transparent Then
            DrawBackColor = Color.Transparent
            DrawBackColor2 = Color.Transparent
            Plot3D()
        End If
    End Sub

    ''' <summary>
    ''' Key value 17 is Ctrl: record the cursor and form position as the start of a Ctrl-drag move.
    ''' Any other key ends Ctrl mode.
    ''' </summary>
    Private Sub FormPlot3D_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyValue = 17 Then
            CtrlDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            If MouseLeftDown Then Me.Cursor = Cursors.SizeAll
        Else
            If CtrlDown And MouseLeftDown Then Me.Cursor = Cursors.Default
            CtrlDown = False
        End If
    End Sub

    ''' <summary>
    ''' Releasing any key ends Ctrl mode and restores the cursor if a Ctrl-drag was active.
    ''' </summary>
    Private Sub FormPlot3D_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If CtrlDown And MouseLeftDown Then Me.Cursor = Cursors.Default
        CtrlDown = False
    End Sub

    ''' <summary>
    ''' Toggles the corner axis glyph.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        IsShowAxis = Not IsShowAxis
        Plot3D()
    End Sub
    ''' <summary>
    ''' Creates a hidden, borderless 175 × 255 owned window with a blank bitmap background and
    ''' stores both in the caller's array slots through ByRef. Its mouse handlers let it be dragged,
    ''' and double-clicking it saves the image.
    ''' </summary>
    Private Sub AddForm(ByRef f As Form, ByRef pic As Image)

        f = New Form
        f.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        f.ShowInTaskbar = False
        f.Width = 175
        f.Height = 255
        pic = New Bitmap(f.Width, f.Height)
        f.BackgroundImage = pic
        AddHandler f.MouseDown, AddressOf FormColor_MouseDown
        AddHandler f.MouseMove, AddressOf FormColor_MouseMove
        AddHandler f.DoubleClick, AddressOf FormColor_DoubleClick
        f.Hide()
        f.TopMost = TopMost
        Me.AddOwnedForm(f)
    End Sub
    ''' <summary>
    ''' Shows or hides the object's colour-scale window, placing it against this form's right edge
    ''' when shown.
    ''' </summary>
    Private Sub ColorClick(ByVal obj As Object, ByVal e As System.EventArgs)
        Dim i As Integer = GetCurveIndex(obj.OwnerItem)
        FormColor(i).Visible = Not FormColor(i).Visible
        If FormColor(i).Visible Then
            FormColor(i).TopMost = TopMost
            FormColor(i).Left = Me.Left + Me.Width
            FormColor(i).Top = Me.Top
        End If
    End Sub
    ''' <summary>
    ''' Drag: window position = cursor minus the offset recorded on mouse-down, looked up through
    ''' the index kept in the window's Text.
    ''' </summary>
    Private Sub FormColor_MouseMove(ByVal obj As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        '拖动颜色表窗口
        Application.DoEvents()
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim j As Integer = obj.Text
            obj.Left = Cursor.Position.X - FormLocation(j).X
            obj.Top = Cursor.Position.Y - FormLocation(j).Y
        End If
    End Sub
    ''' <summary>
    ''' Record where inside the window it was grabbed.
    ''' </summary>
    Private Sub FormColor_MouseDown(ByVal obj As Object, ByVal e As MouseEventArgs)

        If e.Button = MouseButtons.Left Then
            Dim j As Integer = obj.Text
            FormLocation(j).X = Cursor.Position.X - obj.Left
            FormLocation(j).Y = Cursor.Position.Y - obj.Top
        End If
    End Sub
    ''' <summary>
    ''' Save the colour-scale bitmap.
    ''' </summary>
    Private Sub FormColor_DoubleClick(ByVal obj As Object, ByVal e As System.EventArgs)
        SavePic(obj.BackgroundImage)
    End Sub
    ''' <summary>
    ''' Preset view with Look1 = -90 and Look2 = 0: the projection rows become (1, 0, 0) and (0, -1,
    ''' 0), so screen x follows X and screen y follows -Y. It redraws only when the view changes.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        If Look2 <> 0 Or Look1 <> -90 Then
            Look2 = 0
            Look1 = -90
            GetDrawData()
            Plot3D()
        End If
    End Sub

    ''' <summary>
    ''' Preset view 180, 0: rows (1, 0, 0) and about (0, 0, -1), so screen y follows -Z.
    ''' </summary>
    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        If Look2 <> 0 Or Look1 <> 180 Then
            Look2 = 0
            Look1 = 180
            GetDrawData()
            Plot3D()
        End If
    End Sub

    ''' <summary>
    ''' Preset view 180, 90: rows about (0, 1, 0) and (0, 0, -1), so screen x follows Y.
    ''' </summary>
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        If Look2 <> 90 Or Look1 <> 180 Then
            Look2 = 90
            Look1 = 180
            GetDrawData()
            Plot3D()
        End If
    End Sub

    ''' <summary>
    ''' Opens FormLooK modelessly with the current angles loaded into its two spinners and this form
    ''' assigned to it.
    ''' </summary>
    Private Sub ToolStripMenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        Dim dlg As New FormLooK
        dlg.NumericUpDown1.Value = Look1
        dlg.NumericUpDown2.Value = Look2
        dlg.TopMost = TopMost
        dlg.BackColor = BackColor
        dlg.f = Me
        dlg.Show()
    End Sub
End Class
