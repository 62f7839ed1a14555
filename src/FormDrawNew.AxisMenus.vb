' Menu handlers that let the user restyle and rescale a chart, plus helpers that measure and
' rotate text. Each handler gets a value from a ColorDialog, a FontDialog or an InputBox, rejects
' bad input by returning early, and writes the result into the form's shared axis fields. Changes
' to the axis range, interval or start value then call GetInterValue, with 3 for the horizontal
' axis, 1 for the left axis and 2 for the right axis. Where label text or fonts may change size,
' the margin fields Draw_Left_Width, Draw_Right_Width, Draw_Down_Height or Draw_Top_Height are
' recomputed with GetHeightWeight. Draw2D always runs last, so it sees the updated state.
Partial Public Class FormDrawNew
    Inherits Form

    ''' <summary>
    ''' Draws yName into an upright scratch bitmap, then copies it into a new bitmap with width and
    ''' height swapped, turned so the text reads bottom to top. The ByRef bit receives the new
    ''' bitmap, so the caller owns it and must dispose it. The scratch bitmap is disposed here.
    ''' </summary>
    Private Sub DrawYName(ByRef yName As String, ByRef Fonts As Font, ByRef DrawBrush As Brush, ByRef bit As Bitmap)

        Dim bitTemp As Bitmap
        Dim g As Graphics

        Dim H_ As Integer, W_ As Integer
        Dim s As System.Drawing.SizeF = GetHeightWeight(yName, Fonts)
        ' The +1 is added before the Single is implicitly rounded to Integer, so each side is
        ' never smaller than the measured size. For example, 12.4 becomes 13.
        W_ = s.Width + 1
        H_ = s.Height + 1

        bitTemp = New Bitmap(W_, H_)
        g = Graphics.FromImage(bitTemp)
        g.DrawString(yName, Fonts, DrawBrush, 0, 0)
        g.Dispose()


        bit = New Bitmap(H_, W_)
        g = Graphics.FromImage(bit)
        ' The transforms are prepended, so rotation applies first, then translation. A source
        ' point (x, y) lands at (y, W_ - x), which fills the H_ by W_ target exactly: x = 0, the
        ' start of the text, ends at the bottom edge.
        g.TranslateTransform(0, W_)
        g.RotateTransform(270)
        g.DrawImage(bitTemp, 0, 0, W_, H_)
        g.Dispose()
        bitTemp.Dispose()
    End Sub

    ''' <summary>
    ''' Measures only the element with the most characters, as a proxy for the widest label. On ties
    ''' the first one wins because the comparison is strict. name_(0) is read unconditionally, so
    ''' the array must hold at least one element.
    ''' </summary>
    Private Function GetHeightWeight(ByRef name_() As String, ByRef fonts As Font) As System.Drawing.SizeF

        Dim i As Integer
        Dim k As Integer
        Dim Size As Integer
        k = name_.Length - 1
        Size = name_(0).Length
        i = 0
        For j As Integer = 1 To k
            If name_(j).Length > Size Then
                Size = name_(j).Length
                i = j
            End If
        Next j

        Return GetHeightWeight(name_(i), fonts)

    End Function

    ''' <summary>
    ''' MeasureString needs a Graphics object, so a 1 by 1 bitmap is created only to supply one.
    ''' Both are disposed before returning. The result is returned by assigning to the function
    ''' name.
    ''' </summary>
    Private Function GetHeightWeight(ByRef name_ As String, ByRef fonts As Font) As System.Drawing.SizeF

        Dim bit As New Bitmap(1, 1)
        Dim g As Graphics = Graphics.FromImage(bit)
        GetHeightWeight = g.MeasureString(name_, fonts)
        g.Dispose()
        bit.Dispose()
    End Function


    Private Sub 内景ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内景ToolStripMenuItem.Click
        Dim dlor As New ColorDialog
        ' The dialog opens on the current color. The field changes and the chart redraws only when
        ' the user presses OK.
        dlor.Color = Draw_Internal_BackColor
        If dlor.ShowDialog() = DialogResult.OK Then
            Draw_Internal_BackColor = dlor.Color
            Draw2D()
        End If
    End Sub

    Private Sub 外景ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 外景ToolStripMenuItem.Click
        Dim dlor As New ColorDialog
        dlor.Color = Draw_External_BackColor
        If dlor.ShowDialog() = DialogResult.OK Then
            Draw_External_BackColor = dlor.Color
            Draw2D()
        End If
    End Sub

    Private Sub 内外景ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 内外景ToolStripMenuItem.Click
        Dim dlor As New ColorDialog
        ' The dialog is seeded from the internal color only, but OK applies the chosen color to
        ' both the internal and external back colors.
        dlor.Color = Draw_Internal_BackColor
        If dlor.ShowDialog() = DialogResult.OK Then
            Draw_Internal_BackColor = dlor.Color
            Draw_External_BackColor = dlor.Color
            Draw2D()
        End If
    End Sub

    Private Sub 透明背景ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 透明背景ToolStripMenuItem.Click
        ' Sets both back colors to transparent with no dialog.
        Draw_Internal_BackColor = Color.Transparent
        Draw_External_BackColor = Color.Transparent
        Draw2D()
    End Sub

    Private Sub 文本ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 文本ToolStripMenuItem.Click
        Dim s As String = InputBox("", "标题", TitleName)
        ' Leading spaces are stripped while more than one character remains. A lone space
        ' therefore survives this loop and is removed by the trailing loop, so an input of only
        ' spaces ends as "". Only spaces are stripped, not tabs.
        While (s.Length > 1) And s.StartsWith(" ")
            s = Mid(s, 2, s.Length - 1)
        End While
        While s.EndsWith(" ")
            s = Mid(s, 1, s.Length - 1)
        End While
        ' An empty result, which is also what InputBox returns on Cancel, leaves the title
        ' unchanged.
        If s <> "" Then
            TitleName = s
            Draw2D()
        End If


    End Sub

    Private Sub 字体ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 字体ToolStripMenuItem.Click
        Dim lfd As New FontDialog
        lfd.Font = AxisTitleFont
        If lfd.ShowDialog() = DialogResult.OK Then
            AxisTitleFont = lfd.Font
            ' The top margin becomes the measured height of one line, sampled with "w" in the new
            ' title font.
            Draw_Top_Height = GetHeightWeight("w", AxisTitleFont).Height
            Draw2D()
        End If

    End Sub

    Private Sub 名称ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 名称ToolStripMenuItem.Click

        Dim s As String = InputBox("", "横轴名称", AxisXName)
        While (s.Length > 1) And s.StartsWith(" ")
            s = Mid(s, 2, s.Length - 1)
        End While
        While s.EndsWith(" ")
            s = Mid(s, 1, s.Length - 1)
        End While
        ' Unlike the title handler, an empty result is stored here, so the name can be cleared.
        ' The chart redraws only when the text actually changed.
        If s <> AxisXName Then
            AxisXName = s
            Draw2D()
        End If

    End Sub

    ''' <summary>
    ''' Shared by three menu items. After a new axis-name font is chosen, every margin that includes
    ''' a name is rebuilt. Each margin is the widest or tallest tick label in AxisFont plus the
    ''' height of the name in AxisNameFont.
    ''' </summary>
    Private Sub 字体ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 字体ToolStripMenuItem1.Click, 字体ToolStripMenuItem2.Click, 字体ToolStripMenuItem3.Click
        Dim lfd As New FontDialog
        lfd.Font = AxisNameFont
        If lfd.ShowDialog() = DialogResult.OK Then
            AxisNameFont = lfd.Font

            Draw_Left_Width = GetHeightWeight(AxisLeftValueStr, AxisFont).Width
            Draw_Left_Width += GetHeightWeight(AxisLeftName, AxisNameFont).Height

            Draw_Right_Width = GetHeightWeight(AxisRightValueStr, AxisFont).Width
            Draw_Right_Width += GetHeightWeight(AxisRightName, AxisNameFont).Height

            ' Only AxisXValueStr(0) is measured for the bottom margin, on the basis that all
            ' horizontal tick labels share one line height.
            Draw_Down_Height = GetHeightWeight(AxisXValueStr(0), AxisFont).Height
            Draw_Down_Height += GetHeightWeight(AxisXName, AxisNameFont).Height
            GetLabelSize()
            Draw2D()
        End If
    End Sub


    Private Sub 名称ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 名称ToolStripMenuItem2.Click
        Dim s As String = InputBox("", "右纵轴名称", AxisRightName)
        While (s.Length > 1) And s.StartsWith(" ")
            s = Mid(s, 2, s.Length - 1)
        End While
        While s.EndsWith(" ")
            s = Mid(s, 1, s.Length - 1)
        End While
        ' An empty result is stored like any other change. The chart redraws only when the text
        ' actually differs from the stored name.
        If s <> AxisRightName Then
            AxisRightName = s
            Draw2D()
        End If
    End Sub

    Private Sub 名称ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 名称ToolStripMenuItem1.Click
        Dim s As String = InputBox("", "左纵轴名称", AxisLeftName)
        While (s.Length > 1) And s.StartsWith(" ")
            s = Mid(s, 2, s.Length - 1)
        End While
        While s.EndsWith(" ")
            s = Mid(s, 1, s.Length - 1)
        End While
        If s <> AxisLeftName Then
            AxisLeftName = s
            Draw2D()
        End If
    End Sub


    Private Sub 位置ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 位置ToolStripMenuItem1.Click
        ' CDbl failure, including Cancel (which returns ""), leaves the position unchanged. Any
        ' number is accepted here with no range check against the horizontal scale.
        Dim s As String = InputBox("相对于横轴刻度的值", "位置", AxisLeftLocation.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
        Catch ex As Exception
            Exit Sub
        End Try


        AxisLeftLocation = d
        Draw2D()
    End Sub

    Private Sub 位置ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 位置ToolStripMenuItem2.Click
        Dim s As String = InputBox("相对于横轴刻度的值", "位置", AxisRightLocation.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
        Catch ex As Exception
            Exit Sub
        End Try


        AxisRightLocation = d
        Draw2D()
    End Sub

    ''' <summary>
    ''' Shared by three menu items for the tick-label font. This rebuilds the same margins as the
    ''' name-font handler and also derives AxisValueFontHeight.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click, ToolStripMenuItem2.Click, ToolStripMenuItem3.Click
        Dim lfd As New FontDialog
        lfd.Font = AxisFont
        If lfd.ShowDialog() = DialogResult.OK Then
            AxisFont = lfd.Font

            Draw_Left_Width = GetHeightWeight(AxisLeftValueStr, AxisFont).Width
            Draw_Left_Width += GetHeightWeight(AxisLeftName, AxisNameFont).Height

            Draw_Right_Width = GetHeightWeight(AxisRightValueStr, AxisFont).Width
            Draw_Right_Width += GetHeightWeight(AxisRightName, AxisNameFont).Height

            Draw_Down_Height = GetHeightWeight(AxisXValueStr(0), AxisFont).Height
            ' Integer division takes half the tick-label height before the name height is added.
            ' For example, a label height of 17 gives 8.
            AxisValueFontHeight = Draw_Down_Height \ 2
            Draw_Down_Height += GetHeightWeight(AxisXName, AxisNameFont).Height
            Draw2D()
        End If
    End Sub


    Private Sub 网格ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 网格ToolStripMenuItem2.Click
        ' Each grid flag toggles on every click, and the chart redraws immediately.
        IsShowGrid_Right_Y = Not IsShowGrid_Right_Y
        Draw2D()
    End Sub

    Private Sub 网格ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 网格ToolStripMenuItem1.Click
        IsShowGrid_Left_Y = Not IsShowGrid_Left_Y
        Draw2D()
    End Sub

    Private Sub 网格ToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 网格ToolStripMenuItem.Click
        IsShowGrid_X = Not IsShowGrid_X
        Draw2D()
    End Sub

    Private Sub 刻度线条数ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 刻度线条数ToolStripMenuItem1.Click
        ' The count must convert with CInt and be at least 1. CInt rounds half to even, so "2.5"
        ' becomes 2 and "0.4" becomes 0, which is then rejected. Non-numeric text and Cancel throw
        ' and are ignored.
        Dim s As String = InputBox("两个刻度之间的线条数", "", AxisLeftGraduation.ToString)

        Dim a As Integer
        Try
            a = CInt(s)
            If a < 1 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        ' The chart redraws only when the count actually changes.
        If a <> AxisLeftGraduation Then
            AxisLeftGraduation = a
            Draw2D()
        End If

    End Sub

    Private Sub 刻度线条数ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 刻度线条数ToolStripMenuItem.Click
        Dim s As String = InputBox("两个刻度之间的线条数", "", AxisRightGraduation.ToString)
        Dim a As Integer
        Try
            a = CInt(s)
            If a < 1 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        If a <> AxisRightGraduation Then
            AxisRightGraduation = a
            Draw2D()
        End If
    End Sub

    Private Sub 刻度线条数ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 刻度线条数ToolStripMenuItem2.Click
        Dim s As String = InputBox("两个刻度之间的线条数", "", AxisXGraduation.ToString)
        Dim a As Integer
        Try
            a = CInt(s)
            If a < 1 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        If a <> AxisXGraduation Then
            AxisXGraduation = a
            Draw2D()
        End If
    End Sub

    Private Sub 最小值ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 最小值ToolStripMenuItem.Click
        Dim s As String = InputBox("输入x轴最小数据", "", AxisXMin0.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
            ' A strictly smaller value is required, so the horizontal range can never collapse to
            ' zero width. The left and right axis handlers allow equality instead.
            If d >= AxisXMax0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        AxisXMin0 = d
        ' After the new minimum is stored, the tick start value and both vertical axis positions
        ' are pulled up to it if they now fall below. This keeps them inside [AxisXMin0,
        ' AxisXMax0] before GetInterValue runs.
        If AxisXInteger < d Then
            AxisXInteger = d
        End If

        If AxisLeftLocation < d Then
            AxisLeftLocation = d
        End If
        If AxisRightLocation < d Then
            AxisRightLocation = d
        End If

        GetInterValue(0, 0, 3)
        Draw2D()

    End Sub

    Private Sub 最大值ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 最大值ToolStripMenuItem.Click
        Dim s As String = InputBox("输入x轴最大数据", "", AxisXMax0.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
            If d <= AxisXMin0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        AxisXMax0 = d
        ' This mirrors the minimum handler: the tick start value and both vertical axis positions
        ' are pulled down to the new maximum if they exceed it.
        If AxisXInteger > d Then
            AxisXInteger = d
        End If

        If AxisLeftLocation > d Then
            AxisLeftLocation = d
        End If
        If AxisRightLocation > d Then
            AxisRightLocation = d
        End If


        GetInterValue(0, 0, 3)
        Draw2D()

    End Sub

    Private Sub 刻度值ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 刻度值ToolStripMenuItem.Click


        ' Expects one comma-separated entry per tick, where the count is AxisXValue.Length. Pieces
        ' are stored as typed, without trimming, so "1, 2" keeps the leading space in " 2".
        Dim s As String = InputBox("请输入" + AxisXValue.Length.ToString + "个刻度是数据,每个数据以逗号分隔")

        If s <> "" Then
            Dim S_() As String = s.Split(New Char() {","c})
            Dim i As Integer
            ' With fewer pieces than ticks nothing changes and no message is shown. Extra pieces
            ' beyond the tick count are ignored. The loop fills AxisXValueStr from the last index
            ' down to 0.
            If S_.Length >= AxisXValue.Length Then
                i = AxisXValue.Length
                While i >= 1
                    i -= 1
                    AxisXValueStr(i) = S_(i)
                End While
                Draw2D()
            End If
        End If

    End Sub

    Private Sub 间距ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 间距ToolStripMenuItem.Click
        Dim s As String = InputBox("输入x轴刻度间距", "", AxisXInterValue.ToString)
        Dim d As Double
        Try
            ' Math.Abs turns a negative interval into a positive one, so -5 behaves like 5. Zero
            ' is rejected before any division can happen.
            d = Math.Abs(CDbl(s))
            If d = 0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        Dim B As Double
        ' The tick count is rounded to a whole number. Over 500 ticks is refused. On a 0 to 100 range,
        ' 0.2 gives 500 and is accepted, while 0.1 gives 1000 and is refused.
        B = Math.Round((AxisXMax0 - AxisXMin0) / d)
        If B > 500 Then
            MessageBox.Show("间距太小")
            Exit Sub
        End If
        AxisXInterValue = d
        GetInterValue(0, 0, 3)

        ' Both vertical axis positions are clamped against AxisXMin and AxisXMax, read after
        ' GetInterValue has run, rather than against the ...0 values that the range handlers use.
        If AxisLeftLocation < AxisXMin Then
            AxisLeftLocation = AxisXMin
        ElseIf AxisLeftLocation > AxisXMax Then
            AxisLeftLocation = AxisXMax
        End If

        If AxisRightLocation < AxisXMin Then
            AxisRightLocation = AxisXMin
        ElseIf AxisRightLocation > AxisXMax Then
            AxisRightLocation = AxisXMax
        End If

        Draw2D()
    End Sub

    Private Sub ToolStripMenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem4.Click
        Dim s As String = InputBox("输入x轴刻度起始值", "", AxisXInteger.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
            ' The start value is accepted only inside the inclusive range [AxisXMin0, AxisXMax0].
            If d > AxisXMax0 Or d < AxisXMin0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        AxisXInteger = d
        GetInterValue(0, 0, 3)
        Draw2D()
    End Sub

    Private Sub 间距ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 间距ToolStripMenuItem1.Click
        Dim s As String = InputBox("输入左纵轴刻度间距", "", AxisLeftInterValue.ToString)
        Dim d As Double
        Try
            d = Math.Abs(CDbl(s))
            If d = 0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        Dim B As Double
        ' The same limit of 500 ticks applies to the left axis. For example, a range of 0 to 1000
        ' accepts an interval of 2 and refuses 1.
        B = Math.Round((AxisLeftMax0 - AxisLeftMin0) / d)
        If B > 500 Then
            MessageBox.Show("间距太小")
            Exit Sub
        End If
        AxisLeftInterValue = d
        GetInterValue(0, 0, 1)

        ' AxisXLocation is kept inside the left scale only when Axis_X_IsLeft is set. Otherwise
        ' the right axis handlers are responsible for it.
        If Axis_X_IsLeft Then
            If AxisXLocation < AxisLeftMin Then
                AxisXLocation = AxisLeftMin
            ElseIf AxisXLocation > AxisLeftMax Then
                AxisXLocation = AxisLeftMax
            End If
        End If


        ' The left margin is rebuilt after GetInterValue, using the current AxisLeftValueStr, so
        ' it fits the widest tick label plus the name height.
        Draw_Left_Width = GetHeightWeight(AxisLeftValueStr, AxisFont).Width
        Draw_Left_Width += GetHeightWeight(AxisLeftName, AxisNameFont).Height
        Draw2D()
    End Sub

    Private Sub 最小值ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 最小值ToolStripMenuItem1.Click
        Dim s As String = InputBox("输入左纵轴最小数据", "", AxisLeftMin0.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
            ' Equality with the maximum is accepted here, so the left range may become zero width.
            ' The horizontal handlers forbid this.
            If d > AxisLeftMax0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        AxisLeftMin0 = d

        ' The tick start value, and AxisXLocation when the horizontal axis is tied to the left
        ' scale, are raised to the new minimum if they fall below it.
        If AxisLeftInteger < d Then
            AxisLeftInteger = d
        End If
        If Axis_X_IsLeft Then
            If AxisXLocation < d Then
                AxisXLocation = d
            End If
        End If

        GetInterValue(0, 0, 1)
        Draw_Left_Width = GetHeightWeight(AxisLeftValueStr, AxisFont).Width
        Draw_Left_Width += GetHeightWeight(AxisLeftName, AxisNameFont).Height
        Draw2D()
    End Sub

    Private Sub 最大值ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 最大值ToolStripMenuItem1.Click
        Dim s As String = InputBox("输入左纵轴最大数据", "", AxisLeftMax0.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
            If d < AxisLeftMin0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        AxisLeftMax0 = d

        ' This mirrors the left minimum handler: dependent values above the new maximum are
        ' lowered to it, then the left margin is rebuilt.
        If AxisLeftInteger > d Then
            AxisLeftInteger = d
        End If
        If Axis_X_IsLeft Then
            If AxisXLocation > d Then
                AxisXLocation = d
            End If
        End If

        GetInterValue(0, 0, 1)
        Draw_Left_Width = GetHeightWeight(AxisLeftValueStr, AxisFont).Width
        Draw_Left_Width += GetHeightWeight(AxisLeftName, AxisNameFont).Height
        Draw2D()
    End Sub

    Private Sub 刻度值ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 刻度值ToolStripMenuItem1.Click
        Dim s As String = InputBox("请输入" + AxisLeftValue.Length.ToString + "个刻度是数据,每个数据以逗号分隔")

        If s <> "" Then
            Dim S_() As String = s.Split(New Char() {","c})
            Dim i As Integer
            ' This follows the same rules as the horizontal tick-value handler: at least
            ' AxisLeftValue.Length pieces are needed, extras are ignored and pieces are not
            ' trimmed. The left margin is not recomputed here.
            If S_.Length >= AxisLeftValue.Length Then
                i = AxisLeftValue.Length
                While i >= 1
                    i -= 1
                    AxisLeftValueStr(i) = S_(i)
                End While
                Draw2D()
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        Dim s As String = InputBox("输入左纵轴刻度起始值", "", AxisLeftInteger.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
            ' The start value must lie in [AxisLeftMin0, AxisLeftMax0], inclusive at both ends.
            If d > AxisLeftMax0 Or d < AxisLeftMin0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        AxisLeftInteger = d
        GetInterValue(0, 0, 1)
        Draw_Left_Width = GetHeightWeight(AxisLeftValueStr, AxisFont).Width
        Draw_Left_Width += GetHeightWeight(AxisLeftName, AxisNameFont).Height
        Draw2D()
    End Sub

    Private Sub 间距ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 间距ToolStripMenuItem2.Click

        Dim s As String = InputBox("输入右纵轴刻度间距", "", AxisRightInterValue.ToString)
        Dim d As Double
        Try
            d = Math.Abs(CDbl(s))
            If d = 0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        Dim B As Double
        B = Math.Round((AxisRightMax0 - AxisRightMin0) / d)
        If B > 500 Then
            MessageBox.Show("间距太小")
            Exit Sub
        End If
        AxisRightInterValue = d
        GetInterValue(0, 0, 2)

        ' AxisXLocation follows the right scale only when Axis_X_IsLeft is false, which mirrors
        ' the left axis handlers.
        If Not Axis_X_IsLeft Then
            If AxisXLocation < AxisRightMin Then
                AxisXLocation = AxisRightMin
            ElseIf AxisXLocation > AxisRightMax Then
                AxisXLocation = AxisRightMax
            End If
        End If


        Draw_Right_Width = GetHeightWeight(AxisRightValueStr, AxisFont).Width
        Draw_Right_Width += GetHeightWeight(AxisRightName, AxisNameFont).Height
        Draw2D()
    End Sub

    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        Dim s As String = InputBox("输入右纵轴刻度起始值", "", AxisRightInteger.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
            ' The start value must lie in [AxisRightMin0, AxisRightMax0], inclusive. The right
            ' margin is rebuilt after GetInterValue.
            If d > AxisRightMax0 Or d < AxisRightMin0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        AxisRightInteger = d
        GetInterValue(0, 0, 2)
        Draw_Right_Width = GetHeightWeight(AxisRightValueStr, AxisFont).Width
        Draw_Right_Width += GetHeightWeight(AxisRightName, AxisNameFont).Height
        Draw2D()
    End Sub

    Private Sub 最小值ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 最小值ToolStripMenuItem2.Click
        Dim s As String = InputBox("输入右纵轴最小数据", "", AxisRightMin0.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
            ' Equality with the maximum is accepted. The start value, and AxisXLocation when it
            ' follows the right scale, are raised to the new minimum if needed.
            If d > AxisRightMax0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        AxisRightMin0 = d

        If AxisRightInteger < d Then
            AxisRightInteger = d
        End If
        If Not Axis_X_IsLeft Then
            If AxisXLocation < d Then
                AxisXLocation = d
            End If
        End If

        GetInterValue(0, 0, 2)
        Draw_Right_Width = GetHeightWeight(AxisRightValueStr, AxisFont).Width
        Draw_Right_Width += GetHeightWeight(AxisRightName, AxisNameFont).Height
        Draw2D()
    End Sub

    Private Sub 最大值ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 最大值ToolStripMenuItem2.Click
        Dim s As String = InputBox("输入右纵轴最大数据", "", AxisRightMax0.ToString)
        Dim d As Double
        Try
            d = CDbl(s)
            ' Equality with the minimum is accepted. Dependent values above the new maximum are
            ' lowered to it before GetInterValue and the margin rebuild.
            If d < AxisRightMin0 Then
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        AxisRightMax0 = d

        If AxisRightInteger > d Then
            AxisRightInteger = d
        End If
        If Not Axis_X_IsLeft Then
            If AxisXLocation > d Then
                AxisXLocation = d
            End If
        End If

        GetInterValue(0, 0, 2)
        Draw_Right_Width = GetHeightWeight(AxisRightValueStr, AxisFont).Width
        Draw_Right_Width += GetHeightWeight(AxisRightName, AxisNameFont).Height
        Draw2D()
    End Sub


End Class
