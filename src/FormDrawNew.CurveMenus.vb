' Builds a settings submenu for every curve in the Obj array and handles the clicks on it. Each
' submenu appears twice: once under the left-axis or right-axis curve menu, and once in
' ContextMenuStrip2. Each curve item keeps its array index in ToolTipText. A handler climbs
' OwnerItem links from the clicked entry to that item, reads the index back, changes the matching
' ClassDraw (axis side, dash pattern, line or marker visibility, marker shape or fill) and calls
' Draw2D to repaint. Sibling Enabled flags act as visible state, so AddControl must build the menu
' tree before any handler can work.
Partial Public Class FormDrawNew
    Inherits System.Windows.Forms.Form

    Private Sub AddControl()
        ' tipstack starts at 0 and is never reset, so curve labels keep counting from the left
        ' menu into the right one.
        Dim tipstack As Integer, ind, temp As Integer
        ' ind walks the curve indices, and temp is the last index the current pass handles; by
        ' default the left menu gets every curve but the last.
        ind = 0 : temp = (Obj.Length - 2)
        If AxisRightName = "" Then
            右纵轴ToolStripMenuItem.Visible = False
            左纵轴ToolStripMenuItem.Text = "纵轴"
            相对于右纵轴ToolStripMenuItem.Visible = False
            相对于左纵轴ToolStripMenuItem.Text = "相对于纵轴"
            ' With no right axis, temp becomes Obj.Length - 1, so one pass puts every curve in the
            ' left menu; for example, four curves give indices 0 to 3 as 曲线1 to 曲线4.
            temp += 1
        End If
        ' Pass 0 fills the left-axis curve menu and pass 1 fills the right-axis one.
        For ref = 0 To 1
            Dim ToolStripTempM As ToolStripMenuItem
            If ref = 0 Then ToolStripTempM = 曲线ToolStripMenuItem Else ToolStripTempM = 曲线ToolStripMenuItem1
            While (ind <= temp)
                tipstack += 1
                Dim On_obj As ClassDraw = Obj(ind)
                Dim TStripM0 = New System.Windows.Forms.ToolStripMenuItem()
                TStripM0.Text = "曲线" & tipstack.ToString
                ' The label shows a 1-based number, while ToolTipText carries the 0-based array
                ' index. Every handler converts it back to Integer implicitly, so it must stay a
                ' plain number.
                TStripM0.ToolTipText = ind.ToString
                ' The curve's Name is set to its menu label, so curve names follow build order.
                On_obj.Name = TStripM0.Text
                ToolStripTempM.DropDownItems.Add(TStripM0)
                ContextMenuStrip2.Items.Add("曲线" & tipstack.ToString)
                ' Items(ind) is the entry just added only while ContextMenuStrip2 starts empty and
                ' gains one item per curve in index order.
                Dim TStripM = CType(Me.ContextMenuStrip2.Items(ind), System.Windows.Forms.ToolStripMenuItem)
                TStripM.ToolTipText = ind.ToString
                Dim New_Control As System.Windows.Forms.ToolStripMenuItem
                ' Children are added in a fixed order because the handlers find siblings by
                ' position: "无" first under "据点", and the move entry last.
                New_Control = CType(TStripM0.DropDownItems.Add("名称"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_Control.Click, AddressOf ToolStripMenuItemName
                New_Control = CType(TStripM0.DropDownItems.Add("颜色"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_Control.Click, AddressOf ToolStripMenuItemColor
                New_Control = CType(TStripM0.DropDownItems.Add("线宽"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_Control.Click, AddressOf ToolStripMenuItemLineWidth
                New_Control = CType(TStripM0.DropDownItems.Add("折线"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_Control.Click, AddressOf ToolStripMenuItemLineIsCour
                ' "无" in the point submenu starts disabled and is enabled by EnablePoint through
                ' DropDownItems(0), so it must remain the first child.
                New_Control = CType(TStripM0.DropDownItems.Add("据点"), System.Windows.Forms.ToolStripMenuItem)
                Dim New_ControlB As System.Windows.Forms.ToolStripMenuItem
                New_ControlB = CType(New_Control.DropDownItems.Add("无"), System.Windows.Forms.ToolStripMenuItem)
                New_ControlB.Enabled = False
                AddHandler New_ControlB.Click, AddressOf PointEnale
                New_ControlB = CType(New_Control.DropDownItems.Add("间隔"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointSpace
                New_ControlB = CType(New_Control.DropDownItems.Add("大小"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointSize
                New_ControlB = CType(New_Control.DropDownItems.Add("颜色"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointColor
                New_ControlB = CType(New_Control.DropDownItems.Add("填充"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointFill
                New_ControlB = CType(New_Control.DropDownItems.Add("圆"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointRound
                New_ControlB = CType(New_Control.DropDownItems.Add("正方形"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointSquare
                New_ControlB = CType(New_Control.DropDownItems.Add("菱形"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf Pointrhombus
                New_ControlB = CType(New_Control.DropDownItems.Add("上三角"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointUp
                New_ControlB = CType(New_Control.DropDownItems.Add("下三角"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointDown
                New_ControlB = CType(New_Control.DropDownItems.Add("左三角"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointLeft
                New_ControlB = CType(New_Control.DropDownItems.Add("右三角"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointRight
                ' For the line-style group, LineAll enables every sibling and each style handler
                ' then disables the entry that was clicked, so the disabled entry marks the
                ' current style.
                New_Control = CType(TStripM0.DropDownItems.Add("线形"), System.Windows.Forms.ToolStripMenuItem)
                New_ControlB = CType(New_Control.DropDownItems.Add("无"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LineEnable
                New_ControlB = CType(New_Control.DropDownItems.Add("点"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint1
                New_ControlB = CType(New_Control.DropDownItems.Add("实线"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint2
                New_ControlB = CType(New_Control.DropDownItems.Add("线段"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint3
                New_ControlB = CType(New_Control.DropDownItems.Add("线段点"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint4
                New_ControlB = CType(New_Control.DropDownItems.Add("自定义"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint5
                ' A move entry exists only when there is a right axis. Its text names the axis
                ' opposite the menu the curve starts in, and it is added last so MoveCall can
                ' reach it at Count - 1.
                If AxisRightName <> "" Then
                    If ref = 0 Then New_Control = CType(TStripM0.DropDownItems.Add("移至右纵坐标"), System.Windows.Forms.ToolStripMenuItem) _
                    Else New_Control = CType(TStripM0.DropDownItems.Add("移至左纵坐标"), System.Windows.Forms.ToolStripMenuItem)
                    AddHandler New_Control.Click, AddressOf MoveCall
                End If
                ' The same tree is built under the context-menu copy with the same handlers. The
                ' handlers work on either copy because the index-carrying item sits at the same
                ' depth above each entry.
                New_Control = CType(TStripM.DropDownItems.Add("名称"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_Control.Click, AddressOf ToolStripMenuItemName
                New_Control = CType(TStripM.DropDownItems.Add("颜色"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_Control.Click, AddressOf ToolStripMenuItemColor
                New_Control = CType(TStripM.DropDownItems.Add("线宽"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_Control.Click, AddressOf ToolStripMenuItemLineWidth
                New_Control = CType(TStripM.DropDownItems.Add("折线"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_Control.Click, AddressOf ToolStripMenuItemLineIsCour
                New_Control = CType(TStripM.DropDownItems.Add("据点"), System.Windows.Forms.ToolStripMenuItem)
                New_ControlB = CType(New_Control.DropDownItems.Add("无"), System.Windows.Forms.ToolStripMenuItem)
                New_ControlB.Enabled = False
                AddHandler New_ControlB.Click, AddressOf PointEnale
                New_ControlB = CType(New_Control.DropDownItems.Add("间隔"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointSpace
                New_ControlB = CType(New_Control.DropDownItems.Add("大小"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointSize
                New_ControlB = CType(New_Control.DropDownItems.Add("颜色"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointColor
                New_ControlB = CType(New_Control.DropDownItems.Add("填充"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointFill
                New_ControlB = CType(New_Control.DropDownItems.Add("圆"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointRound
                New_ControlB = CType(New_Control.DropDownItems.Add("正方形"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointSquare
                New_ControlB = CType(New_Control.DropDownItems.Add("菱形"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf Pointrhombus
                New_ControlB = CType(New_Control.DropDownItems.Add("上三角"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointUp
                New_ControlB = CType(New_Control.DropDownItems.Add("下三角"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointDown
                New_ControlB = CType(New_Control.DropDownItems.Add("左三角"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointLeft
                New_ControlB = CType(New_Control.DropDownItems.Add("右三角"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf PointRight
                New_Control = CType(TStripM.DropDownItems.Add("线形"), System.Windows.Forms.ToolStripMenuItem)
                New_ControlB = CType(New_Control.DropDownItems.Add("无"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LineEnable
                New_ControlB = CType(New_Control.DropDownItems.Add("点"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint1
                New_ControlB = CType(New_Control.DropDownItems.Add("实线"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint2
                New_ControlB = CType(New_Control.DropDownItems.Add("线段"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint3
                New_ControlB = CType(New_Control.DropDownItems.Add("线段点"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint4
                New_ControlB = CType(New_Control.DropDownItems.Add("自定义"), System.Windows.Forms.ToolStripMenuItem)
                AddHandler New_ControlB.Click, AddressOf LinePoint5
                If AxisRightName <> "" Then
                    If ref = 0 Then New_Control = CType(TStripM.DropDownItems.Add("移至右纵坐标"), System.Windows.Forms.ToolStripMenuItem) _
                    Else New_Control = CType(TStripM.DropDownItems.Add("移至左纵坐标"), System.Windows.Forms.ToolStripMenuItem)
                    AddHandler New_Control.Click, AddressOf MoveCall
                End If
                ind += 1
            End While
            ' Both statements after Then belong to the Then branch. After pass 0, ind already
            ' equals Obj.Length - 1; temp rises to that value, so pass 1 handles only the last
            ' curve. For example, with Obj.Length 4 the left menu gets indices 0 to 2 and the
            ' right menu gets index 3 as 曲线4.
            If ref = 0 And AxisRightName <> "" Then temp += 1 : ind = temp Else Exit For
        Next
    End Sub
    Private Sub MoveCall(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The sender's owner is the curve item; that item's owner is a main curve menu, or Nothing
        ' when the click came from ContextMenuStrip2.
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem, ToolStripMenuItem)
        Dim OnMenuStrip As ToolStripMenuItem = CType(Obj0.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        ' A context-menu copy has no owner item, so the main-menu copy is the one that moves.
        If OnMenuStrip Is Nothing Then Obj0 = FindCurveItem(Index) : OnMenuStrip = CType(Obj0.OwnerItem, ToolStripMenuItem)
        ' The axis flag is flipped first, and its new value picks both the entry text and the
        ' target menu.
        On_obj.IsLeftAxis = Not On_obj.IsLeftAxis
        OnMenuStrip.DropDownItems.Remove(Obj0)
        If On_obj.IsLeftAxis = True Then
            ' This updates the entry that was clicked, which is the context copy when the click
            ' came from ContextMenuStrip2.
            sender.Text = "移至右纵坐标"
            OnMenuStrip = 曲线ToolStripMenuItem
        Else
            sender.Text = "移至左纵坐标"
            OnMenuStrip = 曲线ToolStripMenuItem1
        End If
        ' The move entry is the last child of the main-menu copy.
        Obj0.DropDownItems(Obj0.DropDownItems.Count - 1).Text = sender.Text
        ' Appending puts the moved curve at the end of the target menu, so menu order no longer
        ' follows index order; lookups therefore match on ToolTipText, not position.
        OnMenuStrip.DropDownItems.Add(Obj0)
        ' Repaints so the curve is drawn against its new axis.
        Draw2D()
    End Sub
    ''' <summary>
    ''' Finds the main-menu curve item whose ToolTipText holds the given index.
    ''' </summary>
    Private Function FindCurveItem(ByVal Index As Integer) As ToolStripMenuItem
        ' Both menus are searched because moves can leave a curve under either one.
        For Each Item As ToolStripItem In 曲线ToolStripMenuItem.DropDownItems
            If Item.ToolTipText = Index.ToString Then Return CType(Item, ToolStripMenuItem)
        Next
        For Each Item As ToolStripItem In 曲线ToolStripMenuItem1.DropDownItems
            If Item.ToolTipText = Index.ToString Then Return CType(Item, ToolStripMenuItem)
        Next
        ' Returns Nothing when no main-menu item carries the index.
        Return Nothing
    End Function
    Private Sub LineAll(ByRef Obj As ToolStripMenuItem)
        ' The owner of the clicked style entry is the "线形" submenu, and all its children are
        ' re-enabled, including the clicked one.
        Dim OnMenuStrip As ToolStripMenuItem = CType(Obj.OwnerItem, ToolStripMenuItem)
        ' 子菜单的数量
        Dim xCount As Integer = OnMenuStrip.DropDownItems.Count
        ' 循环设置所有的子菜单
        While xCount > 0
            ' Counting down from Count is safe because no items are added or removed inside the
            ' loop.
            xCount -= 1
            OnMenuStrip.DropDownItems(xCount).Enabled = True
        End While
    End Sub
    Private Sub LinePoint5(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        ' InputBox gives an empty string on cancel. After spaces are removed, an empty input
        ' changes nothing, yet the code after the Try still disables "自定义" and repaints.
        Dim S As String = InputBox("请在文本框里输入2n个正整数[1-30],相邻数据以逗号分隔,其中奇数项代表短划线长度（像素），偶数项代表空白区域长度(像素)", "自定义线形")
        Try
            S = S.Replace(" ", "")
            If S <> "" Then
                Dim SC() As String = S.Split(","c)
                ' A non-zero remainder converts to True, so an odd count such as "4,2,1" is
                ' rejected before anything changes.
                If SC.Length Mod 2 Then MessageBox.Show("数据个数不是偶数个") : Exit Sub
                Dim Ix As Integer = SC.Length - 1
                Dim SCs(Ix) As Single
                While Ix >= 0
                    ' CInt rounds decimal text, so "2.6" becomes 3. Non-numeric text, or an empty
                    ' piece such as the one in "4,,2", throws and is handled by the Catch.
                    SCs(Ix) = CInt(SC(Ix))
                    ' Values are checked from the last to the first, and the first one outside 1
                    ' to 30 stops the handler with the curve unchanged.
                    If SCs(Ix) < 1 Or SCs(Ix) > 30 Then MessageBox.Show("数据范围有误") : Exit Sub
                    Ix -= 1
                End While
                ' The pattern is applied only after every value passes. For example, "4,2,1,2"
                ' gives dash 4, gap 2, dash 1, gap 2.
                On_obj.LineColor.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
                On_obj.LineColor.DashPattern = SCs
                On_obj.IsShowLine = True
            End If
        Catch ex As Exception
            ' Any conversion failure exits here, so the menu's enabled flags stay as they were.
            MessageBox.Show("数据有误") : Exit Sub
        End Try
        ' Re-enabling the siblings and then disabling this entry marks "自定义" as the current style.
        LineAll(sender)
        sender.Enabled = False
        Draw2D()
    End Sub
    Private Sub LinePoint4(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        LineAll(sender)
        sender.Enabled = False
        On_obj.LineColor.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
        ' The pattern is dash 5, gap 5, dash 1, gap 5, a dash-dot line.
        On_obj.LineColor.DashPattern = New Single() {5, 5, 1, 5}
        On_obj.IsShowLine = True
        Draw2D()
    End Sub
    Private Sub LinePoint3(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        LineAll(sender)
        sender.Enabled = False
        On_obj.LineColor.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
        ' The pattern is dash 5, gap 5, an evenly dashed line.
        On_obj.LineColor.DashPattern = New Single() {5, 5}
        On_obj.IsShowLine = True
        Draw2D()
    End Sub
    Private Sub LinePoint1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        LineAll(sender)
        sender.Enabled = False
        On_obj.LineColor.DashStyle = System.Drawing.Drawing2D.DashStyle.Custom
        ' The pattern is on 1, off 2, a dotted line.
        On_obj.LineColor.DashPattern = New Single() {1, 2}
        On_obj.IsShowLine = True
        Draw2D()
    End Sub
    Private Sub LinePoint2(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        LineAll(sender)
        sender.Enabled = False
        ' Only DashStyle changes here; whatever DashPattern an earlier choice stored on LineColor
        ' is left in place.
        On_obj.LineColor.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        On_obj.IsShowLine = True
        Draw2D()
    End Sub
    Private Sub LineEnable(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        ' Enabled flags are not touched, so the last chosen style entry stays disabled while the
        ' line is hidden.
        On_obj.IsShowLine = False
        Draw2D()
    End Sub
    Private Sub PointRight(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The index lives two levels up: the sender's owner is the "据点" submenu, whose owner is
        ' the curve item.
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        On_obj.PointType = 6
        ' AllEnable re-enables the whole point submenu, then EnablePoint shows the markers and
        ' repaints. Unlike the line styles, the chosen shape entry stays enabled.
        AllEnable(sender)
        EnablePoint(sender)
    End Sub
    Private Sub PointLeft(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        ' The same sequence runs for each shape, and only the PointType code differs.
        On_obj.PointType = 5
        AllEnable(sender)
        EnablePoint(sender)
    End Sub
    Private Sub PointDown(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        On_obj.PointType = 4
        AllEnable(sender)
        EnablePoint(sender)
    End Sub
    Private Sub PointUp(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        On_obj.PointType = 3
        AllEnable(sender)
        EnablePoint(sender)
    End Sub
    Private Sub Pointrhombus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        On_obj.PointType = 2
        AllEnable(sender)
        EnablePoint(sender)
    End Sub
    Private Sub PointSquare(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        On_obj.PointType = 1
        AllEnable(sender)
        EnablePoint(sender)
    End Sub
    ''' <summary>
    ''' PointType codes set by these handlers: PointRound 0, PointSquare 1, Pointrhombus 2, PointUp
    ''' 3, PointDown 4, PointLeft 5, PointRight 6.
    ''' </summary>
    Private Sub PointRound(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        On_obj.PointType = 0
        AllEnable(sender)
        EnablePoint(sender)
    End Sub
    ''' <summary>
    ''' Obj is the clicked entry inside the "据点" submenu, so its owner's owner is the curve item.
    ''' </summary>
    Private Sub EnablePoint(ByRef Obj As ToolStripMenuItem)
        Dim OnMenuStrip As ToolStripMenuItem = CType(Obj.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = OnMenuStrip.OwnerItem.ToolTipText
        ' The parameter named Obj hides the form's Obj array, so Me.Obj is needed to reach the
        ' curves.
        Me.Obj(Index).IsShowPoint = True
        ' Item 0 is "无", which starts disabled. Enabling it lets the user turn the markers off
        ' again.
        OnMenuStrip = OnMenuStrip.DropDownItems(0)
        OnMenuStrip.Enabled = True
        ' Every marker handler repaints through this call.
        Draw2D()
    End Sub
    Private Sub AllEnable(ByRef Obj As ToolStripMenuItem)
        ' Re-enables every entry of the submenu holding the clicked entry; this matches LineAll,
        ' applied to the point submenu.
        Dim OnMenuStrip As ToolStripMenuItem = CType(Obj.OwnerItem, ToolStripMenuItem)
        ' 子菜单的数量
        Dim xCount As Integer = OnMenuStrip.DropDownItems.Count
        ' 循环设置所有的子菜单
        While xCount > 0
            xCount -= 1
            OnMenuStrip.DropDownItems(xCount).Enabled = True
        End While
    End Sub
    Private Sub PointFill(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Obj0 As ToolStripMenuItem = CType(sender.OwnerItem.OwnerItem, ToolStripMenuItem)
        Dim Index As Integer = Obj0.ToolTipText
        Dim On_obj As ClassDraw = Obj(Index)
        ' The fill flag toggles on each click, so two clicks restore the original state.
        On_obj.PointIsFill = Not On_obj.PointIsFill
        ' EnablePoint also sets IsShowPoint, so toggling fill on a curve whose markers are hidden
        ' makes them visible. The other entries' enabled flags are not reset here.
        EnablePoint(sender)
    End Sub
End Class
