''' <summary>
''' A named matrix variable of the matrix console: m rows, the values in K1.
''' </summary>
Public Class Matrix
    Public Name As String
    '矩阵的行数
    Public m As Integer
    Public K1(0, 0) As Double

    '取出矩阵的一份拷贝
    Public Sub GetK(ByRef A(,) As Double)
        A = CType(K1.Clone(), Double(,))
    End Sub

    '保存矩阵的一份拷贝
    Public Sub SetK(ByVal A(,) As Double)
        K1 = CType(A.Clone(), Double(,))
    End Sub
End Class
