' Event handlers for a form that edits a list of image points (ListView_data rows hold an ID, an X
' and a Y), adjusts the loaded picture and sets drawing and matching parameters through input
' boxes. BitTemp2 is the base bitmap and BitTemp is a fresh copy of it with markers drawn on top,
' which is what PictureBox_obj shows. NumericUpDown_x3/NumericUpDown_y3 hold the current point,
' which keyboard nudges, list selection and the insert commands all read or write. MouseShow
' selects the marker style: 3 is a small cross, 0 and 1 are full-width guide lines, and in modes 1
' and 3 (when following the mouse) the cursor is also moved to the point.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Text.RegularExpressions

Partial Public Class FormPlotData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 到...
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub 到IDToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 到IDToolStripMenuItem.Click

        ' InputBox returns an empty string on Cancel, so Cancel and blank input both end up in the
        ' early return below.
        Dim Str As String = InputBox("请输入要移动到的ID号码", "移动到").Replace(" ", "")

        If Str = "" Then
            Return
        End If

        Dim ID As Integer
        Try
            ' Implicit String-to-Integer conversion: non-numeric text throws and is reported, and
            ' decimal text is rounded rather than rejected.
            ID = Str
        Catch ex As Exception
            MessageBox.Show("输入数据有误")
            Return
        End Try
        ' The item is removed and then reinserted, so Count-1 is also the highest index the
        ' reinserted item can take. With an empty list Last is -1, so every ID fails the range
        ' check.
        Dim Last As Integer = ListView_data.Items.Count - 1

        If ID < 0 Or ID > Last Then
            MessageBox.Show("设置的ID超出范围")
            Return
        End If
        Dim item As ListViewItem = ListView_data.SelectedItems(0)
        Dim OldIndex As Integer = item.Index
        item.Remove()
        ListView_data.Items.Insert(ID, item)
        item.Selected = True

        ' Only rows from the lower of the old and new positions onward change position, so only
        ' those IDs are rewritten. Example: moving index 5 to 2 shifts rows 2..5, and the loop
        ' renumbers from 2 to the end.
        For i As Integer = Min(ID, OldIndex) To Last
            ListView_data.Items(i).SubItems(0).Text = i.ToString

        Next

    End Sub
    ''' <summary>
    ''' 设置间隔
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub 设置ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 设置ToolStripMenuItem.Click
        ' MoveStep is shown as the default; by the prompt, a negative step moves up and a positive
        ' step moves down.
        Dim Str As String = InputBox("移动间隔,上移为负,下移为正", "间隔", MoveStep.ToString).Replace(" ", "")

        If Str = "" Then Return

        Dim value As Integer
        Try
            ' Input that cannot be converted is ignored silently, and MoveStep keeps its old
            ' value.
            value = Str
        Catch ex As Exception

            Return
        End Try
        ' A zero step would never move anything, so it is rejected.
        If value = 0 Then
            MessageBox.Show("间隔不能为0")
            Return
        Else
            MoveStep = value
        End If


    End Sub

    ''' <summary>
    ''' Overwrites the selected row's X and Y with the current spin-box point.
    ''' </summary>
    Private Sub ToolStripMenuItem21_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem21.Click
        If ListView_data.SelectedItems.Count = 0 Then Return
        ListView_data.SelectedItems(0).SubItems(1).Text = NumericUpDown_x3.Value.ToString
        ListView_data.SelectedItems(0).SubItems(2).Text = NumericUpDown_y3.Value.ToString
    End Sub

    Private Sub ListView_data_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView_data.SelectedIndexChanged
        ' Selection changes made while the pointer is over the picture, such as the one
        ' ToolStripMenuItem23_Click makes after an insert, do not redraw or reset the spin boxes.
        If IsInPicture = True Then Return
        If ListView_data.SelectedItems.Count <= 0 Then Return
        ' The row texts are always written from numeric values, so CInt can parse them here.
        DrawLine(CInt(ListView_data.SelectedItems(0).SubItems(1).Text), CInt(ListView_data.SelectedItems(0).SubItems(2).Text))
        NumericUpDown_x3.Value = CInt(ListView_data.SelectedItems(0).SubItems(1).Text)    '设置当前鼠标文本框的值
        NumericUpDown_y3.Value = CInt(ListView_data.SelectedItems(0).SubItems(2).Text)    '设置当前鼠标文本框的值
    End Sub


    Private Sub ToolStripMenuItem18_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem18.Click    '向坐标表里插入数据
        If ListView_data.SelectedItems.Count > 0 Then

            ' The new row goes directly below the selected row and briefly takes that index as its
            ' ID; the loop below then renumbers every row.
            Dim item As ListViewItem = ListView_data.Items.Insert(ListView_data.SelectedItems(0).Index + 1, (ListView_data.SelectedItems(0).Index + 1).ToString())
            item.SubItems.Add(NumericUpDown_x3.Value.ToString())
            item.SubItems.Add(NumericUpDown_y3.Value.ToString())
            For i As Integer = 0 To ListView_data.Items.Count - 1
                ListView_data.Items(i).SubItems(0).Text = i.ToString
            Next
            ' Only one row was selected before the insert, so SelectedItems(0) is still the old
            ' row. It is deselected so that only the new row stays selected.
            ListView_data.SelectedItems(0).Selected = False
            item.Selected = True
        Else
            ' With no selection, the point is appended and its ID is the old count, which is the
            ' next free index.
            Dim itm As ListViewItem = ListView_data.Items.Add(ListView_data.Items.Count.ToString())
            itm.SubItems.Add(NumericUpDown_x3.Value.ToString())
            itm.SubItems.Add(NumericUpDown_y3.Value.ToString())
        End If
    End Sub

    Private Sub 折线ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 折线ToolStripMenuItem.Click
        ' Flips the menu caption between the two line styles, then reruns the curve-drawing
        ' handler so the change shows at once.
        If 折线ToolStripMenuItem.Text = "折线" Then
            折线ToolStripMenuItem.Text = "曲线"
        Else
            折线ToolStripMenuItem.Text = "折线"
        End If
        绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
    End Sub      '直线 和曲线的切换

    Private Sub 执行ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 执行ToolStripMenuItem.Click
        If PictureBox_obj.Image Is Nothing Then Return '如果没有图片
        ' Draws BitTemp back onto itself in the greyed "disabled" style, so the change is applied
        ' to the image that is shown.
        Dim Graphics1 As Graphics = Graphics.FromImage(BitTemp)  '建立绘图对象
        ControlPaint.DrawImageDisabled(Graphics1, BitTemp, 0, 0, Color.Transparent)  '后面将创建窗口的背景 并且把原来的图片复制在窗体上
        PictureBox_obj.Image = BitTemp
    End Sub

    Private Sub 二值图ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 二值图ToolStripMenuItem.Click
        '   由于2值化是二项分化，所以只有2种结果,非0及255
        If PictureBox_obj.Image Is Nothing Then Return
        Dim Color_temp As Color
        Dim TempValue As Integer
        ' Thresholds BitTemp2 in place on its red channel while keeping alpha. Example with
        ' GrayValue 128: R=127 becomes 0 and R=128 becomes 255. Because the base bitmap itself
        ' changes, every later marker redraw that copies BitTemp2 shows the binary image.
        For i As Integer = 0 To BitTemp2.Width - 1
            For j As Integer = 0 To BitTemp2.Height - 1


                Color_temp = BitTemp2.GetPixel(i, j)
                TempValue = Color_temp.R
                If TempValue < GrayValue Then
                    TempValue = 0
                Else
                    TempValue = 255
                End If

                BitTemp2.SetPixel(i, j, Color.FromArgb(Color_temp.A, TempValue, TempValue, TempValue))


            Next j
        Next i
        ' The displayed bitmap is a separate copy, so drawing markers on it never touches the base
        ' image.
        BitTemp = New Bitmap(BitTemp2)
        PictureBox_obj.Image = BitTemp  '把图片放下去
    End Sub

    Private Sub 二值图分隔值ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 二值图分隔值ToolStripMenuItem.Click
        Dim Str As String = InputBox("[0-255]", "分隔值", GrayValue.ToString)
        Try
            Dim Temp As Integer = Str
            ' Values outside 0..255 are dropped without a message. Text that cannot be converted,
            ' including the empty string that Cancel returns, shows the error.
            If Temp >= 0 And Temp <= 255 Then GrayValue = Temp

        Catch ex As Exception
            MessageBox.Show("数据有误", "出错")
        End Try
    End Sub


    Private Sub RadioButton_SelectID_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton_SelectID.CheckedChanged
        ' Picking-by-ID needs at least one row. With an empty list the mode falls back to the
        ' mouse radio button, and setting Checked to False re-enters this handler through the Else
        ' branch.
        If RadioButton_SelectID.Checked = True Then
            If ListView_data.Items.Count = 0 Then
                RadioButton_SelectID.Checked = False
                RadioButton_Mouse.Checked = True
                CheckBox_Draw.Enabled = False
            Else
                CheckBox_Draw.Enabled = True
            End If
        Else
            CheckBox_Draw.Enabled = False
        End If
    End Sub

#Region "菜单-权重及范围"


    Private Sub 亮度权重ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 亮度权重ToolStripMenuItem.Click
        Dim Str As String = InputBox("", "亮度权重", Brightness_Weight.ToString)
        Try
            Dim Temp As Double = CDbl(Str)
            ' Abs stores a negative entry as positive, so -2 becomes 2. CDbl parses with the
            ' current culture.
            Brightness_Weight = Abs(Temp)
        Catch ex As Exception
            MessageBox.Show("输入参数有误", "出错")
        End Try
    End Sub

    Private Sub 色调权重ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 色调权重ToolStripMenuItem.Click
        Dim Str As String = InputBox("", "色调权重", Hue_Weight.ToString)
        Try
            Dim Temp As Double = CDbl(Str)
            Hue_Weight = Abs(Temp)
        Catch ex As Exception
            MessageBox.Show("输入参数有误", "出错")
        End Try
    End Sub

    Private Sub 饱和度权重ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 饱和度权重ToolStripMenuItem.Click
        Dim Str As String = InputBox("", "饱和度权重", Saturation_Weight.ToString)
        Try
            Dim Temp As Double = CDbl(Str)
            Saturation_Weight = Abs(Temp)
        Catch ex As Exception
            MessageBox.Show("输入参数有误", "出错")
        End Try
    End Sub
    Private Sub ToolStripMenuItem17_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem17.Click
        Dim Str As String = InputBox("此参数范围[0,6.28318530717958]", "最大差值", Color_MaxValue.ToString)
        Try
            Dim Temp As Double = CDbl(Str)
            ' The upper bound is 2π. The value is compared as a Double.
            If Temp < 0 Or Temp > 6.28318530717958 Then
                MessageBox.Show("输入参数有误,此参数范围[0,6.28318530717958]", "出错")
                Return
            Else
                Color_MaxValue = Temp
            End If

        Catch ex As Exception
            MessageBox.Show("输入参数有误", "出错")
        End Try
    End Sub
#End Region


    ''' <summary>
    ''' 导入坐标数据
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub 导入数据ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 导入数据ToolStripMenuItem.Click
        Dim openfile As New OpenFileDialog
        openfile.Filter = "*.txt|*.txt"
        If openfile.ShowDialog = DialogResult.OK Then
            Try
                Dim s2 As String = My.Computer.FileSystem.ReadAllText(openfile.FileName, System.Text.Encoding.Default)
                ' The first regex deletes any label ending in "[" (together with a preceding CR),
                ' every "]" and all spaces. The second collapses each run of ";" or newlines into
                ' one ";". Example: "x=[1,2,3];" newline "y=[4,5,6]" becomes "1,2,3;4,5,6", which
                ' splits into the X list and the Y list.
                Dim Rex As New System.Text.RegularExpressions.Regex("[^;\n]+\[|]| +")
                s2 = Rex.Replace(s2, "")
                Rex = New System.Text.RegularExpressions.Regex("[;\n]+")
                s2 = Rex.Replace(s2, ";")
                Dim TempArray() As String = s2.Split(";")
                ' A single segment means no Y list could be found.
                If TempArray.Length = 1 Then
                    MessageBox.Show("导入数据无法识别", "出错")
                    Return
                End If
                Dim ArrayX() As String = TempArray(0).Split(",")
                Dim ArrayY() As String = TempArray(1).Split(",")
                ' The point count comes from the X list. A shorter Y list, or any entry that does
                ' not convert, throws and is caught. Every value is parsed before any row is
                ' added, so a failed import adds nothing.
                Dim LastN As Integer = ArrayX.Length - 1
                Dim TempX(LastN) As Integer
                Dim TempY(LastN) As Integer
                For i As Integer = 0 To LastN
                    TempX(i) = ArrayX(i)
                    TempY(i) = ArrayY(i)
                Next
                ' Imported points are appended after the existing rows, and their IDs continue
                ' from the current count.
                Dim Index As Integer = ListView_data.Items.Count
                For i As Integer = 0 To LastN
                    Dim n As New ListViewItem(Index.ToString)
                    n.SubItems.Add(TempX(i).ToString)
                    n.SubItems.Add(TempY(i).ToString)
                    Index = Index + 1
                    ListView_data.Items.Add(n)
                Next

            Catch ex As Exception
                MessageBox.Show("导入数据有误", "出错")

            End Try
        End If
    End Sub

    ''' <summary>
    ''' 取值间隔
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub 间隔值ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 间隔值ToolStripMenuItem.Click
        Dim Str As String = InputBox("当前取值间隔 = " + Value_Inter.ToString, "取值间隔", Value_Inter.ToString)
        Dim value As Integer
        Try
            value = CInt(Str)
            ' The interval must be at least 1; smaller values are rejected with a message and the
            ' old value is kept.
            If value < 1 Then
                MessageBox.Show("取值间隔值不能小于1")
                Return
            Else
                Value_Inter = value
            End If

        Catch ex As Exception
            MessageBox.Show("设置的数据有误")
        End Try

    End Sub

    ''' <summary>
    ''' 取值范围
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub 范围值ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 范围值ToolStripMenuItem.Click
        Dim Str As String = InputBox("当前范围值 = " + Value_Inter_Max.ToString, "范围值", Value_Inter_Max.ToString)
        Dim value As Integer
        Try
            value = CInt(Str)
            ' The range value must be at least 5.
            If value < 5 Then
                MessageBox.Show("范围值不能小于5")
                Return
            Else
                Value_Inter_Max = value
            End If

        Catch ex As Exception
            MessageBox.Show("设置的数据有误")
        End Try

    End Sub

    Private Sub 颜色ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 颜色ToolStripMenuItem1.Click
        Dim dig As New ColorDialog
        dig.Color = Draw10Pen.Color
        If dig.ShowDialog = DialogResult.OK Then
            ' Recolours the marker pen, then redraws the marker at the current point so the new
            ' colour shows immediately.
            Draw10Pen.Color = dig.Color
            DrawPointS(NumericUpDown_x3.Value, NumericUpDown_y3.Value)
        End If
    End Sub

    Private Sub 线宽ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 线宽ToolStripMenuItem1.Click
        ' The pen width is a Single; it is narrowed to Integer for the prompt and the comparison.
        Dim width As Integer = Draw10Pen.Width
        Dim Str As String = InputBox("线宽[1,20]", "线宽", width.ToString)
        Try
            width = CInt(Str)
            If width < 1 Or width > 20 Then Return
        Catch ex As Exception
            Return
        End Try
        ' Redraws only when the width really changed and the input stayed within 1..20.
        If Draw10Pen.Width <> width Then
            Draw10Pen.Width = width
            DrawPointS(NumericUpDown_x3.Value, NumericUpDown_y3.Value)
        End If


    End Sub

    Private Sub 隐藏ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 隐藏ToolStripMenuItem.Click
        IsShowPoint = Not IsShowPoint
        ' The caption always names the next action: "隐藏" while points are shown and "显示" while
        ' they are hidden.
        If IsShowPoint Then
            隐藏ToolStripMenuItem.Text = "隐藏"
        Else
            隐藏ToolStripMenuItem.Text = "显示"
        End If
        ' The curve, and with it the points, is redrawn only when the ID-selection mode and the
        ' draw checkbox are both on.
        If RadioButton_SelectID.Checked = True And CheckBox_Draw.Checked = True Then
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub 颜色ToolStripMenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 颜色ToolStripMenuItem2.Click
        Dim dig As New ColorDialog
        If dig.ShowDialog = DialogResult.OK Then
            ' Replaces the point brush; the redraw follows the same ID-mode and draw-checkbox
            ' condition as the hide toggle.
            PointBrush = New SolidBrush(dig.Color)
            If RadioButton_SelectID.Checked = True And CheckBox_Draw.Checked = True Then
                绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub 大小ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 大小ToolStripMenuItem.Click
        Dim width As Integer
        ' The point size needs only a lower bound of 1. Invalid input or Cancel leaves it
        ' unchanged.
        Dim Str As String = InputBox("[1,]", "线宽", PointSize.ToString)
        Try
            width = CInt(Str)
            If width < 1 Then Return
        Catch ex As Exception
            Return
        End Try
        PointSize = width
        If RadioButton_SelectID.Checked = True And CheckBox_Draw.Checked = True Then
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub FormPlotData_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Key code 17 is the Ctrl key. The handler stores the screen cursor position and the
        ' form's top-left corner, and switches to the move cursor if the left button is already
        ' down. Any other key clears CtrlDown.
        If e.KeyValue = 17 Then
            CtrlDown = True
            MouseLocation = Cursor.Position '鼠标坐标
            Melocation.X = Me.Left
            Melocation.Y = Me.Top

            If MouseLeftDown = True Then
                Me.Cursor = Cursors.SizeAll
            End If
            e.SuppressKeyPress = True
            Return
        Else
            If CtrlDown = True And MouseLeftDown = True Then
                Me.Cursor = Cursors.Default
            End If
            CtrlDown = False

        End If
        Dim itmIndex As Integer
        Dim X0, Y0 As Integer
        ' Over the picture, arrow keys (37-40) move the point one pixel. F1 (112) inserts the
        ' point, and F2 (113) runs the 取点 handler; both work only in mode 1 and then shift the
        ' system cursor one pixel right.
        If IsInPicture = True Then

            If e.KeyValue = 37 Then
                X0 = NumericUpDown_x3.Value - 1
                Y0 = NumericUpDown_y3.Value
                DrawPointS(X0, Y0) '绘画像素点和 设置鼠标文本内容
            ElseIf e.KeyValue = 38 Then
                X0 = NumericUpDown_x3.Value
                Y0 = NumericUpDown_y3.Value - 1
                DrawPointS(X0, Y0) '绘画像素点和 设置鼠标文本内容
            ElseIf e.KeyValue = 39 Then
                X0 = NumericUpDown_x3.Value + 1
                Y0 = NumericUpDown_y3.Value
                DrawPointS(X0, Y0) '绘画像素点和 设置鼠标文本内容
            ElseIf e.KeyValue = 40 Then
                X0 = NumericUpDown_x3.Value
                Y0 = NumericUpDown_y3.Value + 1
                DrawPointS(X0, Y0) '绘画像素点和 设置鼠标文本内容
            ElseIf e.KeyValue = 112 Then
                If MouseShow = 1 Then
                    ToolStripMenuItem23_Click(Nothing, Nothing)
                    Cursor.Position = New Point(Cursor.Position.X + 1, Cursor.Position.Y)
                End If
            ElseIf e.KeyValue = 113 Then
                If MouseShow = 1 Then
                    取点ToolStripMenuItem_Click(Nothing, Nothing)
                    Cursor.Position = New Point(Cursor.Position.X + 1, Cursor.Position.Y)
                End If
            End If

            e.SuppressKeyPress = True '关闭默认
        Else
            ' With the list focused, Left and Right step the selection one row and stop at the
            ' first and last rows.
            If ListView_data.Focused = True Then


                If ListView_data.SelectedItems.Count = 0 Then Return
                itmIndex = ListView_data.SelectedItems(0).Index


                If e.KeyValue = 37 Then
                    If itmIndex > 0 Then
                        ListView_data.Items(itmIndex).Selected = False
                        itmIndex = itmIndex - 1
                        ListView_data.Items(itmIndex).Selected = True

                    End If

                ElseIf e.KeyValue = 39 Then
                    If itmIndex < ListView_data.Items.Count - 1 Then
                        ListView_data.Items(itmIndex).Selected = False
                        itmIndex = itmIndex + 1
                        ListView_data.Items(itmIndex).Selected = True
                    End If
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' The parameters are never assigned, so ByRef has no effect on the caller's values. An
    ''' out-of-range spin-box value, or a pixel outside BitTemp2, throws and makes the method return
    ''' before anything is drawn. Mode 2 and any other mode draw nothing.
    ''' </summary>
    Private Sub DrawPointS(ByRef x0 As Integer, ByRef y0 As Integer)
        If MouseShow = 3 Then

            Dim a As Integer = x0
            Dim b As Integer = y0


            Try
                NumericUpDown_x3.Value = a
                NumericUpDown_y3.Value = b


                Label_Color.BackColor = BitTemp2.GetPixel(a, b)  '获得点的颜色
            Catch ex As Exception
                Return
            End Try

            ' Each redraw starts from a fresh copy of BitTemp2. The previous display bitmap is
            ' disposed afterwards, unless it is BitTemp2 itself, because every later copy is made
            ' from that base.
            Dim OldBit As Image = BitTemp
            BitTemp = New Bitmap(BitTemp2)

            Dim Graphic As Graphics = Graphics.FromImage(BitTemp) '创建绘图对象
            ' Draws a cross with arms 10 px long, 20 px across in total, centred on the point.
            Graphic.DrawLine(Draw10Pen, a, b + 10, a, b - 10)
            Graphic.DrawLine(Draw10Pen, a + 10, b, a - 10, b)
            Graphic.Dispose()
            PictureBox_obj.Image = BitTemp  '把图片放下去
            If OldBit IsNot Nothing AndAlso OldBit IsNot BitTemp2 Then OldBit.Dispose()
            ' The cross mode moves the mouse only when MouseIsMove is on.
            If MouseIsMove = 0 Then Return
        ElseIf MouseShow = 1 Or MouseShow = 0 Then
            Try
                NumericUpDown_x3.Value = x0
                NumericUpDown_y3.Value = y0
            Catch ex As Exception
                Return
            End Try
            Dim OldBit As Image = BitTemp
            BitTemp = New Bitmap(BitTemp2)
            Dim Graphic As Graphics = Graphics.FromImage(BitTemp) '创建绘图对象
            ' Guide lines span the whole picture box, not just the bitmap.
            Graphic.DrawLine(Draw10Pen, 0, y0, PictureBox_obj.Width, y0)    '绘制横线
            Graphic.DrawLine(Draw10Pen, x0, 0, x0, PictureBox_obj.Height)    '绘制竖线
            Graphic.Dispose()
            PictureBox_obj.Image = BitTemp  '把图片放下去
            If OldBit IsNot Nothing AndAlso OldBit IsNot BitTemp2 Then OldBit.Dispose()
            ' Mode 0 never moves the mouse; mode 1 falls through to the cursor move.
            If MouseShow = 0 Then Return
        Else
            Return
        End If
        ' The cursor is placed 8 px right of and below the point, so it does not cover the marker.
        Dim Tp As Point = PictureBox_obj.PointToScreen(New Point(x0 + 8, y0 + 8))
        FormNumber.SetCursorPos(Tp.X, Tp.Y) '移动鼠标到指定位置
    End Sub


    Private Sub Panel_Image_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_obj.MouseEnter
        IsInPicture = True
        ' Moves keyboard focus to TextBox_x1 and away from ListView_data.
        TextBox_x1.Focus()
        TextBox_x1.BringToFront()
    End Sub

    Private Sub Panel_Image_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_obj.MouseLeave
        IsInPicture = False
    End Sub
    Private Sub 开启ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 开启ToolStripMenuItem.Click
        ' Switching the cross mode off leaves MouseShow at 1, because the assignment of 0 is
        ' overwritten at once, and re-enables point picking.
        If MouseShow = 3 Then
            MouseShow = 0
            开启ToolStripMenuItem.Text = "开启"
            鼠标取点ToolStripMenuItem.Enabled = True
            启用ToolStripMenuItem.Text = "关闭"
            MouseShow = 1
        Else
            鼠标取点ToolStripMenuItem.Enabled = False
            ' Mode 2 is first left by running the area-selection handler.
            If MouseShow = 2 Then
                取值区域ToolStripMenuItem_Click(Nothing, Nothing)
            End If

            MouseShow = 3
            开启ToolStripMenuItem.Text = "关闭"
            ' Without mouse following, the cross starts 2 px up and left of the picture centre.
            ' Example: a 400x300 box gives 198,148.
            If MouseIsMove = 0 Then
                NumericUpDown_x3.Value = PictureBox_obj.Width \ 2
                NumericUpDown_y3.Value = PictureBox_obj.Height \ 2

                Dim X As Integer = NumericUpDown_x3.Value - 2
                Dim Y As Integer = NumericUpDown_y3.Value - 2


                Try
                    NumericUpDown_x3.Value = X
                    NumericUpDown_y3.Value = Y


                    Label_Color.BackColor = BitTemp2.GetPixel(X, Y)  '获得点的颜色
                Catch ex As Exception
                    Return
                End Try

                BitTemp = New Bitmap(BitTemp2)

                Dim Graphic As Graphics = Graphics.FromImage(BitTemp) '创建绘图对象
                Graphic.DrawLine(Draw10Pen, X, Y + 10, X, Y - 10)
                Graphic.DrawLine(Draw10Pen, X + 10, Y, X - 10, Y)
                PictureBox_obj.Image = BitTemp  '把图片放下去
                Return
            End If
        End If
        ' All other paths show a clean copy of the base image, which erases the markers.
        BitTemp = New Bitmap(BitTemp2)
        PictureBox_obj.Image = BitTemp
    End Sub

    Private Sub 跟随鼠标ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 跟随鼠标ToolStripMenuItem.Click
        ' Flips the follow-mouse flag that DrawPointS and the mode switch read; the caption shows
        ' the next action.
        MouseIsMove = Not MouseIsMove
        If MouseIsMove = True Then
            跟随鼠标ToolStripMenuItem.Text = "关闭跟随鼠标"
        Else
            跟随鼠标ToolStripMenuItem.Text = "开启跟随鼠标"
        End If
    End Sub
    '支持插入到列表  按X轴排序
    Private Sub ToolStripMenuItem23_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem23.Click
        ' Inserts the current point in X order, before the first row whose X is strictly greater,
        ' so equal X values go after the existing rows. Example: with X values 10, 20, 30, a new X
        ' of 20 lands at index 2. All rows are deselected first so only the new row ends up
        ' selected.
        Dim ListCount As Integer = ListView_data.Items.Count
        For Each item As ListViewItem In ListView_data.SelectedItems
            item.Selected = False
        Next
        Dim MItem As New ListViewItem
        MItem.Text = ListCount.ToString()
        MItem.SubItems.Add(NumericUpDown_x3.Value.ToString())
        MItem.SubItems.Add(NumericUpDown_y3.Value.ToString())
        Dim i, n As Integer
        If ListCount <> 0 Then
            For i = 0 To ListCount - 1
                n = ListView_data.Items(i).SubItems(1).Text '按X确定添加位置
                If n > NumericUpDown_x3.Value Then
                    ListView_data.Items.Insert(i, MItem)
                    GoTo Jp
                End If
            Next
            ListView_data.Items.Add(MItem)     '添加一个到末尾
Jp:
            '改变ID
            For i = i To ListCount
                ListView_data.Items(i).SubItems(0).Text = i.ToString()
            Next

        Else
            ListView_data.Items.Add(MItem)
        End If
        MItem.Selected = True
        If RadioButton_SelectID.Checked = True And CheckBox_Draw.Checked = True Then
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If

    End Sub

    Private Sub 启用ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 启用ToolStripMenuItem1.Click
        ' Stores the search point, enables the search and draws its marker straight onto the image
        ' that is shown. Invalidate then repaints the box.
        Search_X = NumericUpDown_x3.Value
        Search_Y = NumericUpDown_y3.Value
        SearchApplay = True

        Using Graphic As Graphics = Graphics.FromImage(PictureBox_obj.Image)
            DrawSearch(Graphic)
        End Using
        PictureBox_obj.Invalidate()
    End Sub

    Private Sub 取消ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 取消ToolStripMenuItem.Click
        SearchApplay = False
    End Sub

    Private Sub 颜色ToolStripMenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles 颜色ToolStripMenuItem3.Click
        Dim dig As New ColorDialog
        ' The cast requires SearchColor to hold a SolidBrush.
        dig.Color = CType(SearchColor, SolidBrush).Color
        If dig.ShowDialog = DialogResult.OK Then
            SearchColor = New SolidBrush(dig.Color)
        End If
    End Sub

    Private Sub ToolStripMenuItem24_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem24.Click
        ' Copies the selected points as "X,Y" lines with CRLF between them and no trailing
        ' newline. Example: two rows give "10,20" CRLF "30,40".
        Dim Length As Integer = ListView_data.SelectedItems.Count
        If Length = 0 Then Return
        Dim itm As ListViewItem
        Dim Str As String = ""
        Length = Length - 1
        Dim i As Integer
        For i = 0 To Length - 1
            itm = ListView_data.SelectedItems.Item(i)
            Str = Str + itm.SubItems(1).Text + "," + itm.SubItems(2).Text + vbCrLf
        Next
        itm = ListView_data.SelectedItems.Item(Length)
        Str = Str + itm.SubItems(1).Text + "," + itm.SubItems(2).Text
        Clipboard.SetText(Str)
    End Sub

    Private Sub 鼠标取点ToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles 鼠标取点ToolStripMenuItem.DropDownOpening
        ' Inserting the mouse point and 取点 are offered only in mode 1, the same condition the F1
        ' and F2 keys check.
        If MouseShow = 1 Then

            ToolStripMenuItem23.Enabled = True
        Else
            ToolStripMenuItem23.Enabled = False
        End If
        取点ToolStripMenuItem.Enabled = ToolStripMenuItem23.Enabled
    End Sub
    Private Sub FormPlotData_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' Releasing any key ends the Ctrl state and restores the default cursor if the move cursor
        ' was showing.
        If CtrlDown = True And MouseLeftDown = True Then
            Me.Cursor = Cursors.Default
        End If
        CtrlDown = False
    End Sub
End Class
