Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Second-level command dispatcher of the matrix console: 执行命令2 hands it every named call
    ''' its own table does not handle. c is the lower-case name, st the argument text without
    ''' spaces, ans the first output name (Names() holds them all).
    ''' </summary>
    Private Sub 命令2补充(ByVal c As String, ByVal st As String, ByVal ans As String, ByRef e As KeyEventArgs)
        DispContant("无法识别的函数:" & c)
    End Sub
End Class
