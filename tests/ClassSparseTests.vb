Public Class ClassSparseTests
    Private Shared Function Sparse(ByVal X(,) As Double, Optional ByRef code As Integer = 0) As ClassSparse
        Dim s As New ClassSparse
        code = s.GetValue(X)
        Return s
    End Function

    <Fact>
    Public Sub GetValueReportsEachReturnCode()
        Dim code As Integer
        Dim s = Sparse(New Double(,) {{4, 1, 1}, {1, 2, 1}, {1, 1, 2}, {3, 2, 2}}, code)
        Assert.Equal(1, code)
        Assert.Equal(1, s.m)
        Assert.Equal(1, s.n)
        Sparse(New Double(-1, 2) {}, code)
        Assert.Equal(0, code)
        Sparse(New Double(,) {{1, 0, 1}}, code)
        Assert.Equal(-1, code)
        Sparse(New Double(,) {{1, 1, 1}, {2, 1, 1}}, code)
        Assert.Equal(-2, code)
    End Sub

    <Fact>
    Public Sub RowAndColumnListsStaySorted()
        Dim s = Sparse(New Double(,) {{5, 1, 3}, {6, 1, 1}, {7, 1, 2}, {8, 3, 1}})
        Dim cols As New List(Of Integer)
        Dim e = s.Row(0)
        While e IsNot Nothing
            cols.Add(e.j)
            e = e.Next_j
        End While
        Assert.Equal(New Integer() {0, 1, 2}, cols.ToArray())
        Assert.Equal(2, s.Col(0).Next_i.i)
        Dim y(2) As Double
        s.Mul(New Double() {1, 1, 1}, y)
        Assert.Equal(New Double() {18, 0, 8}, y)
    End Sub

    <Fact>
    Public Sub ConjugateGradientSolvesSymmetricSystemAndRejectsAsymmetric()
        Dim s = Sparse(New Double(,) {{4, 1, 1}, {1, 1, 2}, {1, 2, 1}, {3, 2, 2}})
        Dim x(1) As Double, err As Double = 1.0E-20, loops As Integer = 50, found As Integer
        Assert.Equal(1, s.SolveLineEquation_CG(New Double() {1, 2}, err, loops, x, found))
        Assert.Equal(1 / 11, x(0), 9)
        Assert.Equal(7 / 11, x(1), 9)
        Dim a = Sparse(New Double(,) {{4, 1, 1}, {1, 1, 2}, {3, 2, 2}})
        Assert.Equal(-1, a.SolveLineEquation_CG(New Double() {1, 2}, err, loops, x, found))
    End Sub

    <Fact>
    Public Sub StabilizedBiCGSolvesNonsymmetricSystem()
        Dim s = Sparse(New Double(,) {{4, 1, 1}, {1, 1, 2}, {2, 2, 1}, {5, 2, 2}, {1, 2, 3}, {3, 3, 2}, {6, 3, 3}})
        Dim x(2) As Double, err As Double = 1.0E-20, loops As Integer = 4, found As Integer
        Assert.True(s.SolveLineEquation_BICGS(New Double() {1, 2, 3}, err, loops, x, found))
        Assert.Equal(0.1875, x(0), 9)
        Assert.Equal(0.25, x(1), 9)
        Assert.Equal(0.375, x(2), 9)
    End Sub

    <Fact>
    Public Sub RelaxedGaussSeidelHandlesRowWithoutDiagonal()
        Dim s = Sparse(New Double(,) {{4, 1, 1}, {1, 1, 2}, {5, 2, 2}, {1, 2, 3}, {1, 3, 1}})
        Dim x(2) As Double, w As Double = 1.5, err As Double = 1.0E-20, loops As Integer = 200, found As Integer
        Assert.Equal(1, s.SolveLineEquation_SOR(New Double() {5, 6, 1}, x, w, loops, err, found))
        Assert.Equal(1, x(0), 6)
        Assert.Equal(1, x(1), 6)
        Assert.Equal(1, x(2), 6)
    End Sub
End Class
