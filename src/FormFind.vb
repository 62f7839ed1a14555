''' <summary>
''' Finds findTxe in rich, ignoring case, and selects the hit; the search wraps round the text.
''' </summary>
Public Class FormFind
    Public findTxe As String
    Public rich As RichTextBox

    '每次显示时取调用者给的新文本
    Private Sub FormFind_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated, Me.VisibleChanged
        If findTxe <> "" Then
            TextBox_Find.Text = findTxe
            findTxe = ""
        End If
    End Sub

    '向后(Forward=True)或向前查找，找到时选中并返回True
    Public Function FindText(ByVal Forward As Boolean) As Boolean
        Dim s As String = TextBox_Find.Text
        If s = "" OrElse rich Is Nothing Then Return False
        Dim t As String = rich.Text
        Dim k As Integer
        If Forward Then
            k = t.IndexOf(s, Math.Min(rich.SelectionStart + rich.SelectionLength, t.Length), StringComparison.OrdinalIgnoreCase)
            If k = -1 Then k = t.IndexOf(s, StringComparison.OrdinalIgnoreCase)
        Else
            k = -1
            If rich.SelectionStart > 0 Then k = t.LastIndexOf(s, rich.SelectionStart - 1, StringComparison.OrdinalIgnoreCase)
            If k = -1 Then k = t.LastIndexOf(s, StringComparison.OrdinalIgnoreCase)
        End If
        If k = -1 Then Return False
        rich.Select(k, s.Length)
        rich.ScrollToCaret()
        Return True
    End Function

    Private Sub Button_Next_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button_Next.Click, Button_Previous.Click
        If Not FindText(sender Is Button_Next) Then
            MsgBox("找不到:" & TextBox_Find.Text, MsgBoxStyle.Information, Me.Text)
        End If
    End Sub
End Class
