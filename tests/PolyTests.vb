Public Class PolyTests
    Private ReadOnly Cm As New ClassMatrix

    Private Shared Function Row(ByVal ParamArray v() As Double) As Double(,)
        Dim r(0, v.Length - 1) As Double
        For i As Integer = 0 To v.Length - 1
            r(0, i) = v(i)
        Next
        Return r
    End Function

    Private Shared Function Col(ByVal ParamArray v() As Double) As Double(,)
        Dim r(v.Length - 1, 0) As Double
        For i As Integer = 0 To v.Length - 1
            r(i, 0) = v(i)
        Next
        Return r
    End Function

    Private Shared Sub Near(ByVal expected() As Double, ByVal actual As IEnumerable, Optional ByVal tol As Double = 0.000000001)
        Dim a() As Double = actual.Cast(Of Double).ToArray
        Assert.Equal(expected.Length, a.Length)
        For i As Integer = 0 To a.Length - 1
            Assert.True(Math.Abs(expected(i) - a(i)) <= tol, $"element {i}: expected {expected(i)}, got {a(i)}")
        Next
    End Sub

    Private Function PolyValue(ByVal n As Integer, ByVal r As Double, ByVal code As String, ByVal x As Double) As Double
        Cm.GetPoly(n, r, code, x, True)
        Return x
    End Function

    <Fact>
    Public Sub GetPolyWritesTextAndLegendreCoefficients()
        Dim v As Double = 0
        Assert.Equal("1.5*x^2-0.5", Cm.GetPoly(2, 1, "2", v, False))
        Assert.Equal("8*x^3-12*x", Cm.GetPoly(3, 1, "7", v, False))
        Assert.Equal("x^3+3*x^2+x", Cm.GetPoly(3, 1, "12", v, False))      ' Touchard: Stirling numbers S(3,k)
        Assert.Equal("2*x^2+4*x+1", Cm.GetPoly(2, 1, "10", v, False))      ' rook polynomial of a 2x2 board
        Assert.Equal("-4*x^2+4*x", Cm.GetPoly(2, 1, "11", v, False))       ' spread S2 = 4x(1-x)
        Assert.Equal("0", Cm.GetPoly(0, 1, "9", v, False))                 ' Pell P0
        Assert.Equal("1", Cm.GetPoly(0, 1, "2", v, False))
        Assert.Equal("", Cm.GetPoly(3, 1, "13", v, False))
        Near({0, -1.5, 0, 2.5}, Cm.LegendrePoly(3))
        Near({1}, Cm.LegendrePoly(0))
    End Sub

    <Fact>
    Public Sub GetPolyValuesMatchKnownIdentities()
        Dim t As Double = 0.7
        Near({Math.Cos(5 * t)}, {PolyValue(5, 1, "5", Math.Cos(t))})                        ' T5(cos t) = cos 5t
        Near({Math.Sin(5 * t) / Math.Sin(t)}, {PolyValue(4, 1, "6", Math.Cos(t))})          ' U4(cos t) = sin 5t / sin t
        Near({PolyValue(4, 1, "2", 0.3)}, {PolyValue(4, 0.5, "18", 0.3)})                    ' Gegenbauer(1/2) = Legendre
        Near({PolyValue(4, 1, "6", 0.3)}, {PolyValue(4, 1, "18", 0.3)})                      ' Gegenbauer(1) = Chebyshev U
        Near({PolyValue(3, 1, "1", 1.7)}, {PolyValue(3, 0, "17", 1.7)})
        Near({1 - 3 * 2 + 3 * 4 / 2.0 - 8 / 6.0}, {PolyValue(3, 1, "1", 2)})                 ' L3(x) = 1-3x+3x^2/2-x^3/6
        Near({(4 - 2 * 3.5 * 2 + 2.5 * 3.5) / 2}, {PolyValue(2, 1.5, "17", 2)})              ' L2^(a) = (x^2-2(a+2)x+(a+1)(a+2))/2
        Near({-0.5}, {PolyValue(2, 2, "19", 3)})                                             ' Charlier 1-2x/a+x(x-1)/a^2
        Near({3 ^ 3 - 3 * 2 * 3}, {PolyValue(3, 2, "-1", 3)})                                ' He3 with variance 2: x^3-6x
        Near({0.25 - 0.5 + 1 / 6.0}, {PolyValue(2, 1, "4", 0.5)})                            ' Bernoulli x^2-x+1/6
        Near({2 ^ 3 - 1.5 * 4 + 0.25}, {PolyValue(3, 1, "3", 2)})                            ' Euler E3 = x^3-1.5x^2+1/4
        Near({2 ^ 4 + 4 * 4 + 2}, {PolyValue(4, 1, "8", 2)})                                 ' Lucas L4 = x^4+4x^2+2
        Near({17}, {PolyValue(3, 1, "9", 2)})                                                ' Pell P3 = 4x^2+1
    End Sub

    <Fact>
    Public Sub PolyArithmeticDividesMultipliesAndFindsCommonFactors()
        Dim ret(,) As Double = Nothing, r(,) As Double = Nothing
        Assert.Equal(4, Cm.Math_Matrix_PolyMul(Row(0, 1, 1), Row(1, -1, 0), ret))      ' (x+1)(x^2-x), leading 0 dropped
        Near({1, 0, -1, 0}, ret)
        Assert.Equal(2, Cm.Math_Matrix_PolyDiv(Row(1, 0, 2, 5), Row(1, 0, 1), r, ret, 10))
        Near({1, 0}, ret)
        Near({1, 5}, r)                                                             ' x^3+2x+5 = x(x^2+1) + x+5
        Assert.Equal(1, Cm.Math_Matrix_PolyDiv(Row(1, 1), Row(1, 0, 1), r, ret, 10))
        Near({0}, ret)
        Near({1, 1}, r)
        Assert.Equal(1, Cm.Math_Matrix_PolyMod(Row(1, 0, -1), Row(1, -1), ret, 10))
        Near({0}, ret)
        Assert.Equal(2, Cm.Math_Matrix_PolyGCF(Row(2, -6, 4), 3, Row(1, 2, -3), 3, ret, 10))
        Near({1, -1}, ret)                                                          ' 2(x-1)(x-2) and (x-1)(x+3)
        Assert.Equal(1, Cm.Math_Matrix_PolyGCF(Row(1, 0, 1), 3, Row(1, -2), 2, ret, 10))
        Near({1}, ret)
    End Sub

    <Fact>
    Public Sub RootsAndFactorsKeepMultiplicitiesAndQuadratics()
        ' p = (x-1)^2 (x+2) (x^2+1)
        Dim p() As Double = {1}
        For Each f In {New Double() {1, -1}, New Double() {1, -1}, New Double() {1, 2}, New Double() {1, 0, 1}}
            Dim q(p.Length + f.Length - 2) As Double
            For i As Integer = 0 To p.Length - 1
                For j As Integer = 0 To f.Length - 1
                    q(i + j) += p(i) * f(j)
                Next
            Next
            p = q
        Next
        Dim a(,) As Double = Nothing, b(,) As Double = Nothing
        Assert.Equal(CShort(0), Cm.Math_Matrix_PolyRoots(Row(p), a, b))
        Dim lin = Enumerable.Range(0, a.GetLength(1)).Select(Function(i) a(0, i) & "^" & a(1, i)).OrderBy(Function(t) t).ToArray
        Assert.Equal({"-1^2", "2^1"}, lin)
        Near({0, 1, 1}, b)
        Assert.Equal(CShort(-1), Cm.Math_Matrix_PolyRoots(Row(1, 0, 4), a, b))
        Near({0, 4, 1}, b)
        Assert.Equal(CShort(1), Cm.Math_Matrix_PolyRoots(Row(1, 0, 0), a, b))
        Near({0, 2}, a)

        Dim ret(,) As Double = Nothing
        Assert.Equal(4, Cm.Math_Matrix_PolyFactor(Row(2, 0, -2, 0), 4, ret))          ' 2x^3-2x = 2 x (x-1)(x+1)
        Near({0, 0, 2, 1}, Enumerable.Range(0, 4).Select(Function(j) ret(0, j)))
        Assert.Equal(3, Cm.Math_Matrix_PolyFactor2(New Double(,) {{0, 0}, {1, 0}, {-1, 0}}, 6, ret))  ' read row by row: x^3-x
        Assert.Equal(3, ret.GetLength(0))
        Assert.Equal(0, Cm.Math_Matrix_PolyFactor2(Row(0, 0), 2, ret))
    End Sub

    <Fact>
    Public Sub SturmCountsSignChangesAndRejectsRoots()
        Dim p = Row(1, 0, -1, 0)                                                     ' x^3-x, roots -1, 0, 1
        Assert.Equal(3, Cm.Math_Matrix_PolySturm(p, -2) - Cm.Math_Matrix_PolySturm(p, 2))
        Assert.Equal(1, Cm.Math_Matrix_PolySturm(p, -0.5) - Cm.Math_Matrix_PolySturm(p, 0.5))
        Assert.Equal(-1, Cm.Math_Matrix_PolySturm(p, 1))
        Dim q = Row(1, -2, 1)                                                        ' double root counts once
        Assert.Equal(1, Cm.Math_Matrix_PolySturm(q, 0) - Cm.Math_Matrix_PolySturm(q, 2))
        Assert.Equal(0, Cm.Math_Matrix_PolySturm(Row(1, 0, 1), -5) - Cm.Math_Matrix_PolySturm(Row(1, 0, 1), 5))
    End Sub

    <Fact>
    Public Sub FitsLinesPolynomialsAndGramSchmidt()
        Dim r = Cm.Math_Matrix_PolyFit(Row(-1, 0, 1, 2), Row(6, 1, 0, 3), 2)          ' 2x^2-3x+1 exactly
        Near({2, -3, 1, 0}, r)
        r = Cm.Math_Matrix_PolyFit(Col(0, 1, 2), Col(0, 1, 0), 1)
        Near({0, 1 / 3.0, 2 / 3.0}, r)                                               ' slope 0, mean 1/3, SSE 2/3
        Dim y, z As Double
        Assert.True(Cm.Math_Matrix_LineFit(Col(0, 1, 2), Col(0, 1, 0), 3, y, z))
        Near({1 / 3.0, 0}, {y, z})
        Assert.True(Cm.Math_Matrix_LineFit(Row(1, 2, 3), Row(5, 7, 9), 1, y, z))
        Near({3, 2}, {y, z})
        Assert.False(Cm.Math_Matrix_LineFit(Row(2, 2), Row(1, 3), 1, y, z))
        Assert.False(Cm.Math_Matrix_LineFit(Row(1, 2, 3), Row(1, 3), 1, y, z))

        Dim A As Double(,) = {{3, 1}, {4, 2}, {0, 5}}, Q(,) As Double = Nothing, RR(,) As Double = Nothing
        Assert.Equal(2, Cm.Math_Matrix_SG(A, Q, RR))
        Near({5, 11 / 5.0, 0}, {RR(0, 0), RR(0, 1), RR(1, 0)})
        For i As Integer = 0 To 2
            For j As Integer = 0 To 1
                Assert.Equal(A(i, j), Q(i, 0) * RR(0, j) + Q(i, 1) * RR(1, j), 9)
            Next
        Next
        Assert.Equal(0, Q(0, 0) * Q(0, 1) + Q(1, 0) * Q(1, 1) + Q(2, 0) * Q(2, 1), 12)
    End Sub

    <Fact>
    Public Sub LagrangePiecewiseAndGeneratedCodeAgree()
        Dim ret(,) As Double = Nothing
        Assert.Equal(2, Cm.Math_Matrix_LagrangeInterplation(Row(2, 0, 1), Row(4, 0, 1), 1, 1, New Double(,) {{3}, {-1}}, 2, ret))
        Near({9, 1}, ret)
        Assert.Equal(0, Cm.Math_Matrix_LagrangeInterplation(Row(1, 1), Row(2, 3), 1, 1, Row(0), 1, ret))
        Assert.Equal(0, Cm.Math_Matrix_LagrangeInterplation(Row(1), Row(2), 1, 1, Row(0), 1, ret))
        Assert.Equal(0, Cm.Math_Matrix_LagrangeInterplation(Row(1, 2), Col(1, 2), 1, 2, Row(0), 1, ret))

        Dim x = Row(0, 1, 2, 3), y = Row(0, 1, 4, 9), z = Row(1.5, 4, -1, 2)
        Assert.Equal(1, Cm.Math_Matrix_PiecewiseInterpolation(x, y, 1, z, 1, ret, 0.0000000001, 2))
        Near({2.5, 14, -1, 4}, ret)                                                  ' linear pieces, extrapolated at the ends
        Cm.Math_Matrix_PiecewiseInterpolation(x, y, 1, z, 1, ret, 0.0000000001, 3)
        Near({2.25, 16, 1, 4}, ret)                                                  ' three nodes reproduce x^2
        Cm.Math_Matrix_PiecewiseInterpolation(x, y, 1, Row(1.4, 1.6), 1, ret, 0.0000000001, 1)
        Near({1, 4}, ret)                                                            ' nearest node
        Cm.Math_Matrix_PiecewiseInterpolation(x, y, 1, Row(1.5), 1, ret, 0.0000000001, 0)
        Near({2.5}, ret)                                                             ' below 1 means 2 nodes

        Dim code As String = Cm.Math_Matrix_InterpolationFunctionCode(x, y, 1, 0.0000000001, 3)
        Dim vb As New Microsoft.VisualBasic.VBCodeProvider
        Dim cp = vb.CompileAssemblyFromSource(New CodeDom.Compiler.CompilerParameters, "Public Module M" & vbCrLf & code.ToLower & "End Module")
        Assert.False(cp.Errors.HasErrors, String.Join(";", cp.Errors.Cast(Of CodeDom.Compiler.CompilerError).Select(Function(e) e.ErrorText)))
        Dim m = cp.CompiledAssembly.GetType("M").GetMethod("interpolation", Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
        For Each q In {1.5, 4.0, -1.0, 2.0}
            Assert.Equal(q * q, CDbl(m.Invoke(Nothing, New Object() {q})), 9)
        Next
    End Sub

    <Fact>
    Public Sub BezierHermiteAndSplineInterpolate()
        Dim ret(,) As Double = Nothing
        Assert.Equal(1, Cm.Math_Matrix_BezierInterpolation(Row(0, 1, 2), Row(0, 2, 0), 1, Row(1, 0, 2), 1, ret, 0.0000000001))
        Near({1, 0, 0}, ret, 0.000001)                                               ' B(1/2) = (1, 1)
        Cm.Math_Matrix_BezierInterpolation(Row(2, 1, 0), Row(2, 1, 0), 1, Row(0.3), 1, ret, 0.0000000001)
        Near({0.3}, ret, 0.000001)                                                   ' collinear, decreasing x
        Assert.Equal(0, Cm.Math_Matrix_BezierInterpolation(Row(0, 2, 1), Row(0, 1, 2), 1, Row(1), 1, ret, 0.0000000001))
        Assert.Equal(0, Cm.Math_Matrix_BezierInterpolation(Row(0, 1, 2), Row(0, 1, 2), 1, Row(3), 1, ret, 0.0000000001))

        Dim h = Cm.Math_Matrix_HermiteInterpolation(Row(2, 0, 1, 3), Row(4, 0, 2, 6), 1, Row(0.5, 2, 2.5, 4), 1)
        Near({1, 4, 5, 8}, h)                                                        ' straight line kept, also beyond the ends
        h = Cm.Math_Matrix_HermiteInterpolation(Row(0, 1, 2, 3), Row(0, 0, 1, 1), 1, Row(0.5, 2.5), 1)
        Near({0, 1}, h)                                                              ' flat steps stay flat: no overshoot
        Assert.Null(Cm.Math_Matrix_HermiteInterpolation(Row(1, 1), Row(0, 1), 1, Row(1), 1))
        Assert.Null(Cm.Math_Matrix_HermiteInterpolation(Row(1), Row(0), 1, Row(1), 1))

        Near({0.6875, 1, 0.6875}, Cm.InterpolationSpline(Row(2, 0, 1), Row(0, 0, 1), Row(0.5, 1, 1.5)))  ' M1 = -3 by hand
        Near({3, 7}, Cm.InterpolationSpline(Col(0, 1, 2, 3), Col(1, 3, 5, 7), Col(1, 3)))
        Near({5, 5}, Cm.InterpolationSpline(Row(1), Row(5), Row(0, 9)))
    End Sub

    <Fact>
    Public Sub RadialInterpolationReproducesNodesAndLinearData()
        Dim pts As Double(,) = {{0, 0}, {1, 0}, {0, 1}, {1, 1}, {0.5, 0.3}, {0.2, 0.8}, {0.9, 0.6}}
        Dim f(6, 0) As Double
        For i As Integer = 0 To 6
            f(i, 0) = 1 + 2 * pts(i, 0) - pts(i, 1)
        Next
        Dim q As Double(,) = {{0.4, 0.4}, {0.7, 0.2}, {0, 0}}
        Dim w() As Double = {1, 1}
        For Each code In {0, 4, 7, 8, 16}
            Near({1.4, 2.2, 1}, Cm.InterpolationRBF(pts, f, q, 7, 1.5, code, w), 0.000001)
        Next
        For n As Integer = 0 To 5
            Near({1.4, 2.2, 1}, Cm.InterpolationWF(pts, f, q, 7, If(n = 2, 0.5, 1), n, w), 0.000001)
        Next
        Dim g(6, 0) As Double
        For i As Integer = 0 To 6
            g(i, 0) = Math.Sin(3 * pts(i, 0)) * pts(i, 1)
        Next
        Near({g(4, 0), g(5, 0)}, Cm.InterpolationRBF(pts, g, New Double(,) {{0.5, 0.3}, {0.2, 0.8}}, 5, 16, 4, w), 0.000001)
        Near({g(6, 0)}, Cm.InterpolationWF(pts, g, New Double(,) {{0.9, 0.6}}, 3, 1, 1, w), 0.000001)
    End Sub

    <Fact>
    Public Sub SmoothDataKeepsPolynomialsAndRemovesSpikes()
        Dim quad(5, 6) As Double, cst(3, 3) As Double
        For i As Integer = 0 To 5
            For j As Integer = 0 To 6
                quad(i, j) = 1 + i - 2 * j + 0.5 * i * i + i * j - 0.3 * j * j
            Next
        Next
        Near(quad.Cast(Of Double).ToArray, Cm.SmoothData(quad, 2, 0), 0.0000001)      ' Savitzky-Golay keeps quadratics
        For i As Integer = 0 To 3
            For j As Integer = 0 To 3
                cst(i, j) = 7
            Next
        Next
        For t As Short = 0 To 5
            Near(cst.Cast(Of Double).ToArray, Cm.SmoothData(cst, 1, t))
        Next
        Dim spike(2, 2) As Double
        spike(1, 1) = 9
        Near({0}, {Cm.SmoothData(spike, 1, 5)(1, 1)})                                 ' median
        Near({1}, {Cm.SmoothData(spike, 1, 3)(1, 1)})                                 ' 3x3 box: 9/9
        Near({1.8, 0}, {Cm.SmoothData(spike, 1, 2)(1, 1), Cm.SmoothData(spike, 1, 2)(0, 0)})  ' cross: 9/5, corner not a neighbour
        Near({2.25}, {Cm.SmoothData(spike, 1, 2)(0, 1)})                             ' edge cross has 4 points: 9/4
        Dim line = Row(0, 1, 2, 3, 4, 5)
        Near({0, 1, 2, 3, 4, 5}, Cm.SmoothData(line, 3, 1))                            ' loess keeps a line in one row
    End Sub

    <Fact>
    Public Sub DftConvolutionAndWaveletsInvert()
        Dim ret(,) As Double = Nothing, back(,) As Double = Nothing
        Assert.True(Cm.Math_Matrix_DFT(Col(1, 2, 3, 4), 4, ret))
        Near({10, 0, -2, 2, -2, 0, -2, -2}, ret)
        Assert.True(Cm.Math_Matrix_IDFT(ret, 4, back))
        Near({1, 0, 2, 0, 3, 0, 4, 0}, back)
        Assert.True(Cm.Math_Matrix_DFT(Col(1, 1), 4, ret))                             ' zero padded
        Near({2, 0, 1, -1, 0, 0, 1, 1}, ret)
        Assert.False(Cm.Math_Matrix_DFT(Col(1, 2), 0, ret))

        Near({1, 0, 3, 0, 2, 0}, Cm.Convolution(New Double(,) {{1, 0}, {2, 0}}, New Double(,) {{1, 0}, {1, 0}}))
        Near({-1, 0, -1, 1}, Cm.Convolution(New Double(,) {{0, 1}}, New Double(,) {{0, 1}, {1, 1}}))  ' i*i = -1, i*(1+i) = -1+i

        Dim a(,) As Double = Nothing, d(,) As Double = Nothing, s As Double = Math.Sqrt(2)
        Assert.True(Cm.WaveletTransformOneDimensional({4, 2, 5, 5}, 1, -1, a, d))
        Near({6 / s, 10 / s}, a)
        Near({2 / s, 0}, d)
        Dim x() As Double = {1, 4, -2, 3, 0.5, 7, 2, -1}
        For Each t As Short In {-1, -2, -3}
            Assert.True(Cm.WaveletTransformOneDimensional(x, 1, t, a, d))
            Near({x.Sum(Function(v) v * v)}, {a.Cast(Of Double).Concat(d.Cast(Of Double)).Sum(Function(v) v * v)})   ' energy kept
            Near(x, Cm.WaveletTransformOneDimensional_Inv(a.Cast(Of Double).ToArray, d.Cast(Of Double).ToArray, t))
        Next
        Assert.True(Cm.WaveletTransformOneDimensional(x, 2, -2, a, d))
        Assert.Equal(2, a.Length)
        Assert.False(Cm.WaveletTransformOneDimensional(x, 4, -2, a, d))
        Assert.False(Cm.WaveletTransformOneDimensional(x, 0, -2, a, d))
        Assert.True(Cm.WaveletTransformOneDimensional({1, 2, 3}, 1, -1, a, d))         ' odd length repeats the last point
        Near({3 / s, 6 / s}, a)

        Dim img As Double(,) = {{1, 2, 3, 4}, {0, 5, 1, 2}, {7, 1, 1, 3}, {2, 2, 6, 0}}
        Dim ll(,) As Double = Nothing, lh(,) As Double = Nothing, hl(,) As Double = Nothing, hh(,) As Double = Nothing
        For Each t As Short In {0, 2, 3}
            Assert.True(Cm.WaveletTransformTwoDimensional(img, 1, t, ll, lh, hl, hh))
            Near(img.Cast(Of Double).ToArray, Cm.WaveletTransformTwoDimensional_Inv(ll, lh, hl, hh, t))
        Next
        Cm.WaveletTransformTwoDimensional(img, 1, 1, ll, lh, hl, hh)
        Near({(1 + 2 + 0 + 5) / 2.0}, {ll(0, 0)})                                    ' Haar LL = block sum / 2
        Near({((1 + 2) - (0 + 5)) / 2.0}, {lh(0, 0)})                                ' rows low, columns high
        Assert.False(Cm.WaveletTransformTwoDimensional(img, 3, 1, ll, lh, hl, hh))
    End Sub
End Class
