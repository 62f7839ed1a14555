Public Class PluralSpecialTests
    Private Shared ReadOnly T As New Plural
    Private Const EulerGamma As Double = 0.57721566490153287

    Private Shared Function C(ByVal re As Double, Optional ByVal im As Double = 0) As Plural
        Return New Plural(re, im)
    End Function

    Private Shared Sub Near(ByVal re As Double, ByVal im As Double, ByVal z As Plural, Optional ByVal tol As Double = 0.0000000001)
        Dim scale As Double = Math.Max(1, Math.Sqrt(re * re + im * im))
        Assert.True(Math.Abs(z.Real - re) <= tol * scale And Math.Abs(z.Imag - im) <= tol * scale,
                    "expected " & re & " + " & im & "i, got " & z.Real & " + " & z.Imag & "i")
    End Sub

    Private Shared Sub Near(ByVal a As Plural, ByVal z As Plural, Optional ByVal tol As Double = 0.0000000001)
        Near(a.Real, a.Imag, z, tol)
    End Sub

    <Fact>
    Public Sub GammaLogGammaAndDigammaFollowReflectionAndPoles()
        Near(24, 0, T.PluralGamma(C(5)))
        Near(-2 * Math.Sqrt(Math.PI), 0, T.PluralGamma(C(-0.5)))
        Assert.True(Double.IsInfinity(T.PluralGamma(C(-2)).Real))
        ' |Γ(1+i)|² = π/sinh π
        Near(Math.PI / Math.Sinh(Math.PI), 0, T.PluralGamma(C(1, 1)) * T.PluralGamma(C(1, -1)))
        ' lnΓ is the analytic continuation: on the negative axis it carries -3πi at -2.5
        Near(Math.Log(8 * Math.Sqrt(Math.PI) / 15), -3 * Math.PI, T.PluralGammln(C(-2.5)))
        Near(-EulerGamma - 2 * Math.Log(2), 0, T.PluralDiffGamma(C(0.5)))
        Near(2 - EulerGamma - 2 * Math.Log(2), 0, T.PluralDiffGamma(C(-0.5)))
        Dim z As Plural = C(0.3, 0.7)
        Near(1 / z, T.PluralDiffGamma(z + 1.0) - T.PluralDiffGamma(z))
    End Sub

    <Fact>
    Public Sub HarmonicHyperAndDoubleFactorialsMatchTheirProducts()
        Near(7381.0 / 2520, 0, T.PluralHarmonischeZahlen(C(10)))
        Near(2 - 2 * Math.Log(2), 0, T.PluralHarmonischeZahlen(C(0.5)))
        Near(108, 0, T.PluralHyperFactorial(C(3)))
        Near(1, 0, T.PluralHyperFactorial(C(-1)))
        Near(2.1577941222941856E+44, 0, T.PluralHyperFactorial(C(10)))
        Dim z As Plural = C(-2.3, 0.4)
        Near(T.PluralHyperFactorial(z + 1.0), T.PluralHyperFactorial(z) * ((z + 1.0) ^ (z + 1.0)))
        Near(15, 0, T.PluralDoubleFactorial(C(5)))
        Near(48, 0, T.PluralDoubleFactorial(C(6)))
        Near(-1, 0, T.PluralDoubleFactorial(C(-3)))
    End Sub

    <Fact>
    Public Sub IncompleteGammaBranchesAgree()
        ' Γ(1,z) = e^-z on the series side and on the continued-fraction side
        Near(Math.Exp(-0.5), 0, T.PluralGammaUpper(C(1), C(0.5)))
        Near(Math.Exp(-7), 0, T.PluralGammaUpper(C(1), C(7)))
        Near(1 - Math.Exp(2), 0, T.PluralGammaLower(C(1), C(-2)))
        Dim a As Plural = C(2.5, 1)
        For Each z As Plural In {C(1.5, -0.5), C(9, 2), C(-3, 0.5), C(0.5, 12)}
            Near(T.PluralGamma(a), T.PluralGammaLower(a, z) + T.PluralGammaUpper(a, z))
        Next
        Near(Math.Sqrt(Math.PI) * T.PluralErf(C(Math.Sqrt(2))).Real, 0, T.PluralGammaLower(C(0.5), C(2)))
        ' non-positive integer order: Γ(0,1) = E1(1), Γ(-1,1) = e^-1 - E1(1); γ has a pole
        Near(0.21938393439552027, 0, T.PluralGammaUpper(C(0), C(1)))
        Near(Math.Exp(-1) - 0.21938393439552027, 0, T.PluralGammaUpper(C(-1), C(1)))
        Assert.True(Double.IsInfinity(T.PluralGammaLower(C(-1), C(1)).Real))
    End Sub

    <Fact>
    Public Sub ZetaHurwitzAndDirichletValues()
        Near(Math.PI ^ 2 / 6, 0, T.PluralZeta(C(2)))
        Near(1.2020569031595942, 0, T.PluralZeta(C(3)))
        Near(-0.5, 0, T.PluralZeta(C(0)))
        Near(-1.0 / 12, 0, T.PluralZeta(C(-1)))
        Assert.True(Double.IsInfinity(T.PluralZeta(C(1)).Real))
        Dim s As Plural = C(3, 2)
        Near(T.PluralZeta(s), T.PluralHurwitzZeta(s, C(1)))
        Near(Math.PI ^ 2 / 2, 0, T.PluralHurwitzZeta(C(2), C(0.5)))
        ' ζ(-1,a) = -B2(a)/2 exercises the Re s < 0 path with complex a
        Dim a As Plural = C(0.3, 0.4)
        Near(-(a * a - a + 1.0 / 6) / 2, T.PluralHurwitzZeta(C(-1), a))
        Dim sa As Plural = C(-2.5, 1)
        Near(((2.0 ^ sa) - 1.0) * T.PluralZeta(sa), T.PluralHurwitzZeta(sa, C(0.5)))
        Near(Math.Log(2), 0, T.PluralDirichlet(C(1), False))
        Near(Math.PI ^ 2 / 12, 0, T.PluralDirichlet(C(2), False))
        Near(Math.PI ^ 2 / 8, 0, T.PluralDirichlet(C(2), True))
    End Sub

    <Fact>
    Public Sub PolylogarithmCoversEveryRegionAndHonoursTheTermCount()
        Dim l2 As Double = Math.Log(2)
        Near(Math.PI ^ 2 / 12 - l2 * l2 / 2, 0, T.PluralPolylogarithmLi(C(2), C(0.5), 1000))
        Near(Math.PI ^ 2 / 12 - l2 * l2 / 2, 0, C(0.5).PluralDilogarithmIntegral())
        Near(0.5 + 0.25 / 4 + 0.125 / 9, 0, T.PluralPolylogarithmLi(C(2), C(0.5), 3))
        Near(-Math.PI ^ 2 / 12, 0, T.PluralPolylogarithmLi(C(2), C(-1), 1000))
        Near(1.2020569031595942, 0, T.PluralPolylogarithmLi(C(3), C(1), 1000))
        Near(Math.PI ^ 2 / 4, -Math.PI * l2, T.PluralPolylogarithmLi(C(2), C(2), 1000))
        ' inversion for |z| large: Li2(z) + Li2(1/z) = -π²/6 - ln²(-z)/2
        Dim l100 As Double = Math.Log(100)
        Near(-Math.PI ^ 2 / 6 - l100 * l100 / 2, 0, T.PluralPolylogarithmLi(C(2), C(-100), 1000) + T.PluralPolylogarithmLi(C(2), C(-0.01), 1000))
        For Each z As Plural In {C(3, 0.5), C(100, -20)}
            Near(z / ((1 - z) * (1 - z)), T.PluralPolylogarithmLi(C(-1), z, 1000))
            Near(z / (1 - z), T.PluralPolylogarithmLi(C(0), z, 1000))
        Next
        Near(-2.3641765458012842, 0, T.PluralPolylogarithmLi(C(0.5), C(-100), 1000))
    End Sub

    <Fact>
    Public Sub ErrorFunctionDawsonAndFresnel()
        Near(0.52049987781304654, 0, T.PluralErf(C(0.5)))
        Near(0.99997790950300141, 0, T.PluralErf(C(3)))
        Near(-0.99997790950300141, 0, T.PluralErf(C(-3)))
        Near(-20.829461427614568, 8.6873182714701631, T.PluralErf(C(2, 3)))
        Near(-20.829461427614568, -8.6873182714701631, T.PluralErf(C(2, -3)))
        Assert.True(T.PluralErf(C(0, 4)).Real = 0)
        Near(0.53807950691276842, 0, T.PluralDawsonIntegral(C(1)))
        ' large argument: F(x) ~ 1/(2x) (1 + 1/(2x²) + 3/(4x⁴))
        Near(1 / 60.0 * (1 + 1 / 1800.0 + 3 / 3240000.0), 0, T.PluralDawsonIntegral(C(30)))
        Near(0.77989340037682283, 0, T.PluralFresnelCosineIntegral(C(1)))
        Near(0.43825914739035477, 0, T.PluralFresnelSineIntegral(C(1)))
        Near(-0.77989340037682283, 0, T.PluralFresnelCosineIntegral(C(-1)))
        ' x = 50: C ≈ 1/2 - 1/(π²x³), S ≈ 1/2 - 1/(πx)
        Near(0.5 - 1 / (Math.PI ^ 2 * 125000), 0, T.PluralFresnelCosineIntegral(C(50)), 0.000000001)
        Near(0.5 - 1 / (50 * Math.PI), 0, T.PluralFresnelSineIntegral(C(50)), 0.000000001)
    End Sub

    <Fact>
    Public Sub ExponentialCosineAndLogarithmicIntegralsTakeTheRightBranch()
        Near(1.8951178163559368, 0, T.PluralEi(C(1)))
        Near(-0.21938393439552027, 0, T.PluralEi(C(-1)))
        Near(-0.21938393439552027, Math.PI, T.PluralEi(C(-1, 0.000000000001)), 0.000000001)
        Dim x As Double = 40
        Near(1 - 1 / x + 2 / x ^ 2 - 6 / x ^ 3 + 24 / x ^ 4 - 120 / x ^ 5 + 720 / x ^ 6, 0, -T.PluralEi(C(-x)) * (x * Math.Exp(x)), 0.0000001)
        Near(0.33740392290096813, 0, T.PluralCi(C(1)))
        Near(0.33740392290096813, Math.PI, T.PluralCi(C(-1)))
        Near(-0.033032417282071144, 0, T.PluralCi(C(30)))
        Near(0.83786694098020824, 0, T.PluralChi(C(1)))
        Near(0.83786694098020824, Math.PI, T.PluralChi(C(-1)))
        Near(1.0572508753757285, 0, T.PluralShi(C(1)))
        Near(0, 1.5667565400303511, T.PluralShi(C(0, 30)))
        Dim z As Plural = C(12, 9)
        Near(T.PluralEi(z), T.PluralChi(z) + T.PluralShi(z))
        Near(1.0451637801174928, 0, T.PluralLogarithmicIntegral(C(2)))
        Near(0, 0, T.PluralLogarithmicIntegral(C(0)))
        Near(0.073667912046425486, 3.4227333787773628, T.PluralLogarithmicIntegral(C(-1)))
    End Sub

    <Fact>
    Public Sub LambertWAndRiemannSiegelTheta()
        Near(0.56714329040978384, 0, T.PluralLambertW(C(1)))
        Near(1, 0, T.PluralLambertW(C(Math.E)))
        Near(-1, 0, T.PluralLambertW(C(-1 / Math.E)), 0.00000001)
        For Each z As Plural In {C(-1), C(2, 3), C(1000000.0), C(-0.2, -0.01)}
            Dim w As Plural = T.PluralLambertW(z)
            Near(z, w * T.PluralExp(w))
            Assert.True(w.Imag > -Math.PI And w.Imag < Math.PI)
        Next
        Assert.True(T.PluralLambertW(C(-1)).Imag > 0)
        Near(0, 0, T.PluralRiemannSiegelTheta(C(0)))
        Dim u As Double = 100
        Near(u / 2 * Math.Log(u / (2 * Math.PI)) - u / 2 - Math.PI / 8 + 1 / (48 * u) + 7 / (5760 * u ^ 3), 0, T.PluralRiemannSiegelTheta(C(u)))
        Dim tc As Plural = C(3, 1)
        Near(-T.PluralRiemannSiegelTheta(tc), T.PluralRiemannSiegelTheta(-tc))
    End Sub

    <Fact>
    Public Sub LogSineIntegralOrderPeriodAndComplexPath()
        Near(1.0149416064096536, 0, T.PluralLogSine(C(Math.PI / 3), Nothing))
        Near(1.0149416064096536, 0, T.PluralLogSine(C(Math.PI / 3 + 4 * Math.PI), C(2)))
        Near(-1.0149416064096536, 0, T.PluralLogSine(C(-Math.PI / 3), Nothing))
        Near(-2.5, 0, T.PluralLogSine(C(2.5), C(1)))
        Near(-Math.PI ^ 3 / 12, 0, T.PluralLogSine(C(Math.PI), C(3)))
        Near(-Math.PI ^ 3 / 6 - Math.PI ^ 3 / 12, 0, T.PluralLogSine(C(3 * Math.PI), C(3)))
        ' near 0: Ls2(θ) = θ - θ ln θ + θ³/72 + θ⁵/14400 + θ⁷/1270080
        Dim z As Plural = C(0.3, 0.2)
        Near(z - z * T.PluralLog(z) + (z ^ 3.0) / 72 + (z ^ 5.0) / 14400 + (z ^ 7.0) / 1270080, T.PluralLogSine(z, Nothing), 0.000000001)
    End Sub

    <Fact>
    Public Sub ErdelyiGAndLaguerreL()
        Near(2 * Math.Log(2), 0, C(1).PluralErdelyiG)
        Dim z As Plural = C(0.3, 0.7)
        Near(2 / z, z.PluralErdelyiG + (z + 1.0).PluralErdelyiG)
        Dim x As Plural = C(1, 1)
        Near(1 - 2 * x + x * x / 2, T.PluralLaguerreL(C(2), C(0), x, Nothing))
        ' L2^(a)(x) = (a+1)(a+2)/2 - (a+2)x + x²/2, here a = -3
        Near(1 + x + x * x / 2, T.PluralLaguerreL(C(2), C(-3), x, Nothing))
        ' three-term recurrence at non-integer order
        Dim n As Double = 1.5, a As Plural = C(0.4, 0.2), y As Plural = C(0.7, -0.3)
        Dim l0 = T.PluralLaguerreL(C(n - 1), a, y, Nothing), l1 = T.PluralLaguerreL(C(n), a, y, Nothing), l2 = T.PluralLaguerreL(C(n + 1), a, y, Nothing)
        Near((n + 1) * l2, (2 * n + 1 + a - y) * l1 - (n + a) * l0)
        ' negative integer parameter: L_v^(-1)(x) = -x/v · L_(v-1)^(1)(x)
        Near(-0.7 / 2.5 * T.PluralLaguerreL(C(1.5), C(1), C(0.7), Nothing), T.PluralLaguerreL(C(2.5), C(-1), C(0.7), Nothing))
        ' the fourth argument caps the series: one term leaves Γ(n+a+1)/(Γ(n+1)Γ(a+1))
        Near(1, 0, T.PluralLaguerreL(C(2.5), C(0), C(5), C(1)))
    End Sub
End Class
