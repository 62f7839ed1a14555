' Turns a pasted, dropped or cropped image into a list of curve points and exports that list.
' BitTemp3 holds the loaded image, BitTemp2 is the working copy that tracing and cropping read,
' and BitTemp is the copy that is displayed and may be drawn over. The menu handlers set the
' shared mode and region fields (MouseShow, Color_x/y, Color_x2/y2, Search_X), which TrackingCurve
' then reads. TrackingCurve fills ListView_data, and ExportData reads the same rows back as raw,
' flipped or calibrated coordinates into a text file or a spreadsheet.
Partial Public Class FormPlotData
    Inherits Form

    ''' <summary>
    ''' Type_ 0 writes raw pixel coordinates, 1 writes y measured up from the bottom as
    ''' BitTemp.Height minus y, and any other value applies the linear calibration, which is worked
    ''' out only when Type_ is 3. Rows are read from sub-items 1 and 2 of ListView_data.
    ''' </summary>
    Private Sub ExportData(ByVal Type_ As Integer)
        Dim Item_ As ListViewItem
        Dim SaveFileDialog_ As New SaveFileDialog
        Dim str1 As String = ""
        Dim F1#, R1#, R1_x#, R1_y#, X1#, Y1#
        Dim str2 As String = ""
        SaveFileDialog_.Filter = "*.txt|*.txt|*.xls|*.xls"
        ' The default name holds a timestamp, so repeated exports in the same second get the same
        ' suggestion.
        SaveFileDialog_.FileName = "ExportData_" & Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Now.Hour.ToString & "_" & Now.Minute.ToString & "_" & Now.Second.ToString
        If SaveFileDialog_.ShowDialog = Windows.Forms.DialogResult.OK Then
            If Type_ = 3 Then
                ' These differences are pixel spans between the two reference points; a zero span
                ' would divide by zero in the scale below.
                R1_x = CDbl(NumericUpDown_x2.Value - NumericUpDown_x1.Value)
                R1_y = CDbl(NumericUpDown_y2.Value - NumericUpDown_y1.Value)
                If R1_x = 0 Or R1_y = 0 Then
                    MessageBox.Show("参照点1、2的x或者y像素坐标值不能一致.")
                    Return
                End If
                Try
                    X1 = CDbl(TextBox_x1.Text)
                    Y1 = CDbl(TextBox_y1.Text)
                    R1 = CDbl(TextBox_x2.Text)
                    F1 = CDbl(TextBox_y2.Text)
                Catch ex As Exception
                    MessageBox.Show("参照点1、2的x或者y的实值存在错误.")
                    Return
                End Try
                ' R1 first holds the real x of reference point 2 and is then reused as the offset.
                ' For example, pixel 100 maps to 0 and pixel 300 maps to 10, giving scale 10/200 =
                ' 0.05 and offset 0 - 100*0.05 = -5, so pixel 200 exports as 5.
                R1_x = (R1 - X1) / R1_x
                R1 = X1 - CDbl(NumericUpDown_x1.Value) * R1_x

                ' F1 follows the same pattern for y: it holds the real y of reference point 2 and
                ' is then replaced by the y offset.
                R1_y = (F1 - Y1) / R1_y
                F1 = Y1 - CDbl(NumericUpDown_y1.Value) * R1_y
            End If
            If SaveFileDialog_.FileName.ToLower.EndsWith(".xls") Then
                ' The spreadsheet path reuses FormNumber.SaveAsExcelFile, which takes indices into
                ' FormNumber.Math1. The points are packed into an n-by-2 Matrix, stored in Math1
                ' for the call only, and then removed again.
                Dim M_temp As New Matrix
                Dim M_temp_index(), M_temp_index2() As Int32
                Dim M_index As Integer, i As Integer
                M_index = ListView_data.Items.Count - 1 'M_index 代表对应的矩阵下标
                M_temp.m = M_index + 1
                ReDim M_temp.K1(M_index, 1)
                i = 0
                If Type_ = 0 Then
                    For Each Item_ In ListView_data.Items
                        M_temp.K1(i, 0) = CDbl(Item_.SubItems(1).Text)
                        M_temp.K1(i, 1) = CDbl(Item_.SubItems(2).Text)
                        i += 1
                    Next
                ElseIf Type_ = 1 Then
                    For Each Item_ In ListView_data.Items
                        M_temp.K1(i, 0) = CDbl(Item_.SubItems(1).Text)
                        M_temp.K1(i, 1) = BitTemp.Height - CInt(Item_.SubItems(2).Text)
                        i += 1
                    Next
                Else
                    For Each Item_ In ListView_data.Items
                        X1 = CDbl(Item_.SubItems(1).Text)
                        Y1 = CDbl(Item_.SubItems(2).Text)
                        X1 = R1_x * X1 + R1
                        Y1 = R1_y * Y1 + F1
                        M_temp.K1(i, 0) = X1
                        M_temp.K1(i, 1) = Y1
                        i += 1
                    Next
                End If
                M_temp.Name = "x,y"
                ' The temporary matrix goes into the slot after the last one, so M_index is its
                ' index. If Math1 was empty, the index is 0.
                M_index = FormNumber.Math1.Length
                ReDim Preserve FormNumber.Math1(M_index)
                FormNumber.Math1(M_index) = M_temp
                ReDim M_temp_index(0), M_temp_index2(0)
                M_temp_index2 = Nothing
                M_temp_index(0) = M_index
                FormNumber.SaveAsExcelFile(SaveFileDialog_.FileName, M_temp_index, M_temp_index2, M_temp_index2)
                ' Shrinking back to the old length removes the temporary matrix. The order
                ' matters: it must be appended before the save and removed after it.
                ReDim Preserve FormNumber.Math1(M_index - 1)
            Else
                ' The text path builds two comma-separated lists and writes them as lines of the
                ' form x = [ ... ]; and y = [ ... ];.
                If Type_ = 0 Then
                    For Each Item_ In ListView_data.Items
                        str1 &= Item_.SubItems(1).Text & ","
                        str2 &= Item_.SubItems(2).Text & ","
                    Next
                ElseIf Type_ = 1 Then
                    For Each Item_ In ListView_data.Items
                        str1 &= Item_.SubItems(1).Text & ","
                        str2 &= (BitTemp.Height - CInt(Item_.SubItems(2).Text)).ToString & ","
                    Next
                Else
                    For Each Item_ In ListView_data.Items
                        X1 = CDbl(Item_.SubItems(1).Text)
                        Y1 = CDbl(Item_.SubItems(2).Text)
                        X1 = R1_x * X1 + R1
                        Y1 = R1_y * Y1 + F1
                        str1 &= X1.ToString & ","
                        str2 &= Y1.ToString & ","
                    Next
                End If
                ' This drops the trailing comma left by the loops above.
                str1 = Mid(str1, 1, str1.Length - 1)
                str2 = Mid(str2, 1, str2.Length - 1)
                str1 = "x = [ " & str1 & " ];"
                str2 = "y = [ " & str2 & " ];"
                str1 &= vbCrLf & str2
                ' False means the chosen file is overwritten, not appended to.
                My.Computer.FileSystem.WriteAllText(SaveFileDialog_.FileName, str1, False)
            End If
        End If
    End Sub

#Region "创建曲线"
    Private Sub 参照值ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 参照值ToolStripMenuItem.Click
        ' Exports the points calibrated through the two reference points.
        ExportData(3)
    End Sub

    ''' <summary>
    ''' Toggles region mode (MouseShow 2). Turning it on clears both corners to -1, meaning unset,
    ''' and enables the start and end menus. Turning it off disables them along with crop.
    ''' </summary>
    Private Sub 取值区域ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 取值区域ToolStripMenuItem.Click
        If 取值区域ToolStripMenuItem.Text = "关闭取值区域" Then
            MouseShow = 0
            取值区域ToolStripMenuItem.Text = "开启取值区域"
            ToolStripMenuItem16.Enabled = False
            起点ToolStripMenuItem.Enabled = False
            终点ToolStripMenuItem.Enabled = False
        Else
            Color_x = -1
            Color_x2 = -1
            ToolStripMenuItem16.Enabled = False
            MouseShow = 2
            取值区域ToolStripMenuItem.Text = "关闭取值区域"
            起点ToolStripMenuItem.Enabled = True
            终点ToolStripMenuItem.Enabled = True
            启用ToolStripMenuItem.Text = "开启"
        End If
        ' Either way, the saved search start is dropped, so the next trace starts from the region
        ' default.
        Search_X = -1
        SearchApplay = False
    End Sub

    Private Sub 起点ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 起点ToolStripMenuItem.Click
        ' The start corner comes from the current x3/y3 spinner values. Crop becomes available
        ' only after the end corner has also been set, meaning it is no longer -1.
        Color_x = CInt(NumericUpDown_x3.Value)
        Color_y = CInt(NumericUpDown_y3.Value)
        起点ToolStripMenuItem.Enabled = False
        If Color_x2 <> -1 Then
            ToolStripMenuItem16.Enabled = True
        End If
    End Sub

    Private Sub 终点ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 终点ToolStripMenuItem.Click
        ' This mirrors the start handler: crop is enabled once the start corner is also set.
        Color_x2 = CInt(NumericUpDown_x3.Value)
        Color_y2 = CInt(NumericUpDown_y3.Value)
        终点ToolStripMenuItem.Enabled = False
        If Color_x <> -1 Then
            ToolStripMenuItem16.Enabled = True
        End If
    End Sub

    Private Sub 重置ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 重置ToolStripMenuItem.Click
        ' Setting both corners back to -1 marks them unset; TrackingCurve then falls back to the
        ' full image.
        Color_x = -1
        Color_x2 = -1
        ToolStripMenuItem16.Enabled = False
        起点ToolStripMenuItem.Enabled = True
        终点ToolStripMenuItem.Enabled = True
    End Sub

    ''' <summary>
    ''' Toggles colour-pick mode (MouseShow 3). Region mode is closed first through its own handler,
    ''' so its menus and search state are reset as well.
    ''' </summary>
    Private Sub 颜色拾取ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 颜色拾取ToolStripMenuItem.Click
        If MouseShow = 3 Then
            MouseShow = 0
            Button_x.Enabled = True
            Button_y.Enabled = True
        Else
            If MouseShow = 2 Then
                取值区域ToolStripMenuItem_Click(Nothing, Nothing)
            End If
            MouseShow = 3
            Button_x.Enabled = False
            Button_y.Enabled = False
        End If
        ' Copying BitTemp2 again wipes anything drawn on the displayed image.
        BitTemp = New Bitmap(BitTemp2)
        PictureBox_obj.Image = BitTemp
    End Sub

    ''' <summary>
    ''' Follows a curve of the colour in Label_Color across the region, from left to right, and
    ''' stores the sampled points in ListView_data. The weight fields are changed while it runs and
    ''' restored at the end.
    ''' </summary>
    Private Sub TrackingCurve()
        Dim Temp_Brightness_Weight#, Temp_Saturation_Weight#, Temp_Hue_Weight#
        Dim Color_Data(,) As Integer
        Dim Brightness_Default!, Hue_Default!, Saturation_Default!
        Dim Color_temp2 As Color, ii As Integer
        Dim x As Integer, y As Integer, Y_Center As Integer
        PictureBox_obj.Image = New Bitmap(BitTemp2)
        Temp_Hue_Weight = Hue_Weight
        Temp_Saturation_Weight = Saturation_Weight
        Temp_Brightness_Weight = Brightness_Weight
        ' The nonzero weights are rescaled to sum to 1, and if all three are zero each becomes
        ' 1/3. For example, hue 0, saturation 2, brightness 2 gives saturation 4, then brightness
        ' 2/4 = 0.5 and saturation 0.5.
        If Hue_Weight = 0 Then
            If Saturation_Weight = 0 Then
                If Brightness_Weight = 0 Then
                    Brightness_Weight = 1 / 3
                    Saturation_Weight = 1 / 3
                    Hue_Weight = 1 / 3
                Else
                    Brightness_Weight = 1
                End If
            Else
                If Brightness_Weight = 0 Then
                    Saturation_Weight = 1
                Else
                    Saturation_Weight += Brightness_Weight
                    Brightness_Weight = Brightness_Weight / Saturation_Weight
                    Saturation_Weight = 1 - Brightness_Weight
                End If
            End If
        Else
            If Saturation_Weight = 0 Then
                If Brightness_Weight = 0 Then
                    Hue_Weight = 1
                Else
                    Hue_Weight /= Hue_Weight + Brightness_Weight
                    Brightness_Weight = 1 - Hue_Weight
                End If
            Else
                If Brightness_Weight = 0 Then
                    Hue_Weight /= Hue_Weight + Saturation_Weight
                    Saturation_Weight = 1 - Hue_Weight
                Else
                    Saturation_Weight += Brightness_Weight + Hue_Weight
                    Hue_Weight /= Saturation_Weight
                    Brightness_Weight /= Saturation_Weight
                    Saturation_Weight = 1 - Brightness_Weight - Hue_Weight
                End If
            End If
        End If

        ' The hue term in ColorIsSimilarity is a squared difference in degrees; this factor scales
        ' it against the brightness and saturation terms, which lie between 0 and 1.
        Hue_Weight *= 0.00030461741978

        ' Any exception in the trace, including one from GetPixel, ends in the failure message.
        ' The weights are still restored after that.
        Try
            '插入并调整座标值
            If Color_x = -1 Then
                ' An unset corner becomes the image edge. Note that these fields stay overwritten
                ' after the trace.
                Color_x = 0
                Color_y = 0
            End If
            If Color_x2 = -1 Then
                Color_x2 = BitTemp2.Width
                Color_y2 = BitTemp2.Height
            End If
            ' The corners are swapped so that Color_x <= Color_x2 and Color_y <= Color_y2, which
            ' all the scans below assume.
            If Color_x > Color_x2 Then
                x = Color_x
                Color_x = Color_x2
                Color_x2 = x
            End If

            If Color_y > Color_y2 Then
                x = Color_y
                Color_y = Color_y2
                Color_y2 = x
            End If

            ' When the first point has candidates both above and below, the one nearer this
            ' midline is chosen.
            Y_Center = (Color_y + Color_y2) \ 2 '用作初始化调整

            '设置数组的边界
            ii = (Color_x2 - Color_x) \ Value_Inter

            ' The starting size is the number of points at one per Value_Inter columns; the array
            ' grows by 1024 columns when full.
            ReDim Color_Data(1, ii)
            ii = 0

            '取默认颜色亮度和色度值
            Color_temp2 = Label_Color.BackColor
            Brightness_Default = Color_temp2.GetBrightness
            Hue_Default = Color_temp2.GetHue
            Saturation_Default = Color_temp2.GetSaturation
            ' A saved search point is used only when SearchApplay is set and it lies inside the
            ' region. Otherwise the trace starts at the left edge on the vertical midline.
            If Search_X = -1 Or Search_X < Color_x Or Search_X > Color_x2 Or SearchApplay = False Then
                x = Color_x
                y = (Color_y + Color_y2) \ 2
            Else
                x = Search_X
                If Search_Y > Color_y2 Or Search_Y < Color_y Then
                    y = (Color_y + Color_y2) \ 2
                Else
                    y = Search_Y
                End If
            End If
            Dim Start_ As Integer = -1
            Dim Tq As Integer, Tq2 As Integer, X_max As Integer
            Dim Tq_up As Integer, Tq_down As Integer, TempY_up As Integer, TempY_down As Integer
            ' This outer loop repeats only when the point just found equals the last recorded one.
            ' It then resumes the scan one column further right.
            Do While x < Color_x2
                ' TrackingCurve_Call moves x and y to the first matching pixel at or right of x.
                ' If there is none, the trace ends.
                If TrackingCurve_Call(x, y, Color_x2, Color_y2, Color_y, Brightness_Default, Hue_Default, Saturation_Default) = False Then Exit Do
L1:
                ' This centres y on the thickness of the stroke in column x, within 10 pixels
                ' either side.
                FindColor(y, x, Brightness_Default, Hue_Default, Saturation_Default)

                ' A repeat of the last point would otherwise be recorded again and send the trace
                ' back to this label without end, so x steps on instead.
                If Start_ >= 0 AndAlso (x = Color_Data(0, Start_) And Color_Data(1, Start_) = y) Then
                    x += 1
                Else
                    Start_ += 1
                    If Start_ > ii Then
                        ii += 1024
                        ReDim Preserve Color_Data(1, ii)
                    End If
                    Color_Data(0, Start_) = x
                    Color_Data(1, Start_) = y

                    Do While x < Color_x2
                        ' Only rows at least Value_Inter away from y are searched, in bands of up
                        ' to 10 rows beyond that. A point is therefore recorded when the curve
                        ' moves that far vertically, and columns where it stays closer are stepped
                        ' over.
                        TempY_up = y + Value_Inter
                        If TempY_up < Color_y2 Then
                            Tq_up = TempY_up + 10
                            If Tq_up > Color_y2 Then Tq_up = Color_y2
                        Else
                            ' Setting the band end to 0 makes the loop from TempY_up to Tq_up - 1
                            ' run zero times once the band falls below the region.
                            Tq_up = 0
                        End If

                        TempY_down = y - Value_Inter
                        If TempY_down > Color_y Then
                            Tq_down = TempY_down - 10
                            If Tq_down < Color_y Then Tq_down = Color_y
                        Else
                            ' Setting the limit to TempY_down + 1 makes the downward loop empty
                            ' once the band would pass the top of the region.
                            Tq_down = TempY_down + 1
                        End If

                        ' If the last two points share a column, the curve is running vertically.
                        ' The same column is searched further before moving right, downward if y
                        ' grew and otherwise from Tq_up back toward Tq_down.
                        If Start_ > 0 Then
                            If Color_Data(0, Start_) = Color_Data(0, Start_ - 1) Then
                                If Color_Data(1, Start_) > Color_Data(1, Start_ - 1) Then
                                    For Tq = TempY_up To Tq_up - 1
                                        Color_temp2 = BitTemp2.GetPixel(x, Tq)
                                        If ColorIsSimilarity(Brightness_Default, Hue_Default, Saturation_Default, Color_temp2) Then
                                            y = Tq
                                            GoTo L1
                                        End If
                                    Next
                                Else
                                    For Tq2 = Tq_up To Tq_down + 1 Step -1
                                        Color_temp2 = BitTemp2.GetPixel(x, Tq2)
                                        If ColorIsSimilarity(Brightness_Default, Hue_Default, Saturation_Default, Color_temp2) Then
                                            y = Tq2
                                            GoTo L1
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        ' Each step checks up to Value_Inter new columns for a match in either
                        ' band.
                        x += 1
                        X_max = x + Value_Inter
                        If X_max > Color_x2 Then X_max = Color_x2
                        Do While x < X_max
                            For Tq = TempY_up To Tq_up - 1
                                Color_temp2 = BitTemp2.GetPixel(x, Tq)
                                If ColorIsSimilarity(Brightness_Default, Hue_Default, Saturation_Default, Color_temp2) Then
                                    For Tq2 = TempY_down To Tq_down + 1 Step -1
                                        Color_temp2 = BitTemp2.GetPixel(x, Tq2)
                                        If ColorIsSimilarity(Brightness_Default, Hue_Default, Saturation_Default, Color_temp2) Then
                                            ' When both bands match, the direction set by the
                                            ' previous point is kept: if the last y was larger,
                                            ' the curve is rising and the upper match is taken.
                                            ' For the first point, the match nearer Y_Center is
                                            ' taken.
                                            If Start_ >= 1 Then
                                                If Color_Data(1, Start_ - 1) > y Then
                                                    y = Tq2
                                                Else
                                                    y = Tq
                                                End If
                                            Else
                                                If Math.Abs(Y_Center - Tq2) > Math.Abs(Y_Center - Tq) Then
                                                    y = Tq
                                                Else
                                                    y = Tq2
                                                End If
                                            End If
                                            GoTo L1
                                        End If
                                    Next
                                    ' Only the lower band matched.
                                    y = Tq
                                    GoTo L1
                                End If
                            Next
                            For Tq2 = TempY_down To Tq_down + 1 Step -1
                                Color_temp2 = BitTemp2.GetPixel(x, Tq2)
                                If ColorIsSimilarity(Brightness_Default, Hue_Default, Saturation_Default, Color_temp2) Then
                                    y = Tq2
                                    GoTo L1
                                End If
                            Next
                            x += 1
                        Loop
                    Loop
                End If
            Loop
            ' If Start_ is still -1, no pixel matched the chosen colour.
            If Start_ = -1 Then
                MessageBox.Show("请确认你拾取了曲线的颜色值", "失败")
            Else
                Dim item_1 As ListViewItem
                Dim Item_Index As Integer
                ' Append mode keeps the existing rows and continues their numbering from the
                ' current count. Otherwise the list is replaced and numbered from 0.
                If CheckBox_Append.Checked Then
                    Item_Index = ListView_data.Items.Count
                    For x = 0 To Start_
                        item_1 = New ListViewItem
                        item_1.Text = Item_Index.ToString
                        item_1.SubItems.Add(Color_Data(0, x).ToString)
                        item_1.SubItems.Add(Color_Data(1, x).ToString)
                        ListView_data.Items.Add(item_1)
                        Item_Index += 1
                    Next
                Else
                    ListView_data.Items.Clear()
                    For x = 0 To Start_
                        item_1 = New ListViewItem
                        item_1.Text = x.ToString
                        item_1.SubItems.Add(Color_Data(0, x).ToString)
                        item_1.SubItems.Add(Color_Data(1, x).ToString)
                        ListView_data.Items.Add(item_1)
                    Next
                End If
                MessageBox.Show("数据已经在左边的列表框里", "成功")
            End If
            ReDim Color_Data(0, 0)
        Catch ex As Exception
            MessageBox.Show("获取数据失败", "出错")
        End Try

        Hue_Weight = Temp_Hue_Weight
        Saturation_Weight = Temp_Saturation_Weight
        Brightness_Weight = Temp_Brightness_Weight
    End Sub

    ''' <summary>
    ''' Scans the columns from x to x_up - 1. In each column it looks downward from y to y_up - 1,
    ''' then upward to y_down + 1. x and y are updated by reference to the first hit, and the result
    ''' is False if nothing matches.
    ''' </summary>
    Private Function TrackingCurve_Call(ByRef x%, ByRef y%, ByRef x_up%,
                                        ByRef y_up%, ByRef y_down%, ByRef Brightness As Single,
                                        ByRef Hue As Single, ByRef Saturation As Single) As Boolean
        Dim Color_temp2 As Color, ii As Integer, i As Integer
        For ii = x To x_up - 1
            For i = y To y_up - 1
                Color_temp2 = BitTemp2.GetPixel(ii, i)
                If ColorIsSimilarity(Brightness, Hue, Saturation, Color_temp2) Then
                    x = ii
                    ' After a hit below, the nearest hit above is also looked for and the nearer
                    ' of the two wins. For example, with y 50, a hit below at 55 and above at 47,
                    ' the distances are 5 and 3, so y becomes 47. Ties keep the lower one.
                    For i2 As Integer = y - 1 To y_down + 1 Step -1
                        Color_temp2 = BitTemp2.GetPixel(ii, i2)
                        If ColorIsSimilarity(Brightness, Hue, Saturation, Color_temp2) Then
                            If i - y > y - i2 Then
                                y = i2
                            Else
                                y = i
                            End If
                            Return True
                        End If
                    Next
                    y = i
                    Return True
                End If
            Next
            For i = y - 1 To y_down + 1 Step -1
                Color_temp2 = BitTemp2.GetPixel(ii, i)
                If ColorIsSimilarity(Brightness, Hue, Saturation, Color_temp2) Then
                    x = ii
                    y = i
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    Private Function ColorIsSimilarity(ByRef Brightness As Single, ByRef Hue As Single, ByRef Saturation As Single, ByRef c As Color) As Boolean
        ' The distance is a weighted sum of squared differences. The hue difference wraps round
        ' the colour circle, so hues 350 and 10 differ by 20, not 340. Values at or below
        ' Color_MaxValue count as similar.
        Dim JL! = (((Brightness - c.GetBrightness) ^ 2) * Brightness_Weight + (Math.Min(Math.Abs(Hue - c.GetHue), 360 - Math.Abs(Hue - c.GetHue)) ^ 2) * Hue_Weight +
                   ((Saturation - c.GetSaturation) ^ 2) * Saturation_Weight)
        If JL <= Color_MaxValue Then Return True Else Return False
    End Function

    Private Sub FindColor(ByRef y0 As Integer, ByRef x0 As Integer,
                          ByRef Brightness As Single, ByRef Hue As Single, ByRef Saturation As Single)
        Dim iNext As Integer, ii As Integer, Color_temp2 As Color

        ' Walks from 10 rows below y0 back toward y0 to find the farthest similar pixel below,
        ' then from 10 rows above forward to find the farthest above. y0 becomes their midpoint.
        ' For example, with y0 50 and a stroke from 48 to 56, the ends are 56 and 48, so y0
        ' becomes 52.
        iNext = y0 + 10
        If iNext >= Color_y2 Then iNext = Color_y2 - 1
        Do While iNext > y0
            Color_temp2 = BitTemp2.GetPixel(x0, iNext)
            If ColorIsSimilarity(Brightness, Hue, Saturation, Color_temp2) Then Exit Do
            iNext -= 1
        Loop
        ii = y0 - 10
        If ii <= Color_y Then ii = Color_y
        Do While ii < y0
            Color_temp2 = BitTemp2.GetPixel(x0, ii)
            If ColorIsSimilarity(Brightness, Hue, Saturation, Color_temp2) Then Exit Do
            ii += 1
        Loop
        y0 = (iNext + ii) \ 2
    End Sub

#End Region

    Private Sub ToolStripMenuItem14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem14.Click
        ' The working and displayed images are restored from BitTemp3. After a crop, BitTemp3 also
        ' holds the cropped image.
        BitTemp2 = New Bitmap(BitTemp3)
        BitTemp = New Bitmap(BitTemp2)
        PictureBox_obj.Image = BitTemp
    End Sub

    Private Sub ToolStripMenuItem15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem15.Click
        ' Exports with y measured from the bottom edge.
        ExportData(1)
    End Sub

    Private Sub Button_Paste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Paste.Click
        ' A clipboard image becomes all three working bitmaps, and both corners are cleared
        ' because they refer to the old image.
        If Clipboard.ContainsImage Then
            BitOld = Clipboard.GetImage
            If BitOld IsNot Nothing Then
                BitTemp = New Bitmap(BitOld)
                BitTemp2 = New Bitmap(BitOld)
                BitTemp3 = New Bitmap(BitOld)
                PictureBox_obj.SizeMode = PictureBoxSizeMode.AutoSize
                PictureBox_obj.Image = BitTemp
                Color_x = -1
                Color_x2 = -1
                ToolStripMenuItem16.Enabled = False
            Else
                MessageBox.Show("粘贴图片失败", "失败")
                Exit Sub
            End If
        Else
            If Clipboard.ContainsFileDropList Then
                ' Each copied file is tried in turn until OpenFile reports success. If none
                ' succeeds, the help message below is shown.
                For Each str_ As String In Clipboard.GetFileDropList
                    If OpenFile(str_) Then
                        Exit Sub
                    End If
                Next
            End If
            MessageBox.Show("剪贴板里不存在图片,您可以使用下面2种方式来获得图片:" & vbCrLf &
                            "1、你可以按键盘上的 Print Screen SysRq 键来获取屏幕的快照.然后再按此键" & vbCrLf &
                            "2、复制一份图片文件，然后再按此键", "没有图片数据")
        End If
    End Sub

    Private Sub ToolStripMenuItem16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem16.Click
        ' Either menu still being enabled means that corner has not been picked since the last
        ' reset.
        If 起点ToolStripMenuItem.Enabled Or 终点ToolStripMenuItem.Enabled Then
            MessageBox.Show("还没有设置剪切区间的起点与终点")
            Exit Sub
        End If
        If Color_x > Color_x2 Then
            Dim iTemp As Integer = Color_x
            Color_x = Color_x2
            Color_x2 = iTemp
        End If
        If Color_y > Color_y2 Then
            Dim iTemp As Integer = Color_y
            Color_y = Color_y2
            Color_y2 = iTemp
        End If
        ' A zero width or height cannot form a rectangle to clone.
        If Color_x = Color_x2 Or Color_y = Color_y2 Then
            MessageBox.Show("剪切区域不存在", "错误")
            Exit Sub
        End If
        Dim Rect_ As New Rectangle(Color_x, Color_y, Color_x2 - Color_x, Color_y2 - Color_y)
        ' The cropped image becomes the new base for all three bitmaps, so later restores return
        ' to the crop and not to the earlier image.
        BitOld = BitTemp2.Clone(Rect_, BitTemp2.PixelFormat)
        BitTemp2 = New Bitmap(BitOld)
        BitTemp3 = New Bitmap(BitOld)
        BitTemp = New Bitmap(BitOld)
        PictureBox_obj.Image = BitTemp
        Color_x = -1
        Color_x2 = -1
        ' The corners are cleared, and in region mode they can be picked again on the new image.
        If MouseShow = 2 Then
            起点ToolStripMenuItem.Enabled = True
            终点ToolStripMenuItem.Enabled = True
        End If
    End Sub

    Private Sub FormPlotData_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Only file drops are accepted; other data leaves the drop effect as None.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub FormPlotData_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Only the first dropped file is opened.
            Me.OpenFile(e.Data.GetData(DataFormats.FileDrop)(0))
        End If
    End Sub

    Private Sub FormPlotData_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Left.MouseLeave, Panel_Down.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Panel_Left_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Left.MouseEnter, Panel_Down.MouseEnter
        Me.Cursor = Cursors.SizeAll
    End Sub

    ''' <summary>
    ''' The cursor shape doubles as drag state: the MouseMove handlers act only while it is SizeWE
    ''' or SizeNS. Here CursorPoint keeps the gap between the screen x and the form width.
    ''' </summary>
    Private Sub Panel_Left_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Left.MouseDown
        Me.Cursor = Cursors.SizeWE
        CursorPoint = Cursor.Position.X - Me.Width
    End Sub

    Private Sub Panel_Left_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Left.MouseUp, Panel_Down.MouseUp
        Me.Cursor = Cursors.SizeAll
    End Sub

    ''' <summary>
    ''' CursorPoint holds the last cursor y in Panel_Left client coordinates, so each move adds only
    ''' the change since the last applied move.
    ''' </summary>
    Private Sub Panel_Down_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Down.MouseDown
        Me.Cursor = Cursors.SizeNS
        CursorPoint = Panel_Left.PointToClient(Cursor.Position).Y
    End Sub

    Private Sub Panel_Down_MouseMove(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel_Down.MouseMove
        If Me.Cursor = Cursors.SizeNS Then
            Dim NewHeight As Integer
            Dim i As Integer = Panel_Left.PointToClient(Cursor.Position).Y
            ' The height grows by the cursor movement. CursorPoint advances only when the new
            ' height is accepted, above 384.
            NewHeight = i - CursorPoint + Me.Height
            If NewHeight > 384 Then
                Me.Height = NewHeight
                CursorPoint = i
            End If
        End If
    End Sub

    Private Sub Panel_Left_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Left.MouseMove
        If Me.Cursor = Cursors.SizeWE Then
            Dim i As Integer
            ' Because of the gap stored on mouse down, the right edge follows the cursor. For
            ' example, width 800 with the cursor at 1000 gives CursorPoint 200, and moving to 1050
            ' gives width 850. Widths of 400 or less are ignored.
            i = Cursor.Position.X - CursorPoint
            If i > 400 Then
                Application.DoEvents()
                Me.Width = i
            End If
        End If
    End Sub

    Private Sub 颜色ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 颜色ToolStripMenuItem.Click
        Dim ColorDialog_ As New ColorDialog
        ' The dialog opens on the current pen colour, and the curve is redrawn only when OK is
        ' pressed.
        ColorDialog_.Color = PenDraw.Color
        If ColorDialog_.ShowDialog = Windows.Forms.DialogResult.OK Then
            PenDraw.Color = ColorDialog_.Color
            绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub 线宽ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 线宽ToolStripMenuItem.Click
        Dim XKuan As Integer, InputText As String
        XKuan = CInt(PenDraw.Width)
        ' Spaces are removed first. An empty result, as after Cancel, or a value CInt cannot
        ' convert leaves the width unchanged. CInt rounds decimal input.
        InputText = InputBox("输入线宽1-20", "线宽", XKuan.ToString).Replace(" ", "")
        If InputText <> "" Then
            Try
                XKuan = CInt(InputText)
            Catch ex As Exception
                Exit Sub
            End Try
            ' The curve is redrawn only when the width actually changed.
            If PenDraw.Width <> XKuan Then
                PenDraw.Width = XKuan
                绘制曲线ToolStripMenuItem_Click(Nothing, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves the first selected row by MoveStep places, which may be negative, and renumbers the
    ''' rows. A row must be selected.
    ''' </summary>
    Private Sub 间隔ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 间隔ToolStripMenuItem.Click
        Dim R_pos As Integer, List_max As Integer, Item_ As ListViewItem
        List_max = ListView_data.Items.Count - 1
        R_pos = ListView_data.SelectedIndices(0)

        ' The target index must stay between 0 and the last row.
        If R_pos + MoveStep < 0 Or R_pos + MoveStep > List_max Then
            MessageBox.Show("移动距离超出范围")
            Exit Sub
        End If

        Item_ = ListView_data.Items(R_pos)
        R_pos += MoveStep
        ' The item is removed and then reinserted, so its index is free when Insert places it at
        ' the new position.
        Item_.Remove()
        ListView_data.Items.Insert(R_pos, Item_)
        Item_.Selected = True

        ' Rewrites the number column from the first moved row to the end.
        For R_pos = Math.Min(R_pos, R_pos - MoveStep) To List_max
            ' For example, moving index 2 by +3 puts the row at 5, and numbering restarts at
            ' min(5, 2) = 2.
            ListView_data.Items(R_pos).SubItems(0).Text = R_pos.ToString
        Next
    End Sub
End Class
