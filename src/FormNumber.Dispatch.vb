Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Second-level command dispatcher of the matrix console: 执行命令2 hands it every named call
    ''' its own table does not handle. c is the lower-case name, st the argument text without
    ''' spaces, ans the first output name (Names() holds them all). The arguments are split as
    ''' Reg_Arry splits them, a quoted argument whole and without its quotes.
    ''' </summary>
    Private Sub 命令2补充(ByVal c As String, ByVal st As String, ByVal ans As String, ByRef e As KeyEventArgs)
        Dim a As New List(Of String)
        For Each m As Match In Reg_Arry.Matches(st)
            a.Add(If(m.Value.StartsWith(""""), m.Value.Trim(""""c), m.Value))
        Next
        If 命令2补充1(c, a.ToArray, ans, e) Then Exit Sub
        If 命令2补充2(c, a.ToArray, ans, e) Then Exit Sub
        If 命令2补充3(c, a.ToArray, ans, e) Then Exit Sub
        DispContant("无法识别的函数:" & c)
    End Sub
End Class
