''' <summary>
''' Elliptic integrals (Carlson's symmetric forms, parameter m = k^2) and Jacobi elliptic functions (descending Landen / AGM).
''' </summary>
Partial Public Class Plural
    'Carlson R_F(x,y,z)：倍加公式迭代后用五阶展开
    Public Function PluralEllipticRF(ByVal x As Plural, ByVal y As Plural, ByVal z As Plural) As Plural
        If (Abs(x) = 0 And Abs(y) = 0) Or (Abs(x) = 0 And Abs(z) = 0) Or (Abs(y) = 0 And Abs(z) = 0) Then
            Return New Plural(Double.PositiveInfinity, 0)
        End If
        Dim a As Plural = (x + y + z) / 3
        For k As Integer = 1 To 100
            If Math.Max(Abs(a - x), Math.Max(Abs(a - y), Abs(a - z))) < 0.001 * Abs(a) Then Exit For
            Dim sx As Plural = PluralSqrt(x), sy As Plural = PluralSqrt(y), sz As Plural = PluralSqrt(z)
            Dim l As Plural = sx * sy + sx * sz + sy * sz
            x = (x + l) / 4 : y = (y + l) / 4 : z = (z + l) / 4
            a = (x + y + z) / 3
        Next
        Dim dx As Plural = 1 - x / a, dy As Plural = 1 - y / a, dz As Plural = -(dx + dy)
        Dim e2 As Plural = dx * dy - dz * dz, e3 As Plural = dx * dy * dz
        Return (1 - e2 / 10 + e3 / 14 + e2 * e2 / 24 - 3 * e2 * e3 / 44) / PluralSqrt(a)
    End Function

    'Carlson R_C(x,y)=R_F(x,y,y)；y 为负实数时取 Cauchy 主值
    Public Function PluralEllipticRC(ByVal x As Plural, ByVal y As Plural) As Plural
        If y.Imag = 0 And y.Real < 0 Then
            Return PluralSqrt(x / (x - y)) * PluralEllipticRF(x - y, -y, -y)
        End If
        Return PluralEllipticRF(x, y, y)
    End Function

    'Carlson R_J(x,y,z,p)；R_D(x,y,z)=R_J(x,y,z,z)
    Public Function PluralEllipticRJ(ByVal x As Plural, ByVal y As Plural, ByVal z As Plural, ByVal p As Plural) As Plural
        Dim delta As Plural = (p - x) * (p - y) * (p - z), s As New Plural(0, 0), f As Double = 1
        Dim a As Plural = (x + y + z + 2 * p) / 5
        For k As Integer = 1 To 100
            If Math.Max(Math.Max(Abs(a - x), Abs(a - y)), Math.Max(Abs(a - z), Abs(a - p))) < 0.001 * Abs(a) Then Exit For
            Dim sx As Plural = PluralSqrt(x), sy As Plural = PluralSqrt(y), sz As Plural = PluralSqrt(z), sp As Plural = PluralSqrt(p)
            Dim d As Plural = (sp + sx) * (sp + sy) * (sp + sz)
            Dim e As Plural = f * f * f * delta / (d * d)
            s = s + f * PluralEllipticRC(1, 1 + e) / d
            Dim l As Plural = sx * sy + sx * sz + sy * sz
            x = (x + l) / 4 : y = (y + l) / 4 : z = (z + l) / 4 : p = (p + l) / 4
            a = (x + y + z + 2 * p) / 5
            f /= 4
        Next
        Dim dx As Plural = 1 - x / a, dy As Plural = 1 - y / a, dz As Plural = 1 - z / a, dp As Plural = -(dx + dy + dz) / 2
        Dim e2 As Plural = dx * dy + dx * dz + dy * dz - 3 * dp * dp
        Dim e3 As Plural = dx * dy * dz + 2 * e2 * dp + 4 * dp * dp * dp
        Dim e4 As Plural = (2 * dx * dy * dz + e2 * dp + 3 * dp * dp * dp) * dp
        Dim e5 As Plural = dx * dy * dz * dp * dp
        Dim t As Plural = 1 - 3 * e2 / 14 + e3 / 6 + 9 * e2 * e2 / 88 - 3 * e4 / 22 - 9 * e2 * e3 / 52 + 3 * e5 / 26
        Return f * t / (a * PluralSqrt(a)) + 6 * s
    End Function

    'Carlson R_G(x,y,z)：2R_G = z R_F - (x-z)(y-z) R_D/3 + sqrt(x)sqrt(y)/sqrt(z)，z 取非零的一个
    Public Function PluralEllipticRG(ByVal x As Plural, ByVal y As Plural, ByVal z As Plural) As Plural
        If Abs(z) = 0 Then
            Dim t As Plural = z
            If Abs(x) <> 0 Then
                z = x : x = t
            Else
                z = y : y = t
            End If
            If Abs(z) = 0 Then Return New Plural(0, 0)
        End If
        Return (z * PluralEllipticRF(x, y, z) - (x - z) * (y - z) * PluralEllipticRJ(x, y, z, z) / 3 + PluralSqrt(x) * PluralSqrt(y) / PluralSqrt(z)) / 2
    End Function

    '第一类完全椭圆积分 K(m)=R_F(0,1-m,1)
    Public Function PluralEllipticIntegralK(ByVal m As Plural) As Plural
        Return PluralEllipticRF(0, 1 - m, 1)
    End Function

    '第二类完全椭圆积分 E(m)=R_F(0,1-m,1)-m R_D(0,1-m,1)/3
    Public Function PluralEllipticIntegralE(ByVal m As Plural) As Plural
        Return PluralEllipticRF(0, 1 - m, 1) - m * PluralEllipticRJ(0, 1 - m, 1, 1) / 3
    End Function

    '振幅 φ 的实部移到 [-π/2,π/2]，返回移动的半周期数 k
    Private Shared Function ReduceAmplitude(ByRef phi As Plural) As Integer
        Dim k As Integer = CInt(Math.Round(phi.Real / Math.PI))
        phi = New Plural(phi.Real - k * Math.PI, phi.Imag)
        Return k
    End Function

    '第一类不完全椭圆积分 F(φ|m)=sinφ R_F(cos²φ,1-m sin²φ,1)，F(φ+kπ)=F(φ)+2kK
    Public Function PluralIncompleteEllipticIntegralF(ByVal phi As Plural, ByVal m As Plural) As Plural
        Dim k As Integer = ReduceAmplitude(phi)
        Dim s As Plural = PluralSin(phi), c As Plural = PluralCos(phi)
        Dim r As Plural = s * PluralEllipticRF(c * c, 1 - m * s * s, 1)
        If k <> 0 Then r = r + 2 * k * PluralEllipticIntegralK(m)
        Return r
    End Function

    '第二类不完全椭圆积分 E(φ|m)=sinφ R_F - m sin³φ R_D/3，E(φ+kπ)=E(φ)+2kE(m)
    Public Function PluralEllipticE(ByVal phi As Plural, ByVal m As Plural) As Plural
        Dim k As Integer = ReduceAmplitude(phi)
        Dim s As Plural = PluralSin(phi), c As Plural = PluralCos(phi)
        Dim c2 As Plural = c * c, d2 As Plural = 1 - m * s * s
        Dim r As Plural = s * PluralEllipticRF(c2, d2, 1) - m * s * s * s * PluralEllipticRJ(c2, d2, 1, 1) / 3
        If k <> 0 Then r = r + 2 * k * PluralEllipticIntegralE(m)
        Return r
    End Function

    '第三类椭圆积分 Π(n;φ|m)=sinφ R_F + n sin³φ R_J(cos²φ,1-m sin²φ,1,1-n sin²φ)/3，φ=π/2 时为完全积分
    Public Function PluralEllipticIntegralPi(ByVal n As Plural, ByVal phi As Plural, ByVal m As Plural) As Plural
        Dim k As Integer = ReduceAmplitude(phi)
        Dim s As Plural = PluralSin(phi), c As Plural = PluralCos(phi)
        Dim c2 As Plural = c * c, d2 As Plural = 1 - m * s * s
        Dim r As Plural = s * PluralEllipticRF(c2, d2, 1) + n * s * s * s * PluralEllipticRJ(c2, d2, 1, 1 - n * s * s) / 3
        If k <> 0 Then r = r + 2 * k * (PluralEllipticRF(0, 1 - m, 1) + n * PluralEllipticRJ(0, 1 - m, 1, 1 - n) / 3)
        Return r
    End Function

    '实变量 x 的 sn、cn、dn：AGM 降阶 Landen 变换后回代
    Private Sub JacobiReal(ByVal x As Double, ByVal m As Plural, ByRef sn As Plural, ByRef cn As Plural, ByRef dn As Plural)
        If Abs(m) = 0 Then
            sn = Math.Sin(x) : cn = Math.Cos(x) : dn = 1
            Return
        End If
        If m.Real = 1 And m.Imag = 0 Then
            sn = Math.Tanh(x) : cn = 1 / Math.Cosh(x) : dn = cn
            Return
        End If
        If m.Imag = 0 And m.Real > 1 Then
            '倒数模变换：sn(x|m)=sn(√m x|1/m)/√m，cn(x|m)=dn(√m x|1/m)，dn(x|m)=cn(√m x|1/m)
            Dim rm As Double = Math.Sqrt(m.Real)
            JacobiReal(rm * x, 1 / m.Real, sn, dn, cn)
            sn = sn / rm
            Return
        End If
        Dim a(60) As Plural, c(60) As Plural, b As Plural = PluralSqrt(1 - m), n As Integer = 0
        a(0) = 1 : c(0) = PluralSqrt(m)
        While n < 60 And Abs(c(n)) > 0.0000000000000001 * Abs(a(n))
            Dim an As Plural = (a(n) + b) / 2
            c(n + 1) = (a(n) - b) / 2
            b = PluralSqrt(a(n) * b)
            If Abs(an - b) > Abs(an + b) Then b = -b
            n += 1
            a(n) = an
        End While
        Dim phi As Plural = Math.Pow(2, n) * a(n) * x, phi1 As Plural = phi
        For j As Integer = n To 1 Step -1
            phi1 = phi
            phi = (phi + PluralAsin(c(j) / a(j) * PluralSin(phi), True)) / 2
        Next
        sn = PluralSin(phi) : cn = PluralCos(phi)
        'dn=sqrt(1-m sn²)，符号取与 cosφ0/cos(φ1-φ0) 相近的一支(该比值在 cn 的零点附近失准)
        dn = PluralSqrt(1 - m * sn * sn)
        Dim r As Plural = cn / PluralCos(phi1 - phi)
        If n > 0 AndAlso Abs(r - dn) > Abs(r + dn) Then dn = -dn
    End Sub

    'Jacobi 椭圆函数 sn(u|m)、cn(u|m)、dn(u|m)：type 1 sn，2 cn，3 dn；虚部用 Jacobi 虚变换与加法公式
    Public Function PluralJacobiSnCnDn(ByVal u As Plural, ByVal m As Plural, ByVal type As Integer) As Plural
        Dim s As Plural = Nothing, c As Plural = Nothing, d As Plural = Nothing
        JacobiReal(u.Real, m, s, c, d)
        If u.Imag <> 0 Then
            Dim s1 As Plural = Nothing, c1 As Plural = Nothing, d1 As Plural = Nothing
            JacobiReal(u.Imag, 1 - m, s1, c1, d1)
            'sn(iy|m)=i sc(y|1-m)，cn(iy|m)=nc(y|1-m)，dn(iy|m)=dc(y|1-m)
            Dim sv As Plural = New Plural(0, 1) * s1 / c1, cv As Plural = 1 / c1, dv As Plural = d1 / c1
            Dim q As Plural = 1 - m * s * s * sv * sv
            Dim sn As Plural = (s * cv * dv + sv * c * d) / q
            Dim cn As Plural = (c * cv - s * sv * d * dv) / q
            Dim dn As Plural = (d * dv - m * s * sv * c * cv) / q
            s = sn : c = cn : d = dn
        End If
        If type = 1 Then Return s
        If type = 2 Then Return c
        Return d
    End Function

    'Jacobi Zeta 函数 Z(φ|m)=E(φ|m)-E(m)F(φ|m)/K(m)
    Public Function PluralJacobiZeta(ByVal phi As Plural, ByVal m As Plural) As Plural
        '以 π 为周期；m=1 时极限为 sinφ
        ReduceAmplitude(phi)
        If m.Real = 1 And m.Imag = 0 Then Return PluralSin(phi)
        Return PluralEllipticE(phi, m) - PluralEllipticIntegralE(m) * PluralIncompleteEllipticIntegralF(phi, m) / PluralEllipticIntegralK(m)
    End Function

    'Heuman Lambda 函数 Λ0(φ|m)=F(φ|1-m)/K(1-m)+2K(m)Z(φ|1-m)/π
    Public Function PluralHeumanLambda(ByVal phi As Plural, ByVal m As Plural) As Plural
        Dim m1 As Plural = 1 - m
        'm=0 时 F/K(1) 的极限为 2k，Λ0=2k+sin(φ-kπ)
        If Abs(m) = 0 Then
            Dim k As Integer = ReduceAmplitude(phi)
            Return 2 * k + PluralSin(phi)
        End If
        Return PluralIncompleteEllipticIntegralF(phi, m1) / PluralEllipticIntegralK(m1) + 2 * PluralEllipticIntegralK(m) * PluralJacobiZeta(phi, m1) / Math.PI
    End Function
End Class
