Public Class LinearTests
    Private ReadOnly R As New ClassMatrix
    ' 对称正定, det = 24; A·[1,2,3] = [10,8,10]
    Private ReadOnly S3 As Double(,) = {{4, 3, 0}, {3, 4, -1}, {0, -1, 4}}
    Private ReadOnly b3 As Double(,) = {{10}, {8}, {10}}
    Private ReadOnly x3 As Double(,) = {{1}, {2}, {3}}

    Private Shared Sub Near(ByVal e(,) As Double, ByVal a(,) As Double, Optional ByVal tol As Double = 0.000000001)
        Assert.Equal(e.GetLength(0), a.GetLength(0))
        Assert.Equal(e.GetLength(1), a.GetLength(1))
        For i As Integer = 0 To e.GetLength(0) - 1
            For j As Integer = 0 To e.GetLength(1) - 1
                Assert.True(Math.Abs(e(i, j) - a(i, j)) <= tol, $"({i},{j}): expected {e(i, j)}, got {a(i, j)}")
            Next
        Next
    End Sub

    Private Function Mul(ByVal a(,) As Double, ByVal b(,) As Double) As Double(,)
        Dim re(,) As Double = Nothing
        Assert.True(R.Math_Matrix_Mul(a, b, b.GetLength(0), re))
        Return re
    End Function

    Private Function Tr(ByVal a(,) As Double) As Double(,)
        Dim re(,) As Double = Nothing
        R.Math_Matrix_T(a, a.GetLength(1), re)
        Return re
    End Function

    Private Shared Function Eye(ByVal n As Integer) As Double(,)
        Dim e(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            e(i, i) = 1
        Next
        Return e
    End Function

    <Fact>
    Public Sub ProductsTransposeKroneckerAndSums()
        Dim re(,) As Double = Nothing
        Assert.False(R.Math_Matrix_Mul(New Double(,) {{1, 2}}, New Double(,) {{1, 2}}, 1, re))
        Near(New Double(,) {{19, 22}, {43, 50}}, Mul(New Double(,) {{1, 2}, {3, 4}}, New Double(,) {{5, 6}, {7, 8}}))
        Near(New Double(,) {{1, 4}, {2, 5}, {3, 6}}, Tr(New Double(,) {{1, 2, 3}, {4, 5, 6}}))
        Assert.Equal(4, R.Math_Matrix_Kronecker(New Double(,) {{1, 2}}, New Double(,) {{0, 1}, {1, 0}, {2, 2}, {3, 3}}, 1, 4, re))
        Near(New Double(,) {{0, 1, 0, 2}, {1, 0, 2, 0}, {2, 2, 4, 4}, {3, 3, 6, 6}}, re)
        Assert.Equal(12.0, R.Math_Matrix_Trace(S3, 3))
        ' 初等对称多项式: e2(1,2,3) = 11, e3 = 6; k 越界返回 0
        Dim v(,) As Double = {{1, 2, 3}}
        Assert.Equal(11.0, R.Math_MulSum(v, 1, 2))
        Assert.Equal(6.0, R.Math_MulSum(v, 1, 3))
        Assert.Equal(0.0, R.Math_MulSum(v, 1, 4))
    End Sub

    <Fact>
    Public Sub DeterminantsInversesAndAdjugate()
        Dim sing(,) As Double = {{1, 2, 3}, {4, 5, 6}, {7, 8, 9}}
        Assert.Equal(24.0, R.Math_Matrix_Det(S3, 3), 10)
        Assert.Equal(24.0, R.Math_Matrix_Det2(S3, 3), 10)
        Assert.Equal(0.0, R.Math_Matrix_Det(sing, 3))
        Assert.Equal(0.0, R.Math_Matrix_Det2(sing, 3))
        Assert.Equal(-2.0, R.Math_Matrix_Det(New Double(,) {{0, 1}, {2, 0}}, 2), 12)
        Dim re(2, 2) As Double
        Assert.True(R.Math_Matrix_Inv2(S3, re, 3)) : Near(Eye(3), Mul(S3, re))
        Assert.True(R.Math_Matrix_Inv_QR(S3, re)) : Near(Eye(3), Mul(S3, re))
        Assert.True(R.Math_MatrixInv(S3, re, 2)) : Near(Eye(3), Mul(S3, re))
        Assert.False(R.Math_Matrix_Inv2(sing, re, 3))
        Assert.False(R.Math_Matrix_Inv_QR(sing, re))
        Assert.False(R.Math_MatrixInv(sing, re, 2))
        ' adj(A) = det(A)·A^-1, and exists for a singular matrix too
        Dim adj(,) As Double = Nothing
        Assert.True(R.Math_Matrix_Adj(S3, 3, adj))
        Near(New Double(,) {{24, 0, 0}, {0, 24, 0}, {0, 0, 24}}, Mul(S3, adj))
        Assert.True(R.Math_Matrix_Adj(New Double(,) {{1, 2}, {2, 4}}, 2, adj))
        Near(New Double(,) {{4, -2}, {-2, 1}}, adj)
    End Sub

    <Fact>
    Public Sub LuFamilyPivotsOnlyWhenAsked()
        Dim L(,) As Double = Nothing, U(,) As Double = Nothing, P(,) As Double = Nothing, Q(,) As Double = Nothing
        Dim z(,) As Double = {{0, 1, 2}, {1, 1, 1}, {2, 1, 5}}
        Assert.False(R.Math_Matrix_LU(z, 3, L, U))
        Assert.True(R.Math_Matrix_LU(S3, 3, L, U))
        Near(S3, Mul(L, U)) : Assert.Equal(1.0, L(2, 2)) : Assert.Equal(0.0, L(0, 2)) : Assert.Equal(0.0, U(2, 0))
        Assert.True(R.Math_Matrix_LU2(S3, 3, L, U))
        Near(S3, Mul(L, U)) : Assert.Equal(1.0, U(1, 1), 12) : Assert.Equal(4.0, L(0, 0), 12)
        Assert.True(R.Math_Matrix_LUP(z, L, P, U, 2, False))
        Near(Mul(P, z), Mul(L, U)) : Assert.Equal(1.0, P(0, 2)) ' 第一列最大元在第 3 行
        Assert.True(R.Math_Matrix_LUP(z, L, P, U, 2, True))
        Near(Mul(P, z), Mul(L, U)) : Assert.Equal(1.0, U(1, 1), 12)
        Assert.True(R.Math_Matrix_LUPQ(z, L, U, Q, P, 2, False))
        Near(Mul(Mul(P, z), Q), Mul(L, U)) : Assert.Equal(5.0, U(0, 0))
        Assert.False(R.Math_Matrix_LUP(New Double(,) {{1, 2}, {2, 4}}, L, P, U, 1, False))
        Assert.False(R.Math_Matrix_LUPQ(New Double(,) {{1, 2}, {2, 4}}, L, U, Q, P, 1, True))
    End Sub

    <Fact>
    Public Sub QrCholeskyAndSimilarityReductions()
        Dim Q(,) As Double = Nothing, Rr(,) As Double = Nothing
        Assert.False(R.Math_Matrix_QR(New Double(,) {{1, 2}, {2, 4}}, Q, Rr))
        Assert.True(R.Math_Matrix_QR(S3, Q, Rr))
        Near(S3, Mul(Q, Rr)) : Near(Eye(3), Mul(Tr(Q), Q)) : Assert.Equal(0.0, Rr(2, 0))
        Dim A34(,) As Double = {{1, 2, 3, 4}, {2, 0, 1, 1}, {0, 1, 1, 2}}, m As Integer = 4, n As Integer
        Assert.True(R.Math_Matrix_QR22(A34, Q, Rr, m, n))
        Assert.Equal(3, m) : Assert.Equal(4, n)
        Near(A34, Mul(Q, Rr)) : Near(Eye(3), Mul(Q, Tr(Q))) : Assert.Equal(0.0, Rr(2, 1))
        Dim re(,) As Double = Nothing
        Assert.True(R.Math_Matrix_Schmidt(S3, re)) : Near(Eye(3), Mul(Tr(re), re))
        Assert.False(R.Math_Matrix_Schmidt(A34, re))
        Assert.True(R.Math_Matrix_LLt(S3, re, False))
        Near(S3, Mul(re, Tr(re))) : Assert.Equal(0.0, re(0, 1))
        Assert.True(R.Math_Matrix_LLt(S3, re, True)) : Near(S3, Mul(Tr(re), re))
        Assert.False(R.Math_Matrix_LLt(New Double(,) {{1, 2}, {2, 1}}, re, False))
        Assert.Equal(1, R.Math_Matrix_SPD(S3))
        Assert.Equal(0, R.Math_Matrix_SPD(New Double(,) {{1, 2}, {2, 1}}))
        Assert.Equal(-1, R.Math_Matrix_SPD(New Double(,) {{1, 2}, {0, 1}}))
        ' Hessenberg / 三对角: 正交相似, 迹与 Frobenius 范数不变, 下方为 0
        Dim G(,) As Double = {{4, 1, 2, 3}, {1, 3, 0, 1}, {2, 0, 2, 1}, {3, 1, 1, 5}}
        R.Math_Matrix_Hessenberg(New Double(,) {{1, 2, 3, 4}, {5, 6, 7, 8}, {2, 1, 0, 3}, {1, 1, 2, 2}}, 4, re)
        Assert.Equal(0.0, re(2, 0)) : Assert.Equal(0.0, re(3, 1)) : Assert.Equal(9.0, R.Math_Matrix_Trace(re, 4), 10)
        Assert.True(R.Math_Matrix_SymTridMatrix(G, 4, False, re))
        Assert.Equal(0.0, re(0, 2)) : Assert.Equal(0.0, re(3, 0)) : Assert.Equal(re(1, 0), re(0, 1))
        Assert.Equal(14.0, R.Math_Matrix_Trace(re, 4), 10)
        Assert.Equal(G.Cast(Of Double).Sum(Function(x) x * x), re.Cast(Of Double).Sum(Function(x) x * x), 9)
        Assert.False(R.Math_Matrix_SymTridMatrix(New Double(,) {{1, 2}, {0, 1}}, 2, False, re))
    End Sub

    <Fact>
    Public Sub DirectSolversAndTheirFailureCodes()
        Dim re(,) As Double = Nothing
        Assert.True(R.Math_Matrix_Cramer(S3, b3, 3, re)) : Near(x3, re)
        Assert.True(R.Math_Matrix_Cramer2(S3, b3, 3, re)) : Near(x3, re)
        Assert.False(R.Math_Matrix_Cramer(New Double(,) {{1, 2}, {2, 4}}, New Double(,) {{1}, {2}}, 2, re))
        Assert.False(R.Math_Matrix_Cramer2(S3, New Double(,) {{1}, {2}}, 3, re))
        Assert.Equal(1, R.Math_Matrix_Cholesky(S3, b3, re)) : Near(x3, re)
        Assert.Equal(1, R.Math_Matrix_Cholesky2(S3, b3, re, False)) : Near(x3, re)
        For Each f As Func(Of Double(,), Double(,), Integer) In {
                Function(a, b) R.Math_Matrix_Cholesky(a, b, re), Function(a, b) R.Math_Matrix_Cholesky2(a, b, re, False)}
            Assert.Equal(0, f(S3, New Double(,) {{1}, {2}}))
            Assert.Equal(-1, f(New Double(,) {{1, 2}, {0, 1}}, New Double(,) {{1}, {2}}))
            Assert.Equal(-3, f(New Double(,) {{1, 2}, {2, 1}}, New Double(,) {{1}, {2}}))
        Next
        ' div: A·B^-1 和 A^-1·B
        Dim X(,) As Double = {{1, 2, 3}, {0, 1, 1}}
        Assert.Equal(2, R.Math_Matrix_Div(Mul(X, S3), S3, 2, 3, re, True)) : Near(X, re)
        Assert.Equal(3, R.Math_Matrix_Div(S3, b3, 3, 3, re, False)) : Near(x3, re)
        Assert.Equal(0, R.Math_Matrix_Div(S3, X, 3, 2, re, False))
        Assert.Equal(0, R.Math_Matrix_Div(X, New Double(,) {{1, 2, 3}, {4, 5, 6}, {7, 8, 9}}, 2, 3, re, True))
        Assert.NotNull(R.Math_Matrix_SolveSVD(S3, b3, 3)) : Near(x3, R.Math_Matrix_SolveSVD(S3, b3, 3))
        Assert.Null(R.Math_Matrix_SolveSVD(New Double(,) {{1, 2}, {2, 4}}, New Double(,) {{1}, {2}}, 2))
        Assert.True(R.Math_Matrix_BandWidthSolve(S3, b3, 3, 10, re)) : Near(x3, re)
        Assert.False(R.Math_Matrix_BandWidthSolve(New Double(,) {{0, 1}, {1, 0}}, New Double(,) {{1}, {2}}, 2, 10, re))
    End Sub

    <Fact>
    Public Sub GaussGivesParticularSolutionAndNullSpace()
        Near(x3, R.Math_Matrix_Div_Gauss(S3, b3, False))
        Dim sing(,) As Double = {{1, 2}, {2, 4}}
        ' 齐次方程只给零空间基: x + 2y = 0 的基为 [-2, 1]
        Near(New Double(,) {{-2}, {1}}, R.Math_Matrix_Div_Gauss(sing, New Double(1, 0) {}, False))
        ' 相容的奇异方程: 特解在前, 零空间基在后; onlyParticular 只给特解
        Near(New Double(,) {{1, -2}, {0, 1}}, R.Math_Matrix_Div_Gauss(sing, New Double(,) {{1}, {2}}, False))
        Near(New Double(,) {{1}, {0}}, R.Math_Matrix_Div_Gauss(sing, New Double(,) {{1}, {2}}, True))
        Assert.Null(R.Math_Matrix_Div_Gauss(sing, New Double(,) {{1}, {3}}, False))
        ' 超定而相容的方程组
        Near(New Double(,) {{1}, {2}}, R.Math_Matrix_Div_Gauss(New Double(,) {{1, 0}, {0, 1}, {1, 1}}, New Double(,) {{1}, {2}, {3}}, False))
    End Sub

    <Fact>
    Public Sub LeastSquaresBandedAndIterativeSolvers()
        ' 直线拟合 y = a + b t 过 (0,1),(1,3),(2,4): 法方程给出 a = 7/6, b = 3/2
        Dim A(,) As Double = {{1, 0}, {1, 1}, {1, 2}}, y(,) As Double = {{1}, {3}, {4}}, re(,) As Double = Nothing
        Dim ls(,) As Double = {{7.0 / 6}, {1.5}}
        Assert.True(R.Math_Matrix_Cramer22(A, y, 3, re)) : Near(ls, re)
        Assert.True(R.Math_Matrix_GolubSolve(A, 3, y, 0.000000000001, re)) : Near(ls, re)
        Assert.False(R.Math_Matrix_Cramer22(New Double(,) {{1, 2}, {2, 4}, {3, 6}}, y, 3, re))
        Assert.False(R.Math_Matrix_GolubSolve(New Double(,) {{1, 2}, {2, 4}, {3, 6}}, 3, y, 0.000000000001, re))
        ' 三对角存储 (下, 主, 上) 的 S3
        Dim T(,) As Double = {{0, 4, 3}, {3, 4, -1}, {-1, 4, 0}}
        Assert.True(R.Math_Matrix_Sparse_3DiagSolve(T, b3, 3, re)) : Near(x3, re)
        Assert.False(R.Math_Matrix_Sparse_3DiagSolve(New Double(,) {{1, 4, 3}, {3, 4, -1}, {-1, 4, 0}}, b3, 3, re))
        Dim x(2, 0) As Double
        Assert.Equal(1, R.Math_DiagSolve(T, b3, x)) : Near(x3, x)
        Assert.Equal(-1, R.Math_DiagSolve(New Double(,) {{4, 3}, {3, 4}, {4, 0}}, b3, x))
        Assert.Equal(-1, R.Math_DiagSolve(New Double(,) {{1, 4, 3}, {3, 4, -1}, {-1, 4, 0}}, b3, x))
        Assert.Equal(-2, R.Math_DiagSolve(New Double(,) {{0, 0, 4, 3, 0}, {0, 3, 4, -1, 0}, {0, -1, 4, 0, 0}}, b3, x))
        Assert.Equal(0, R.Math_DiagSolve(New Double(,) {{0, 1, 1}, {1, 1, 0}, {1, 1, 0}}, b3, x))
        Near(x3, R.Math_Matrix_SOR(S3, 3, b3, 1.2, 1000, 0.000000000001), 0.0000000001)
        Assert.Null(R.Math_Matrix_SOR(New Double(,) {{0, 1}, {1, 2}}, 2, New Double(,) {{1}, {1}}, 1, 100, 0.000001))
    End Sub

    <Fact>
    Public Sub GeneralEigenvaluesAndSchurForm()
        Dim re(,) As Double = Nothing
        Assert.True(R.Math_Matrix_EigenValue(New Double(,) {{0, -1}, {1, 0}}, 2, 400, 7, re, False))
        Near(New Double(,) {{0, -1}, {0, 1}}, re)
        Assert.False(R.Math_Matrix_EigenValue(New Double(,) {{1, 2, 3}}, 3, 400, 7, re, False))
        ' 非对称 5 阶阵: 特征值之和为迹, 之积为行列式; 按实部升序
        Dim G(,) As Double = {{2, -1, 0, 3, 1}, {1, 4, 2, 0, -2}, {0, 3, -1, 1, 1}, {5, 0, 1, 2, 0}, {1, 1, 1, 1, 3}}
        Assert.True(R.Math_Matrix_EigenValue(G, 5, 400, 12, re, False))
        Dim sr As Double = 0, pr As New Numerics.Complex(1, 0)
        For i As Integer = 0 To 4
            sr += re(i, 0) : pr *= New Numerics.Complex(re(i, 0), re(i, 1))
            If i > 0 Then Assert.True(re(i, 0) >= re(i - 1, 0))
        Next
        Assert.Equal(10.0, sr, 8)
        Assert.Equal(R.Math_Matrix_Det(G, 5), pr.Real, 6) : Assert.Equal(0.0, pr.Imaginary, 6)
        ' 伴随阵 (已是 Hessenberg): x^2 - 3x + 2 的根 1, 2, 末列为 0 的阵把 0 留在最后
        Assert.True(R.Math_Matrix_EigenValue(New Double(,) {{3, -2, 0}, {1, 0, 0}, {0, 1, 0}}, 3, 400, 7, re, True))
        Assert.Equal(0.0, re(2, 0)) : Assert.Equal(3.0, re(0, 0) + re(1, 0), 9) : Assert.Equal(2.0, re(0, 0) * re(1, 0), 9)
        ' Schur 形: 拟上三角, 与 G 正交相似
        Assert.True(R.Math_Matrix_Schur(G, 5, 100, 12, re, False))
        For i As Integer = 2 To 4
            For j As Integer = 0 To i - 2
                Assert.Equal(0.0, re(i, j))
            Next
        Next
        Assert.Equal(10.0, R.Math_Matrix_Trace(re, 5), 8)
        Assert.Equal(G.Cast(Of Double).Sum(Function(v) v * v), re.Cast(Of Double).Sum(Function(v) v * v), 6)
    End Sub

    <Fact>
    Public Sub SymmetricEigenpairsEigenvectorsAndMatrixFunctions()
        Dim d(,) As Double = Nothing, v(,) As Double = New Double(0, 0) {}
        Assert.True(R.Math_Matrix_EigSym(New Double(,) {{2, 1}, {1, 2}}, 2, 7, d, Nothing))
        Near(New Double(,) {{1}, {3}}, d)
        Assert.True(R.Math_Matrix_EigSym(S3, 3, 12, d, v))
        For k As Integer = 0 To 2
            Dim col(,) As Double = {{v(0, k)}, {v(1, k)}, {v(2, k)}}
            Near(New Double(,) {{d(k, 0) * v(0, k)}, {d(k, 0) * v(1, k)}, {d(k, 0) * v(2, k)}}, Mul(S3, col), 0.00000001)
        Next
        Assert.False(R.Math_Matrix_EigSym(New Double(,) {{1, 2}, {0, 1}}, 2, 7, d, Nothing))
        Dim re(,) As Double = Nothing, s As Double = Math.Sqrt(0.5)
        Assert.True(R.Math_Matrix_EigTor(New Double(,) {{2, 1}, {1, 2}}, 2, 3, re))
        Near(New Double(,) {{s}, {s}}, re)
        Assert.False(R.Math_Matrix_EigTor(New Double(,) {{2, 1}, {1, 2}}, 2, 5, re))
        ' e^A: 旋转生成元给出 cos/sin, 对角阵给出 e^d
        R.Expm(New Double(,) {{0, 1}, {-1, 0}}, 2, re)
        Near(New Double(,) {{Math.Cos(1), Math.Sin(1)}, {-Math.Sin(1), Math.Cos(1)}}, re, 0.000000000001)
        R.Expm(New Double(,) {{1, 0}, {0, 5}}, 2, re)
        Near(New Double(,) {{Math.E, 0}, {0, Math.Exp(5)}}, re, 0.00000001)
        Assert.Equal(1, R.Math_Matrix_Sqrt(New Double(,) {{4, 0}, {0, 9}}, 2, re)) : Near(New Double(,) {{2, 0}, {0, 3}}, re)
        Assert.Equal(1, R.Math_Matrix_Sqrt(New Double(,) {{1, 2}, {0, 4}}, 2, re)) : Near(New Double(,) {{1, 2}, {0, 4}}, Mul(re, re))
        Assert.Equal(-1, R.Math_Matrix_Sqrt(New Double(,) {{-1, 0}, {0, 1}}, 2, re))
        Assert.Equal(-1, R.Math_Matrix_Sqrt(New Double(,) {{-1, 1}, {0, -2}}, 2, re))
    End Sub

    <Fact>
    Public Sub SingularValuesRankPseudoInverseAndConditionNumbers()
        Dim re(,) As Double = New Double(0, 0) {}
        Assert.Equal(2, R.Math_Matrix_Svd(New Double(,) {{3, 0}, {0, -4}, {0, 0}}, 3, re))
        Near(New Double(,) {{4}, {3}}, re)
        Assert.Equal(0, R.Math_Matrix_Svd(New Double(1, 1) {}, 2, re))
        Dim sing(,) As Double = {{1, 2, 3}, {4, 5, 6}, {7, 8, 9}}
        Assert.Equal(2, R.Math_Matrix_Rank(sing, -1))
        Assert.Equal(3, R.Math_Matrix_Rank(S3, 10))
        Assert.Equal(1, R.Math_Matrix_Rank(New Double(,) {{1, 0}, {0, 0.001}}, 2))
        ' A = U·S·V
        Dim A23(,) As Double = {{3, 2, 2}, {2, 3, -2}}, U(,) As Double = Nothing, S(,) As Double = Nothing, V(,) As Double = Nothing, k, m, n As Integer
        Assert.True(R.Math_Matrix_SvdSplit(A23, 2, V, k, S, m, U, n))
        Near(A23, Mul(Mul(U, S), V)) : Near(Eye(3), Mul(V, Tr(V))) : Near(Eye(2), Mul(U, Tr(U)))
        Assert.Equal(5.0, S(0, 0), 10) : Assert.Equal(3.0, S(1, 1), 10)
        ' 广义逆满足 A P A = A, P A P = P; 大容差把小奇异值当作 0
        Assert.Equal(3, R.Math_Matrix_Pinv(sing, re))
        Near(sing, Mul(Mul(sing, re), sing)) : Near(re, Mul(Mul(re, sing), re))
        Assert.Equal(3, R.Math_Matrix_Pinv2(New Double(,) {{2, 0, 0}, {0, 0.01, 0}}, 0.1, 2, re))
        Near(New Double(,) {{0.5, 0}, {0, 0}, {0, 0}}, re)
        Assert.Equal(10.0, R.Math_Matrix_Cond(New Double(,) {{1, 0}, {0, 10}}, 2), 10)
        Assert.Equal(0.0, R.Math_Matrix_Cond(sing, 3))
        Assert.Equal(10.0, R.Math_Matrix_Spectral_norm_Cond(New Double(,) {{0, 10}, {1, 0}}, 2), 10)
        Assert.Equal(Double.PositiveInfinity, R.Math_Matrix_Spectral_norm_Cond(sing, 3))
        Assert.Equal(2, R.Math_Matrix_Orth(New Double(,) {{1, 1}, {1, 1}}, 2, re))
        Assert.Equal(1, re.GetLength(1)) : Assert.Equal(0.5, re(0, 0) * re(1, 0), 12)
        Assert.Equal(0, R.Math_Matrix_Orth(New Double(1, 1) {}, 2, re))
    End Sub

    <Fact>
    Public Sub PolarDecompositionsAndStatistics()
        Dim F(,) As Double = {{1, 2}, {0, 3}}, Rt(,) As Double = Nothing, P(,) As Double = Nothing
        Assert.True(R.Math_Matrix_RU(F, 2, Rt, P))
        Near(F, Mul(Rt, P)) : Near(Eye(2), Mul(Tr(Rt), Rt)) : Assert.Equal(P(0, 1), P(1, 0), 12)
        Assert.Equal(1, R.Math_Matrix_SPD(P))
        Assert.True(R.Math_Matrix_VR(F, 2, P, Rt))
        Near(F, Mul(P, Rt)) : Assert.Equal(1, R.Math_Matrix_SPD(P))
        Assert.False(R.Math_Matrix_RU(New Double(,) {{1, 2}, {2, 4}}, 2, Rt, P))
        Assert.False(R.Math_Matrix_VR(New Double(,) {{1, 2}, {2, 4}}, 2, P, Rt))
        ' 散布矩阵: 偏差 (-2,-2),(0,0),(2,2)
        Dim X(,) As Double = {{1, 2}, {3, 4}, {5, 6}}, re(,) As Double = Nothing
        Assert.Equal(2, R.Math_Matrix_Scatter(X, 3, re)) : Near(New Double(,) {{8, 8}, {8, 8}}, re)
        Near(New Double(,) {{5, 6}}, R.Math_Matrix_PeakValue(X, 3, True))
        Near(New Double(,) {{1, 2}}, R.Math_Matrix_PeakValue(New Double(,) {{3, 2}, {1, 7}, {5, 6}}, 3, False))
        ' PCA: 点落在 y = x 上, 第 1 主轴为 ±(1,1)/√2, 得分为 ±(-2√2, 0, 2√2)
        Dim U0(,) As Double = Nothing, V0(,) As Double = Nothing
        Assert.True(R.Math_Matrix_PCA(X, U0, V0, 1))
        Assert.Equal(1, U0.GetLength(1)) : Assert.Equal(0.5, U0(0, 0) * U0(1, 0), 12)
        Assert.Equal(8.0, V0(0, 0) * V0(0, 0), 10) : Assert.Equal(0.0, V0(1, 0), 10) : Assert.Equal(-V0(0, 0), V0(2, 0), 10)
        Assert.True(R.Math_Matrix_PCA(X, U0, V0, 0)) : Assert.Equal(2, V0.GetLength(1))
        Assert.False(R.Math_Matrix_PCA(New Double(,) {{1, 2}}, U0, V0, 1))
    End Sub
End Class
