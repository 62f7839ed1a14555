''' <summary>
''' Complex Bessel, Hankel, Kelvin, Struve, Anger, Airy, Whittaker, Coulomb and hypergeometric functions.
''' The optional trailing Plural (s or v) is the work size: series term cap and quadrature panel count.
''' </summary>
Partial Public Class Plural
    '5点Gauss-Legendre节点和权
    Private Shared ReadOnly BsGx() As Double = {0, -Math.Sqrt(5 - 2 * Math.Sqrt(10 / 7)) / 3, Math.Sqrt(5 - 2 * Math.Sqrt(10 / 7)) / 3,
        -Math.Sqrt(5 + 2 * Math.Sqrt(10 / 7)) / 3, Math.Sqrt(5 + 2 * Math.Sqrt(10 / 7)) / 3}
    Private Shared ReadOnly BsGw() As Double = {128 / 225, (322 + 13 * Math.Sqrt(70)) / 900, (322 + 13 * Math.Sqrt(70)) / 900,
        (322 - 13 * Math.Sqrt(70)) / 900, (322 - 13 * Math.Sqrt(70)) / 900}

    'J_ν(z)，p 为阶 ν，d 为自变量 z
    Public Function PluralBesselJ(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsJ(p, d, BsN(s, 2000))
    End Function

    'Y_ν(z)
    Public Function PluralBesselY(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsY(p, d, BsN(s, 2000))
    End Function

    'I_ν(z)
    Public Function PluralBesselI(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsI(p, d, BsN(s, 2000))
    End Function

    'K_ν(z)
    Public Function PluralBesselK(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsK(p, d, BsN(s, 2000))
    End Function

    'Hankel函数 H1 (first=True) 或 H2
    Public Function PluralHankel(ByVal p As Plural, ByVal d As Plural, ByVal first As Boolean, ByVal s As Plural) As Plural
        Return BsH(p, d, first, BsN(s, 2000))
    End Function

    '球Bessel函数: type_ 1 j, 2 y, 31 h1, 32 h2
    Public Function PluralSphericalBesselJorY(ByVal p As Plural, ByVal d As Plural, ByVal type_ As Integer, ByVal s As Plural) As Plural
        Dim n As Integer = BsN(s, 2000)
        If type_ = 1 And Abs(d) <= 30 Then
            Dim ratio As Double
            Dim r As Plural = Bs0F1r(p + 0.5, -(d * d) / 4.0, n, ratio)
            If ratio < 1.0E+12 Then Return Math.Sqrt(Math.PI) / 2 * ((d / 2.0) ^ p) * r
        End If
        Dim f As Plural = PluralSqrt(Math.PI / (2.0 * d)), q As Plural = p + 0.5
        If type_ = 1 Then Return f * BsJ(q, d, n)
        If type_ = 2 Then Return f * BsY(q, d, n)
        Return f * BsH(q, d, type_ = 31, n)
    End Function

    'Kelvin函数 ber_ν(x)
    Public Function PluralKelvinBer(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsKelvin(p, d, BsN(s, 2000), True)
    End Function

    'Kelvin函数 bei_ν(x)
    Public Function PluralKelvinBei(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsKelvin(p, d, BsN(s, 2000), False)
    End Function

    'Kelvin函数 ker_ν(x) (ker=True) 或 kei_ν(x)
    Public Function PluralKelvin_KerOrKei(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural, ByVal ker As Boolean) As Plural
        Dim n As Integer = BsN(s, 2000)
        Dim q As Double = Math.PI / 4
        Dim fp As Plural = PluralExp(New Plural(0, -Math.PI / 2) * p) * BsK(p, d * New Plural(Math.Cos(q), Math.Sin(q)), n)
        Dim fm As Plural = PluralExp(New Plural(0, Math.PI / 2) * p) * BsK(p, d * New Plural(Math.Cos(q), -Math.Sin(q)), n)
        If ker Then Return (fp + fm) / 2.0
        Return (fp - fm) / New Plural(0, 2)
    End Function

    'Struve函数 H_ν(z)
    Public Function PluralStruveH(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsStruve(p, d, BsN(s, 2000), False)
    End Function

    '修正Struve函数 L_ν(z)
    Public Function PluralStruveL(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsStruve(p, d, BsN(s, 2000), True)
    End Function

    'Anger函数 J_ν(z) = (1/π)∫[0,π] cos(νθ - z sinθ) dθ，s 为积分分段数
    Public Function PluralAngerJ(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsQuad(Function(t) PluralCos(p * t - d * Math.Sin(t)), 0, Math.PI, CInt(s.Real)) / Math.PI
    End Function

    'Weber函数 E_ν(z) = (1/π)∫[0,π] sin(νθ - z sinθ) dθ
    Public Function PluralAngerE(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural) As Plural
        Return BsQuad(Function(t) PluralSin(p * t - d * Math.Sin(t)), 0, Math.PI, CInt(s.Real)) / Math.PI
    End Function

    Public Function PluralAiryAi(ByVal p As Plural) As Plural
        Return BsAiry(p, False)
    End Function

    Public Function PluralAiryAiDerivative(ByVal p As Plural) As Plural
        Return BsAiry(p, True)
    End Function

    'Bi(z) = e^(iπ/6) Ai(ωz) + e^(-iπ/6) Ai(ω²z)
    Public Function PluralAiryBi(ByVal p As Plural) As Plural
        If Abs(p) <= 2.5 Then Return BsAirySeries(p)(2)
        Return BsPolar(1, Math.PI / 6) * BsAiry(BsTurn(p, 2 * Math.PI / 3), False) + BsPolar(1, -Math.PI / 6) * BsAiry(BsTurn(p, -2 * Math.PI / 3), False)
    End Function

    'Bi'(z) = e^(5iπ/6) Ai'(ωz) + e^(-5iπ/6) Ai'(ω²z)
    Public Function PluralAiryBiDerivative(ByVal p As Plural) As Plural
        If Abs(p) <= 2.5 Then Return BsAirySeries(p)(3)
        Return BsPolar(1, 5 * Math.PI / 6) * BsAiry(BsTurn(p, 2 * Math.PI / 3), True) + BsPolar(1, -5 * Math.PI / 6) * BsAiry(BsTurn(p, -2 * Math.PI / 3), True)
    End Function

    'Whittaker函数 M_κ,μ(z) (isM=True) 或 W_κ,μ(z)
    Public Function PluralWhittaker(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural, ByVal v As Plural, ByVal isM As Boolean) As Plural
        Dim a As Plural = d - p + 0.5, b As Plural = 2.0 * d + 1
        Dim f As Plural = PluralExp(-s / 2.0) * (s ^ (d + 0.5))
        If isM Then Return f * BsM(a, b, s, BsN(v, 10000))
        Return f * BsU(a, b, s, BsN(v, 2000))
    End Function

    'Coulomb波函数 F_L(η,ρ) = C_L(η) ρ^(L+1) e^(-iρ) M(L+1-iη, 2L+2, 2iρ)
    Public Function PluralCoulombWaveF(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural, ByVal v As Plural) As Plural
        Dim ie As Plural = New Plural(0, 1) * d
        Dim c As Plural = (2.0 ^ p) * PluralExp(-Math.PI / 2 * d) * PluralExp((SpLnGamma(p + 1 + ie) + SpLnGamma(p + 1 - ie)) / 2.0) * BsRGamma(2.0 * p + 2)
        Dim i2 As Plural = New Plural(0, 1) * s
        Return c * (s ^ (p + 1)) * PluralExp(-i2) * BsM(p + 1 - ie, 2.0 * p + 2, 2.0 * i2, BsN(v, 10000))
    End Function

    'Kummer函数 M(a,b,z) = 1F1(a;b;z)
    Public Function PluralConfluentHypergeometricM(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural, ByVal v As Plural) As Plural
        Return BsM(p, d, s, BsN(v, 10000))
    End Function

    'Tricomi函数 U(a,b,z)
    Public Function PluralConfluentHypergeometricU(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural, ByVal v As Plural) As Plural
        Return BsU(p, d, s, BsN(v, 2000))
    End Function

    'Gauss超几何函数 2F1(a,b;c;z)，n 为级数项数上限，regularized 时除以 Γ(c)
    Public Function Hypergeometric2F1(ByVal a As Plural, ByVal b As Plural, ByVal c As Plural, ByVal z As Plural, ByVal n As Integer, ByVal regularized As Boolean) As Plural
        Dim f As Plural, ratio As Double
        If z.Real = 1 And z.Imag = 0 Then
            If (c - a - b).Real > 0 Then
                f = BsRGamma(c - a) * BsRGamma(c - b) / (BsRGamma(c) * BsRGamma(c - a - b))
            Else
                f = New Plural(Double.PositiveInfinity, 0)
            End If
        ElseIf Abs(z) <= 0.5 Or BsNonPosInt(a) Or BsNonPosInt(b) Then
            f = BsSeries(New Plural() {a, b}, New Plural() {c}, z, n, ratio)
        ElseIf Abs(z / (z - 1)) <= 0.5 Then
            f = ((1 - z) ^ (-a)) * BsSeries(New Plural() {a, c - b}, New Plural() {c}, z / (z - 1), n, ratio)
        Else
            f = Bs2F1Path(a, b, c, z, n)
        End If
        If regularized Then f = f * BsRGamma(c)
        Return f
    End Function

    '------------------------------ 内部 ------------------------------

    Private Shared Function BsN(ByVal s As Plural, ByVal def As Integer) As Integer
        If s Is Nothing Then Return def
        Return CInt(s.Real)
    End Function

    Private Shared Function BsPolar(ByVal r As Double, ByVal t As Double) As Plural
        Return New Plural(r * Math.Cos(t), r * Math.Sin(t))
    End Function

    'z 转过角度 t（按模和幅角构造）
    Private Shared Function BsTurn(ByVal z As Plural, ByVal t As Double) As Plural
        Return BsPolar(Abs(z), Math.Atan2(z.Imag, z.Real) + t)
    End Function

    Private Shared Function BsNonPosInt(ByVal z As Plural) As Boolean
        Return z.Imag = 0 And z.Real <= 0 And z.Real = Math.Round(z.Real)
    End Function

    Private Shared Function BsConj(ByVal z As Plural) As Plural
        Return New Plural(z.Real, -z.Imag)
    End Function

    Private Function BsSinh(ByVal t As Plural) As Plural
        Return (PluralExp(t) - PluralExp(-t)) / 2.0
    End Function

    Private Function BsCosh(ByVal t As Plural) As Plural
        Return (PluralExp(t) + PluralExp(-t)) / 2.0
    End Function

    '复合5点Gauss-Legendre求积，n 段
    Private Shared Function BsQuad(ByVal f As Func(Of Double, Plural), ByVal a As Double, ByVal b As Double, ByVal n As Integer) As Plural
        Dim sr As Double = 0, si As Double = 0
        Dim h As Double = (b - a) / n
        For i As Integer = 0 To n - 1
            Dim c As Double = a + (i + 0.5) * h
            For j As Integer = 0 To 4
                Dim v As Plural = f(c + 0.5 * h * BsGx(j))
                sr += BsGw(j) * v.Real
                si += BsGw(j) * v.Imag
            Next
        Next
        Return New Plural(sr * h / 2, si * h / 2)
    End Function

    '沿 0→iβ→iβ+∞ (β=-arg z) 的围道积分，尾部截断到被积函数相对峰值小于 e^-45
    Private Function BsContour(ByVal f As Func(Of Plural, Plural), ByVal z As Plural, ByVal nu As Plural, ByVal n As Integer) As Plural
        Dim be As Double = -Math.Atan2(z.Imag, z.Real)
        Dim r As Double = Abs(z), c As Double = Math.Abs(nu.Real), pm As Double = 0, s As Double = 0
        Do While s < 60
            s += 0.1
            Dim e As Double = c * s - r * (Math.Cosh(s) - 1)
            If e > pm Then pm = e
            If e < pm - 45 Then Exit Do
        Loop
        Dim v As Plural = BsQuad(Function(x) f(New Plural(x, be)), 0, s, n)
        If be <> 0 Then v = v + New Plural(0, 1) * BsQuad(Function(x) f(New Plural(0, x)), 0, be, n)
        Return v
    End Function

    '1/Γ(z)，非正整数处为 0
    Private Function BsRGamma(ByVal z As Plural) As Plural
        If BsNonPosInt(z) Then Return New Plural(0, 0)
        If z.Real < 0.5 Then Return PluralSin(Math.PI * z) / Math.PI * PluralExp(SpLnGamma(1 - z))
        Return PluralExp(-SpLnGamma(z))
    End Function

    '广义超几何级数 Σ Π(a)k/Π(b)k w^k/k!，以 Decimal 复数累加抵抗相消；ratio = Σ|项|/|和|
    Private Shared Function BsSeries(ByVal a() As Plural, ByVal b() As Plural, ByVal w As Plural, ByVal nmax As Integer, ByRef ratio As Double) As Plural
        Dim wr As Decimal = CDec(w.Real), wi As Decimal = CDec(w.Imag)
        Dim tr As Decimal = 1, ti As Decimal = 0, sr As Decimal = 1, si As Decimal = 0
        Dim asum As Double = 1, scale As Integer = 0, small As Integer = 0
        Dim kmin As Double = 2 + Abs(w)
        For Each x As Plural In a.Concat(b)
            kmin = Math.Max(kmin, 2 + Abs(x))
        Next
        For k As Integer = 0 To nmax - 1
            Dim qr As Decimal = wr / (k + 1), qi As Decimal = wi / (k + 1), t As Decimal
            For Each x As Plural In a
                Dim ur As Decimal = CDec(x.Real) + k, ui As Decimal = CDec(x.Imag)
                t = qr * ur - qi * ui
                qi = qr * ui + qi * ur
                qr = t
            Next
            For Each x As Plural In b
                Dim ur As Decimal = CDec(x.Real) + k, ui As Decimal = CDec(x.Imag)
                If ur = 0 And ui = 0 Then
                    ratio = 1
                    Return New Plural(Double.NaN, Double.NaN)
                End If
                If Math.Abs(ur) >= Math.Abs(ui) Then
                    Dim r As Decimal = ui / ur, dd As Decimal = ur + ui * r
                    t = (qr + qi * r) / dd
                    qi = (qi - qr * r) / dd
                Else
                    Dim r As Decimal = ur / ui, dd As Decimal = ui + ur * r
                    t = (qr * r + qi) / dd
                    qi = (qi * r - qr) / dd
                End If
                qr = t
            Next
            t = tr * qr - ti * qi
            ti = tr * qi + ti * qr
            tr = t
            If tr = 0 And ti = 0 Then Exit For
            sr += tr
            si += ti
            Dim ta As Double = Math.Abs(CDbl(tr)) + Math.Abs(CDbl(ti))
            asum += ta
            If Math.Abs(sr) + Math.Abs(si) + Math.Abs(tr) + Math.Abs(ti) > 1.0E+20D Then
                sr /= 1.0E+20D : si /= 1.0E+20D : tr /= 1.0E+20D : ti /= 1.0E+20D
                asum /= 1.0E+20
                scale += 1
            End If
            If k > kmin And ta < 1.0E-18 * (Math.Abs(CDbl(sr)) + Math.Abs(CDbl(si))) Then
                small += 1
                If small >= 2 Then Exit For
            Else
                small = 0
            End If
        Next
        Dim f As Double = Math.Pow(1.0E+20, scale)
        Dim res As New Plural(CDbl(sr) * f, CDbl(si) * f)
        ratio = asum / (Math.Abs(CDbl(sr)) + Math.Abs(CDbl(si)))
        Return res
    End Function

    'Σ w^k/(k! Γ(ν+1+k))，负整数阶时从首个非零项起算
    Private Function Bs0F1r(ByVal nu As Plural, ByVal w As Plural, ByVal n As Integer, ByRef ratio As Double) As Plural
        If BsNonPosInt(nu) And nu.Real < 0 Then
            Return (w ^ (-nu)) * Bs0F1r(-nu, w, n, ratio)
        End If
        Return BsRGamma(nu + 1) * BsSeries(New Plural() {}, New Plural() {nu + 1}, w, n, ratio)
    End Function

    Private Function BsIsInt(ByVal nu As Plural) As Boolean
        Return nu.Imag = 0 And nu.Real = Math.Round(nu.Real)
    End Function

    'J_ν(z)：|z|≤30 用级数，否则 Schläfli 积分
    Private Function BsJ(ByVal nu As Plural, ByVal z As Plural, ByVal n As Integer) As Plural
        If Abs(z) <= 30 Then
            Dim ratio As Double
            Dim r As Plural = Bs0F1r(nu, -(z * z) / 4.0, n, ratio)
            If ratio < 1.0E+12 Then Return ((z / 2.0) ^ nu) * r
        End If
        Dim v As Plural = BsQuad(Function(t) PluralCos(nu * t - z * Math.Sin(t)), 0, Math.PI, n)
        If Not BsIsInt(nu) Then
            v = v - PluralSin(Math.PI * nu) * BsContour(Function(t) PluralExp(-z * BsSinh(t) - nu * t), z, nu, n)
        End If
        Return v / Math.PI
    End Function

    'Y_ν(z)，Schläfli 积分
    Private Function BsY(ByVal nu As Plural, ByVal z As Plural, ByVal n As Integer) As Plural
        If z.Real = 0 And z.Imag = 0 Then Return New Plural(Double.NegativeInfinity, 0)
        Dim cn As Plural = PluralCos(Math.PI * nu)
        Dim v As Plural = BsQuad(Function(t) PluralSin(z * Math.Sin(t) - nu * t), 0, Math.PI, n)
        v = v - BsContour(Function(t) (PluralExp(nu * t) + PluralExp(-nu * t) * cn) * PluralExp(-z * BsSinh(t)), z, nu, n)
        Return v / Math.PI
    End Function

    'I_ν(z)
    Private Function BsI(ByVal nu As Plural, ByVal z As Plural, ByVal n As Integer) As Plural
        If Abs(z) <= 30 Then
            Dim ratio As Double
            Dim r As Plural = Bs0F1r(nu, (z * z) / 4.0, n, ratio)
            If ratio < 1.0E+12 Then Return ((z / 2.0) ^ nu) * r
        End If
        Dim v As Plural = BsQuad(Function(t) PluralExp(z * Math.Cos(t)) * PluralCos(nu * t), 0, Math.PI, n)
        If Not BsIsInt(nu) Then
            v = v - PluralSin(Math.PI * nu) * BsContour(Function(t) PluralExp(-z * BsCosh(t) - nu * t), z, nu, n)
        End If
        Return v / Math.PI
    End Function

    'K_ν(z) = ∫ e^(-z cosh t) cosh νt dt
    Private Function BsK(ByVal nu As Plural, ByVal z As Plural, ByVal n As Integer) As Plural
        If z.Real = 0 And z.Imag = 0 Then Return New Plural(Double.PositiveInfinity, 0)
        Return BsContour(Function(t) PluralExp(-z * BsCosh(t)) * BsCosh(nu * t), z, nu, n)
    End Function

    'Hankel函数：能用 K 表示的半平面用 K，其余用 J ± iY
    Private Function BsH(ByVal nu As Plural, ByVal z As Plural, ByVal first As Boolean, ByVal n As Integer) As Plural
        Dim th As Double = Math.Atan2(z.Imag, z.Real)
        Dim c As Plural = New Plural(0, -2 / Math.PI)
        If first Then
            If th > -Math.PI / 2 Then Return c * PluralExp(New Plural(0, -Math.PI / 2) * nu) * BsK(nu, New Plural(0, -1) * z, n)
            Return BsJ(nu, z, n) + New Plural(0, 1) * BsY(nu, z, n)
        End If
        If th < Math.PI / 2 Then Return -c * PluralExp(New Plural(0, Math.PI / 2) * nu) * BsK(nu, New Plural(0, 1) * z, n)
        Return BsJ(nu, z, n) - New Plural(0, 1) * BsY(nu, z, n)
    End Function

    'ber/bei：A± = (x/2)^ν e^(±3νπi/4) Σ (±i x²/4)^k/(k!Γ(ν+k+1))
    Private Function BsKelvin(ByVal nu As Plural, ByVal x As Plural, ByVal n As Integer, ByVal ber As Boolean) As Plural
        Dim a(1) As Plural, ratio As Double
        For i As Integer = 0 To 1
            Dim sg As Double = If(i = 0, 1, -1)
            Dim g As Plural
            If Abs(x) <= 30 Then
                g = Bs0F1r(nu, New Plural(0, sg) * x * x / 4.0, n, ratio)
            Else
                Dim w As Plural = x * BsPolar(1, sg * 3 * Math.PI / 4)
                g = BsJ(nu, w, n) / ((w / 2.0) ^ nu)
            End If
            a(i) = ((x / 2.0) ^ nu) * PluralExp(New Plural(0, sg * 3 * Math.PI / 4) * nu) * g
        Next
        If ber Then Return (a(0) + a(1)) / 2.0
        Return (a(0) - a(1)) / New Plural(0, 2)
    End Function

    'Struve H/L：|z|≤30 用级数，否则 H = Y + 渐近部分，L = I + 渐近部分或经 H 转换
    Private Function BsStruve(ByVal nu As Plural, ByVal z As Plural, ByVal n As Integer, ByVal isL As Boolean) As Plural
        If BsNonPosInt(nu + 1.5) Then
            If isL Then Return BsI(-nu, z, n)
            Return If(CInt(nu.Real + 0.5) Mod 2 = 0, 1, -1) * BsJ(-nu, z, n)
        End If
        If z.Imag < 0 Then Return BsConj(BsStruve(BsConj(nu), BsConj(z), n, isL))
        If Abs(z) <= 30 Then
            Dim ratio As Double
            Dim w As Plural = (z * z) / If(isL, 4.0, -4.0)
            Return ((z / 2.0) ^ (nu + 1)) * (2 / Math.Sqrt(Math.PI)) * BsRGamma(nu + 1.5) *
                BsSeries(New Plural() {New Plural(1, 0)}, New Plural() {New Plural(1.5, 0), nu + 1.5}, w, n, ratio)
        End If
        If z.Real < 0 Then Return PluralExp(New Plural(0, Math.PI) * (nu + 1)) * BsStruve(nu, -z, n, isL)
        If Not isL Then Return BsY(nu, z, n) + BsStruveAsym(nu, z, False)
        If Math.Atan2(z.Imag, z.Real) <= Math.PI / 4 Then Return BsI(nu, z, n) + BsStruveAsym(nu, z, True)
        Return New Plural(0, -1) * PluralExp(New Plural(0, -Math.PI / 2) * nu) * BsStruve(nu, New Plural(0, 1) * z, n, False)
    End Function

    'H_ν-Y_ν 或 L_ν-I_ν 的大 |z| 渐近级数，截断于最小项
    Private Function BsStruveAsym(ByVal nu As Plural, ByVal z As Plural, ByVal isL As Boolean) As Plural
        Dim h As Plural = z / 2.0, h2 As Plural = h * h
        Dim t As Plural = Math.Sqrt(Math.PI) / Math.PI * (h ^ (nu - 1)) * BsRGamma(nu + 0.5)
        Dim sum As Plural = If(isL, -t, t), last As Double = Abs(t)
        For k As Integer = 0 To 200
            t = t * (k + 0.5) * (nu - 0.5 - k) / h2
            Dim a As Double = Abs(t)
            If a > last Or a = 0 Then Exit For
            sum = sum + If(isL And k Mod 2 = 1, -t, t)
            If a < 1.0E-17 * Abs(sum) Then Exit For
            last = a
        Next
        Return sum
    End Function

    'Airy 函数 Ai / Ai' 的级数：返回 {Ai, Ai', Bi, Bi'}
    Private Shared Function BsAirySeries(ByVal z As Plural) As Plural()
        Dim w As Plural = z * z * z
        Dim u As Plural = New Plural(1 / 6, 0), v As Plural = New Plural(1, 0)
        Dim f As Plural = 1 + u * w, fd As Plural = 3 * u, g As Plural = v, gd As Plural = v
        For k As Integer = 1 To 300
            u = u * w / CDbl((3 * k + 2) * (3 * k + 3))
            v = v * w / CDbl((3 * k) * (3 * k + 1))
            f = f + u * w
            fd = fd + CDbl(3 * k + 3) * u
            g = g + v
            gd = gd + CDbl(3 * k + 1) * v
            If Abs(u) * (1 + Abs(w)) + Abs(v) < 1.0E-18 * (Abs(f) + Abs(g)) Then Exit For
        Next
        fd = z * z * fd
        g = z * g
        Dim c1 As Double = 0.35502805388781722, c2 As Double = 0.25881940379280681, r3 As Double = Math.Sqrt(3)
        Return New Plural() {c1 * f - c2 * g, c1 * fd - c2 * gd, r3 * (c1 * f + c2 * g), r3 * (c1 * fd + c2 * gd)}
    End Function

    'Ai(z) 或 Ai'(z)：小 |z| 用级数；|arg z|≤2π/3 用 K_1/3、K_2/3；其余用 Ai(z)+ωAi(ωz)+ω²Ai(ω²z)=0
    Private Function BsAiry(ByVal z As Plural, ByVal deriv As Boolean) As Plural
        If Abs(z) <= 2.5 Then Return BsAirySeries(z)(If(deriv, 1, 0))
        Dim r As Double = Abs(z), th As Double = Math.Atan2(z.Imag, z.Real)
        If Math.Abs(th) <= 2 * Math.PI / 3 + 0.000000000001 Then
            Dim ze As Plural = BsPolar(2 / 3 * r ^ 1.5, 1.5 * th)
            If deriv Then Return -z / (Math.PI * Math.Sqrt(3)) * BsK(New Plural(2 / 3, 0), ze, 2000)
            Return BsPolar(Math.Sqrt(r), th / 2) / (Math.PI * Math.Sqrt(3)) * BsK(New Plural(1 / 3, 0), ze, 2000)
        End If
        Dim w1 As Plural = BsPolar(1, 2 * Math.PI / 3), w2 As Plural = BsPolar(1, -2 * Math.PI / 3)
        Dim a1 As Plural = BsAiry(BsTurn(z, 2 * Math.PI / 3), deriv), a2 As Plural = BsAiry(BsTurn(z, -2 * Math.PI / 3), deriv)
        If deriv Then Return -(w2 * a1) - w1 * a2
        Return -(w1 * a1) - w2 * a2
    End Function

    'Kummer M：Re z<0 时用 e^z M(b-a,b,-z)
    Private Function BsM(ByVal a As Plural, ByVal b As Plural, ByVal z As Plural, ByVal n As Integer) As Plural
        If z.Real < 0 Then Return PluralExp(z) * BsM(b - a, b, -z, n)
        Dim ratio As Double
        Return BsSeries(New Plural() {a}, New Plural() {b}, z, n, ratio)
    End Function

    'Tricomi U：沿 arg t = -arg z（限制在 ±3π/4 内）的射线积分 (1/Γ(a))∫ e^(-zt) t^(a-1) (1+t)^(b-a-1) dt，
    '起点一段 [0,T] 逐项积分（对 a 解析延拓），其余在对数尺度上用 n 段求积
    Private Function BsU(ByVal a As Plural, ByVal b As Plural, ByVal z As Plural, ByVal n As Integer) As Plural
        If BsNonPosInt(a) Then
            Dim m As Integer = CInt(-a.Real), ratio As Double
            Dim pc As Plural = New Plural(1, 0)
            For k As Integer = 0 To m - 1
                pc = -pc * (b + CDbl(k))
            Next
            Return pc * BsSeries(New Plural() {a}, New Plural() {b}, z, m + 2, ratio)
        End If
        Dim r As Double = Abs(z), al As Double = Math.Atan2(z.Imag, z.Real)
        Dim phi As Double = Math.Max(-0.75 * Math.PI, Math.Min(0.75 * Math.PI, -al)), rr As Double = r * Math.Cos(al + phi)
        Dim tau As Double = Math.Min(0.5, 1 / r)
        Dim c As Plural = b - a - 1, e As Plural = BsPolar(1, phi), tt As Plural = tau * e
        Dim g0 As Plural = New Plural(1, 0), g1 As Plural = c - z, tk As Plural = tt
        Dim sum As Plural = 1 / a + g1 * tt / (a + 1)
        For k As Integer = 1 To 500
            Dim g2 As Plural = ((c - CDbl(k) - z) * g1 - z * g0) / CDbl(k + 1)
            tk = tk * tt
            Dim term As Plural = g2 * tk / (a + CDbl(k + 1))
            sum = sum + term
            g0 = g1 : g1 = g2
            If k > 5 And Abs(term) < 1.0E-17 * Abs(sum) Then Exit For
        Next
        Dim head As Plural = PluralExp(a * New Plural(Math.Log(tau), phi)) * sum
        Dim ca As Double = Math.Max(0, c.Real), pm As Double = -1.0E+300, x As Double = 0
        Do While x < 200
            x += 0.1
            Dim rho As Double = tau * Math.Exp(x)
            Dim lm As Double = -rr * rho + a.Real * Math.Log(rho) + ca * Math.Log(1 + rho)
            If lm > pm Then pm = lm
            If lm < pm - 45 Then Exit Do
        Loop
        Dim am1 As Plural = a - 1
        Dim tail As Plural = BsQuad(Function(y)
                                        Dim rho As Double = tau * Math.Exp(y)
                                        Dim t As Plural = rho * e
                                        Return PluralExp(am1 * New Plural(Math.Log(rho), phi) - z * t) * ((1 + t) ^ c) * t
                                    End Function, 0, x, n)
        Return BsRGamma(a) * (head + tail)
    End Function

    '2F1 解析延拓：由 |z0|=0.5 处的级数值出发，沿路径逐段用超几何方程的 Taylor 展开推进；
    '实轴 z>1 附近绕过奇点 1（Im z>0 从上方，否则从下方）
    Private Function Bs2F1Path(ByVal a As Plural, ByVal b As Plural, ByVal c As Plural, ByVal z As Plural, ByVal n As Integer) As Plural
        Dim pts As New List(Of Plural)
        Dim tp As Double = z.Real / (Abs(z) * Abs(z))
        Dim z0 As Plural
        If tp > 0 And tp < 1 And Abs(tp * z - 1) < 0.3 Or Abs(z - 1) < 0.3 Then
            z0 = New Plural(0.5, 0)
            pts.Add(New Plural(1, If(z.Imag > 0, 0.5, -0.5)))
        Else
            z0 = z * (0.5 / Abs(z))
        End If
        pts.Add(z)
        Dim ratio As Double
        Dim w0 As Plural = BsSeries(New Plural() {a, b}, New Plural() {c}, z0, n, ratio)
        Dim w1 As Plural = a * b / c * BsSeries(New Plural() {a + 1, b + 1}, New Plural() {c + 1}, z0, n, ratio)
        Dim zc As Plural = z0, ab As Plural = a * b, q1 As Plural = -(a + b + 1)
        For Each tg As Plural In pts
            Do
                Dim dz As Plural = tg - zc, dl As Double = Abs(dz)
                If dl < 1.0E-15 Then Exit Do
                Dim rad As Double = Math.Min(Abs(zc), Abs(1 - zc))
                Dim h As Plural = If(dl <= 0.5 * rad, dz, dz * (0.5 * rad / dl))
                Dim p0 As Plural = zc * (1 - zc), p1 As Plural = 1 - 2 * zc, q0 As Plural = c + q1 * zc
                Dim cm As Plural = w0, cm1 As Plural = w1, hp As Plural = h
                Dim w As Plural = w0 + w1 * h, wd As Plural = w1
                For m As Integer = 0 To n
                    Dim cm2 As Plural = -((p1 * CDbl(m) + q0) * CDbl(m + 1) * cm1 + (q1 * CDbl(m) - CDbl(m * (m - 1)) - ab) * cm) / (p0 * CDbl((m + 2) * (m + 1)))
                    wd = wd + CDbl(m + 2) * cm2 * hp
                    hp = hp * h
                    Dim dt As Plural = cm2 * hp
                    w = w + dt
                    cm = cm1 : cm1 = cm2
                    If m > 3 And Abs(dt) < 1.0E-17 * Abs(w) Then Exit For
                Next
                zc = zc + h
                w0 = w : w1 = wd
            Loop
        Next
        Return w0
    End Function
End Class
