''' <summary>
''' One nonzero entry of ClassSparse: its value, zero-based row i and column j, and its links to
''' the neighbours in its row list (Next_j, Previous_j) and column list (Next_i, Previous_i).
''' </summary>
Public Class ClassSparseMatrix
    Public Value As Double
    Public i As Integer
    Public j As Integer
    Public Next_i As ClassSparseMatrix
    Public Next_j As ClassSparseMatrix
    Public Previous_i As ClassSparseMatrix
    Public Previous_j As ClassSparseMatrix
End Class
