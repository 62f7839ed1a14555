' Lets the user drag the whole form by holding Ctrl and the left mouse button over the image
' panel. On mouse-down the handlers record the cursor's screen position and the form's top-left
' corner. Mouse-move then shifts the form by how far the cursor has moved since then. Mouse-up, or
' pressing any other button, clears the drag flag and restores the cursor.
Imports System.IO, System.Math, System.Windows.Forms.DataVisualization.Charting


Partial Public Class FormPlotData
    Inherits System.Windows.Forms.Form

    Private Sub Panel_Image_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_obj.MouseDown, Panel_Image.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then '如果按下的鼠标键是左键
            MouseLeftDown = True
            ' Screen coordinates are used so the offset stays correct while the form moves under
            ' the cursor.
            MouseLocation = Cursor.Position
            Melocation.X = Me.Left
            Melocation.Y = Me.Top
            If CtrlDown = True Then Me.Cursor = Cursors.SizeAll
        Else
            ' Any other button cancels a drag in progress, restoring the cursor only if a Ctrl
            ' drag had changed it.
            If MouseLeftDown = True And CtrlDown = True Then Me.Cursor = Cursors.Default
            MouseLeftDown = False
        End If
    End Sub

    Private Sub Panel_Image_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Image.MouseUp, PictureBox_obj.MouseUp
        If MouseLeftDown = True And CtrlDown = True Then Me.Cursor = Cursors.Default
        MouseLeftDown = False
    End Sub

    Private Sub Panel_Image_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel_Image.MouseMove
        If MouseLeftDown = True And CtrlDown = True Then
            ' For example, if the form's Left is 100 and the press was at screen X 500, a cursor
            ' at 530 gives Left 130.
            Me.Left = Melocation.X + Cursor.Position.X - MouseLocation.X
            Me.Top = Melocation.Y + Cursor.Position.Y - MouseLocation.Y
        End If
    End Sub
    Private Sub ap() Handles 获取数据ToolStripMenuItem1.Click
        ' The menu item simply hands off to TrackingCurve.
        TrackingCurve()
    End Sub
End Class
