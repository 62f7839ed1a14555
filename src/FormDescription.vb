''' <summary>
''' The About window: the program's name and version, as the main window's title shows them.
''' </summary>
Public Class FormDescription
    Private Sub FormDescription_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Label_Name.Text = FormNumber.Text
    End Sub

    Private Sub Button_Close_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Close.Click
        Me.Close()
    End Sub
End Class
