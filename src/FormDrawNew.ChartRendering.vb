' Renders a two-dimensional chart of the series in Obj into PictureBox_Plot and, when visible, a
' legend into PictureBox_Label. Each visible series is first plotted into an inner bitmap sized to
' the plot area, using pixel-per-unit scales derived from the X, left and right axis ranges. That
' bitmap is then placed on a full-size bitmap, where the same scales position the left, right and
' X axes, their ticks, labels and grid lines, plus the title and axis names. The plot-area bounds
' recorded during composition are used at the end to keep the legend box inside that area.
Partial Public Class FormDrawNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments; it reads Obj, the axis ranges, value arrays and label strings, margins,
    ''' pens, fonts and colours from form fields. Its results are PictureBox_Plot.Image,
    ''' PictureBox_Label.Image and that box's position, BitOld and the Label_x and Label_y bound
    ''' fields.
    ''' </summary>
    Private Sub Draw2D()
        Dim DrawBitmap As Bitmap '绘图位图
        Dim Draw As Graphics '得到画图对象
        Dim GraphicsNew As Graphics '最终要显示图形的Graphics
        Dim DrawWidth, DrawHeight, lx, ly, i, n, j, k, T, TickLength As Integer
        Dim DrawPoint() As Point
        Dim DrawPoint0 As Point
        Dim DraPoint3() As Point
        Dim DraPoint4() As Point
        Dim DrawClass As ClassDraw
        Dim Dx, Dy, dy2 As Double



        ' The plot area is the picture box minus the configured margins and, on each side, 8
        ' pixels plus a major tick of seven pen widths. Example: width 600, left and right margins
        ' 60 and pen width 1 give 600 - 120 - 2 * 15 = 450 pixels.
        DrawWidth = PictureBox_Plot.Width - Draw_Left_Width - Draw_Right_Width - 2 * (8 + AxisPen.Width * 7)
        ' Vertically the top and bottom margins, 14 fixed pixels and one major tick length are
        ' removed. Example: height 400, bottom margin 50, top margin 30 and pen width 1 give 400 -
        ' 80 - 14 - 7 = 299 pixels.
        DrawHeight = PictureBox_Plot.Height - Draw_Down_Height - Draw_Top_Height - 4 - 2 - 2 - AxisPen.Width * 7 - 2 - 4
        ' A size of zero or less means the margins fill or exceed the picture box; the method
        ' returns and the current images stay as they are.
        If DrawWidth <= 0 Or DrawHeight <= 0 Then Exit Sub
        ' The series are drawn into this plot-sized bitmap first, so its origin is the plot area's
        ' top-left corner and nothing outside the plot area is painted.
        DrawBitmap = New Bitmap(DrawWidth, DrawHeight)
        Draw = Graphics.FromImage(DrawBitmap)
        Draw.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        ' Unused plot pixels show the inner background colour, while the margins later get
        ' Draw_External_BackColor.
        Draw.Clear(Draw_Internal_BackColor)

        ' Dx, Dy and dy2 become pixels per data unit for the X, left and right axes; a zero span
        ' is replaced by 1 so the division cannot fail. Example: an X range of 0 to 10 on a
        ' 450-pixel width gives Dx = 45. These scales are reused below to place axes and ticks, so
        ' the axes line up with the series.
        Dx = AxisXMax - AxisXMin : If Dx = 0 Then Dx = 1
        Dx = DrawWidth / Dx
        Dy = AxisLeftMax - AxisLeftMin : If Dy = 0 Then Dy = 1
        Dy = DrawHeight / Dy
        dy2 = AxisRightMax - AxisRightMin : If dy2 = 0 Then dy2 = 1
        dy2 = DrawHeight / dy2

        ' A one-element placeholder; the array is resized for each series and again for each axis.
        ReDim DrawPoint(0)

        ' Reusable vertex buffers for triangle and diamond markers, three and four points,
        ' rewritten for each marker before each polygon call.
        ReDim DraPoint3(2)
        ReDim DraPoint4(3)

        ' Series are drawn in the order of Obj, so later series paint over earlier ones.
        For Each DrawClass In Obj
            ' A series with both line and markers switched off is skipped here and also gets no
            ' legend row below.
            If DrawClass.IsShowLine Or DrawClass.IsShowPoint Then
                '计算绘图序列各点的坐标

                n = DrawClass.x.Length - 1
                ReDim DrawPoint(n)
                For i = 0 To n
                    ' Data X maps linearly from AxisXMin at pixel 0, and the Double result is
                    ' rounded into the Integer Point field. Example: x = 2.5 with AxisXMin 0 and
                    ' Dx 45 gives 112.5, which rounds to even, 112.
                    DrawPoint(i).X = (DrawClass.x(i) - AxisXMin) * Dx
                Next

                ' Each series is scaled on either the left or the right axis range, chosen by
                ' IsLeftAxis.
                If DrawClass.IsLeftAxis Then
                    For i = 0 To n
                        ' Screen Y grows downward, so the scaled value is subtracted from
                        ' DrawHeight: y at AxisLeftMin lands at DrawHeight, the bottom edge, and y
                        ' at AxisLeftMax at 0.
                        DrawPoint(i).Y = DrawHeight - (DrawClass.y(i) - AxisLeftMin) * Dy
                    Next
                Else
                    For i = 0 To n
                        ' The same inversion, using the right-axis minimum and scale.
                        DrawPoint(i).Y = DrawHeight - (DrawClass.y(i) - AxisRightMin) * dy2
                    Next
                End If
                If DrawClass.IsShowLine Then
                    ' LineColor is passed as the pen. A negative LineType joins the points with
                    ' straight segments; zero or more draws a smooth cardinal spline through them.
                    If DrawClass.LineType < 0 Then
                        Draw.DrawLines(DrawClass.LineColor, DrawPoint)
                    Else
                        Draw.DrawCurve(DrawClass.LineColor, DrawPoint)
                    End If
                End If
                '绘图点
                If DrawClass.PointSpace = 0 Then
                    If DrawClass.IsShowPoint Then
                        If DrawClass.PointIsFill Then
                            ' PointType selects the marker shape, 0 to 6 as labelled; other values
                            ' draw no marker. The filled and outlined branches mirror each other,
                            ' using PointBrush and PointPen respectively.
                            If DrawClass.PointType = 0 Then    '圆形

                                ' T is half the marker size so the shape is centred on the point;
                                ' the Double half is rounded into an Integer, so PointSize 5 gives
                                ' T = 2 (2.5 rounds to even) and PointSize 7 gives 4.
                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    Draw.FillEllipse(DrawClass.PointBrush, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                                Next
                            ElseIf DrawClass.PointType = 1 Then    '方形

                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    Draw.FillRectangle(DrawClass.PointBrush, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                                Next
                            ElseIf DrawClass.PointType = 2 Then      '菱形

                                ' The filled diamond uses a half-diagonal one pixel larger than
                                ' half the size: PointSize 6 gives T = 4, so its tips reach 4
                                ' pixels from the point.
                                T = (DrawClass.PointSize + 2) / 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    ' Vertices go top, left, bottom, right around the point.
                                    DraPoint4(0).X = DrawPoint0.X : DraPoint4(0).Y = DrawPoint0.Y - T
                                    DraPoint4(1).X = DrawPoint0.X - T : DraPoint4(1).Y = DrawPoint0.Y
                                    DraPoint4(2).X = DrawPoint0.X : DraPoint4(2).Y = DrawPoint0.Y + T
                                    DraPoint4(3).X = DrawPoint0.X + T : DraPoint4(3).Y = DrawPoint0.Y
                                    Draw.FillPolygon(DrawClass.PointBrush, DraPoint4)
                                Next
                            ElseIf DrawClass.PointType = 3 Then  '上三角

                                ' For triangles T becomes half the height and lx half the base.
                                ' Example: PointSize 6 gives 12, lx = 12 \ 3 = 4 and T = 12 \ 2 =
                                ' 6, so the apex is 6 pixels above the point and the base 6 below
                                ' and 8 pixels wide.
                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    ' The apex is above the point; the third vertex copies the
                                    ' base Y computed for the second.
                                    DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y - T
                                    DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y + T
                                    DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                    Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                                Next
                            ElseIf DrawClass.PointType = 4 Then           '下三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    ' Pointing down: the apex is below the point and the base
                                    ' above it.
                                    DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y + T
                                    DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y - T
                                    DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                    Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                                Next
                            ElseIf DrawClass.PointType = 5 Then         '左三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    ' Pointing left: the apex sits T pixels left of the point and
                                    ' the base is a vertical edge T pixels to its right, spanning
                                    ' lx above and below.
                                    DraPoint3(0).X = DrawPoint0.X - T : DraPoint3(0).Y = DrawPoint0.Y
                                    DraPoint3(1).X = DrawPoint0.X + T : DraPoint3(1).Y = DrawPoint0.Y - lx
                                    DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y + lx
                                    Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                                Next
                            ElseIf DrawClass.PointType = 6 Then                 '右三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    ' Pointing right: the apex is T pixels right of the point and
                                    ' the base edge T pixels to its left.
                                    DraPoint3(0).X = DrawPoint0.X + T : DraPoint3(0).Y = DrawPoint0.Y
                                    DraPoint3(1).X = DrawPoint0.X - T : DraPoint3(1).Y = DrawPoint0.Y + lx
                                    DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y - lx
                                    Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                                Next
                            End If
                        Else
                            If DrawClass.PointType = 0 Then    '圆形

                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    ' Outline markers keep the filled geometry but are stroked
                                    ' with PointPen.
                                    Draw.DrawEllipse(DrawClass.PointPen, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                                Next
                            ElseIf DrawClass.PointType = 1 Then    '方形

                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    Draw.DrawRectangle(DrawClass.PointPen, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                                Next
                            ElseIf DrawClass.PointType = 2 Then      '菱形

                                ' The outlined diamond uses exactly half the size, so PointSize 6
                                ' gives T = 3, one pixel smaller than the filled diamond.
                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    DraPoint4(0).X = DrawPoint0.X : DraPoint4(0).Y = DrawPoint0.Y - T
                                    DraPoint4(1).X = DrawPoint0.X - T : DraPoint4(1).Y = DrawPoint0.Y
                                    DraPoint4(2).X = DrawPoint0.X : DraPoint4(2).Y = DrawPoint0.Y + T
                                    DraPoint4(3).X = DrawPoint0.X + T : DraPoint4(3).Y = DrawPoint0.Y
                                    Draw.DrawPolygon(DrawClass.PointPen, DraPoint4)

                                Next
                            ElseIf DrawClass.PointType = 3 Then  '上三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y - T
                                    DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y + T
                                    DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                    Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                                Next
                            ElseIf DrawClass.PointType = 4 Then           '下三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y + T
                                    DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y - T
                                    DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                    Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                                Next
                            ElseIf DrawClass.PointType = 5 Then         '左三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    DraPoint3(0).X = DrawPoint0.X - T : DraPoint3(0).Y = DrawPoint0.Y
                                    DraPoint3(1).X = DrawPoint0.X + T : DraPoint3(1).Y = DrawPoint0.Y - lx
                                    DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y + lx
                                    Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                                Next
                            ElseIf DrawClass.PointType = 6 Then                 '右三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    DrawPoint0 = DrawPoint(i)
                                    DraPoint3(0).X = DrawPoint0.X + T : DraPoint3(0).Y = DrawPoint0.Y
                                    DraPoint3(1).X = DrawPoint0.X - T : DraPoint3(1).Y = DrawPoint0.Y - lx
                                    DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y + lx
                                    Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                                Next
                            End If
                        End If

                    End If
                    '指定间隔绘制点
                Else
                    If DrawClass.IsShowPoint Then
                        ' k is the squared minimum spacing in pixels, compared below against
                        ' squared distances so no square root is needed. Example: PointSpace 3
                        ' gives k = 9.
                        k = DrawClass.PointSpace * DrawClass.PointSpace
                        ' The reference point starts k pixels right of and below the first point.
                        ' With PointSpace 3 that is 9 and 9 away, a squared distance of 162, which
                        ' passes the test, so the first point receives a marker.
                        DrawPoint0.X = DrawPoint(0).X + k : DrawPoint0.Y = DrawPoint(0).Y + k
                        If DrawClass.PointIsFill Then
                            If DrawClass.PointType = 0 Then    '圆形

                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    ' A marker is drawn only when the point is at least PointSpace
                                    ' pixels from the last drawn marker; the reference then moves
                                    ' to this point, so spacing is measured between markers, not
                                    ' between consecutive data points. Example: with k = 9 a point
                                    ' 2 pixels past the last marker is skipped and one 3 pixels
                                    ' past is drawn.
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        Draw.FillEllipse(DrawClass.PointBrush, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 1 Then    '方形

                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        Draw.FillRectangle(DrawClass.PointBrush, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 2 Then      '菱形

                                ' The same larger half-diagonal as the unspaced filled diamond.
                                T = (DrawClass.PointSize + 2) / 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint4(0).X = DrawPoint0.X : DraPoint4(0).Y = DrawPoint0.Y - T
                                        DraPoint4(1).X = DrawPoint0.X - T : DraPoint4(1).Y = DrawPoint0.Y
                                        DraPoint4(2).X = DrawPoint0.X : DraPoint4(2).Y = DrawPoint0.Y + T
                                        DraPoint4(3).X = DrawPoint0.X + T : DraPoint4(3).Y = DrawPoint0.Y
                                        Draw.FillPolygon(DrawClass.PointBrush, DraPoint4)
                                    End If

                                Next
                            ElseIf DrawClass.PointType = 3 Then  '上三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y - T
                                        DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y + T
                                        DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                        Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 4 Then           '下三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y + T
                                        DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y - T
                                        DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                        Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 5 Then         '左三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint3(0).X = DrawPoint0.X - T : DraPoint3(0).Y = DrawPoint0.Y
                                        DraPoint3(1).X = DrawPoint0.X + T : DraPoint3(1).Y = DrawPoint0.Y + lx
                                        DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y - lx
                                        Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 6 Then                 '右三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint3(0).X = DrawPoint0.X + T : DraPoint3(0).Y = DrawPoint0.Y
                                        DraPoint3(1).X = DrawPoint0.X - T : DraPoint3(1).Y = DrawPoint0.Y + lx
                                        DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y - lx
                                        Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                                    End If
                                Next
                            End If
                        Else
                            If DrawClass.PointType = 0 Then    '圆形

                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    ' Outlined markers with spacing use the same distance test as
                                    ' the filled ones above.
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        Draw.DrawEllipse(DrawClass.PointPen, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 1 Then    '方形

                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        Draw.DrawRectangle(DrawClass.PointPen, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 2 Then      '菱形

                                ' The outlined diamond is again half the size, as in the unspaced
                                ' outline branch.
                                T = DrawClass.PointSize / 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint4(0).X = DrawPoint0.X : DraPoint4(0).Y = DrawPoint0.Y - T
                                        DraPoint4(1).X = DrawPoint0.X - T : DraPoint4(1).Y = DrawPoint0.Y
                                        DraPoint4(2).X = DrawPoint0.X : DraPoint4(2).Y = DrawPoint0.Y + T
                                        DraPoint4(3).X = DrawPoint0.X + T : DraPoint4(3).Y = DrawPoint0.Y
                                        Draw.DrawPolygon(DrawClass.PointPen, DraPoint4)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 3 Then  '上三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y - T
                                        DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y + T
                                        DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                        Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 4 Then           '下三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y + T
                                        DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y - T
                                        DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                        Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 5 Then         '左三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint3(0).X = DrawPoint0.X - T : DraPoint3(0).Y = DrawPoint0.Y
                                        DraPoint3(1).X = DrawPoint0.X + T : DraPoint3(1).Y = DrawPoint0.Y + lx
                                        DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y - lx
                                        Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                                    End If
                                Next
                            ElseIf DrawClass.PointType = 6 Then                 '右三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                For i = 0 To n
                                    If (DrawPoint(i).X - DrawPoint0.X) ^ 2 + (DrawPoint(i).Y - DrawPoint0.Y) ^ 2 >= k Then
                                        DrawPoint0 = DrawPoint(i)
                                        DraPoint3(0).X = DrawPoint0.X + T : DraPoint3(0).Y = DrawPoint0.Y
                                        DraPoint3(1).X = DrawPoint0.X - T : DraPoint3(1).Y = DrawPoint0.Y + lx
                                        DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y - lx
                                        Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

            End If
        Next

        ' Only the Graphics is released here; the bitmap is still needed as the plot-area image
        ' for composition.
        Draw.Dispose()
        '-------------------------底图-----------------------------------
        Dim sf As New StringFormat
        ' The final image covers the whole picture box, and the plot image, axes, labels and
        ' titles are all drawn onto it.
        Dim DrawBitmapNew As New Bitmap(PictureBox_Plot.Width, PictureBox_Plot.Height)

        GraphicsNew = Graphics.FromImage(DrawBitmapNew)
        GraphicsNew.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
        GraphicsNew.Clear(Draw_External_BackColor)

        ' T is the minor tick length, four pen widths, and TickLength the major one, seven. lx and
        ' ly are the plot area's top-left corner in the final image; lx leaves the left margin, 8
        ' pixels and a major tick, matching the width removed above, so a left margin of 60 and
        ' pen width 1 give lx = 75.
        T = AxisPen.Width * 4
        TickLength = AxisPen.Width * 7
        lx = Draw_Left_Width + 2 + 4 + 2 + TickLength
        ly = Draw_Top_Height + 4 + 2

        '先绘画图区域的背景
        GraphicsNew.DrawImage(DrawBitmap, lx, ly, DrawBitmap.Width, DrawBitmap.Height)

        ' The plot-area bounds in final-image pixels are stored in these fields; the legend
        ' placement at the end keeps PictureBox_Label within them.
        Label_x_max = lx + DrawBitmap.Width
        Label_x_min = lx
        Label_y_max = ly + DrawBitmap.Height
        Label_y_min = ly

        '绘制Y轴线
        If AxisLeftMax <> AxisLeftMin And AxisLeftValue.Length > 1 Then        '坐标系左轴必须有最值，才绘画网格
            '绘画Y轴
            n = AxisLeftValue.Length - 1
            ' The guard above requires at least two tick values because index 1 is read to derive
            ' the minor-tick step.
            ReDim DrawPoint(n)
            ' The vertical axis sits at AxisLeftLocation on the X scale, offset by lx into
            ' final-image coordinates.
            j = lx + (AxisLeftLocation - AxisXMin) * Dx
            For k = 0 To n
                DrawPoint(k).X = j
                ' Each entry of AxisLeftValue becomes a major tick at its Y on the left scale,
                ' with the same downward inversion as the series.
                DrawPoint(k).Y = ly + DrawBitmap.Height - (AxisLeftValue(k) - AxisLeftMin) * Dy
            Next
            ' The axis line runs from the first to the last tick value, not across the whole plot
            ' height.
            GraphicsNew.DrawLine(AxisPen, DrawPoint(0), DrawPoint(n))

            ' i is the minor-tick step in pixels: the gap between the first two major ticks
            ' integer-divided by AxisLeftGraduation. Example: ticks 60 pixels apart with
            ' graduation 5 give 12. When the values rise the gap is negative, -60 giving -12, so
            ' the minor ticks step upward. The first gap is used for every interval, which
            ' presumes evenly spaced values.
            i = (DrawPoint(1).Y - DrawPoint(0).Y) \ AxisLeftGraduation
            DrawPoint0 = DrawPoint(0)
            ' Major ticks stick out to the left of the axis by TickLength, and labels are
            ' right-aligned to end 5 pixels beyond the tick.
            GraphicsNew.DrawLine(AxisPen, DrawPoint0.X, DrawPoint0.Y, DrawPoint0.X - TickLength, DrawPoint0.Y)
            sf.Alignment = StringAlignment.Far
            ' The first label's top edge is at its tick's Y, while later labels are raised by one
            ' font height, so the first label sits below its tick and the others above theirs.
            GraphicsNew.DrawString(AxisLeftValueStr(0), AxisFont, AxisBrush, DrawPoint0.X - TickLength - 5, DrawPoint0.Y, sf)

            For k = 1 To n
                j = AxisLeftGraduation
                ' Graduation minus one minor ticks, each T long, go between each pair of major
                ' ticks; a graduation of 1 or less gives none.
                Do While j > 1
                    DrawPoint0.Y = DrawPoint0.Y + i
                    GraphicsNew.DrawLine(AxisPen, DrawPoint0.X, DrawPoint0.Y, DrawPoint0.X - T, DrawPoint0.Y)
                    j = j - 1
                Loop
                ' Jumping to the exact major tick keeps the rounding in i from accumulating across
                ' intervals.
                DrawPoint0 = DrawPoint(k)
                GraphicsNew.DrawLine(AxisPen, DrawPoint0.X, DrawPoint0.Y, DrawPoint0.X - TickLength, DrawPoint0.Y)
                GraphicsNew.DrawString(AxisLeftValueStr(k), AxisFont, AxisBrush, DrawPoint0.X - 2 - TickLength, DrawPoint0.Y - AxisValueFontHeight, sf)
            Next

            '绘制网格
            If IsShowGrid_Left_Y Then
                ' Grid lines span the plot width at each left major tick; being drawn after the
                ' plot image, they appear over the series.
                i = lx + DrawBitmap.Width
                For k = 0 To n
                    DrawPoint0 = DrawPoint(k)
                    GraphicsNew.DrawLine(GridPen, lx, DrawPoint0.Y, i, DrawPoint0.Y)
                Next
            End If
        End If

        '绘制Y轴线
        If AxisRightMax <> AxisRightMin And AxisRightValue.Length > 1 Then        '坐标系右轴必须有最值，才绘画网格
            '绘画Y轴
            n = AxisRightValue.Length - 1
            ReDim DrawPoint(n)
            ' The right axis is placed the same way, at AxisRightLocation, and uses dy2 for its
            ' ticks.
            j = lx + (AxisRightLocation - AxisXMin) * Dx
            For k = 0 To n
                DrawPoint(k).X = j
                DrawPoint(k).Y = ly + DrawBitmap.Height - (AxisRightValue(k) - AxisRightMin) * dy2
            Next
            ' The minor step is derived as for the left axis, from this axis's first gap and
            ' AxisRightGraduation.
            i = (DrawPoint(1).Y - DrawPoint(0).Y) \ AxisRightGraduation
            GraphicsNew.DrawLine(AxisPen, DrawPoint(0), DrawPoint(n))

            DrawPoint0 = DrawPoint(0)
            ' Ticks and labels extend to the right of this axis, and labels are left-aligned
            ' starting 5 pixels past the tick.
            GraphicsNew.DrawLine(AxisPen, DrawPoint0.X, DrawPoint0.Y, DrawPoint0.X + TickLength, DrawPoint0.Y)

            sf.Alignment = StringAlignment.Near
            GraphicsNew.DrawString(AxisRightValueStr(0), AxisFont, AxisBrush, DrawPoint0.X + TickLength + 5, DrawPoint0.Y, sf)

            For k = 1 To n
                j = AxisRightGraduation
                ' The same minor-tick loop, drawn rightward.
                Do While j > 1
                    DrawPoint0.Y = DrawPoint0.Y + i
                    GraphicsNew.DrawLine(AxisPen, DrawPoint0.X, DrawPoint0.Y, DrawPoint0.X + T, DrawPoint0.Y)
                    j = j - 1
                Loop

                DrawPoint0 = DrawPoint(k)
                GraphicsNew.DrawLine(AxisPen, DrawPoint0.X, DrawPoint0.Y, DrawPoint0.X + TickLength, DrawPoint0.Y)
                GraphicsNew.DrawString(AxisRightValueStr(k), AxisFont, AxisBrush, DrawPoint0.X + TickLength + 5, DrawPoint0.Y - AxisValueFontHeight, sf)
            Next


            '绘制网格
            If IsShowGrid_Right_Y Then
                ' Right-axis grid lines follow the right-axis ticks, so they interleave with the
                ' left-axis grid when the two scales differ.
                i = lx + DrawBitmap.Width
                For k = 0 To n
                    DrawPoint0 = DrawPoint(k)
                    GraphicsNew.DrawLine(GridPen, lx, DrawPoint0.Y, i, DrawPoint0.Y)
                Next
            End If
        End If


        '绘制X轴线
        If AxisXMax <> AxisXMin And AxisXValue.Length > 1 Then
            '绘画数值轴
            n = AxisXValue.Length - 1
            ReDim DrawPoint(n)

            ' The horizontal axis is placed at AxisXLocation, measured on whichever Y scale
            ' Axis_X_IsLeft selects.
            If Axis_X_IsLeft Then
                j = ly + DrawBitmap.Height - (AxisXLocation - AxisLeftMin) * Dy
            Else
                j = ly + DrawBitmap.Height - (AxisXLocation - AxisRightMin) * dy2
            End If


            For i = 0 To n
                ' Each AxisXValue becomes a major tick on the X scale, all on row j.
                DrawPoint(i).X = lx + (AxisXValue(i) - AxisXMin) * Dx
                DrawPoint(i).Y = j
            Next

            GraphicsNew.DrawLine(AxisPen, DrawPoint(0), DrawPoint(n))

            ' The minor step along X, derived as for the vertical axes; it is positive when the
            ' values rise from left to right.
            i = (DrawPoint(1).X - DrawPoint(0).X) \ AxisXGraduation

            DrawPoint0 = DrawPoint(0)

            ' X ticks hang down from the axis, and labels are centred 5 pixels below the tick end.
            GraphicsNew.DrawLine(AxisPen, DrawPoint0.X, DrawPoint0.Y, DrawPoint0.X, DrawPoint0.Y + TickLength)

            sf.Alignment = StringAlignment.Center
            GraphicsNew.DrawString(AxisXValueStr(0), AxisFont, AxisBrush, DrawPoint0.X, DrawPoint0.Y + TickLength + 5, sf)

            For k = 1 To n
                j = AxisXGraduation
                Do While j > 1
                    DrawPoint0.X = DrawPoint0.X + i
                    GraphicsNew.DrawLine(AxisPen, DrawPoint0.X, DrawPoint0.Y, DrawPoint0.X, DrawPoint0.Y + T)
                    j = j - 1
                Loop
                DrawPoint0 = DrawPoint(k)
                GraphicsNew.DrawLine(AxisPen, DrawPoint0.X, DrawPoint0.Y, DrawPoint0.X, DrawPoint0.Y + TickLength)
                ' Labels after the first are shifted 3 pixels left of their tick.
                GraphicsNew.DrawString(AxisXValueStr(k), AxisFont, AxisBrush, DrawPoint0.X - 3, DrawPoint0.Y + TickLength + 5, sf)
            Next

            '绘制网格

            If IsShowGrid_X Then
                ' Vertical grid lines span the full plot height at each major X tick.
                i = ly + DrawBitmap.Height
                For k = 0 To n
                    DrawPoint0 = DrawPoint(k)
                    GraphicsNew.DrawLine(GridPen, DrawPoint0.X, ly, DrawPoint0.X, i)
                Next
            End If

        End If


        '-------------------计算各轴标题带像点-------------------------

        sf.Alignment = StringAlignment.Center
        ' The X axis name and the chart title are both centred on the horizontal middle of the
        ' plot area.
        DrawPoint0.X = lx + DrawBitmap.Width \ 2        '用来显示数值轴标题
        ' The axis name's top sits inside the bottom margin, two value-font heights below its
        ' upper edge less 4 pixels.
        DrawPoint0.Y = DrawBitmapNew.Height - Draw_Down_Height + AxisValueFontHeight + AxisValueFontHeight - 4

        If AxisXName <> "" Then GraphicsNew.DrawString(AxisXName, AxisNameFont, AxisBrush, DrawPoint0.X, DrawPoint0.Y, sf)
        ' The title is drawn 4 pixels from the top of the image.
        If TitleName <> "" Then GraphicsNew.DrawString(TitleName, AxisTitleFont, AxisBrush, DrawPoint0.X, 4, sf)


        ' j is the vertical centre used for both Y axis names: half the plot height below the top
        ' margin, plus 10 pixels.
        j = DrawBitmap.Height \ 2 + Draw_Top_Height + 10
        ' PlotBitmap holds the series image so it can be disposed at the end, whatever DrawBitmap
        ' refers to after the DrawYName calls.
        Dim PlotBitmap As Bitmap = DrawBitmap
        '绘制Y轴标题
        If AxisLeftName <> "" Then
            ' The name is rendered through DrawYName, and the DrawBitmap image is placed 3 pixels
            ' from the left edge, centred on j.
            DrawYName(AxisLeftName, AxisNameFont, AxisBrush, DrawBitmap)
            GraphicsNew.DrawImage(DrawBitmap, 3, j - DrawBitmap.Height \ 2)
        End If

        If AxisRightName <> "" Then
            ' The right name is placed 4 pixels in from the right edge, centred on j.
            DrawYName(AxisRightName, AxisNameFont, AxisBrush, DrawBitmap)
            GraphicsNew.DrawImage(DrawBitmap, DrawBitmapNew.Width - DrawBitmap.Width - 4, j - DrawBitmap.Height \ 2)
        End If


        GraphicsNew.Dispose()
        sf.Dispose()
        ' The series image is no longer needed once it has been composed.
        PlotBitmap.Dispose()
        ' The composed image replaces the picture box image; it is also kept as BitOld, but only
        ' while Draw_IsEnable is set.
        PictureBox_Plot.Image = DrawBitmapNew '显示图像
        If Draw_IsEnable Then
            BitOld = DrawBitmapNew
        End If


        '-------------------------显示图形的标识----------------------------
        If PictureBox_Label.Visible Then
            ' The legend gets its own bitmap the size of PictureBox_Label, reusing the DrawBitmap
            ' and Draw variables.
            DrawBitmap = New Bitmap(PictureBox_Label.Width, PictureBox_Label.Height)
            Draw = Graphics.FromImage(DrawBitmap)
            Draw.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            Draw.Clear(Draw_Internal_BackColor)

            ' ly is the centre line of the current row and n the top of its text. DrawWidth now
            ' holds the marker's x at the middle of the sample line. Label_Line_Height 20 and
            ' Label_Line_Length 40 put the first line at y 10, the marker at x 20 and the name at
            ' x 42.
            n = 1 : ly = Label_Line_Height \ 2 : DrawWidth = Label_Line_Length \ 2

            ' Legend rows follow the order of Obj, the same order used for drawing the series.
            For Each DrawClass In Obj
                If DrawClass.IsShowLine Or DrawClass.IsShowPoint Then
                    ' The sample line runs from x 1 to Label_Line_Length along the row's centre
                    ' line, using the series pen.
                    If DrawClass.IsShowLine Then Draw.DrawLine(DrawClass.LineColor, 1, ly, Label_Line_Length, ly)
                    If DrawClass.IsShowPoint Then
                        ' The marker follows the same shape rules as in the plot, drawn once at
                        ' the middle of the sample line.
                        DrawPoint0.X = DrawWidth : DrawPoint0.Y = ly
                        If DrawClass.PointIsFill Then
                            If DrawClass.PointType = 0 Then    '圆形

                                T = DrawClass.PointSize / 2
                                Draw.FillEllipse(DrawClass.PointBrush, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                            ElseIf DrawClass.PointType = 1 Then    '方形

                                T = DrawClass.PointSize / 2
                                Draw.FillRectangle(DrawClass.PointBrush, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                            ElseIf DrawClass.PointType = 2 Then      '菱形

                                T = (DrawClass.PointSize + 2) / 2
                                DraPoint4(0).X = DrawPoint0.X : DraPoint4(0).Y = DrawPoint0.Y - T
                                DraPoint4(1).X = DrawPoint0.X - T : DraPoint4(1).Y = DrawPoint0.Y
                                DraPoint4(2).X = DrawPoint0.X : DraPoint4(2).Y = DrawPoint0.Y + T
                                DraPoint4(3).X = DrawPoint0.X + T : DraPoint4(3).Y = DrawPoint0.Y
                                Draw.FillPolygon(DrawClass.PointBrush, DraPoint4)
                            ElseIf DrawClass.PointType = 3 Then  '上三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y - T
                                DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y + T
                                DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                            ElseIf DrawClass.PointType = 4 Then           '下三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y + T
                                DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y - T
                                DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                            ElseIf DrawClass.PointType = 5 Then         '左三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                DraPoint3(0).X = DrawPoint0.X - T : DraPoint3(0).Y = DrawPoint0.Y
                                DraPoint3(1).X = DrawPoint0.X + T : DraPoint3(1).Y = DrawPoint0.Y - lx
                                DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y + lx
                                Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                            ElseIf DrawClass.PointType = 6 Then                 '右三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                DraPoint3(0).X = DrawPoint0.X + T : DraPoint3(0).Y = DrawPoint0.Y
                                DraPoint3(1).X = DrawPoint0.X - T : DraPoint3(1).Y = DrawPoint0.Y + lx
                                DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y - lx
                                Draw.FillPolygon(DrawClass.PointBrush, DraPoint3)
                            End If
                        Else
                            If DrawClass.PointType = 0 Then    '圆形

                                T = DrawClass.PointSize / 2
                                Draw.DrawEllipse(DrawClass.PointPen, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                            ElseIf DrawClass.PointType = 1 Then    '方形

                                T = DrawClass.PointSize / 2
                                Draw.DrawRectangle(DrawClass.PointPen, DrawPoint0.X - T, DrawPoint0.Y - T, DrawClass.PointSize, DrawClass.PointSize)
                            ElseIf DrawClass.PointType = 2 Then      '菱形

                                T = DrawClass.PointSize / 2
                                DraPoint4(0).X = DrawPoint0.X : DraPoint4(0).Y = DrawPoint0.Y - T
                                DraPoint4(1).X = DrawPoint0.X - T : DraPoint4(1).Y = DrawPoint0.Y
                                DraPoint4(2).X = DrawPoint0.X : DraPoint4(2).Y = DrawPoint0.Y + T
                                DraPoint4(3).X = DrawPoint0.X + T : DraPoint4(3).Y = DrawPoint0.Y
                                Draw.DrawPolygon(DrawClass.PointPen, DraPoint4)
                            ElseIf DrawClass.PointType = 3 Then  '上三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y - T
                                DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y + T
                                DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                            ElseIf DrawClass.PointType = 4 Then           '下三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                DraPoint3(0).X = DrawPoint0.X : DraPoint3(0).Y = DrawPoint0.Y + T
                                DraPoint3(1).X = DrawPoint0.X - lx : DraPoint3(1).Y = DrawPoint0.Y - T
                                DraPoint3(2).X = DrawPoint0.X + lx : DraPoint3(2).Y = DraPoint3(1).Y
                                Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                            ElseIf DrawClass.PointType = 5 Then         '左三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                DraPoint3(0).X = DrawPoint0.X - T : DraPoint3(0).Y = DrawPoint0.Y
                                DraPoint3(1).X = DrawPoint0.X + T : DraPoint3(1).Y = DrawPoint0.Y - lx
                                DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y + lx
                                Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                            ElseIf DrawClass.PointType = 6 Then                 '右三角

                                T = DrawClass.PointSize * 2 : lx = T \ 3 : T = T \ 2
                                DraPoint3(0).X = DrawPoint0.X + T : DraPoint3(0).Y = DrawPoint0.Y
                                DraPoint3(1).X = DrawPoint0.X - T : DraPoint3(1).Y = DrawPoint0.Y - lx
                                DraPoint3(2).X = DraPoint3(1).X : DraPoint3(2).Y = DrawPoint0.Y + lx
                                Draw.DrawPolygon(DrawClass.PointPen, DraPoint3)
                            End If
                        End If

                    End If
                    ' The name is drawn with its top at n, just right of the sample line.
                    If DrawClass.Name <> "" Then Draw.DrawString(DrawClass.Name, AxisNameFont, AxisBrush, Label_Line_Length + 2, n)
                    ' Only shown series advance the row, so hidden ones leave no gap; rows past
                    ' the bitmap's height are clipped.
                    ly = ly + Label_Line_Height : n = n + Label_Line_Height
                End If
            Next
            Draw.Dispose()
            PictureBox_Label.Image = DrawBitmap
            ' The legend box is kept horizontally within the plot area: a box left of it moves to
            ' Label_x_min, and one running past the right edge moves back so its right side meets
            ' Label_x_max.
            If PictureBox_Label.Left < Label_x_min Then
                PictureBox_Label.Left = Label_x_min
            ElseIf PictureBox_Label.Left + PictureBox_Label.Width > Label_x_max Then
                PictureBox_Label.Left = Label_x_max - PictureBox_Label.Width
            End If

            ' The vertical limits are offset by 40 pixels: the top is kept at or below Label_y_min
            ' + 40 and the bottom at or above Label_y_max + 40. Example: Label_y_min 36,
            ' Label_y_max 335 and a 60-pixel legend allow tops from 76 to 315.
            If PictureBox_Label.Top < 40 + Label_y_min Then
                PictureBox_Label.Top = 40 + Label_y_min
            ElseIf PictureBox_Label.Top + DrawBitmap.Height > Label_y_max + 40 Then
                PictureBox_Label.Top = Label_y_max + 40 - DrawBitmap.Height
            End If


        End If
    End Sub

End Class
