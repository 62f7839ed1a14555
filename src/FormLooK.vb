''' <summary>
''' View-angle dialog of FormPlot3D: OK hands both angles to f and redraws it.
''' </summary>
Public Class FormLooK
    Public f As FormPlot3D

    Private Sub Button_OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_OK.Click
        f.Look1 = NumericUpDown1.Value
        f.Look2 = NumericUpDown2.Value
        f.GetDrawData()
        f.Plot3D()
    End Sub
End Class
