Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies source's formatted text into target. Mono's RichTextBox writes rich text that does not
    ''' read back the same (a paragraph mark after the last line, broken escapes for non-ASCII
    ''' characters); the plain text is copied then.
    ''' </summary>
    Public Shared Sub CopyRtf(ByVal source As RichTextBox, ByVal target As RichTextBox)
        target.Rtf = source.Rtf
        If target.Text <> source.Text Then target.Text = source.Text
    End Sub

    ''' <summary>
    ''' Sum of the alternating series a0 - a1 + a2 - ... whose terms A holds row by row, by Euler's
    ''' transform: the sum of (-1)^n * (forward difference n of a at 0) / 2^(n+1).
    ''' </summary>
    Private Function EulerSum(ByVal A(,) As Double, ByVal m As Integer) As Double
        Dim d() As Double = A.Cast(Of Double).ToArray
        Dim s As Double = 0, w As Double = 0.5
        For n As Integer = 0 To d.Length - 1
            s += w * d(0)
            w = -w / 2
            For k As Integer = 0 To d.Length - 2 - n
                d(k) = d(k + 1) - d(k)
            Next
        Next
        Return s
    End Function

    ''' <summary>
    ''' Sum of the series whose terms, signs included, A holds row by row, by Euler's repeated
    ''' averaging of its partial sums.
    ''' </summary>
    Private Function EulerSum2(ByVal A(,) As Double, ByVal m As Integer) As Double
        Dim d() As Double = A.Cast(Of Double).ToArray
        For k As Integer = 1 To d.Length - 1
            d(k) += d(k - 1)
        Next
        For n As Integer = d.Length - 1 To 1 Step -1
            For k As Integer = 0 To n - 1
                d(k) = (d(k) + d(k + 1)) / 2
            Next
        Next
        Return d(0)
    End Function

    ''' <summary>
    ''' Fuzzy matrices, all entries in [0, 1]. mode: 1 tells whether A is one, -1 shows whether it
    ''' is reflexive, symmetric and transitive, 0 complement, 2 intersection, 3 union, 4 max-min
    ''' product, 5 cut at the level in B(0, 0), 6 greatest solution X of A o X = B.
    ''' </summary>
    Private Function FuzzyMatrix(ByVal A(,) As Double, ByVal m As Integer, ByVal B(,) As Double, ByVal mB As Integer, ByRef re(,) As Double, ByVal mode As Integer) As Boolean
        Dim n As Integer = A.Length \ m, i, j, k As Integer
        Dim IsFuzzy As Boolean = A.Cast(Of Double).All(Function(v) v >= 0 And v <= 1)
        If mode = 1 Then
            DispContant(If(IsFuzzy, "是模糊矩阵", "不是模糊矩阵"))
            Return IsFuzzy
        End If
        If Not IsFuzzy Or (mB > 0 AndAlso Not B.Cast(Of Double).All(Function(v) v >= 0 And v <= 1)) Then
            DispContant("模糊矩阵的元素必须在0到1之间")
            Return False
        End If
        Dim nB As Integer = If(mB > 0, B.Length \ mB, 0)
        Select Case mode
            Case -1
                If m <> n Then DispContant("只有方阵才能判断自反、对称和传递性") : Return False
                Dim R(,) As Double = Nothing
                FuzzyMatrix(A, m, A, m, R, 4)
                Dim refl As Boolean = True, sym As Boolean = True, tran As Boolean = True
                For i = 0 To m - 1
                    If A(i, i) <> 1 Then refl = False
                    For j = 0 To m - 1
                        If A(i, j) <> A(j, i) Then sym = False
                        If R(i, j) > A(i, j) Then tran = False
                    Next
                Next
                DispContant("自反:" & If(refl, "是", "否") & " 对称:" & If(sym, "是", "否") & " 传递:" & If(tran, "是", "否") &
                            If(refl And sym, If(tran, " 模糊等价矩阵", " 模糊相似矩阵"), ""))
                Return True
            Case 0, 5
                If mode = 5 AndAlso (B(0, 0) < 0 Or B(0, 0) > 1) Then DispContant("截矩阵的水平必须在0到1之间") : Return False
                ReDim re(m - 1, n - 1)
                For i = 0 To m - 1
                    For j = 0 To n - 1
                        re(i, j) = If(mode = 0, 1 - A(i, j), If(A(i, j) >= B(0, 0), 1, 0))
                    Next
                Next
            Case 2, 3
                If m <> mB Or n <> nB Then DispContant("2矩阵维数不一致。") : Return False
                ReDim re(m - 1, n - 1)
                For i = 0 To m - 1
                    For j = 0 To n - 1
                        re(i, j) = If(mode = 2, Math.Min(A(i, j), B(i, j)), Math.Max(A(i, j), B(i, j)))
                    Next
                Next
            Case 4
                If n <> mB Then DispContant("第一个矩阵的列数必须等于第二个矩阵的行数") : Return False
                ReDim re(m - 1, nB - 1)
                For i = 0 To m - 1
                    For k = 0 To nB - 1
                        For j = 0 To n - 1
                            re(i, k) = Math.Max(re(i, k), Math.Min(A(i, j), B(j, k)))
                        Next
                    Next
                Next
            Case 6
                If m <> mB Then DispContant("2矩阵行数不一致") : Return False
                ReDim re(n - 1, nB - 1)
                For j = 0 To n - 1
                    For k = 0 To nB - 1
                        re(j, k) = 1
                        For i = 0 To m - 1
                            If A(i, j) > B(i, k) Then re(j, k) = Math.Min(re(j, k), B(i, k))
                        Next
                    Next
                Next
                Dim C(,) As Double = Nothing
                FuzzyMatrix(A, m, re, n, C, 4)
                For i = 0 To m - 1
                    For k = 0 To nB - 1
                        If Math.Abs(C(i, k) - B(i, k)) > 0.000000000001 Then DispContant("模糊关系方程无解") : Return False
                    Next
                Next
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Solves the Toeplitz system A x = B (A square, constant along each diagonal, B one column)
    ''' by Levinson's recursion; re gets x as one column.
    ''' </summary>
    Private Function LevinsonToeplitz(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Boolean
        Dim i, n As Integer
        If m * m <> A.Length Or B.Length <> m Then DispContant("第一个参数必须是方阵，且与第二个参数的行数相同") : Return False
        For i = 1 To m - 1
            For n = 1 To m - 1
                If A(i, n) <> A(i - 1, n - 1) Then DispContant("第一个参数不是Toeplitz矩阵") : Return False
            Next
        Next
        If A(0, 0) = 0 Then DispContant("Toeplitz矩阵的主子式为0，无法用Levinson递推求解") : Return False
        Dim f(m - 1), bk(m - 1), x(m - 1) As Double
        f(0) = 1 / A(0, 0) : bk(0) = f(0) : x(0) = B(0, 0) / A(0, 0)
        For n = 1 To m - 1
            Dim ef As Double = 0, eb As Double = 0, ex As Double = 0
            For i = 0 To n - 1
                ef += A(n, i) * f(i)
                eb += A(0, i + 1) * bk(i)
                ex += A(n, i) * x(i)
            Next
            Dim d As Double = 1 - ef * eb
            If d = 0 Then DispContant("Toeplitz矩阵的主子式为0，无法用Levinson递推求解") : Return False
            Dim f2(n), bk2(n) As Double
            For i = 0 To n
                Dim fi As Double = If(i < n, f(i), 0), bi As Double = If(i > 0, bk(i - 1), 0)
                f2(i) = (fi - ef * bi) / d
                bk2(i) = (bi - eb * fi) / d
            Next
            For i = 0 To n
                f(i) = f2(i) : bk(i) = bk2(i)
                x(i) += (B(n, 0) - ex) * bk(i)
            Next
        Next
        ReDim re(m - 1, 0)
        For i = 0 To m - 1
            re(i, 0) = x(i)
        Next
        Return True
    End Function

    ''' <summary>
    ''' Quadratic form x'Ax of a symmetric A to its standard form by an orthogonal change x = Q y: re
    ''' gets Q, and the standard form is shown.
    ''' </summary>
    Private Function Quadratic(ByVal A(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Boolean
        Dim d(,) As Double = Nothing
        If Not Run_Function.Math_Matrix_EigSym(A, m, 14, d, re) Then DispContant("二次型的矩阵必须是对称方阵") : Return False
        Dim f As String = ""
        For i As Integer = 0 To m - 1
            f &= If(i > 0 And d(i, 0) >= 0, "+", "") & d(i, 0).ToString & "*y" & (i + 1).ToString & "^2"
        Next
        DispContant("标准形: f=" & f)
        Return True
    End Function
End Class
