Imports System.Numerics

Public Class PluralBesselTests
    Private Shared ReadOnly P As New Plural
    Private Shared ReadOnly I As New Complex(0, 1)

    Private Shared Function C(ByVal re As Double, Optional ByVal im As Double = 0) As Plural
        Return New Plural(re, im)
    End Function

    Private Shared Function Q(ByVal z As Complex) As Plural
        Return New Plural(z.Real, z.Imaginary)
    End Function

    Private Shared Function Z(ByVal p As Plural) As Complex
        Return New Complex(p.Real, p.Imag)
    End Function

    Private Shared Sub Near(ByVal expected As Complex, ByVal actual As Plural, Optional ByVal tol As Double = 0.0000000001)
        Dim d As Double = Complex.Abs(expected - Z(actual))
        Assert.True(d <= tol * Complex.Abs(expected), "expected " & expected.ToString("R") & " got " & Z(actual).ToString("R"))
    End Sub

    <Fact>
    Public Sub HalfOrderBesselMatchesElementaryFormsInEveryQuadrant()
        For Each x In New Complex() {1.3, New Complex(2, 3), New Complex(-4, 1), New Complex(35, -2), New Complex(-3, -33), New Complex(-6, 0)}
            Dim r = Math.Sqrt(2 / Math.PI) / Complex.Sqrt(x)
            Dim h = C(0.5)
            Near(r * Complex.Sin(x), P.PluralBesselJ(h, Q(x), C(2000)))
            Near(-r * Complex.Cos(x), P.PluralBesselY(h, Q(x), C(2000)))
            Near(r * Complex.Sinh(x), P.PluralBesselI(h, Q(x), C(2000)))
            Near(Math.Sqrt(Math.PI / 2) / Complex.Sqrt(x) * Complex.Exp(-x), P.PluralBesselK(h, Q(x), C(2000)))
        Next
    End Sub

    <Fact>
    Public Sub IntegerOrdersMatchTablesAndWronskians()
        Near(0.76519768655796655, P.PluralBesselJ(C(0), C(1), C(2000)))
        Near(0.088256964215676956, P.PluralBesselY(C(0), C(1), C(2000)))
        Near(1.2660658777520082, P.PluralBesselI(C(0), C(1), C(2000)))
        Near(0.42102443824070834, P.PluralBesselK(C(0), C(1), C(2000)))
        Near(0.60190723019723457, P.PluralBesselK(C(1), C(1), C(2000)))
        For Each x In New Complex() {New Complex(3, 4), 40, New Complex(-2, -5)}
            Dim w = Z(P.PluralBesselJ(C(2), Q(x), C(2000))) * Z(P.PluralBesselY(C(3), Q(x), C(2000))) -
                    Z(P.PluralBesselJ(C(3), Q(x), C(2000))) * Z(P.PluralBesselY(C(2), Q(x), C(2000)))
            Near(-2 / (Math.PI * x), Q(w))
            w = Z(P.PluralBesselI(C(1), Q(x), C(2000))) * Z(P.PluralBesselK(C(2), Q(x), C(2000))) +
                Z(P.PluralBesselI(C(2), Q(x), C(2000))) * Z(P.PluralBesselK(C(1), Q(x), C(2000)))
            Near(1 / x, Q(w))
        Next
        ' negative integer order: J(-3,z) = -J(3,z), I(-3,z) = I(3,z)
        Near(-Z(P.PluralBesselJ(C(3), C(2, 1), C(2000))), P.PluralBesselJ(C(-3), C(2, 1), C(2000)))
        Near(Z(P.PluralBesselI(C(3), C(2, 1), C(2000))), P.PluralBesselI(C(-3), C(2, 1), C(2000)))
    End Sub

    <Fact>
    Public Sub HankelAndSphericalUseTheirClosedForms()
        For Each x In New Complex() {New Complex(2, 3), New Complex(-1, -2), New Complex(-1, 2), 5}
            Dim r = Math.Sqrt(2 / Math.PI) / Complex.Sqrt(x)
            Near(-I * r * Complex.Exp(I * x), P.PluralHankel(C(0.5), Q(x), True, Nothing))
            Near(I * r * Complex.Exp(-I * x), P.PluralHankel(C(0.5), Q(x), False, C(2000)))
            Near(Complex.Sin(x) / x, P.PluralSphericalBesselJorY(C(0), Q(x), 1, Nothing))
            Near(-Complex.Cos(x) / x, P.PluralSphericalBesselJorY(C(0), Q(x), 2, Nothing))
            Near(-I * Complex.Exp(I * x) / x, P.PluralSphericalBesselJorY(C(0), Q(x), 31, Nothing))
            Near(I * Complex.Exp(-I * x) / x, P.PluralSphericalBesselJorY(C(0), Q(x), 32, C(2000)))
        Next
        Near(1, P.PluralSphericalBesselJorY(C(0), C(0), 1, Nothing))
        Dim j1 = P.PluralSphericalBesselJorY(C(1), C(0), 1, Nothing)
        Assert.Equal(0.0, j1.Real)
        Dim x3 As New Complex(40, 1)
        Near(Complex.Sin(x3) / (x3 * x3) - Complex.Cos(x3) / x3, P.PluralSphericalBesselJorY(C(1), Q(x3), 1, Nothing))
    End Sub

    <Fact>
    Public Sub KelvinFunctionsMatchSeriesAndHalfOrderForms()
        ' ber0(1), bei0(1) from their power series
        Dim ber As Double = 0, bei As Double = 0, f As Double = 1
        For k = 0 To 10
            ber += (-1) ^ k * 0.5 ^ (4 * k) / (Fact(2 * k) ^ 2)
            bei += (-1) ^ k * 0.5 ^ (4 * k + 2) / (Fact(2 * k + 1) ^ 2)
        Next
        Near(ber, P.PluralKelvinBer(C(0), C(1), Nothing))
        Near(bei, P.PluralKelvinBei(C(0), C(1), C(2000)))
        Near(0.28670620872831603, P.PluralKelvin_KerOrKei(C(0), C(1), Nothing, True), 0.000000001)
        Near(-0.49499463651872, P.PluralKelvin_KerOrKei(C(0), C(1), Nothing, False), 0.000000001)
        For Each x In New Double() {3, 35}
            Dim w = x * Complex.Exp(I * 3 * Math.PI / 4)
            Dim jb = Complex.Sqrt(2 / (Math.PI * w)) * Complex.Sin(w)
            Near(jb.Real, P.PluralKelvinBer(C(0.5), C(x), Nothing))
            Near(jb.Imaginary, P.PluralKelvinBei(C(0.5), C(x), Nothing))
            w = x * Complex.Exp(I * Math.PI / 4)
            Dim kk = Complex.Exp(-I * Math.PI / 4) * Complex.Sqrt(Math.PI / (2 * w)) * Complex.Exp(-w)
            Near(kk.Real, P.PluralKelvin_KerOrKei(C(0.5), C(x), Nothing, True))
            Near(kk.Imaginary, P.PluralKelvin_KerOrKei(C(0.5), C(x), C(2000), False))
        Next
        ' complex x: ber = (J(x e^(3pi i/4)) + J(x e^(-3pi i/4)))/2 for |arg x| < pi/4
        For Each x In New Complex() {New Complex(3, 0.5), New Complex(35, 4)}
            Dim jp = Z(P.PluralBesselJ(C(0.3), Q(x * Complex.Exp(I * 3 * Math.PI / 4)), C(2000)))
            Dim jm = Z(P.PluralBesselJ(C(0.3), Q(x * Complex.Exp(-I * 3 * Math.PI / 4)), C(2000)))
            Near((jp + jm) / 2, P.PluralKelvinBer(C(0.3), Q(x), Nothing))
            Near((jp - jm) / (2 * I), P.PluralKelvinBei(C(0.3), Q(x), Nothing))
        Next
    End Sub

    Private Shared Function Fact(ByVal n As Integer) As Double
        Dim r As Double = 1
        For k = 2 To n
            r *= k
        Next
        Return r
    End Function

    <Fact>
    Public Sub StruveSeriesReflectionAndAsymptoticBranches()
        For Each x In New Complex() {2.5, New Complex(1, 2), 40, New Complex(-35, 3), New Complex(3, -38), New Complex(5, 40)}
            Dim r = Math.Sqrt(2 / Math.PI) / Complex.Sqrt(x)
            Near(r * (1 - Complex.Cos(x)), P.PluralStruveH(C(0.5), Q(x), Nothing))
            Near(r * (Complex.Cosh(x) - 1), P.PluralStruveL(C(0.5), Q(x), C(2000)))
        Next
        ' Weber E0 = -H0 and E1 = 2/pi - H1 tie the quadrature to the series and to Y + asymptotic part
        For Each x In New Complex() {2, New Complex(3, 2), 45}
            Near(-Z(P.PluralStruveH(C(0), Q(x), Nothing)), P.PluralAngerE(C(0), Q(x), C(1000)))
            Near(2 / Math.PI - Z(P.PluralStruveH(C(1), Q(x), Nothing)), P.PluralAngerE(C(1), Q(x), C(1000)))
        Next
        ' H(0)+H(2) = (2/z)H(1) + (z/2)/(sqrt(pi) Gamma(5/2)), L(0)-L(2) likewise, on every large-|z| route
        Dim g = 0.75 * Math.PI
        For Each x In New Complex() {New Complex(20, 20), 40, New Complex(-35, 10), New Complex(5, -40), New Complex(-31, -3)}
            Dim t = x / 2 / g
            Near(2 / x * Z(P.PluralStruveH(C(1), Q(x), Nothing)) + t, Q(Z(P.PluralStruveH(C(0), Q(x), Nothing)) + Z(P.PluralStruveH(C(2), Q(x), Nothing))))
            Near(2 / x * Z(P.PluralStruveL(C(1), Q(x), Nothing)) + t, Q(Z(P.PluralStruveL(C(0), Q(x), Nothing)) - Z(P.PluralStruveL(C(2), Q(x), Nothing))))
        Next
        ' half-integer orders where the series has a pole: H(-3/2) = -J(3/2), L(-3/2) = I(3/2)
        Near(-Z(P.PluralBesselJ(C(1.5), C(2, 1), C(2000))), P.PluralStruveH(C(-1.5), C(2, 1), Nothing))
        Near(Z(P.PluralBesselI(C(1.5), C(2, 1), C(2000))), P.PluralStruveL(C(-1.5), C(2, 1), Nothing))
        ' L0(x) = -i H0(ix) across the two large-|z| routes of L
        Near(-I * Z(P.PluralStruveH(C(0), C(0, 40), Nothing)), P.PluralStruveL(C(0), C(40), Nothing))
    End Sub

    <Fact>
    Public Sub AngerJEqualsBesselJAtIntegerOrder()
        Near(Z(P.PluralBesselJ(C(2), C(3), C(2000))), P.PluralAngerJ(C(2), C(3), C(8000)))
        Near(Z(P.PluralBesselJ(C(1), C(1, -2), C(2000))), P.PluralAngerJ(C(1), C(1, -2), C(8000)))
        ' non-integer order differs from Bessel J by (sin(nu*pi)/pi) * integral of exp(-z sinh t - nu t)
        Dim a = Z(P.PluralAngerJ(C(0.5), C(2), C(8000))) - Z(P.PluralBesselJ(C(0.5), C(2), C(2000)))
        Dim s As Double = 0, h As Double = 0.0005
        For k = 0 To 40000
            Dim t = k * h
            s += If(k = 0 Or k = 40000, 0.5, 1) * Math.Exp(-2 * Math.Sinh(t) - 0.5 * t) * h
        Next
        Near(s / Math.PI, Q(a), 0.000001)
    End Sub

    <Fact>
    Public Sub AiryValuesAndWronskianOnAllBranches()
        Near(0.35502805388781722, P.PluralAiryAi(C(0)))
        Near(-0.25881940379280681, P.PluralAiryAiDerivative(C(0)))
        Near(0.61492662744600074, P.PluralAiryBi(C(0)))
        Near(0.44828835735382636, P.PluralAiryBiDerivative(C(0)))
        Near(0.034924130423274379, P.PluralAiryAi(C(2)))
        Near(0.00010834442813607441, P.PluralAiryAi(C(5)))
        Near(-0.37881429367765816, P.PluralAiryAi(C(-3)))
        For Each x In New Complex() {1, 4, -6, New Complex(3, 5), New Complex(-5, -2), New Complex(0.5, 2), New Complex(2, -3)}
            Dim w = Z(P.PluralAiryAi(Q(x))) * Z(P.PluralAiryBiDerivative(Q(x))) - Z(P.PluralAiryAiDerivative(Q(x))) * Z(P.PluralAiryBi(Q(x)))
            Near(1 / Math.PI, Q(w))
        Next
    End Sub

    <Fact>
    Public Sub ConfluentFunctionsAndWhittaker()
        For Each x In New Complex() {New Complex(3, 4), -20, 0.7}
            Near((Complex.Exp(x) - 1) / x, P.PluralConfluentHypergeometricM(C(1), C(2), Q(x), Nothing))
        Next
        Near(1 - 2 * 3.0 / 1.5 + 9 / (1.5 * 2.5), P.PluralConfluentHypergeometricM(C(-2), C(1.5), C(3), C(100)))
        Dim a As New Complex(0.3, 0.2)
        For Each x In New Complex() {New Complex(2, -1), 0.2, New Complex(-3, 0.5), -3, 30}
            Near(Complex.Pow(x, -a), P.PluralConfluentHypergeometricU(Q(a), Q(a + 1), Q(x), Nothing))
        Next
        Near(Complex.Pow(1.7, 0.7), P.PluralConfluentHypergeometricU(C(-0.7), C(0.3), C(1.7), C(2000)))
        Near(New Complex(1.5 - 2, -1), P.PluralConfluentHypergeometricU(C(-1), C(2), C(1.5, -1), Nothing))
        ' Kummer: U(a,b,z) = z^(1-b) U(a-b+1, 2-b, z)
        Near(Math.Pow(1.5, -1.5) * Z(P.PluralConfluentHypergeometricU(C(-1), C(-0.5), C(1.5), Nothing)),
             P.PluralConfluentHypergeometricU(C(0.5), C(2.5), C(1.5), Nothing))
        ' U(1/4,1/2,z) = G(1/2)/G(3/4) M(1/4,1/2,z) + G(-1/2)/G(1/4) z^(1/2) M(3/4,3/2,z)
        Dim sp = Math.Sqrt(Math.PI)
        For Each x In New Complex() {1.5, New Complex(0.3, 2), New Complex(-2, 1), New Complex(-5, -0.5)}
            Near(sp / 1.2254167024651776 * Z(P.PluralConfluentHypergeometricM(C(0.25), C(0.5), Q(x), Nothing)) -
                 2 * sp / 3.6256099082219083 * Complex.Sqrt(x) * Z(P.PluralConfluentHypergeometricM(C(0.75), C(1.5), Q(x), Nothing)),
                 P.PluralConfluentHypergeometricU(C(0.25), C(0.5), Q(x), Nothing))
        Next
        Dim y As New Complex(1.2, -0.4)
        Near(2 * Complex.Sinh(y), P.PluralWhittaker(C(0), C(0.5), Q(2 * y), Nothing, True))
        Near(Complex.Exp(-y / 2), P.PluralWhittaker(C(0), C(0.5), Q(y), C(2000), False))
    End Sub

    <Fact>
    Public Sub CoulombWaveFReducesToRiccatiBesselAndNormalisation()
        For Each x In New Complex() {2.5, New Complex(1, 0.5)}
            Near(Complex.Sin(x), P.PluralCoulombWaveF(C(0), C(0), Q(x), Nothing))
            Near(Complex.Sin(x) / x - Complex.Cos(x), P.PluralCoulombWaveF(C(1), C(0), Q(x), C(10000)))
        Next
        ' F_L(eta, rho) ~ C_L(eta) rho^(L+1) for small rho: C0(1) = sqrt(2 pi/(e^(2 pi)-1)), C2(1) = 4 e^(-pi/2) |G(3+i)|/5!, next term eta rho/(L+1)
        Dim c0 = Math.Sqrt(2 * Math.PI / (Math.Exp(2 * Math.PI) - 1))
        Near(c0 * 0.00000001 * (1 + 0.00000001), P.PluralCoulombWaveF(C(0), C(1), C(0.00000001), Nothing), 0.00000001)
        Dim c2 = 4 * Math.Exp(-Math.PI / 2) * Math.Sqrt(10 * Math.PI / Math.Sinh(Math.PI)) / 120
        Near(c2 * 0.000000000001 * (1 + 0.0001 / 3), P.PluralCoulombWaveF(C(2), C(1), C(0.0001), Nothing), 0.0000001)
    End Sub

    <Fact>
    Public Sub Hypergeometric2F1AcrossTheSeriesPfaffAndPathRegions()
        For Each x In New Complex() {0.3, -3, New Complex(2, 1), 0.95, New Complex(-10, 10), New Complex(1.2, -0.1), 3}
            Near(-Complex.Log(1 - x) / x, P.Hypergeometric2F1(C(1), C(1), C(2), Q(x), 4000, False))
        Next
        Near(Complex.Pow(1 - New Complex(5, -2), -0.3), P.Hypergeometric2F1(C(0.3), C(0.7, 1), C(0.7, 1), C(5, -2), 4000, False))
        Dim a As New Complex(0.3, 0.2)
        For Each x In New Complex() {New Complex(1.2, 0.5), New Complex(-1, 2), New Complex(0.5, 3), New Complex(1.5, 0.05), New Complex(1.5, -0.05)}
            Near(Complex.Sin((2 * a - 1) * x) / ((2 * a - 1) * Complex.Sin(x)), P.Hypergeometric2F1(Q(a), Q(1 - a), C(1.5), Q(Complex.Sin(x) * Complex.Sin(x)), 4000, False))
        Next
        Near(Complex.Asin(0.9) / 0.9, P.Hypergeometric2F1(C(0.5), C(0.5), C(1.5), C(0.81), 4000, False))
        ' z = 1 by Gauss's sum, divergent there when Re(c-a-b) <= 0, and the regularized form
        Near(2, P.Hypergeometric2F1(C(1), C(1), C(3), C(1), 4000, False))
        Assert.True(Double.IsInfinity(P.Hypergeometric2F1(C(1), C(1), C(2), C(1), 4000, False).Real))
        Near(1 / 0.7 / Math.Sqrt(Math.PI), P.Hypergeometric2F1(C(1), C(0.5), C(0.5), C(0.3), 4000, True))
        Assert.True(Double.IsNaN(P.Hypergeometric2F1(C(1), C(1), C(-1), C(0.3), 4000, False).Real))
    End Sub
End Class
