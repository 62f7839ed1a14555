Public Class SpecialTests
    Private ReadOnly F As New ClassMatrix

    Private Shared Sub Near(ByVal expected As Double, ByVal actual As Double, Optional ByVal tol As Double = 0.000000000001)
        Assert.True(Math.Abs(expected - actual) <= tol * Math.Max(1, Math.Abs(expected)), $"expected {expected:R}, got {actual:R}")
    End Sub

    '大数：10^9 进制、低位在前的数组转为十进制字符串
    Private Shared Function Big(ByVal f() As Long) As String
        Dim s As String = f(f.Length - 1).ToString()
        For i As Integer = f.Length - 2 To 0 Step -1
            s &= f(i).ToString("000000000")
        Next
        Return s
    End Function

    <Fact>
    Public Sub GammaHandlesIntegersHalvesNegativesAndPoles()
        Dim ok As Boolean
        Near(24, F.Gamma(5, ok))
        Assert.True(ok)
        Near(Math.Sqrt(Math.PI), F.Gamma(0.5, ok))
        Near(-2 * Math.Sqrt(Math.PI), F.Gamma(-0.5, ok))
        F.Gamma(-2, ok)
        Assert.False(ok)
        F.Gamma(200, ok)
        Assert.False(ok)
        Near(Math.Log(362880), F.Gammln(10))
        Near(Math.Log(Math.Sqrt(Math.PI) * 0.75), F.Gammln(2.5))
    End Sub

    <Fact>
    Public Sub DigammaUsesRecurrenceReflectionAndReportsPolesAsZero()
        Near(-0.57721566490153287, F.Digamma(1))
        Near(-0.57721566490153287 - 2 * Math.Log(2), F.Digamma(0.5))
        Near(0.036489973978576521, F.Digamma(-0.5))
        Near(0.70315664064524319, F.Digamma(2.5))
        Assert.Equal(0.0, F.Digamma(-3))
    End Sub

    <Fact>
    Public Sub IncompleteGammaSeriesAndFractionBranchesAndErrors()
        Dim ok As Boolean
        Near(1 - Math.Exp(-0.5), F.Gamma(1, 0.5, ok))
        Near(1 - Math.Exp(-5), F.Gamma(1, 5, ok))
        Near(0.69378108158672160, F.Gamma(2.5, 3, ok))
        Near(0.8427007929497149, F.Gamma(0.5, 1, ok)) 'erf(1)
        Assert.True(ok)
        F.Gamma(0, 1, ok)
        Assert.False(ok)
        F.Gamma(2, -1, ok)
        Assert.False(ok)
    End Sub

    <Fact>
    Public Sub InverseGammaInvertsAndReturnsZeroForBadData()
        Dim ok As Boolean
        Near(3, F.InverseGamma(F.Gamma(2, 3, ok), 2), 0.0000000001)
        Near(0.01, F.InverseGamma(F.Gamma(0.5, 0.01, ok), 0.5), 0.0000000001)
        Assert.Equal(0.0, F.InverseGamma(1.5, 2))
        Assert.Equal(0.0, F.InverseGamma(0.5, -1))
    End Sub

    <Fact>
    Public Sub GammaDensityAndFlag()
        Dim flag As Boolean
        Near(Math.Exp(-1.5) / 2, F.GammaP(1, 2, 3, flag))
        Assert.True(flag)
        Near(3 * 3 * Math.Exp(-3) / 2, F.GammaP(3, 1, 3, flag))
        Assert.Equal(0.0, F.GammaP(2, 1, -1, flag))
        F.GammaP(-1, 1, 2, flag)
        Assert.False(flag)
        F.GammaP(0.5, 1, 0, flag)
        Assert.False(flag)
    End Sub

    <Fact>
    Public Sub ErfiMatchesKnownValueIsOddAndFlagsOverflow()
        Dim ok As Boolean
        Near(1.6504257587975429, F.Erfi(1, ok))
        Assert.True(ok)
        Near(-F.Erfi(2, ok), F.Erfi(-2, ok))
        '道森函数 F(x)=√π/2·exp(-x²)·erfi(x)
        Near(0.5380795069127684, 0.886226925452758 * F.Erfi(1, ok) / Math.E, 0.000000000001)
        F.Erfi(30, ok)
        Assert.False(ok)
    End Sub

    <Fact>
    Public Sub BetaFunctionValuesAndPoles()
        Dim ok As Boolean
        Near(1 / 12.0, F.Beta(2, 3, ok))
        Near(Math.PI, F.Beta(0.5, 0.5, ok))
        Near(-2, F.Beta(-0.5, 1, ok))
        Assert.True(ok)
        Assert.Equal(0.0, F.Beta(-1.5, -0.5, ok))
        F.Beta(-1, 2, ok)
        Assert.False(ok)
    End Sub

    <Fact>
    Public Sub IncompleteBetaAndItsInverse()
        Dim ok As Boolean
        Near(0.3, F.Beta2(1, 1, 0.3, ok))
        Near(Math.Pow(0.3, 2.5), F.Beta2(2.5, 1, 0.3, ok))
        Near(0.5, F.Beta2(7, 7, 0.5, ok))
        Near(0.088943723170665592, F.Beta2(2.5, 1.5, 0.3, ok))
        Near(0.9, F.Beta2(2.5, 1.5, 0.9, ok) + F.Beta2(1.5, 2.5, 0.1, ok) - 0.1)
        Assert.True(ok)
        F.Beta2(1, 1, 1.5, ok)
        Assert.False(ok)
        F.Beta2(0, 1, 0.5, ok)
        Assert.False(ok)
        Near(0.3, F.InverseBeta(2.5, 1.5, 0.088943723170665592), 0.0000000001)
        Assert.Equal(0.0, F.InverseBeta(2, 2, 1.2))
    End Sub

    <Fact>
    Public Sub BetaDensityAndBinomialProbabilities()
        Near(6 * 0.3 * 0.7, F.BetaDis3(0.3, 2, 2))
        Assert.Equal(0.0, F.BetaDis3(1.2, 2, 2))
        Assert.True(Double.IsPositiveInfinity(F.BetaDis3(0, 0.5, 2)))
        Near(6 / 16.0, F.Binomial(2, 0.5, 4))
        Near(10 * 0.2 ^ 3 * 0.8 ^ 2, F.Binomial(3, 0.2, 5))
        Assert.Equal(0.0, F.Binomial(2.5, 0.5, 4))
        Assert.Equal(0.0, F.Binomial(5, 0.5, 4))
        Assert.Equal(1.0, F.Binomial(0, 0, 4))
    End Sub

    <Fact>
    Public Sub DistributionFunctionsAndQuantilesInvertEachOther()
        'df=1 为 Cauchy 分布，df=2 的 t、卡方、F 分布都有闭式
        Near(0.5 + Math.Atan(2) / Math.PI, F.Tdis(2, 1))
        Near(0.5 - 1 / (2 * Math.Sqrt(3)), F.Tdis(-1, 2))
        Near(1, F.Tdisp(0.75, 1), 0.000000001)
        Near(Math.Tan(Math.PI * 0.475), F.Tdisp(0.975, 1), 0.000000001)
        Near(1.959963984540054, F.NorDisp(0.975), 0.000000001)
        Near(-1.959963984540054, F.NorDisp(0.025), 0.000000001)
        Assert.True(Double.IsNegativeInfinity(F.NorDisp(0)))
        Near(2 * Math.Log(2), F.X2disp(0.5, 2), 0.000000001)
        Near(3, F.FdisP(0.75, 2, 2), 0.000000001)
        Assert.Equal(0.0, F.X2disp(0, 3))
        Assert.True(Double.IsPositiveInfinity(F.FdisP(1, 3, 4)))
    End Sub

    <Fact>
    Public Sub ZetaOnBothSidesOfTheCriticalLineAndTrivialZeros()
        Near(Math.PI ^ 2 / 6, F.Zeta(2))
        Near(Math.PI ^ 4 / 90, F.Zeta(4))
        Near(1.2020569031595943, F.Zeta(3))
        Near(-1.4603545088095868, F.Zeta(0.5))
        Near(-0.5, F.Zeta(0))
        Near(-1 / 12.0, F.Zeta(-1))
        Near(1 / 120.0, F.Zeta(-3))
        Assert.Equal(0.0, F.Zeta(-2))
        Assert.True(Double.IsPositiveInfinity(F.Zeta(1)))
    End Sub

    <Fact>
    Public Sub BernoulliNumbers()
        Assert.Equal(1.0, F.BernoulliNumber(0))
        Assert.Equal(-0.5, F.BernoulliNumber(1))
        Assert.Equal(0.0, F.BernoulliNumber(7))
        Near(1 / 6.0, F.BernoulliNumber(2))
        Near(-1 / 30.0, F.BernoulliNumber(4))
        Near(-691 / 2730.0, F.BernoulliNumber(12))
    End Sub

    <Fact>
    Public Sub AiryFunctionsAcrossAllBranches()
        Near(0.35502805388781724, F.Ai(0))
        Near(0.61492662744600073, F.Bi(0))
        Near(0.034924130423274379, F.Ai(2))
        Near(3.2980949999782147, F.Bi(2))
        Near(0.00010834442813607442, F.Ai(5), 0.0000000001)
        Near(0.35076100902411432, F.Ai(-5), 0.000000001)
        Near(0.040241238486443191, F.Ai(-10), 0.0000000001)
        Near(-0.31467982964383863, F.Bi(-10), 0.0000000001)
        Assert.True(Math.Abs(F.Ai(-2.338107410459767)) < 0.000000000001)
        Assert.True(Math.Abs(F.Bi(-1.173713222709128)) < 0.000000000001)
        '分支交界两侧
        Near(0.18428082754042389, F.Ai(-6.99999999), 0.0000000001)
        Near(0.18428084296058726, F.Ai(-7.00000001), 0.0000000001)
        Near(0.29376207683685982, F.Bi(-6.99999999), 0.0000000001)
        Near(0.29376206687196802, F.Bi(-7.00000001), 0.0000000001)
        Near(0.13529241790435584, F.Ai(0.99999999))
        Near(0.13529241472140701, F.Ai(1.00000001))
    End Sub

    <Fact>
    Public Sub BesselJKnownValuesSymmetryAndRecurrence()
        Near(0.76519768655796655, F_J(0, 1))
        Near(0.34789632475118329, F_J(5, 7))
        Near(-0.12987689399858877, F_J(10, 30), 0.0000000001)
        Near(-0.086367983581040211, F_J(0, 30), 0.0000000001)
        Near(-0.016105494565911341, F_J(3, 1000.5), 0.0000000001)
        Near(-F_J(1, 2), F_J(1, -2))
        Near(-F_J(3, 2.5), F_J(-3, 2.5))
        For Each x As Double In {3.0, 7.5}
            Near(4 / x * F_J(2, x), F_J(1, x) + F_J(3, x))
        Next
        Dim s As Double = F_J(0, 4) ^ 2
        For k As Integer = 1 To 30
            s += 2 * F_J(k, 4) ^ 2
        Next
        Near(1, s)
    End Sub

    <Fact>
    Public Sub BesselYKnownValuesWronskianAndDomain()
        Near(0.088256964215676958, F_Y(0, 1))
        Near(0.14967326271339410, F_Y(3, 20), 0.0000000001)
        Near(0.084425570661747235, F_Y(1, 30), 0.0000000001)
        For Each x As Double In {5.0, 11.9, 12.1, 20.0}
            Near(2 / (Math.PI * x), F_J(1, x) * F_Y(0, x) - F_J(0, x) * F_Y(1, x), 0.0000000001)
            Near(2 / (Math.PI * x), F_J(4, x) * F_Y(3, x) - F_J(3, x) * F_Y(4, x), 0.0000000001)
        Next
        Assert.True(Double.IsNaN(F_Y(0, -1)))
        Assert.True(Double.IsNegativeInfinity(F_Y(1, 0)))
    End Sub

    Private Function F_J(ByVal n As Integer, ByVal x As Double) As Double
        Dim k(,) As Double = {{x}}
        F.Bessel1(k, 1, n)
        Return k(0, 0)
    End Function

    Private Function F_Y(ByVal n As Integer, ByVal x As Double) As Double
        Dim k(,) As Double = {{x}}
        F.Bessel2(k, 1, n)
        Return k(0, 0)
    End Function

    <Fact>
    Public Sub BesselWorksElementwiseOnAMatrix()
        Dim k(,) As Double = {{0, 1}, {2, 3}}
        F.Bessel1(k, 2, 0)
        Assert.Equal(1.0, k(0, 0))
        Near(F_J(0, 3), k(1, 1))
    End Sub

    <Fact>
    Public Sub SineCosineAndExponentialIntegrals()
        Near(0.94608307036718301, F.SinInt(1, 0))
        Near(1.6583475942188740, F.SinInt(10, 0))
        Near(-F.SinInt(10, 0), F.SinInt(-10, 0))
        Near(0.33740392290096813, F.CosInt(1, 0))
        Near(-0.045456433004455373, F.CosInt(10, 0))
        Near(1.8951178163559368, F.ExpInt(1, 0))
        Near(-0.21938393439552027, F.ExpInt(-1, 0))
        Near(-0.0011482955912753258, F.ExpInt(-5, 0))
        '级数与连分式在 x=4 处衔接
        Near(1.7582031578691149, F.SinInt(3.9999999, 0))
        Near(1.7582031200289901, F.SinInt(4.0000001, 0))
        Near(-0.14098168154583874, F.CosInt(3.9999999, 0))
        Near(-0.14098171422801978, F.CosInt(4.0000001, 0))
        '第二个参数为积分下限
        Near(F.SinInt(2, 0) - F.SinInt(1, 0), F.SinInt(2, 1))
        Near(F.CosInt(10, 0) - F.CosInt(1, 0), F.CosInt(10, 1))
        Near(F.ExpInt(1, 0) - F.ExpInt(-1, 0), F.ExpInt(1, -1))
        Assert.True(Double.IsNaN(F.CosInt(-1, 0)))
    End Sub

    Private Function ML(ByVal a As Double, ByVal b As Double, ByVal re As Double, ByVal im As Double) As Plural
        Return F.MittagLeffler(a, b, New Plural(re, im), 16)
    End Function

    <Fact>
    Public Sub MittagLefflerReducesToElementaryFunctions()
        'E_{1,1}(z)=e^z，E_{2,1}(z)=cosh√z，E_{1,2}(z)=(e^z-1)/z
        Dim p As Plural = ML(1, 1, 1, 0)
        Near(Math.E, p.Real)
        p = ML(1, 1, -30, 0)
        Near(Math.Exp(-30), p.Real, 0.00000000000001)
        p = ML(1, 1, 25, 10)
        Near(Math.Exp(25) * Math.Cos(10), p.Real, 0.000000001)
        Near(Math.Exp(25) * Math.Sin(10), p.Imag, 0.000000001)
        Near(-1, ML(2, 1, -Math.PI ^ 2, 0).Real)
        Near(Math.Cosh(30), ML(2, 1, 900, 0).Real, 0.000000001)
        Near((Math.Exp(2) - 1) / 2, ML(1, 2, 2, 0).Real)
        Near(1 / Math.Sqrt(Math.PI), ML(1, 0.5, 0, 0).Real)
    End Sub

    <Fact>
    Public Sub MittagLefflerGeneralParametersInSeriesAndAsymptoticRegions()
        'E_{1/2,1}(-z)=exp(z²)erfc(z)
        Near(0.4275835761558070, ML(0.5, 1, -1, 0).Real)
        Near(0.11070463773306863, ML(0.5, 1, -5, 0).Real, 0.00000001)
        Near(0.019595747930187506, ML(1.5, 1, -20, 0).Real, 0.00000001)
        Near(0.015333512592771701, ML(0.8, 1.2, -30, 0).Real, 0.00000001)
        Dim p As Plural = ML(0.7, 1, -10, 25)
        Near(0.0043374790639533204, p.Real, 0.00000001)
        Near(0.011780576848574181, p.Imag, 0.00000001)
        p = ML(0.6, 0.6, 3, 2)
        Near(180.11877620153401, p.Real, 0.000000001)
        Near(402.09080046503193, p.Imag, 0.000000001)
        p = ML(2.5, 0.5, -3000, 400)
        Near(2009.6466434487653, p.Real, 0.00000001)
        Near(-13276.047185551593, p.Imag, 0.00000001)
    End Sub

    <Fact>
    Public Sub EulerCatalanStirlingNumbers()
        Assert.Equal("1", Big(F.Euler(0)))
        Assert.Equal("1385", Big(F.Euler(4)))
        Assert.Equal("2404879675441", Big(F.Euler(9)))
        Assert.Equal("16796", Big(F.Catalan(10)))
        Assert.Equal("1", Big(F.Catalan(1)))
        Assert.Equal("9330", Big(F.Stirling2(10, 3)))
        Assert.Equal("0", Big(F.Stirling2(3, 5)))
        Assert.Equal("1", Big(F.Stirling2(0, 0)))
        Dim neg As Boolean
        Assert.Equal("50", Big(F.Stirling1(5, 2, neg)))
        Assert.True(neg)
        Assert.Equal("11", Big(F.Stirling1(4, 2, neg)))
        Assert.False(neg)
        Assert.Equal("3628800", Big(F.Stirling1(11, 1, neg)))
        Assert.Null(F.Stirling1(-1, 2, neg))
    End Sub

    <Fact>
    Public Sub FibonacciLucasJacobsthalCarryAcrossLimbs()
        Assert.Equal("0", Big(F.LucasNumberOrFibonacciNumber(0, False)))
        Assert.Equal("55", Big(F.LucasNumberOrFibonacciNumber(10, False)))
        Assert.Equal("354224848179261915075", Big(F.LucasNumberOrFibonacciNumber(100, False)))
        Assert.Equal("2", Big(F.LucasNumberOrFibonacciNumber(0, True)))
        Assert.Equal("123", Big(F.LucasNumberOrFibonacciNumber(10, True)))
        Assert.Equal("341", Big(F.JacobsthalNumber(10)))
        Assert.Equal("683", Big(F.JacobsthalNumber(11)))
        Assert.Equal("1000000000", Big(New Long() {0, 1}))
    End Sub

    <Fact>
    Public Sub FactorialProductsAndSignificantDigits()
        Assert.Equal("60", F.Factorials_(3, 5))
        Assert.Equal("2432902008176640000", F.Factorials_(1, 20))
        Assert.Equal("2432902008176640000", F.FactorialSpeed_("20", ""))
        Assert.Equal("1", F.FactorialSpeed_("0", ""))
        Assert.Equal("2.4329E+18", F.FactorialSpeed_("20", "5"))
        Assert.Equal("", F.FactorialSpeed_("-3", ""))
        Assert.Equal("", F.FactorialSpeed_("2.5", ""))
    End Sub

    <Fact>
    Public Sub ContinuedFractionStopsWhenExactOrAtCount()
        Dim re(,) As Double = Nothing
        F.ContinueFraction(Math.PI, re, 5)
        Assert.Equal(New Double(,) {{3, 7, 15, 1, 292}}, re)
        F.ContinueFraction(3.25, re, 10)
        Assert.Equal(New Double(,) {{3, 4}}, re)
        F.ContinueFraction(-2.5, re, 10)
        Assert.Equal(New Double(,) {{-3, 2}}, re)
        F.ContinueFraction((1 + Math.Sqrt(5)) / 2, re, 8)
        Assert.Equal(8, re.Length)
        Assert.True(re.Cast(Of Double).All(Function(v) v = 1))
    End Sub

    <Fact>
    Public Sub TestStatistics()
        Dim x(,) As Double = {{1, 2, 3}}, y(,) As Double = {{4}, {5}, {6}}
        Near(-3 / Math.Sqrt(2 / 3.0), F.Test_T(x, y))
        Near(-3 / Math.Sqrt(2 / 3.0), F.Test_Z(x, y))
        Near(0.25, F.Test_F(x, New Double(,) {{2, 4, 6}}))
        Near(10 / 3.0, F.Test_X2(New Double(,) {{10, 20}}, New Double(,) {{15, 15}}))
        '不等方差时 t 与 z 不同
        Dim z(,) As Double = {{0, 10, 20, 30}}
        Near((2 - 15) / Math.Sqrt(1 / 3.0 + 500 / 3.0 / 4), F.Test_Z(x, z))
        Near((2 - 15) / Math.Sqrt((2 + 500) / 5.0 * (1 / 3.0 + 1 / 4.0)), F.Test_T(x, z))
    End Sub

    <Fact>
    Public Sub AccumulationAndInverseAccumulation()
        Dim x(,) As Double = {{1, 2}, {3, 4}}
        Assert.Equal(New Double(,) {{1, 3}, {6, 10}}, F.SumAdd(x))
        Assert.Equal(New Double(,) {{1, 1}, {1, 1}}, F.SumSub(x))
        Assert.Equal(x, F.SumSub(F.SumAdd(x)))
    End Sub

    <Fact>
    Public Sub ConfidenceIntervalsWithKnownAndUnknownVariance()
        Dim x(,) As Double = {{1, 2, 3, 2}}
        Dim r = F.NormalDistributionConfidenceInterval(x, 1, 0.95, 1)
        Near(2 - 1.959963984540054 * 0.5, r(0, 0), 0.000000001)
        Near(2 + 1.959963984540054 * 0.5, r(0, 1), 0.000000001)
        'n=2 时 t 的自由度为 1（Cauchy）
        r = F.NormalDistributionConfidenceInterval(New Double(,) {{0}, {2}}, 2, 0.95)
        Near(1 - Math.Tan(Math.PI * 0.475), r(0, 0), 0.000000001)
        Dim y(,) As Double = {{0, 2}}, w(,) As Double = {{5, 7}}
        r = F.DoubleNormalDistributionConfidenceInterval(y, 1, w, 1, 0.95, 4, 4)
        Near(-5 - 1.959963984540054 * 2, r(0, 0), 0.000000001)
        '方差未知：合并方差 sp²=2，自由度 2，半宽/√2 应为 t 分布的 0.975 分位数
        r = F.DoubleNormalDistributionConfidenceInterval(y, 1, w, 1, 0.95)
        Dim half As Double = r(0, 1) + 5
        Near(0.975, F.Tdis(half / Math.Sqrt(2), 2), 0.000000001)
        Near(-5 - half, r(0, 0))
    End Sub

    <Fact>
    Public Sub PearsonAndSpearmanCorrelationMatrices()
        Dim m(,) As Double = {{1, 2, 1, 1}, {2, 4, 8, 0}, {3, 6, 27, 1}, {4, 8, 64, 0}}
        Dim p = F.DataPearson(m, 3, 3)
        Near(1, p(0, 1))
        Near(1, p(2, 2))
        Assert.True(p(0, 2) < 0.99)
        Near(-1 / Math.Sqrt(5), p(0, 3))
        Near(p(3, 0), p(0, 3))
        Dim s = F.DataSpearman(m, 3, 3)
        Near(1, s(0, 2))
        Near(-1 / Math.Sqrt(5), s(0, 3))
    End Sub

    <Fact>
    Public Sub LinearCongruentialHaltonAndNormalGenerators()
        Dim u = F.RandLCG(5, 3, 16, 7, 0, 16, 3)
        Assert.Equal(New Double(,) {{6, 1, 8}}, u)
        u = F.RandLCG(5, 3, 16, 7, 10, 12, 1)
        Assert.Equal(10.75, u(0, 0))
        Assert.Equal(New Double(,) {{0.5, 0.25, 0.75, 0.125}}, F.RandHalton(2, 4))
        Near(1 / 9.0, F.RandHalton(3, 3)(0, 2))
        Dim g = F.RandNormalDistribution(1103515245, 12345, 2147483648L, 42, 3, 4, 20001)
        Assert.Equal(20001, g.Length)
        Dim mean As Double = g.Cast(Of Double).Average()
        Dim var As Double = g.Cast(Of Double).Sum(Function(v) (v - mean) ^ 2) / (g.Length - 1)
        Assert.InRange(mean, 2.95, 3.05)
        Assert.InRange(var, 3.85, 4.15)
    End Sub

    <Fact>
    Public Sub ShuffleKeepsElementsAndReachesTargetCorrelation()
        Dim obj(3, 4) As Double, con(3, 4) As Double
        For i As Integer = 0 To 19
            obj(i \ 5, i Mod 5) = i * i
            con(i \ 5, i Mod 5) = 20 - i
        Next
        For Each inv As Boolean In {False, True}
            Dim y = If(inv, F.RandShuffInv(obj, con, 0.1, 100000), F.RandShuff(obj, con, 0.1, 100000))
            Assert.Equal(4, y.GetLength(0))
            Assert.Equal(obj.Cast(Of Double).OrderBy(Function(v) v), y.Cast(Of Double).OrderBy(Function(v) v))
            Dim data(19, 1) As Double
            For i As Integer = 0 To 19
                data(i, 0) = y(i \ 5, i Mod 5)
                data(i, 1) = con(i \ 5, i Mod 5)
            Next
            Dim r As Double = F.DataPearson(data, 19, 1)(0, 1)
            If inv Then Assert.True(r <= -0.9) Else Assert.True(r >= 0.9)
        Next
    End Sub
End Class
