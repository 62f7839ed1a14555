Public Class FitTests
    Private ReadOnly Cm As New ClassMatrix

    Private Shared Function Nums(ByVal s As String) As Double()
        Return s.Split(","c).Select(Function(t) CDbl(t)).ToArray
    End Function

    <Fact>
    Public Sub RootFindersConvergeAndReportFailure()
        Assert.Equal(2.0945514815423265, Nums(Cm.SolveRootNewton("x^3-2*x-5", "x", "2", "1e-12", "100", "3"))(0), 9)
        Assert.Equal(0.7390851332151607, Nums(Cm.SolveRootSteffensen("cos(x)-x", "x", "0.5", "1e-12", "100"))(0), 9)
        Assert.Equal("", Cm.SolveRootNewton("x^2+1", "x", "0", "1e-12", "50", "2"))
        Assert.Equal("", Cm.SolveRootNewton("x^^2", "x", "1", "1e-12", "50", "2"))
        Assert.Equal("", Cm.SolveRootSteffensen("x-1", "x", "abc", "1e-12", "50"))
    End Sub

    <Fact>
    Public Sub NonlinearSystemSolversAgreeOnCircleAndLine()
        Dim eqs = {"x^2+y^2-4", "x-y"}, vars = {"x", "y"}, r2 = Math.Sqrt(2)
        Dim m = Cm.NonLinerSolve(eqs, vars, {"1", "1"}, "0.00001", "0.01", 100)
        Assert.Equal(r2, m(0, 0), 4) : Assert.Equal(r2, m(0, 1), 4)
        ' 方程少于未知数: 取最小范数修正
        Dim u = Cm.NonLinerSolve({"x+y-2"}, vars, {"0", "0"}, "0.00001", "0.01", 100)
        Assert.Equal(1, u(0, 0), 6) : Assert.Equal(1, u(0, 1), 6)
        Assert.Null(Cm.NonLinerSolve({"x+"}, vars, {"1", "1"}, "0.00001", "0.01", 100))
        Dim runs = {Cm.nonlin_LM(eqs, vars, {1, 0.5}, {0, 0}, 1.0E-12, 200),
                    Cm.NonLinerSolve_LM(eqs, vars, {1, 1}, {1, 0.5}, 2.5, 1.0E-12, 200, False),
                    Cm.nonlin_BFS_BSM(eqs, vars, {1, 0.5}, 1.0E-10, 500, 0),
                    Cm.nonlin_BFS_BSM(eqs, vars, {1, 0.5}, 1.0E-10, 500, 1),
                    Cm.nonlin_BFS_BSM(eqs, vars, {1, 0.5}, 1.0E-10, 500, -1)}
        For Each s In runs
            Dim v = Nums(s)
            Assert.Equal(3, v.Length)
            Assert.Equal(r2, v(0), 5) : Assert.Equal(r2, v(1), 5)
            Assert.True(v(2) < 0.00001)
        Next
        Assert.Equal("", Cm.nonlin_LM({"x*"}, vars, {1, 1}, {0, 0}, 1.0E-12, 10))
    End Sub

    <Fact>
    Public Sub DirectSearchAndPenaltyFindConstrainedMinimum()
        Dim r = Nums(Cm.Rosenbrock("(x-1)^2+(y-2)^2+1", {"x", "y"}, {0, 0}, 3, -0.5, 1.0E-10, 5000))
        Assert.Equal(3, r.Length)
        Assert.Equal(1, r(0), 5) : Assert.Equal(2, r(1), 5) : Assert.Equal(1, r(2), 8)
        ' min x²+y², x+y>=2 → (1,1), f=2
        Dim p = Nums(Cm.PenaltyFunction("x^2+y^2", {"x", "y"}, {3, -1}, 3, -0.5, 1.0E-10, 5000, 1, 10, 30, 1.0E-8, {"x+y>=2"}))
        Assert.Equal(1, p(0), 3) : Assert.Equal(1, p(1), 3) : Assert.Equal(2, p(2), 3)
        ' 等式约束与无运算符(g<=0)
        Dim q = Nums(Cm.PenaltyFunction("(x-3)^2+(y-3)^2", {"x", "y"}, {0, 0}, 3, -0.5, 1.0E-10, 5000, 1, 10, 30, 1.0E-8, {"x=1", "y-2"}))
        Assert.Equal(1, q(0), 3) : Assert.Equal(2, q(1), 3)
        Assert.Equal("", Cm.Rosenbrock("x+", {"x"}, {0}, 3, -0.5, 1.0E-6, 10))
    End Sub

    <Fact>
    Public Sub FormulaFitsRecoverExponentialParameters()
        Dim xs = Enumerable.Range(0, 8).Select(Function(i) i * 0.25).ToArray
        Dim X(7, 0), D(7, 1), y(7) As Double
        For i = 0 To 7
            X(i, 0) = xs(i) : y(i) = 2 * Math.Exp(0.7 * xs(i)) : D(i, 0) = xs(i) : D(i, 1) = y(i)
        Next
        Dim nr = Nums(Cm.NewtonRapsonFit("a*exp(b*x)", {"x"}, X, y, {"a", "b"}, {1.5, 0.5}, 1.0E-12, 100, {0, 0}))
        Assert.Equal(2, nr(0), 6) : Assert.Equal(0.7, nr(1), 6) : Assert.True(nr(2) < 1.0E-12)
        Dim lm = Nums(Cm.nlinFitLM("y-a*exp(b*x)", {"x", "y"}, D, {"a", "b"}, {1, 1}, {0, 0}, 1.0E-20, 500, 2.5))
        Assert.Equal(2, lm(0), 6) : Assert.Equal(0.7, lm(1), 6)
        Dim de = Nums(Cm.nlinFitDE("a*exp(b*x)", {"x"}, {"a", "b"}, {1, 1}, X, y, 0.6, 2000, 1.0E-16, 40, {5, 2}, {0, 0}))
        Assert.Equal(2, de(0), 3) : Assert.Equal(0.7, de(1), 3)
        Assert.Equal("", Cm.NewtonRapsonFit("a*exp(", {"x"}, X, y, {"a", "b"}, {1, 1}, 1.0E-12, 10, {0, 0}))
        ' 奇异法方程 (b 不出现) 无阻尼时失败
        Assert.Equal("", Cm.NewtonRapsonFit("a+0*b", {"x"}, X, y, {"a", "b"}, {1, 1}, 1.0E-12, 10, {0, 0}))
    End Sub

    <Fact>
    Public Sub LinearModelFitsAreExact()
        Dim n = 20, x(n - 1, 0), y(n - 1, 0), yr(n - 1, 0) As Double
        For i = 0 To n - 1
            x(i, 0) = i * 0.3
            y(i, 0) = 1 + 2 * Math.Cos(2 * Math.PI * x(i, 0) / 3) - 0.5 * Math.Sin(4 * Math.PI * x(i, 0) / 3)
            yr(i, 0) = (1 + 2 * x(i, 0)) / (1 + 0.5 * x(i, 0))
        Next
        Dim f = Cm.FourierSeriesFit(x, y, 3, 2)
        Assert.Equal(6, f.Length)
        Dim expect = {1, 2, 0, 0, -0.5}
        For j = 0 To 4
            Assert.Equal(expect(j), f(0, j), 9)
        Next
        Assert.True(f(0, 5) < 1.0E-18)
        Dim a(0, 1), b(0, 1) As Double
        Dim e = Cm.RationalFit(yr, x, a, b)
        Assert.Equal(1, a(0, 0), 8) : Assert.Equal(2, a(0, 1), 8) : Assert.Equal(1, b(0, 0)) : Assert.Equal(0.5, b(0, 1), 8)
        Assert.True(e < 1.0E-16)
        ' GM(1,1): x0(k)=x0(1)-b/a ... 对纯指数序列预测接近下一项
        Dim g = Cm.GrayForecast(New Double(,) {{10, 11, 12.1, 13.31, 14.641}})
        Assert.Equal(6, g.Length)
        Assert.Equal(10, g(0, 0))
        Assert.Equal(16.1051, g(0, 5), 1)
        Assert.True(Double.IsNaN(Cm.GrayForecast(New Double(,) {{1, 2}})(0, 2)))
    End Sub

    <Fact>
    Public Sub GaussianFitBothTypesAndFailureCode()
        Dim n = 25, x(n - 1, 0), y(n - 1, 0), y2(n - 1, 0) As Double
        For i = 0 To n - 1
            x(i, 0) = -3 + i * 0.25
            y(i, 0) = 3 * Math.Exp(-(x(i, 0) - 0.5) ^ 2 / (2 * 0.8 ^ 2))
            y2(i, 0) = y(i, 0) + 1
        Next
        Dim A(0, 0) As Double
        Assert.Equal(0, Cm.GaussionFit(y, x, A, Nothing, Nothing, 1))
        Assert.Equal(4, A.Length)
        Assert.Equal(3, A(0, 0), 6) : Assert.Equal(0.5, A(0, 1), 6) : Assert.Equal(0.8, A(0, 2), 6)
        Dim hi(3, 0), lo(3, 0) As Double
        Assert.Equal(0, Cm.GaussionFit(y2, x, A, hi, lo, 2))
        Assert.Equal(1, A(0, 0), 5) : Assert.Equal(3, A(0, 1), 5) : Assert.Equal(0.5, A(0, 2), 5) : Assert.Equal(0.8, A(0, 3), 5)
        ' 上下界把 y0 限制在 [2,5]
        hi = {{5}, {10}, {2}, {3}} : lo = {{2}, {0}, {-2}, {0.1}}
        Assert.Equal(0, Cm.GaussionFit(y2, x, A, hi, lo, 2))
        Assert.Equal(2, A(0, 0), 6)
        Assert.Equal(1, Cm.GaussionFit(New Double(,) {{1}, {2}}, New Double(,) {{0}, {1}}, A, Nothing, Nothing, 1))
    End Sub

    <Fact>
    Public Sub GeometricFitsRecoverEllipseEllipsoidAndCylinder()
        Dim n = 24, X(n - 1), Y(n - 1), Z(n - 1) As Double, th = 0.4
        For i = 0 To n - 1
            Dim t = 2 * Math.PI * i / n
            X(i) = 1 + 3 * Math.Cos(t) * Math.Cos(th) - 2 * Math.Sin(t) * Math.Sin(th)
            Y(i) = -2 + 3 * Math.Cos(t) * Math.Sin(th) + 2 * Math.Sin(t) * Math.Cos(th)
        Next
        Dim R(,) As Double = Nothing
        Assert.True(Cm.EllipseFit(X, Y, Nothing, R) < 1.0E-18)
        Dim expect = {1, -2, 3, 2}
        For j = 0 To 3
            Assert.Equal(expect(j), R(0, j), 8)
        Next
        Assert.Equal(th, (R(0, 4) + 2 * Math.PI) Mod Math.PI, 8)
        Dim m = 0, Xs(59), Ys(59), Zs(59) As Double
        For i = 0 To 5
            For j = 0 To 9
                Dim u = Math.PI * (i + 0.5) / 6, v = 2 * Math.PI * j / 10
                Xs(m) = 1 + 4 * Math.Sin(u) * Math.Cos(v) : Ys(m) = 2 * Math.Sin(u) * Math.Sin(v) : Zs(m) = -1 + 3 * Math.Cos(u) : m += 1
            Next
        Next
        Assert.True(Cm.EllipseFit(Xs, Ys, Zs, R) < 1.0E-18)
        Dim e3 = {1, 0, -1, 4, 3, 2}
        For j = 0 To 5
            Assert.Equal(e3(j), R(0, j), 8)
        Next
        ' 轴 x = 0.2z + 1, y = -0.1z + 2, 半径 1.5
        Dim dir = {0.2, -0.1, 1.0}, nn = Math.Sqrt(1.05), cx(39), cy(39), cz(39) As Double
        Dim e1 = {1 / Math.Sqrt(1.04), 0, -0.2 / Math.Sqrt(1.04)}
        Dim e2 = {dir(1) * e1(2) - dir(2) * e1(1), dir(2) * e1(0) - dir(0) * e1(2), dir(0) * e1(1) - dir(1) * e1(0)}
        For i = 0 To 39
            Dim s = -2 + (i Mod 5), a = 2 * Math.PI * (i \ 5) / 8 + 0.1 * i
            For k = 0 To 2
                Dim p = If(k = 0, 1, If(k = 1, 2, 0)) + s * dir(k) + 1.5 * (Math.Cos(a) * e1(k) + Math.Sin(a) * e2(k) / nn)
                If k = 0 Then cx(i) = p Else If k = 1 Then cy(i) = p Else cz(i) = p
            Next
        Next
        Dim cyl(,) As Double = Nothing
        Assert.True(Cm.CylindricalSurfaceFit(cx, cy, cz, cyl) < 1.0E-16)
        Dim ce = {0.2, 1, -0.1, 2, 1.5}
        For j = 0 To 4
            Assert.Equal(ce(j), cyl(0, j), 6)
        Next
    End Sub

    <Fact>
    Public Sub SwarmFitsFindKnownCurves()
        Dim n = 40, x(n - 1), yF(n - 1, 0), yE(n - 1, 0), yP(n - 1, 0) As Double
        For i = 0 To n - 1
            x(i) = i * 0.2
            yF(i, 0) = 1 + 2 * Math.Sin(1.5 * x(i)) + 0.5 * Math.Cos(1.5 * x(i))
            yE(i, 0) = Math.Exp(0.5 * x(i) + 0.2) + 1
            yP(i, 0) = 0.5 + 2 * Math.Exp(-(x(i) - 3) ^ 2 / (2 * 0.5 ^ 2)) + 1 / (1 + ((x(i) - 6) / 0.7) ^ 2)
        Next
        Dim err = 1.0E-20, loops = 300, w = 1.2, K9 As Double, A0(0), B0(0) As Double
        Cm.FourierFitGA(x, yF, err, loops, 30, w, 2, 1, K9, A0, B0)
        Assert.Equal(1.5, w, 6) : Assert.Equal(1, K9, 6) : Assert.Equal(2, A0(0), 6) : Assert.Equal(0.5, B0(0), 6)
        Assert.True(err < 1.0E-12)
        Dim el = 3000, ee = 1.0E-16, b = {1.0}, c = {0.0}, d(0) As Double, fit As Double
        Cm.ExpFitGA(x, yE, el, ee, 60, b, {2.0}, {0.0}, c, {2.0}, {-2.0}, fit, d)
        Assert.Equal(0.5, b(0), 3) : Assert.Equal(0.2, c(0), 3) : Assert.Equal(1, d(0), 2)
        Assert.True(fit > 0.999999)
        Dim pl = 2000, bb = {2.5}, ec = {1.0}, v = {5.5}, h = {1.0}, pb0(0), pe0(0), off As Double
        Dim sse = Cm.MultiPeakFit(x, yP, 1, 1, pl, 1.0E-16, 40, bb, {4.0}, {2.0}, ec, {2.0}, {0.1}, v, {7.0}, {5.0}, h, {2.0}, {0.1}, pb0, pe0, off)
        Assert.True(sse < 0.000001)
        Assert.Equal(3, bb(0), 3) : Assert.Equal(0.5, ec(0), 3) : Assert.Equal(2, pb0(0), 3)
        Assert.Equal(6, v(0), 3) : Assert.Equal(0.7, h(0), 3) : Assert.Equal(1, pe0(0), 3) : Assert.Equal(0.5, off, 3)
        ' Weibull: k=2, r=1.5, X0=1, Y0=0.5, A=3
        Dim wx(n - 1, 0), wy(n - 1, 0) As Double
        For i = 0 To n - 1
            wx(i, 0) = x(i)
            Dim t = (x(i) - 1) / 1.5
            wy(i, 0) = 0.5 + If(t > 0, 3 * 2 / 1.5 * t * Math.Exp(-t * t), 0)
        Next
        Dim wb = Cm.WeibullFit(wx, wy, 5, 5, 0, 2, 0, 1, 60, 1500, 1.0E-14)
        Assert.Equal(6, wb.Length)
        Dim we = {2, 1.5, 1, 0.5, 3}
        For j = 0 To 4
            Assert.Equal(we(j), wb(0, j), 2)
        Next
    End Sub

    ' 与 LineProg 相同的表格: 约束行 + 松弛列, 初始基为松弛变量
    Private Shared Sub Tableau(ByVal A(,) As Double, ByVal b() As Double, ByRef T(,) As Double, ByRef inf() As Boolean, ByRef idx() As Integer)
        Dim m = b.Length, n = A.GetLength(1)
        ReDim T(m - 1, n + m - 1), inf(n + m - 1), idx(m - 1)
        For i = 0 To m - 1
            For j = 0 To n - 1
                T(i, j) = A(i, j)
            Next
            T(i, n + i) = 1 : idx(i) = n + i : inf(n + i) = True
        Next
        For j = 0 To n - 1
            inf(j) = True
        Next
    End Sub

    <Fact>
    Public Sub LinearProgrammingSolvesAndReportsEachReturnCode()
        Dim A = {{1.0, 0}, {0, 2.0}, {3.0, 2.0}}, b = {4.0, 12, 18}, T(,) As Double = Nothing, inf() As Boolean = Nothing, idx() As Integer = Nothing
        Tableau(A, b, T, inf, idx)
        Dim c = {3.0, 5, 0, 0, 0}, x(4), up(4), best As Double
        Assert.Equal(0, Cm.LinProgReg(c, T, b, x, inf, up, idx, best, 2, 4))
        Assert.Equal(36, best, 9) : Assert.Equal(2, x(0), 9) : Assert.Equal(6, x(1), 9)
        ' 有界列: x0 的上界 0 (boolInf False) 迫使 x0=0
        Dim inf2 = CType(inf.Clone, Boolean()) : inf2(0) = False
        Assert.Equal(0, Cm.LinProgReg(c, T, b, x, inf2, up, idx, best, 2, 4))
        Assert.Equal(30, best, 9) : Assert.Equal(0, x(0), 9)
        ' x0+x1 = -1 (负右端) 与 x>=0 矛盾
        Assert.Equal(-1, Cm.LinProgReg({1.0, 1}, {{1.0, 1}}, {-1.0}, x, {True, True}, {0.0, 0}, {0}, best, 0, 1))
        ' 只有 x0 - x1 <= 1: max x0 无界
        Tableau({{1.0, -1}}, {1.0}, T, inf, idx)
        Assert.Equal(1, Cm.LinProgReg({1.0, 0, 0}, T, {1.0}, x, inf, {0.0, 0, 0}, idx, best, 0, 2))
        ' 整数: max x0+x1, 2x0+2x1<=5 → LP 2.5, 整数 2; 要求 f>=3 时无解
        Tableau({{2.0, 2}}, {5.0}, T, inf, idx)
        Dim xi(2) As Double, isInt = {True, True, False}
        best = Double.NegativeInfinity
        Assert.Equal(0, Cm.LinProgRegInt({1.0, 1, 0}, T, {5.0}, xi, isInt, inf, {0.0, 0, 0}, idx, best, 0, 2))
        Assert.Equal(2, best, 9) : Assert.Equal(2, xi(0) + xi(1), 9)
        best = 3
        Assert.Equal(-1, Cm.LinProgRegInt({1.0, 1, 0}, T, {5.0}, xi, isInt, inf, {0.0, 0, 0}, idx, best, 0, 2))
        ' 不等式形式, 含一个等式行
        Dim xs(4) As Double
        Assert.True(Cm.LinProgSK({3.0, 5}, A, b, {False, False, False}, xs, best))
        Assert.Equal(36, best, 9)
        Assert.True(Cm.LinProgSK({3.0, 5}, A, {4.0, 12, 12}, {False, False, True}, xs, best))
        Assert.Equal(12, 3 * xs(0) + 2 * xs(1), 9) : Assert.Equal(30, best, 9)
        Assert.False(Cm.LinProgSK({1.0, 1}, {{1.0, 1}}, {-1.0}, {True}, xs, best))
    End Sub

    <Fact>
    Public Sub AssignmentFindsLeastCost()
        Dim arry(0, 2) As Double
        Dim cost = Cm.LinProgAssign({{4.0, 1, 3}, {2.0, 0, 5}, {3.0, 2, 2}}, arry)
        Assert.Equal(5, cost)
        Assert.Equal(New Double() {2, 1, 3}, {arry(0, 0), arry(0, 1), arry(0, 2)})
    End Sub
End Class
