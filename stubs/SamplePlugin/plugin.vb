' Stand-in plug-in: the smallest assembly the 插件 menu takes (type plugin.plugin with Name and Open); Open shows an empty window.
Public Class plugin
    Public Function Name() As String
        Return "示例插件"
    End Function

    Public Sub Open()
        Dim f As New Form With {.Text = Name()}
        f.Show()
    End Sub
End Class
