Public Class PluralTests
    Private ReadOnly t As New Plural

    Private Shared Function C(ByVal re As Double, ByVal im As Double) As Plural
        Return New Plural(re, im)
    End Function

    Private Shared Sub Near(ByVal re As Double, ByVal im As Double, ByVal z As Plural, Optional ByVal tol As Double = 0.000000000001)
        Assert.True(Math.Abs(z.Real - re) <= tol * Math.Max(1, Math.Abs(re)) And Math.Abs(z.Imag - im) <= tol * Math.Max(1, Math.Abs(im)),
                    "expected " & re & " + " & im & "i, got " & z.Real & " + " & z.Imag & "i")
    End Sub

    Private Shared Function Eval(ByVal cm As ClassMatrix, ByVal s As String) As Plural
        Dim re As Double, im As Double
        Assert.True(cm.PluralRunMain(s, re, im), s)
        Return New Plural(re, im)
    End Function

    <Fact>
    Public Sub InverseFunctionsInvertOnBothBranchesAndBranchesDiffer()
        Dim z = C(0.3, 0.7)
        Near(0.3, 0.7, t.PluralSin(t.PluralAsin(z, True)))
        Near(0.3, 0.7, t.PluralSin(t.PluralAsin(z, False)))
        Near(0.3, 0.7, t.PluralCos(t.PluralAcos(z, False)))
        Near(0.3, 0.7, t.PluralTan(t.PluralAtan(z, False)))
        Near(0.3, 0.7, t.PluralSinh(t.PluralAsinh(z, False)))
        Near(0.3, 0.7, t.PluralCosh(t.PluralAcosh(z, False)))
        Near(0.3, 0.7, t.PluralTanh(t.PluralAtanh(z, False)))
        ' the two branches are the other solutions: π - w, -w, w + π, iπ - w, -w, w + iπ
        Dim w = t.PluralAsin(z, True)
        Near(Math.PI - w.Real, -w.Imag, t.PluralAsin(z, False))
        w = t.PluralAtanh(z, True)
        Near(w.Real, w.Imag + Math.PI, t.PluralAtanh(z, False))
        ' principal values on the real axis and where the naive formula cancels
        Near(Math.PI / 4, 0, t.PluralAtan(C(1, 0), True))
        Near(Math.Log(2 + Math.Sqrt(3)), Math.PI, t.PluralAcosh(C(-2, 0), True))
        Near(-Math.PI / 2, Math.Log(2.0E+10), t.PluralAsin(C(-1.0E+10, 0), True))
        Near(Math.Log(2.0E+10), 0, t.PluralAsinh(C(1.0E+10, 0), True))
        Near(0.000000001, 0, t.PluralAtanh(C(0.000000001, 0), True), 0.0000000000000001)
    End Sub

    <Fact>
    Public Sub HyperbolicAndTangentKeepIdentitiesWithoutOverflow()
        Dim z = C(0.5, 0.25)
        Dim ch = t.PluralCosh(z), sh = t.PluralSinh(z)
        Near(1, 0, ch * ch - sh * sh)
        Near((sh / ch).Real, (sh / ch).Imag, t.PluralTanh(z))
        Near((t.PluralSin(z) / t.PluralCos(z)).Real, (t.PluralSin(z) / t.PluralCos(z)).Imag, t.PluralTan(z))
        Near(0, 1, t.PluralTan(C(1, 400)))
        Near(-1, 0, t.PluralTanh(C(-400, 1)))
    End Sub

    <Fact>
    Public Sub PowerIsExactForIntegersAndHandlesZeroBase()
        Dim r = C(0, 1) ^ C(2, 0)
        Assert.Equal(-1.0, r.Real)
        Assert.Equal(0.0, r.Imag)
        Near(0.25, 0, C(2, 0) ^ -2)
        Near(1, Math.Sqrt(3), C(-8, 0) ^ (1 / 3))
        Near(1, 0, C(0, 0) ^ C(0, 0))
        Near(0, 0, C(0, 0) ^ C(2, 1))
        Assert.True(Double.IsPositiveInfinity((C(0, 0) ^ C(-1, 0)).Real))
    End Sub

    <Fact>
    Public Sub SignIsUnitDirectionAndZeroAtZero()
        Near(0.6, 0.8, t.PluralSign(C(3, 4)))
        Near(-1, 0, t.PluralSign(C(-7, 0)))
        Near(0, 0, t.PluralSign(C(0, 0)))
    End Sub

    <Fact>
    Public Sub MulLogSolvesWeToTheWOnPrincipalBranch()
        Near(0.56714329040978384, 0, t.PluralMulLog(C(1, 0), 1000, 0.0000000001))
        Near(1, 0, t.PluralMulLog(C(Math.E, 0), 1000, 0.0000000001))
        Near(-0.31813150520476413, 1.3372357014306895, t.PluralMulLog(C(-1, 0), 1000, 0.0000000001))
        Near(-1, 0, t.PluralMulLog(C(-1 / Math.E, 0), 1000, 0.0000000001), 0.00000001)
        Dim w = t.PluralMulLog(C(100, -50), 1000, 0.0000000001)
        Near(100, -50, w * t.PluralExp(w))
        ' the iteration count bounds the work: one step is not yet converged
        Assert.True(Math.Abs(t.PluralMulLog(C(100, -50), 1, 0).Real - w.Real) > 0.000001)
    End Sub

    <Fact>
    Public Sub MeansConvergeAndStopOnPrecisionOrCount()
        Near(1.1981402347355922, 0, t.PluralArithmeticGeometricMean(1, Math.Sqrt(2), 1000, 1.0E-16))
        ' GHM(a,b) * AGM(a,b) = a*b, also off the real axis
        Dim a = C(1, 2), b = C(3, -1)
        Near((a * b).Real, (a * b).Imag, t.PluralGeometryHarmonicMean(a, b, 1000, 1.0E-16) * t.PluralArithmeticGeometricMean(a, b, 1000, 1.0E-16))
        Near(1, 0, t.PluralArithmeticGeometricMean(1, 2, 1000, 10))
        Near(1.5, 0, t.PluralArithmeticGeometricMean(1, 2, 1, 0))
        Near(Math.Sqrt(2), 0, t.PluralGeometryHarmonicMean(1, 2, 1, 0))
    End Sub

    <Fact>
    Public Sub PolynomialsFollowTheirTypeNumbers()
        Dim expect() As Double = {-0.14583333333333334, -0.4375, 0, 0, -1, -1, -5, 1.625, 2, 10.75, 0.5, 1.375}
        For k As Integer = 1 To 12
            Near(expect(k - 1), 0, t.PluralPolyGetValue(3, 0.5, k))
        Next
        Near(0.3125, 0, t.PluralPolyGetValue(4, 0.5, 3))
        Near(7 / 240, 0, t.PluralPolyGetValue(4, 0.5, 4))
        Near(2, 0, t.PluralPolyGetValue(0, 0.5, 8))
        Near(-3, 0, t.PluralPolyGetValue(2, C(0, 1), 5))
        Assert.True(Double.IsNaN(t.PluralPolyGetValue(-1, 0.5, 2).Real))
    End Sub

    <Fact>
    Public Sub InverseFunctionInvertsGammaBetaAndErf()
        ' P(2,x) = 1 - e^-x (1+x);  I_x(2,2) = 3x^2 - 2x^3
        Near(1.5, 0, t.PluralInverseFunction(1 - Math.Exp(-1.5) * 2.5, 2, Nothing, 1), 0.000000001)
        Near(0.3, 0, t.PluralInverseFunction(0.216, 2, 2, 2), 0.000000001)
        Near(0.47693627620446987, 0, t.PluralInverseFunction(0.5, Nothing, Nothing, 3), 0.000000001)
        Near(1, 1, t.PluralInverseFunction(C(1.3161512816979477, 0.19045346923783471), Nothing, Nothing, 3), 0.000000001)
    End Sub

    <Fact>
    Public Sub EvaluatorParsesPrecedenceVariablesAndFunctions()
        Dim cm As New ClassMatrix
        cm.PluralData = New Plural(2) {}
        cm.PluralData(1) = C(3, 4) : cm.PluralData(1).Name = "ans"
        cm.PluralData(2) = C(0, 2) : cm.PluralData(2).Name = "z"
        Near(7, 0, Eval(cm, "1+2*3"))
        Near(-4, 0, Eval(cm, "-2^2"))
        Near(0.5, 0, Eval(cm, "2^-1"))
        Near(5, 0, Eval(cm, "3--2"))
        Near(-5, 10, Eval(cm, "(1,2)*(3,4)"))
        Near(1, 2, Eval(cm, "2i+1"))
        Near(-2, 0, Eval(cm, "z*i"))
        Near(5, 0, Eval(cm, "abs(ans)"))
        Near(0, 2, Eval(cm, "sqrt(-4)"))
        Near(2, 0, Eval(cm, "log10(100)"))
        Near(1 / Math.Tan(1), 0, Eval(cm, "cot(1)"))
        Near(Math.PI / 2, 0, Eval(cm, "acot(0)"))
        Near(-1, 0, Eval(cm, "exp(i*pi)"))
        Near(1024, 0, Eval(cm, "pow(2, 10)"))
        Near(-6.5, 0, Eval(cm, "polylegendre(2,z)"))
        Near(1.4567910310469068, 0, Eval(cm, "meanarithmeticgeometric(1,2,1e-10,5)"))
        Assert.True(Double.IsNaN(Eval(cm, "1/0").Real))
    End Sub

    <Fact>
    Public Sub EvaluatorRejectsMalformedExpressions()
        Dim cm As New ClassMatrix
        cm.PluralData = New Plural(0) {}
        Dim re As Double = 9, im As Double = 9
        For Each s In {"sin(", "foo", "1+", "sin(1,2)", "2*(3", "(3,2)5", "1.5.2", "besselj(1)", "", "2in"}
            Assert.False(cm.PluralRunMain(s, re, im), s)
        Next
        Assert.Equal(9.0, re)
    End Sub

    <Fact>
    Public Sub CarlsonFormsMatchTestValuesIncludingComplexAndPrincipalValue()
        Near(Math.PI, 0, t.PluralEllipticRC(0, 0.25))
        Near(Math.Log(2), 0, t.PluralEllipticRC(2.25, 2))
        Near(Math.Log(2) / 3, 0, t.PluralEllipticRC(0.25, -2))
        Near(1.1107207345395915, -1.1107207345395915, t.PluralEllipticRC(0, C(0, 1)))
        Near(1.3110287771460598, 0, t.PluralEllipticRF(1, 2, 0))
        Near(1.8540746773013719, 0, t.PluralEllipticRF(C(0, 1), C(0, -1), 0))
        Near(1.7972103521033884, 0, t.PluralEllipticRJ(0, 2, 1, 1))
        Near(0.14297579667156753, 0, t.PluralEllipticRJ(2, 3, 4, 5))
        Near(1.6490011662710884, 0, t.PluralEllipticRJ(C(0, 1), C(0, -1), 0, 2))
        Near(Math.PI, 0, t.PluralEllipticRG(0, 16, 16))
        Near(1.7255030280692277, 0, t.PluralEllipticRG(2, 3, 4))
        Assert.True(Double.IsPositiveInfinity(t.PluralEllipticRF(0, 0, 1).Real))
    End Sub

    <Fact>
    Public Sub LegendreIntegralsUseParameterMAndReduceTheAmplitude()
        Near(1.8540746773013719, 0, t.PluralEllipticIntegralK(0.5))
        Near(1.3506438810476755, 0, t.PluralEllipticIntegralE(0.5))
        Near(1.3110287771460598, -1.3110287771460598, t.PluralEllipticIntegralK(2))
        Near(1.2261911708835171, 0, t.PluralIncompleteEllipticIntegralF(1, 1))
        Near(Math.Sin(1), 0, t.PluralEllipticE(1, 1))
        Near(3 * 1.8540746773013719, 0, t.PluralIncompleteEllipticIntegralF(1.5 * Math.PI, 0.5))
        Near(3.2005953291755436, 0.50713916519906865, t.PluralIncompleteEllipticIntegralF(C(2, 0.3), 0.8))
        Near(1.3667140473870789, 0.17275479866968246, t.PluralEllipticE(C(2, 0.3), 0.8))
        Near(Math.PI / (2 * Math.Sqrt(0.5)), 0, t.PluralEllipticIntegralPi(0.5, Math.PI / 2, 0))
        Near(1.4579027958975526, 0, t.PluralEllipticIntegralPi(0.4, 1.1, 0.6))
        Near(0.72504168114665468, 0.25363373139422435, t.PluralEllipticIntegralPi(C(0.2, 0.3), C(0.7, 0.2), C(0.5, -0.3)))
    End Sub

    <Fact>
    Public Sub JacobiFunctionsSelectByTypeAndHandleComplexAndLargeParameter()
        Dim k = t.PluralEllipticIntegralK(0.5)
        Near(1, 0, t.PluralJacobiSnCnDn(k, 0.5, 1))
        Near(0, 0, t.PluralJacobiSnCnDn(k, 0.5, 2))
        Near(Math.Sqrt(0.5), 0, t.PluralJacobiSnCnDn(k, 0.5, 3))
        Near(Math.Tanh(0.7), 0, t.PluralJacobiSnCnDn(0.7, 1, 1))
        Dim u = C(0.4, 0.9)
        Near(0.632400109455138, 0.932983314007071, t.PluralJacobiSnCnDn(u, 0.3, 1))
        Near(1.3760330316194129, -0.49391882742728954, t.PluralJacobiSnCnDn(u, C(0.3, 0.4), 2))
        Near(1.3197407336028462, -0.056065835777830537, t.PluralJacobiSnCnDn(u, C(0.3, 0.4), 3))
        Near(0.39672183774725356, 0, t.PluralJacobiSnCnDn(3.7, 2.5, 3))
        ' period 2iK(1-m) of sn
        Dim sn = t.PluralJacobiSnCnDn(u, 0.3, 1)
        Dim sn2 = t.PluralJacobiSnCnDn(u + C(0, 2) * t.PluralEllipticIntegralK(0.7), 0.3, 1)
        Near(sn.Real, sn.Imag, sn2)
    End Sub

    <Fact>
    Public Sub ZetaAndHeumanLambdaIncludingTheirLimits()
        Near(0.074934737412984, 0, t.PluralJacobiZeta(0.6, 0.3))
        Near(0, 0, t.PluralJacobiZeta(Math.PI / 2, 0.5))
        Near(Math.Sin(1), 0, t.PluralJacobiZeta(1, 1))
        Near(0.521065512661563, 0, t.PluralHeumanLambda(0.6, 0.3))
        Near(1, 0, t.PluralHeumanLambda(Math.PI / 2, 0.5))
        Near(Math.Sin(1), 0, t.PluralHeumanLambda(1, 0))
        Dim cm As New ClassMatrix
        cm.PluralData = New Plural(0) {}
        Near(1.8540746773013719, 0, Eval(cm, "elliptick(0.5)"))
        Near(t.PluralEllipticIntegralPi(0.3, 1.5707963267949, 0.5).Real, 0, Eval(cm, "ellipticpi(0.3,0.5)"))
        Near(1.7972103521033884, 0, Eval(cm, "ellipticrd(0,2,1)"))
    End Sub
End Class
