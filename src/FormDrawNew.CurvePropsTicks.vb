' Handles the per-curve context menu commands that change a curve's point markers, name, line
' colour, width and line style, then redraws. It also computes the axis ranges and tick labels
' used when drawing. Each handler finds its curve by reading an index from the ToolTipText of an
' owning menu item and using it to index Obj. GetMaxMin gathers extremes into the shared axis
' fields. GetInterValue builds tick arrays for the left, right and X axes from the stored
' requested ranges and passes each array to GetStr for label text. All results live in form-level
' fields shared with the drawing code.
Imports System.Windows.Forms.DataVisualization.Charting
Imports plugin.ClassAxisNew
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class FormDrawNew
    Inherits System.Windows.Forms.Form

    '右边轴最大最小值
    '实际范围

    '左边轴间隔值
    '右部轴最大最小值

    '右边轴间隔值

#Region "定义"

    '=================================================曲线菜单中点线菜单的事件=====================================================
    '点线颜色

    Private Sub PointColor(sender As Object, e As EventArgs)
        ' The clicked item sits in a submenu of the curve's menu item, so two OwnerItem steps
        ' reach the item whose ToolTipText holds the curve's index into Obj.
        Dim menuItem As ToolStripMenuItem = sender.OwnerItem.OwnerItem
        Dim boj As ClassDraw
        Dim n As Integer
        n = CInt(menuItem.ToolTipText)
        boj = Obj(n)
        Dim cdialog As ColorDialog = New ColorDialog()
        ' Cancelling the dialog leaves the curve untouched. On OK the pen is rebuilt from the new
        ' brush, so marker fill and outline share one colour.
        If cdialog.ShowDialog() = DialogResult.OK Then
            boj.PointBrush = New SolidBrush(cdialog.Color)
            boj.PointPen = New Pen(boj.PointBrush)
            EnablePoint(sender)
        End If
    End Sub
    '点间隔
    Private Sub PointSpace(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = sender.OwnerItem.OwnerItem
        Dim n As Integer
        Dim boj As ClassDraw
        n = CInt(menuItem.ToolTipText)
        boj = Obj(n)
        Dim in_name As String
        in_name = InputBox("据点之间距离", "间隔", boj.PointSpace.ToString)
        ' Non-numeric input makes CInt throw, and the handler quits without changes. Negative
        ' spacing is clamped, so entering -3 stores 0. The variable n is reused here after it has
        ' served as the curve index.
        Try
            n = CInt(in_name)
            If n < 0 Then n = 0
        Catch ex As Exception
            Exit Sub
        End Try
        ' Only an actual change updates the curve and calls EnablePoint.
        If Not n = boj.PointSpace Then
            boj.PointSpace = n
            EnablePoint(sender)
        End If
    End Sub
    '点尺寸
    Private Sub PointSize(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = sender.OwnerItem.OwnerItem
        Dim n As Integer
        Dim boj As ClassDraw
        n = CInt(menuItem.ToolTipText)
        boj = Obj(n)
        Dim in_name As String
        in_name = InputBox("据点特征尺寸大小", "间隔", boj.PointSize.ToString)
        ' This follows the spacing handler, but the smallest size kept is 1, so entering 0 stores
        ' 1.
        Try
            n = CInt(in_name)
            If n < 1 Then n = 1
        Catch ex As Exception
            Exit Sub
        End Try
        If Not n = boj.PointSize Then
            boj.PointSize = n
            EnablePoint(sender)
        End If
    End Sub
    '是否显示点
    Private Sub PointEnale(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = sender.OwnerItem.OwnerItem
        Dim n As Integer
        Dim boj As ClassDraw
        n = CInt(menuItem.ToolTipText)
        boj = Obj(n)

        ' After AllEnable, the clicked item itself is disabled and the curve's markers are hidden.
        ' A redraw is made only while the curve's line is shown.
        AllEnable(sender)
        sender.Enabled = False
        boj.IsShowPoint = False
        If boj.IsShowLine Then Draw2D()
    End Sub
    '名称
    Private Sub ToolStripMenuItemName(sender As Object, e As EventArgs)
        ' Name and colour items hang directly under the curve's menu item, so one OwnerItem step
        ' is enough here.
        Dim menuItem As ToolStripMenuItem = sender.OwnerItem
        Dim n As Integer
        Dim boj As ClassDraw
        n = CInt(menuItem.ToolTipText)
        boj = Obj(n)
        '=============================================输入名称==============================================================
        Dim s As String
        s = InputBox("", "名称", boj.Name)
        ' An empty reply, which InputBox also returns on Cancel, leaves the name unchanged.
        If s = "" Then Exit Sub
        ' Leading spaces are stripped while more than one character remains, then trailing spaces
        ' are stripped; for "  ab " the result is "ab".
        While s.Length > 1 And s.StartsWith(" ")
            s = Mid(s, 2, s.Length - 1)
        End While
        While s.EndsWith(" ")
            s = Mid(s, 1, s.Length - 1)
        End While
        If Not s = boj.Name Then
            ' The index into Obj is also used as the position in ContextMenuStrip2, so both lists
            ' must keep the same order.
            ContextMenuStrip2.Items(n).Text = s
            ' The curve's entry is matched by ToolTipText in the first curve menu. When it is
            ' found, GoTo skips the search of the second menu, so only the first match found is
            ' renamed.
            For n = 0 To 曲线ToolStripMenuItem.DropDownItems.Count - 1
                If 曲线ToolStripMenuItem.DropDownItems(n).ToolTipText = menuItem.ToolTipText Then
                    曲线ToolStripMenuItem.DropDownItems(n).Text = s
                    GoTo 10
                End If
            Next n
            For n = 0 To 曲线ToolStripMenuItem1.DropDownItems.Count - 1
                If 曲线ToolStripMenuItem1.DropDownItems(n).ToolTipText = menuItem.ToolTipText Then
                    曲线ToolStripMenuItem1.DropDownItems(n).Text = s
                    Exit For
                End If
            Next n
10:
            boj.Name = s
            Call GetLabelSize()
            Draw2D()
        End If
    End Sub

    '=========================================曲线颜色代码==================================================
    '颜色
    Private Sub ToolStripMenuItemColor(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = sender.OwnerItem
        Dim n As Integer
        Dim boj As ClassDraw
        n = CInt(menuItem.ToolTipText)
        boj = Obj(n)
        Dim cdialog As ColorDialog = New ColorDialog()
        Dim dashStyle As Integer
        Dim f1() As Single
        If cdialog.ShowDialog() = DialogResult.OK Then
            ' A new Pen starts with a solid dash style. The old style and, for Custom, its dash
            ' pattern are saved first and put back on the new pen, which also keeps the old width.
            dashStyle = boj.LineColor.DashStyle
            ReDim f1(0)
            If dashStyle = Drawing2D.DashStyle.Custom Then
                f1 = boj.LineColor.DashPattern
            End If
            boj.LineColor = New Pen(New SolidBrush(cdialog.Color), boj.LineColor.Width)

            boj.LineColor.DashStyle = dashStyle
            If dashStyle = Drawing2D.DashStyle.Custom Then
                boj.LineColor.DashPattern = f1
            End If

            If boj.IsShowLine Then
                Draw2D()
            End If
        End If
    End Sub
    '线宽
    Private Sub ToolStripMenuItemLineWidth(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = sender.OwnerItem
        Dim n As Integer
        Dim boj As ClassDraw
        n = CInt(menuItem.ToolTipText)
        boj = Obj(n)
        Dim StrValue As String
        StrValue = InputBox("", "线宽[1-72]", boj.LineColor.Width.ToString)
        ' A CInt failure on non-numeric input is swallowed by the Catch, so nothing changes. Only
        ' widths from 1 to 71 that differ from the current one are applied.
        Try
            n = CInt(StrValue)
            If Not n = boj.LineColor.Width And n > 0 And n < 72 Then
                boj.LineColor.Width = n
                Call GetLabelSize()
                If boj.IsShowLine Then
                    Draw2D()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    '折线、曲线
    Private Sub ToolStripMenuItemLineIsCour(sender As Object, e As EventArgs)
        Dim menuItem As ToolStripMenuItem = sender.OwnerItem
        Dim n As Integer
        Dim boj As ClassDraw
        n = CInt(menuItem.ToolTipText)
        boj = Obj(n)
        ' The sign of LineType selects the style, so negating it toggles between the two. A
        ' positive value sets the caption to 折线 and any other value to 曲线; a value of 0 would stay
        ' 0.
        boj.LineType = CShort(-boj.LineType)
        If boj.LineType > 0 Then
            sender.text = "折线"
        Else
            sender.text = "曲线"
        End If
        If boj.IsShowLine Then
            Draw2D()
        End If
    End Sub
#End Region

#Region "获得曲线最大最小值、确定左、右轴的间隔值"
    Private Sub GetMaxMin()
        Dim boj As ClassDraw
        ' Seeding pass: each curve overwrites the seeds. The last left-axis curve seeds the left Y
        ' and Z extremes, the last right-axis curve seeds the right ones, and the last curve
        ' overall seeds X. Seeding from real data keeps the extremes from starting at a value no
        ' curve has.
        For Each boj In Obj
            If boj.IsLeftAxis Then
                AxisXMax = boj.X_Max
                AxisXMin = boj.X_Min

                AxisLeft_Y_Max = boj.Y_Max
                AxisLeft_Y_Min = boj.Y_Min

                AxisLeft_Z_Max = boj.Z_Max
                AxisLeft_Z_Min = boj.Z_Min

            Else
                AxisXMax = boj.X_Max
                AxisXMin = boj.X_Min

                AxisRight_Y_Max = boj.Y_Max
                AxisRight_Y_Min = boj.Y_Min

                AxisRight_Z_Max = boj.Z_Max
                AxisRight_Z_Min = boj.Z_Min
            End If
        Next boj

        ' Widening pass: X covers every curve, while Y and Z extremes are kept per side. An axis
        ' side with no curves keeps whatever values it held before, and an empty Obj changes
        ' nothing.
        For Each boj In Obj
            If boj.X_Max > AxisXMax Then AxisXMax = boj.X_Max
            If boj.X_Min < AxisXMin Then AxisXMin = boj.X_Min

            If boj.IsLeftAxis Then
                If boj.Y_Max > AxisLeft_Y_Max Then AxisLeft_Y_Max = boj.Y_Max
                If boj.Y_Min < AxisLeft_Y_Min Then AxisLeft_Y_Min = boj.Y_Min

                If boj.Z_Max > AxisLeft_Z_Max Then AxisLeft_Z_Max = boj.Z_Max
                If boj.Z_Min < AxisLeft_Z_Min Then AxisLeft_Z_Min = boj.Z_Min
            Else
                If boj.Y_Max > AxisRight_Y_Max Then AxisRight_Y_Max = boj.Y_Max
                If boj.Y_Min < AxisRight_Y_Min Then AxisRight_Y_Min = boj.Y_Min

                If boj.Z_Max > AxisRight_Z_Max Then AxisRight_Z_Max = boj.Z_Max
                If boj.Z_Min < AxisRight_Z_Min Then AxisRight_Z_Min = boj.Z_Min
            End If
        Next boj
    End Sub

    ''' <summary>
    ''' Type_ 0 rebuilds all three axes and recomputes each interval and anchor. Type_ 1, 2 and 3
    ''' rebuild only the left, right or X axis, reusing the interval and anchor already stored. y_n
    ''' and x_n are the numbers of intervals for the Y axes and the X axis.
    ''' </summary>
    Private Sub GetInterValue(ByRef y_n As Integer, ByRef x_n As Integer, ByRef Type_ As Short)

        Dim n1, n2, n3 As Integer
        Dim tempValue As Double
        '*************************************左边轴、右边轴、X轴******************************************************
        If Type_ = 0 Or Type_ = 1 Then
            '*************************************左边轴==1*******************************************************
            AxisLeftMax = AxisLeftMax0
            AxisLeftMin = AxisLeftMin0
            ' Each rebuild starts from the requested range in the ...0 fields, not from a range
            ' widened by an earlier call.
            If Type_ = 0 Then
                ' The anchor tick is 0 when the range spans zero, otherwise the minimum, so a
                ' zero-crossing axis always has a tick at 0.
                AxisLeftInterValue = (AxisLeftMax - AxisLeftMin) / y_n
                If AxisLeftMax >= 0 And AxisLeftMin <= 0 Then
                    AxisLeftInteger = 0
                Else
                    AxisLeftInteger = AxisLeftMin
                End If
            End If
            '根据整数值、间隔值、最大最小值重新确定实际范围
            n1 = 0
            ' The loop steps down from the anchor until the minimum is covered, and that count n2
            ' becomes the anchor's index. The next loop steps up until the maximum is covered, and
            ' n1 ends as the last index. Example: min -3, max 7 and y_n 4 give interval 2.5 and
            ' anchor 0. Two steps down reach -5 and three steps up reach 7.5, so n2 is 2 and the
            ' ticks are -5, -2.5, 0, 2.5, 5, 7.5.
            tempValue = AxisLeftInteger
            While tempValue > AxisLeftMin
                tempValue -= AxisLeftInterValue
                n1 += 1
            End While
            n2 = n1

            tempValue = AxisLeftInteger
            While tempValue < AxisLeftMax

                tempValue += AxisLeftInterValue
                n1 += 1
            End While
            ' Both arrays are sized together, so GetStr can fill the labels index for index with
            ' the values.
            ReDim AxisLeftValue(n1)
            ReDim AxisLeftValueStr(n1)
            AxisLeftValue(n2) = AxisLeftInteger
            tempValue = AxisLeftInteger

            ' Ticks are built by repeated addition from the anchor, outwards in both directions.
            For n3 = n2 - 1 To 0 Step -1
                tempValue -= AxisLeftInterValue
                AxisLeftValue(n3) = tempValue
            Next
            tempValue = AxisLeftInteger

            For n3 = n2 + 1 To n1
                tempValue += AxisLeftInterValue
                AxisLeftValue(n3) = tempValue
            Next
            ' Max and min snap to the outermost ticks, so the axis ends on whole intervals, such
            ' as 7.5 and -5 in the example above.
            AxisLeftMax = AxisLeftValue(n1)
            AxisLeftMin = AxisLeftValue(0)

            GetStr(AxisLeftValue, AxisLeftValueStr)
        End If

        If Type_ = 0 Or Type_ = 2 Then
            '*************************************右边轴==2*******************************************************
            AxisRightMax = AxisRightMax0
            AxisRightMin = AxisRightMin0
            ' The right axis repeats the left-axis steps with its own fields and the same y_n.
            If Type_ = 0 Then
                AxisRightInterValue = (AxisRightMax - AxisRightMin) / y_n
                If AxisRightMax >= 0 And AxisRightMin <= 0 Then
                    AxisRightInteger = 0
                Else
                    AxisRightInteger = AxisRightMin
                End If
            End If
            '根据整数值、间隔值、最大最小值重新确定实际范围
            n1 = 0
            tempValue = AxisRightInteger
            While tempValue > AxisRightMin
                tempValue -= AxisRightInterValue
                n1 = n1 + 1
            End While
            n2 = n1

            tempValue = AxisRightInteger
            While tempValue < AxisRightMax


                tempValue += AxisRightInterValue
                n1 += 1
            End While
            ReDim AxisRightValue(n1)
            ReDim AxisRightValueStr(n1)
            AxisRightValue(n2) = AxisRightInteger
            tempValue = AxisRightInteger

            For n3 = n2 - 1 To 0 Step -1

                tempValue -= AxisRightInterValue
                AxisRightValue(n3) = tempValue
            Next
            tempValue = AxisRightInteger

            For n3 = n2 + 1 To n1
                tempValue += AxisRightInterValue
                AxisRightValue(n3) = tempValue
            Next
            AxisRightMax = AxisRightValue(n1)
            AxisRightMin = AxisRightValue(0)
            GetStr(AxisRightValue, AxisRightValueStr)
        End If
        '*************************************X轴==3*******************************************************
        If Type_ = 0 Or Type_ = 3 Then
            AxisXMax = AxisXMax0
            AxisXMin = AxisXMin0
            ' The X axis repeats the same steps with x_n as its interval count.
            If Type_ = 0 Then
                AxisXInterValue = (AxisXMax - AxisXMin) / x_n
                If AxisXMax >= 0 And AxisXMin <= 0 Then
                    AxisXInteger = 0
                Else
                    AxisXInteger = AxisXMin
                End If
            End If

            '根据整数值、间隔值、最大最小值重新确定实际范围
            n1 = 0
            tempValue = AxisXInteger
            While tempValue > AxisXMin
                tempValue -= AxisXInterValue
                n1 += 1
            End While
            n2 = n1

            tempValue = AxisXInteger
            While tempValue < AxisXMax
                tempValue += AxisXInterValue
                n1 += 1
            End While
            ReDim AxisXValue(n1)
            ReDim AxisXValueStr(n1)
            AxisXValue(n2) = AxisXInteger
            tempValue = AxisXInteger

            For n3 = n2 - 1 To 0 Step -1

                tempValue -= AxisXInterValue
                AxisXValue(n3) = tempValue
            Next
            tempValue = AxisXInteger

            For n3 = n2 + 1 To n1
                tempValue += AxisXInterValue
                AxisXValue(n3) = tempValue
            Next
            AxisXMax = AxisXValue(n1)
            AxisXMin = AxisXValue(0)

            GetStr(AxisXValue, AxisXValueStr)
        End If
    End Sub

    ''' <summary>
    ''' Each tick value becomes label text made of a sign character, up to six characters of the
    ''' scaled value, and an E exponent when scaling was needed. fs must be at least as long as f.
    ''' </summary>
    Private Sub GetStr(ByRef f() As Double, ByRef fs() As String)
        Dim i, n As Integer
        ' n starts as the loop bound. VB evaluates the For bound once, so reusing n as the
        ' exponent inside the loop does not change the number of iterations.
        n = f.Length - 1
        Dim t As Double
        Dim short_str As String
        Dim s As String
        For i = 0 To n
            t = f(i)

            ' Non-negative values get a leading space so they line up with negative labels.
            If t >= 0 Then
                short_str = " "
            Else
                short_str = "-"
                t = Math.Abs(t)
            End If

            n = 0
            ' Large magnitudes are divided by 10 until they are below 10000. For example, 250000
            ' becomes 2500 with exponent 2, giving the label " 2500E2".
            While t >= 10000
                t /= 10
                n += 1
            End While

            ' Non-zero magnitudes under 0.0001 are multiplied up until they reach at least 1, with
            ' a negative exponent. Zero is excluded because the loop would never end for it.
            If t <> 0 AndAlso t < 0.0001 Then
                While t < 1
                    t *= 10
                    n -= 1
                End While
            End If

            ' ToString follows the current culture, so the decimal separator may vary. The text is
            ' cut to six characters before the exponent is added.
            s = t.ToString
            If s.Length > 6 Then
                s = Mid(s, 1, 6)
            End If
            If n <> 0 Then
                s += "E" + n.ToString
            End If
            fs(i) = short_str + s
        Next i
    End Sub
#End Region

End Class
