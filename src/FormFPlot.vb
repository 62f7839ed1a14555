''' <summary>
''' Plot window of fplot and subplot: x(i) pairs with y(i); with y Nothing, one matrix in x is
''' plotted against its index and two are x values and y values. Number = True draws every curve
''' in one axes, False gives each pair its own axes. xyName holds the curve names.
''' </summary>
Public Class FormFPlot
    Public Number As Boolean
    Public x() As Matrix
    Public y() As Matrix
    Public xyName() As String

    Private Shared ReadOnly CurveColor() As Color = {Color.Blue, Color.Red, Color.Green, Color.DarkOrange, Color.Purple, Color.Teal, Color.Brown, Color.Black}

    '按行展开矩阵的全部元素
    Private Shared Function Flatten(ByVal M As Matrix) As Double()
        Dim n As Integer = M.K1.Length \ M.m, k As Integer = 0
        Dim v(M.K1.Length - 1) As Double
        For i As Integer = 0 To M.m - 1
            For j As Integer = 0 To n - 1
                v(k) = M.K1(i, j)
                k += 1
            Next
        Next
        Return v
    End Function

    '每条曲线的横坐标和纵坐标
    Public Function Curves() As List(Of Double()())
        Dim c As New List(Of Double()())
        If y Is Nothing Then
            If x.Length = 1 Then
                Dim v() As Double = Flatten(x(0))
                Dim t(v.Length - 1) As Double
                For i As Integer = 0 To v.Length - 1
                    t(i) = i + 1
                Next
                c.Add({t, v})
            Else
                c.Add({Flatten(x(0)), Flatten(x(1))})
            End If
        Else
            For i As Integer = 0 To x.Length - 1
                c.Add({Flatten(x(i)), Flatten(y(i))})
            Next
        End If
        Return c
    End Function

    '坐标轴范围取整到刻度间距，lo = hi 时向两边各扩展一个单位；返回刻度间距
    Public Shared Function AxisRange(ByVal v As IEnumerable(Of Double), ByRef lo As Double, ByRef hi As Double) As Double
        lo = Double.MaxValue
        hi = Double.MinValue
        For Each d As Double In v
            If Not (Double.IsNaN(d) OrElse Double.IsInfinity(d)) Then
                lo = Math.Min(lo, d)
                hi = Math.Max(hi, d)
            End If
        Next
        If lo > hi Then
            lo = 0 : hi = 1
        ElseIf lo = hi Then
            lo -= 1 : hi += 1
        End If
        Dim stp As Double = 10 ^ Math.Floor(Math.Log10((hi - lo) / 5))
        If (hi - lo) / stp > 25 Then
            stp *= 5
        ElseIf (hi - lo) / stp > 10 Then
            stp *= 2
        End If
        lo = Math.Floor(lo / stp) * stp
        hi = Math.Ceiling(hi / stp) * stp
        Return stp
    End Function

    Private Sub PictureBox_Plot_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PictureBox_Plot.Paint
        If x Is Nothing Then Exit Sub
        Dim c As List(Of Double()()) = Curves()
        Dim w As Integer = PictureBox_Plot.ClientSize.Width, h As Integer = PictureBox_Plot.ClientSize.Height
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If Number Then
            DrawAxes(e.Graphics, c, 0, New Rectangle(0, 0, w, h))
        Else
            Dim rows As Integer = CInt(Math.Ceiling(Math.Sqrt(c.Count)))
            Dim cols As Integer = CInt(Math.Ceiling(c.Count / rows))
            For i As Integer = 0 To c.Count - 1
                DrawAxes(e.Graphics, c.GetRange(i, 1), i, New Rectangle((i Mod cols) * w \ cols, (i \ cols) * h \ rows, w \ cols, h \ rows))
            Next
        End If
    End Sub

    '在区域r中画坐标轴、刻度、曲线和名称，first为第一条曲线的序号
    Private Sub DrawAxes(ByVal g As Graphics, ByVal c As List(Of Double()()), ByVal first As Integer, ByVal r As Rectangle)
        Dim x0, x1, y0, y1 As Double
        Dim sx As Double = AxisRange(c.SelectMany(Function(p) p(0)), x0, x1)
        Dim sy As Double = AxisRange(c.SelectMany(Function(p) p(1)), y0, y1)
        Dim area As New Rectangle(r.Left + 60, r.Top + 20, Math.Max(r.Width - 80, 10), Math.Max(r.Height - 50, 10))
        Dim px As Func(Of Double, Single) = Function(t) CSng(area.Left + (t - x0) / (x1 - x0) * area.Width)
        Dim py As Func(Of Double, Single) = Function(t) CSng(area.Bottom - (t - y0) / (y1 - y0) * area.Height)
        Dim f As Font = Me.Font
        g.DrawRectangle(Pens.Black, area)
        Dim t1 As Double = x0
        Do While t1 <= x1 + sx / 2
            g.DrawLine(Pens.Black, px(t1), area.Bottom, px(t1), area.Bottom - 4)
            g.DrawString(Math.Round(t1, 10).ToString, f, Brushes.Black, px(t1) - 10, area.Bottom + 2)
            t1 += sx
        Loop
        t1 = y0
        Do While t1 <= y1 + sy / 2
            g.DrawLine(Pens.Black, area.Left, py(t1), area.Left + 4, py(t1))
            Dim s As String = Math.Round(t1, 10).ToString
            g.DrawString(s, f, Brushes.Black, area.Left - g.MeasureString(s, f).Width - 2, py(t1) - 6)
            t1 += sy
        Loop
        For i As Integer = 0 To c.Count - 1
            Dim k As Integer = first + i
            Using p As New Pen(CurveColor(k Mod CurveColor.Length), 1.5F)
                Dim n As Integer = Math.Min(c(i)(0).Length, c(i)(1).Length)
                For j As Integer = 1 To n - 1
                    g.DrawLine(p, px(c(i)(0)(j - 1)), py(c(i)(1)(j - 1)), px(c(i)(0)(j)), py(c(i)(1)(j)))
                Next
                If n = 1 Then g.DrawEllipse(p, px(c(i)(0)(0)) - 2, py(c(i)(1)(0)) - 2, 4, 4)
                If xyName IsNot Nothing AndAlso k < xyName.Length AndAlso xyName(k) <> "" Then
                    g.DrawString(xyName(k), f, New SolidBrush(p.Color), area.Right - g.MeasureString(xyName(k), f).Width - 4, area.Top + 4 + 14 * i)
                End If
            End Using
        Next
    End Sub

    Private Sub FormFPlot_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        PictureBox_Plot.Invalidate()
    End Sub
End Class
