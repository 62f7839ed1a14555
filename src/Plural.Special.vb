''' <summary>
''' Complex special functions: gamma, zeta, polylogarithm, error-function and integral family.
''' </summary>
Partial Public Class Plural
    Private Shared ReadOnly SpU As New Plural
    Private Const SpEuler As Double = 0.57721566490153287
    '伯努利数 SpB(j) = B(2j)/(2j)!
    Private Shared ReadOnly SpB As Double() = SpBernoulli(80)

    '由 x/(e^x-1) 的展开递推 B(n)/n!
    Private Shared Function SpBernoulli(ByVal m As Integer) As Double()
        Dim f(2 * m + 1) As Double
        f(0) = 1
        For i As Integer = 1 To 2 * m + 1
            f(i) = f(i - 1) * i
        Next
        Dim r(2 * m) As Double
        r(0) = 1
        For n As Integer = 1 To 2 * m
            Dim s As Double = 0
            For k As Integer = 0 To n - 1
                s += r(k) / f(n + 1 - k)
            Next
            r(n) = -s
        Next
        Dim b(m) As Double
        For j As Integer = 0 To m
            b(j) = r(2 * j)
        Next
        Return b
    End Function

    Private Shared Function SpExp(ByVal z As Plural) As Plural
        Return SpU.PluralExp(z)
    End Function

    Private Shared Function SpLog(ByVal z As Plural) As Plural
        Return SpU.PluralLog(z)
    End Function

    '取负，虚部不留 -0（保证负实轴上取 +π 一侧）
    Private Shared Function SpNeg(ByVal z As Plural) As Plural
        Return New Plural(0 - z.Real, 0 - z.Imag)
    End Function

    '乘 i
    Private Shared Function SpMulI(ByVal z As Plural) As Plural
        Return New Plural(0 - z.Imag, z.Real)
    End Function

    Private Shared Function SpInf() As Plural
        Return New Plural(Double.PositiveInfinity, 0)
    End Function

    Private Shared Function SpIsZero(ByVal z As Plural) As Boolean
        Return z.Real = 0 And z.Imag = 0
    End Function

    Private Shared Function SpIsInt(ByVal z As Plural) As Boolean
        Return z.Imag = 0 And z.Real = Math.Floor(z.Real)
    End Function

    Private Shared Function SpNonPosInt(ByVal z As Plural) As Boolean
        Return SpIsInt(z) And z.Real <= 0
    End Function

    '主值幂 z^w；小整数指数用连乘
    Private Shared Function SpPow(ByVal z As Plural, ByVal w As Plural) As Plural
        If SpIsInt(w) And Math.Abs(w.Real) <= 64 Then
            Dim m As Integer = CInt(Math.Abs(w.Real))
            Dim r As New Plural(1, 0), b As Plural = z
            While m > 0
                If (m And 1) = 1 Then r = r * b
                b = b * b
                m >>= 1
            End While
            If w.Real < 0 Then
                If SpIsZero(r) Then Return SpInf()
                Return 1 / r
            End If
            Return r
        End If
        If SpIsZero(z) Then
            If w.Real > 0 Then Return New Plural(0, 0)
            Return SpInf()
        End If
        Return SpExp(w * SpLog(z))
    End Function

    'cot(w) = (sin2x - i sinh2y)/(cosh2y - cos2x)
    Private Shared Function SpCot(ByVal w As Plural) As Plural
        If Math.Abs(w.Imag) > 350 Then Return New Plural(0, -Math.Sign(w.Imag))
        Dim d As Double = Math.Cosh(2 * w.Imag) - Math.Cos(2 * w.Real)
        Return New Plural(Math.Sin(2 * w.Real) / d, -Math.Sinh(2 * w.Imag) / d)
    End Function

    'ln Γ(z)：上移到 Re≥10 后用 Stirling 级数，对数求和给出解析延拓
    Private Shared Function SpLnGamma(ByVal z As Plural) As Plural
        Dim sh As New Plural(0, 0), x As Plural = z
        If SpIsInt(z) And z.Real >= 1 And z.Real <= 23 Then '正整数: (z-1)! 在 Double 中精确
            Dim fac As Double = 1
            For k As Integer = 2 To CInt(z.Real) - 1
                fac *= k
            Next
            Return New Plural(Math.Log(fac), 0)
        End If
        While x.Real < 10
            sh = sh + SpLog(x)
            x = x + 1.0
        End While
        Dim r As Plural = (x - 0.5) * SpLog(x) - x + 0.91893853320467274
        Dim ix As Plural = 1 / x, ix2 As Plural = ix * ix, t As Plural = ix
        Dim f As Double = 1 '(2j-2)!
        For j As Integer = 1 To 12
            r = r + SpB(j) * f * t
            f *= (2 * j - 1) * (2 * j)
            t = t * ix2
        Next
        Return r - sh
    End Function

    'Γ(z)，Re z<0.5 用反射公式
    Private Shared Function SpGamma(ByVal z As Plural) As Plural
        If SpNonPosInt(z) Then Return SpInf()
        If z.Real < 0.5 Then Return Math.PI / (SpU.PluralSin(Math.PI * z) * SpExp(SpLnGamma(1 - z)))
        Return SpExp(SpLnGamma(z))
    End Function

    'ψ(z)：反射 + 递推 + 渐近级数
    Private Shared Function SpDigamma(ByVal z As Plural) As Plural
        If SpNonPosInt(z) Then Return SpInf()
        If z.Real < 0.5 Then Return SpDigamma(1 - z) - Math.PI * SpCot(Math.PI * z)
        Dim sh As New Plural(0, 0), x As Plural = z
        While x.Real < 10
            sh = sh + 1 / x
            x = x + 1.0
        End While
        Dim ix2 As Plural = 1 / (x * x), t As Plural = ix2
        Dim r As Plural = SpLog(x) - 0.5 / x
        Dim f As Double = 1 '(2j-1)!
        For j As Integer = 1 To 12
            r = r - SpB(j) * f * t
            f *= (2 * j) * (2 * j + 1)
            t = t * ix2
        Next
        Return r - sh
    End Function

    '10 点 Gauss-Legendre 节点与权（Newton 法求 P10 的根）
    Private Shared ReadOnly SpGLx As Double() = SpGauss(True), SpGLw As Double() = SpGauss(False)

    Private Shared Function SpGauss(ByVal nodes As Boolean) As Double()
        Const n As Integer = 10
        Dim x(n - 1) As Double, w(n - 1) As Double
        For i As Integer = 0 To n - 1
            Dim z As Double = Math.Cos(Math.PI * (i + 0.75) / (n + 0.5)), dp As Double = 1
            For it As Integer = 1 To 100
                Dim p0 As Double = 1, p1 As Double = z
                For k As Integer = 2 To n
                    Dim p2 As Double = ((2 * k - 1) * z * p1 - (k - 1) * p0) / k
                    p0 = p1
                    p1 = p2
                Next
                dp = n * (z * p1 - p0) / (z * z - 1)
                Dim dz As Double = p1 / dp
                z -= dz
                If Math.Abs(dz) < 1.0E-16 Then Exit For
            Next
            x(i) = z
            w(i) = 2 / ((1 - z * z) * dp * dp)
        Next
        Return If(nodes, x, w)
    End Function

    'Re s<0 时用 Hermite 积分：a^-s/2 + a^(1-s)/(s-1) + 2∫0..∞ ((a-it)^-s-(a+it)^-s)/(2i(e^2πt-1)) dt，Re a≥1
    Private Shared Function SpHurwitzHermite(ByVal s As Plural, ByVal a As Plural) As Plural
        Dim sum As New Plural(0, 0), ms As Plural = SpNeg(s)
        While a.Real < 1
            sum = sum + SpPow(a, ms)
            a = a + 1.0
        End While
        Dim tmax As Double = (40 + Math.Abs(s.Imag) * Math.PI / 2 + Abs(s) * Math.Log(2 + Abs(a) + Abs(s))) / (2 * Math.PI)
        Dim ig As New Plural(0, 0)
        For t0 As Double = 0 To tmax Step 0.5
            For i As Integer = 0 To 9
                Dim t As Double = t0 + 0.25 * (1 + SpGLx(i))
                Dim g As Plural = SpPow(a - New Plural(0, t), ms) - SpPow(a + New Plural(0, t), ms)
                ig = ig + 0.25 * SpGLw(i) / (Math.Exp(2 * Math.PI * t) - 1) * g
            Next
        Next
        Return sum + 0.5 * SpPow(a, ms) + a * SpPow(a, ms) / (s - 1.0) + New Plural(ig.Imag, -ig.Real)
    End Function

    'Hurwitz ζ(s,a) = Σ(k+a)^-s，Euler-Maclaurin 求和
    Private Shared Function SpHurwitz(ByVal s As Plural, ByVal a As Plural) As Plural
        If s.Real = 1 And s.Imag = 0 Then Return SpInf()
        If s.Real < 0 Then Return SpHurwitzHermite(s, a)
        Dim n As Integer = CInt(Math.Max(0, Math.Ceiling(12 + Abs(s) / Math.PI - a.Real)))
        Dim ms As Plural = SpNeg(s), sum As New Plural(0, 0)
        For k As Integer = 0 To n - 1
            sum = sum + SpPow(a + CDbl(k), ms)
        Next
        Dim w As Plural = a + CDbl(n)
        Dim wms As Plural = SpPow(w, ms)
        sum = sum + w * wms / (s - 1.0) + 0.5 * wms
        Dim iw2 As Plural = 1 / (w * w), p As Plural = s, t As Plural = wms / w
        For j As Integer = 1 To 60
            Dim term As Plural = SpB(j) * p * t
            sum = sum + term
            If Abs(term) <= 1.0E-17 * Abs(sum) Then Exit For
            p = p * (s + CDbl(2 * j - 1)) * (s + CDbl(2 * j))
            t = t * iw2
        Next
        Return sum
    End Function

    'Riemann ζ(s)，Re s<0 用函数方程
    Private Shared Function SpZeta(ByVal s As Plural) As Plural
        If s.Real < 0 Then
            Dim s1 As Plural = 1 - s
            Return SpExp(s * Math.Log(2) + (s - 1.0) * Math.Log(Math.PI) + SpLnGamma(s1)) * SpU.PluralSin(Math.PI / 2 * s) * SpHurwitz(s1, 1.0)
        End If
        Return SpHurwitz(s, 1.0)
    End Function

    'Li_s(z)：|z|≤0.5 幂级数；|z|<e^4 按 ln z 展开；更大时用反演公式。n 为级数项数上限
    Private Shared Function SpPolyLog(ByVal s As Plural, ByVal z As Plural, ByVal n As Integer) As Plural
        Dim r As Double = Abs(z)
        If r = 0 Then Return New Plural(0, 0)
        If z.Real = 1 And z.Imag = 0 Then Return SpZeta(s)
        Dim sInt As Boolean = SpIsInt(s)
        Dim sum As New Plural(0, 0)
        If r <= 0.5 Then
            Dim zk As Plural = z, ms As Plural = SpNeg(s)
            For k As Integer = 1 To n
                Dim term As Plural = zk * SpPow(New Plural(k, 0), ms)
                sum = sum + term
                If Abs(term) <= 1.0E-17 * Abs(sum) Then Exit For
                zk = zk * z
            Next
            Return sum
        End If
        If r < Math.Exp(4) Then
            Dim mu As Plural = SpLog(z), m As Integer = -1
            If sInt And s.Real >= 1 Then
                m = CInt(s.Real)
                Dim pw As New Plural(1, 0), h As Double = 0, fk As Double = 1
                For k As Integer = 1 To m - 1
                    pw = pw * mu
                    fk *= k
                    h += 1.0 / k
                Next
                If Not SpIsZero(pw) Or m = 1 Then sum = pw / fk * (h - SpLog(SpNeg(mu)))
            Else
                sum = SpGamma(1 - s) * SpPow(SpNeg(mu), s - 1.0)
            End If
            Dim mk As New Plural(1, 0), small As Integer = 0
            For k As Integer = 0 To n - 1
                If k <> m - 1 Then
                    Dim term As Plural = SpZeta(s - CDbl(k)) * mk
                    sum = sum + term
                    If Abs(term) <= 1.0E-17 * Abs(sum) Then small += 1 Else small = 0
                    If small >= 2 Then Exit For
                End If
                mk = mk * mu / (k + 1)
            Next
            Return sum
        End If
        Dim iz As Plural = 1 / z
        If sInt And s.Real <= 0 Then
            If s.Real = 0 Then Return z / (1 - z)
            Return If(CInt(s.Real) Mod 2 = 0, -1.0, 1.0) * SpPolyLog(s, iz, n)
        End If
        Dim lg As Plural = SpLog(SpNeg(z))
        If sInt Then
            '(2πi)^m/m!·B_m(1/2+ln(-z)/(2πi)) = Σ B_k/k!·(2πi)^k·y^(m-k)/(m-k)!，y = iπ+ln(-z)
            Dim m As Integer = CInt(s.Real)
            Dim y As Plural = lg + New Plural(0, Math.PI)
            Dim bsum As New Plural(0, 0), tp As New Plural(1, 0)
            For k As Integer = 0 To m
                Dim bk As Double
                If k = 1 Then
                    bk = -0.5
                ElseIf k Mod 2 = 0 Then
                    bk = SpB(k \ 2)
                Else
                    bk = 0
                End If
                If bk <> 0 Then
                    Dim yp As New Plural(1, 0), fk As Double = 1
                    For i As Integer = 1 To m - k
                        yp = yp * y
                        fk *= i
                    Next
                    bsum = bsum + bk * tp * yp / fk
                End If
                tp = tp * New Plural(0, 2 * Math.PI)
            Next
            Return If(m Mod 2 = 0, -1.0, 1.0) * SpPolyLog(s, iz, n) - bsum
        End If
        Dim q As Plural = New Plural(lg.Imag, -lg.Real) / (2 * Math.PI)
        Dim s1 As Plural = 1 - s
        Dim e1 As Plural = SpExp(s1 * New Plural(0, Math.PI / 2))
        Dim e2 As Plural = SpExp((s - 1.0) * New Plural(0, Math.PI / 2))
        Return SpGamma(s1) * SpPow(New Plural(2 * Math.PI, 0), s - 1.0) * (e1 * SpHurwitz(s1, 0.5 + q) + e2 * SpHurwitz(s1, 0.5 - q))
    End Function

    '指数积分 E1(w)，主值：级数或连分式
    Private Shared Function SpE1(ByVal w As Plural) As Plural
        Dim r As Double = Abs(w)
        If r = 0 Then Return SpInf()
        If r < 2 Or r + w.Real < 8 Then
            Dim sum As New Plural(0, 0), t As New Plural(1, 0), mw As Plural = SpNeg(w)
            For k As Integer = 1 To 3000
                t = t * mw / k
                Dim term As Plural = t / k
                sum = sum + term
                If Abs(term) <= 1.0E-17 * Abs(sum) Then Exit For
            Next
            Return -SpEuler - SpLog(w) - sum
        End If
        Return SpGammaCF(New Plural(0, 0), w, 5000) * SpExp(SpNeg(w))
    End Function

    'Γ(a,z) = e^-z z^a h 中连分式 h 的值
    Private Shared Function SpGammaCF(ByVal a As Plural, ByVal z As Plural, ByVal nmax As Integer) As Plural
        Dim b As Plural = z + 1.0 - a, c As New Plural(1.0E+300, 0), d As Plural = 1 / b, h As Plural = d
        For i As Integer = 1 To nmax
            Dim an As Plural = -CDbl(i) * (i - a)
            b = b + 2.0
            d = 1 / (an * d + b)
            c = b + an / c
            Dim del As Plural = c * d
            h = h * del
            If Abs(del - 1.0) < 1.0E-16 Then Exit For
        Next
        Return h
    End Function

    '级数 Σ w^k/(k·k!) 的偶次部分 se 与奇次部分 so
    Private Shared Sub SpSeriesEO(ByVal w As Plural, ByRef se As Plural, ByRef so As Plural)
        se = New Plural(0, 0)
        so = New Plural(0, 0)
        Dim t As New Plural(1, 0)
        For k As Integer = 1 To 3000
            t = t * w / k
            Dim term As Plural = t / k
            If k Mod 2 = 0 Then se = se + term Else so = so + term
            If Abs(term) <= 1.0E-17 * (Abs(se) + Abs(so)) Then Exit For
        Next
    End Sub

    '级数无严重抵消时直接求和
    Private Shared Function SpUseSeries(ByVal z As Plural) As Boolean
        Dim r As Double = Abs(z)
        Return r < 2 Or (r - Math.Abs(z.Real) < 8 And r < 700)
    End Function

    'Chi(z) = γ + ln z + Σ z^2k/(2k(2k)!)
    Private Shared Function SpChi(ByVal z As Plural) As Plural
        If SpIsZero(z) Then Return New Plural(Double.NegativeInfinity, 0)
        Dim se As Plural = Nothing, so As Plural = Nothing
        If SpUseSeries(z) Then
            SpSeriesEO(z, se, so)
            Return SpEuler + SpLog(z) + se
        End If
        Dim nz As Plural = SpNeg(z)
        Return (SpLog(z) - SpLog(nz) - SpE1(z) - SpE1(nz)) / 2
    End Function

    '误差函数的 Laplace 连分式 K(w) = √π·e^(w²)·erfc(w)，Re w>0
    Private Shared Function SpErfK(ByVal w As Plural) As Plural
        Dim f As Plural = w, c As Plural = w, d As New Plural(0, 0)
        For k As Integer = 1 To 5000
            d = w + (k / 2.0) * d
            d = 1 / d
            c = w + (k / 2.0) / c
            Dim del As Plural = c * d
            f = f * del
            If Abs(del - 1.0) < 1.0E-16 Then Exit For
        Next
        Return 1 / f
    End Function

    '误差函数的幂级数适用范围
    Private Shared Function SpErfSeriesOk(ByVal z As Plural) As Boolean
        Dim r As Double = Abs(z)
        Return r < 2.5 Or (Math.Abs(z.Real) < 1 And r < 26)
    End Function

    Private Shared Function SpErfSeries(ByVal z As Plural) As Plural
        Dim z2 As Plural = z * z, t As Plural = z, sum As Plural = z
        For k As Integer = 1 To 6000
            t = t * SpNeg(z2) / k
            Dim term As Plural = t / (2 * k + 1)
            sum = sum + term
            If Abs(term) <= 1.0E-17 * Abs(sum) Then Exit For
        Next
        Return 2 / Math.Sqrt(Math.PI) * sum
    End Function

    Private Shared Function SpErf(ByVal z As Plural) As Plural
        If SpErfSeriesOk(z) Then Return SpErfSeries(z)
        Dim sg As Double = If(z.Real >= 0, 1.0, -1.0)
        Dim w As Plural = sg * z
        Return sg * (1 - SpExp(SpNeg(w * w)) * SpErfK(w) / Math.Sqrt(Math.PI))
    End Function

    '不完全伽马函数，upper=True 为 Γ(a,z)，否则为 γ(a,z)
    Private Shared Function SpGammaInc(ByVal a As Plural, ByVal z As Plural, ByVal upper As Boolean) As Plural
        If SpIsZero(z) Then
            If upper Then Return SpGamma(a)
            Return New Plural(0, 0)
        End If
        If Not upper And SpNonPosInt(a) Then Return SpInf()
        Dim r As Double = Abs(z)
        If (z.Real > 0 And r > Abs(a) + 1) Or r - Math.Abs(z.Real) > 8 Then
            '连分式求 Γ(a,z)
            Dim g As Plural = SpExp(SpNeg(z)) * SpPow(z, a) * SpGammaCF(a, z, 10000)
            If upper Then Return g
            Return SpGamma(a) - g
        End If
        If upper And SpNonPosInt(a) Then
            'Γ(0,z)=E1(z)，再用 Γ(a,z) = (Γ(a+1,z) - z^a·e^-z)/a 向下递推
            Dim g As Plural = SpE1(z), ez As Plural = SpExp(SpNeg(z))
            For k As Integer = 1 To CInt(-a.Real)
                g = (g - SpPow(z, New Plural(-k, 0)) * ez) / (-k)
            Next
            Return g
        End If
        Dim sum As New Plural(0, 0), lower As Plural
        If z.Real >= 0 Then
            'z^a·e^-z·Σ z^k/(a(a+1)…(a+k))
            Dim t As Plural = 1 / a
            For k As Integer = 1 To 20000
                sum = sum + t
                t = t * z / (a + CDbl(k))
                If Abs(t) <= 1.0E-17 * Abs(sum) Then Exit For
            Next
            lower = SpPow(z, a) * SpExp(SpNeg(z)) * sum
        Else
            'z^a·Σ (-z)^k/(k!(a+k))
            Dim u As New Plural(1, 0), mz As Plural = SpNeg(z)
            sum = 1 / a
            For k As Integer = 1 To 20000
                u = u * mz / k
                Dim term As Plural = u / (a + CDbl(k))
                sum = sum + term
                If Abs(term) <= 1.0E-17 * Abs(sum) Then Exit For
            Next
            lower = SpPow(z, a) * sum
        End If
        If upper Then Return SpGamma(a) - lower
        Return lower
    End Function

    '对数正弦被积式 ln^e(2sin(t/2)) 在 [t0,t1] 上的积分取负，实轴上取 |2sin(t/2)|；tanh-sinh 求积
    Private Shared Function SpLsQuad(ByVal t0 As Plural, ByVal t1 As Plural, ByVal e As Plural) As Plural
        Dim re As Boolean = t0.Imag = 0 And t1.Imag = 0
        Dim len As Plural = t1 - t0
        Dim h As Double = 1.0 / 32, sum As New Plural(0, 0)
        For k As Integer = -144 To 144
            Dim x As Double = k * h
            Dim sx As Double = Math.PI / 2 * Math.Sinh(x)
            Dim ex As Double = Math.Exp(-2 * Math.Abs(sx))
            Dim sm As Double = ex / (1 + ex)
            Dim wgt As Double = h * Math.PI * Math.Cosh(x) * ex / ((1 + ex) * (1 + ex))
            Dim t As Plural = If(sx < 0, t0 + sm * len, t1 - sm * len)
            Dim lv As Plural
            If re Then
                Dim l As Double = Math.Log(Math.Abs(2 * Math.Sin(t.Real / 2)))
                If Double.IsInfinity(l) Then Continue For
                lv = New Plural(l, 0)
            Else
                lv = SpLog(2 * SpU.PluralSin(t / 2))
            End If
            sum = sum + wgt * SpPow(lv, e)
        Next
        Return SpNeg(len * sum)
    End Function

    '实 θ∈[0,2π] 上按 2sin(t/2)=1 的点 π/3、5π/3 分段求积
    Private Shared Function SpLsReal(ByVal th As Double, ByVal e As Plural) As Plural
        Dim r As New Plural(0, 0), a As Double = 0
        For Each b As Double In New Double() {Math.PI / 3, 5 * Math.PI / 3, th}
            If b > th Then b = th
            If b > a Then r = r + SpLsQuad(New Plural(a, 0), New Plural(b, 0), e)
            a = b
        Next
        Return r
    End Function

    'Γ(z)
    Public Function PluralGamma(ByVal z As Plural) As Plural
        Return SpGamma(z)
    End Function

    'ln Γ(z)，负实轴上取上侧极限
    Public Function PluralGammln(ByVal z As Plural) As Plural
        Return SpLnGamma(z)
    End Function

    '上不完全伽马 Γ(a,z)
    Public Function PluralGammaUpper(ByVal a As Plural, ByVal z As Plural) As Plural
        Return SpGammaInc(a, z, True)
    End Function

    '下不完全伽马 γ(a,z)
    Public Function PluralGammaLower(ByVal a As Plural, ByVal z As Plural) As Plural
        Return SpGammaInc(a, z, False)
    End Function

    'ψ(z) = Γ'(z)/Γ(z)
    Public Function PluralDiffGamma(ByVal z As Plural) As Plural
        Return SpDigamma(z)
    End Function

    '超阶乘 H(z) = Π k^k，H(z) = H(z+1)/(z+1)^(z+1)，Re z≥10 用渐近式
    Public Function PluralHyperFactorial(ByVal z As Plural) As Plural
        Dim sh As New Plural(0, 0), x As Plural = z
        While x.Real < 10
            x = x + 1.0
            If Not SpIsZero(x) Then sh = sh + x * SpLog(x)
        End While
        Dim lx As Plural = SpLog(x), x2 As Plural = x * x
        Dim r As Plural = (x2 / 2 + x / 2 + 1.0 / 12) * lx - x2 / 4 + 0.24875447703378426
        Dim ix2 As Plural = 1 / x2, t As Plural = ix2
        Dim f As Double = 1 '(2k-3)!
        For k As Integer = 2 To 12
            r = r - SpB(k) * f * t
            f *= (2 * k - 2) * (2 * k - 1)
            t = t * ix2
        Next
        Return SpExp(r - sh)
    End Function

    '双阶乘 z!! = 2^(z/2)·(π/2)^((cos πz - 1)/4)·Γ(1+z/2)
    Public Function PluralDoubleFactorial(ByVal z As Plural) As Plural
        Dim c As Plural = (SpU.PluralCos(Math.PI * z) - 1.0) / 4
        Return SpExp(z / 2 * Math.Log(2) + c * Math.Log(Math.PI / 2)) * SpGamma(1 + z / 2)
    End Function

    'Riemann ζ(s)
    Public Function PluralZeta(ByVal s As Plural) As Plural
        Return SpZeta(s)
    End Function

    'Hurwitz ζ(s,a)
    Public Function PluralHurwitzZeta(ByVal s As Plural, ByVal a As Plural) As Plural
        Return SpHurwitz(s, a)
    End Function

    '多重对数 Li_s(z)，n 为级数项数上限
    Public Function PluralPolylogarithmLi(ByVal s As Plural, ByVal z As Plural, ByVal n As Integer) As Plural
        Return SpPolyLog(s, z, n)
    End Function

    'lambda=False: Dirichlet η(s) = (1-2^(1-s))ζ(s)；True: λ(s) = (1-2^-s)ζ(s)
    Public Function PluralDirichlet(ByVal s As Plural, ByVal lambda As Boolean) As Plural
        If s.Real = 1 And s.Imag = 0 Then Return If(lambda, SpInf(), New Plural(Math.Log(2), 0))
        If lambda Then Return (1 - SpExp(SpNeg(s) * Math.Log(2))) * SpZeta(s)
        Return (1 - SpExp((1 - s) * Math.Log(2))) * SpZeta(s)
    End Function

    '误差函数 erf(z)
    Public Function PluralErf(ByVal z As Plural) As Plural
        Return SpErf(z)
    End Function

    '指数积分 Ei(z) = -E1(-z) + 分支修正（负实轴上取实值）
    Public Function PluralEi(ByVal z As Plural) As Plural
        Dim g As Plural = SpNeg(SpE1(SpNeg(z)))
        If z.Imag > 0 Then Return g + New Plural(0, Math.PI)
        If z.Imag < 0 Or z.Real > 0 Then Return g - New Plural(0, Math.PI)
        Return g
    End Function

    '余弦积分 Ci(z) = Chi(iz) + ln z - ln(iz)
    Public Function PluralCi(ByVal z As Plural) As Plural
        If SpIsZero(z) Then Return New Plural(Double.NegativeInfinity, 0)
        Dim iz As Plural = SpMulI(z)
        Return SpChi(iz) + SpLog(z) - SpLog(iz)
    End Function

    '双曲余弦积分 Chi(z)
    Public Function PluralChi(ByVal z As Plural) As Plural
        Return SpChi(z)
    End Function

    '双曲正弦积分 Shi(z) = Σ z^(2k+1)/((2k+1)(2k+1)!)
    Public Function PluralShi(ByVal z As Plural) As Plural
        Dim se As Plural = Nothing, so As Plural = Nothing
        If SpUseSeries(z) Then
            SpSeriesEO(z, se, so)
            Return so
        End If
        Dim nz As Plural = SpNeg(z)
        Return (SpLog(z) - SpLog(nz) + SpE1(z) - SpE1(nz)) / 2
    End Function

    '对数积分 li(z) = Ei(ln z)
    Public Function PluralLogarithmicIntegral(ByVal z As Plural) As Plural
        If SpIsZero(z) Then Return New Plural(0, 0)
        Return PluralEi(SpLog(z))
    End Function

    '双对数 Li2(z) = -∫0..z ln(1-t)/t dt
    Public Function PluralDilogarithmIntegral() As Plural
        Return SpPolyLog(New Plural(2, 0), Me, 1000)
    End Function

    'Dawson 积分 F(z) = -i·√π/2·e^(-z²)·erf(iz)
    Public Function PluralDawsonIntegral(ByVal z As Plural) As Plural
        Dim w As Plural = SpMulI(z), ez As Plural = SpExp(SpNeg(z * z))
        If SpErfSeriesOk(w) Then Return New Plural(0, -Math.Sqrt(Math.PI) / 2) * ez * SpErfSeries(w)
        Dim sg As Double = If(w.Real >= 0, 1.0, -1.0)
        Return New Plural(0, -sg * Math.Sqrt(Math.PI) / 2) * ez + New Plural(0, sg / 2) * SpErfK(sg * w)
    End Function

    'Fresnel 积分的 erf 形式：C ± iS = (1±i)/2·erf(√π/2·(1∓i)z)
    Private Shared Sub SpFresnel(ByVal z As Plural, ByRef c As Plural, ByRef s As Plural)
        Dim k As Double = Math.Sqrt(Math.PI) / 2
        Dim a As Plural = New Plural(1, 1) / 2 * SpErf(New Plural(k, -k) * z)
        Dim b As Plural = New Plural(1, -1) / 2 * SpErf(New Plural(k, k) * z)
        c = (a + b) / 2
        s = (a - b) / New Plural(0, 2)
    End Sub

    'Fresnel 余弦积分 C(z) = ∫0..z cos(πt²/2) dt
    Public Function PluralFresnelCosineIntegral(ByVal z As Plural) As Plural
        Dim c As Plural = Nothing, s As Plural = Nothing
        SpFresnel(z, c, s)
        Return c
    End Function

    'Fresnel 正弦积分 S(z) = ∫0..z sin(πt²/2) dt
    Public Function PluralFresnelSineIntegral(ByVal z As Plural) As Plural
        Dim c As Plural = Nothing, s As Plural = Nothing
        SpFresnel(z, c, s)
        Return s
    End Function

    'Lambert W 主支，Halley 迭代
    Public Function PluralLambertW(ByVal z As Plural) As Plural
        If SpIsZero(z) Then Return New Plural(0, 0)
        Dim w As Plural, q As Plural = Math.E * z + 1.0
        If Abs(q) < 1.5 Or Abs(1 + z) < 0.5 Then
            Dim p As Plural = SpU.PluralSqrt(2 * q)
            w = -1 + p - p * p / 3 + 11.0 / 72 * p * p * p
        ElseIf Abs(z) < 3 Then
            w = SpLog(1 + z)
        Else
            Dim l1 As Plural = SpLog(z)
            w = l1 - SpLog(l1)
        End If
        For i As Integer = 1 To 100
            If SpIsZero(w + 1.0) Then Exit For
            Dim ew As Plural = SpExp(w), f As Plural = w * ew - z
            Dim dw As Plural = f / (ew * (w + 1.0) - (w + 2.0) * f / (2 * w + 2.0))
            w = w - dw
            If Abs(dw) <= 1.0E-15 * (1 + Abs(w)) Then Exit For
        Next
        Return w
    End Function

    'Riemann-Siegel θ(t) = (lnΓ(1/4+it/2) - lnΓ(1/4-it/2))/(2i) - t/2·ln π
    Public Function PluralRiemannSiegelTheta(ByVal t As Plural) As Plural
        Dim it As Plural = SpMulI(t) / 2
        Dim d As Plural = SpLnGamma(0.25 + it) - SpLnGamma(0.25 - it)
        Return New Plural(d.Imag / 2, -d.Real / 2) - t / 2 * Math.Log(Math.PI)
    End Function

    '调和数 H(z) = ψ(z+1) + γ
    Public Function PluralHarmonischeZahlen(ByVal z As Plural) As Plural
        Return SpDigamma(z + 1.0) + SpEuler
    End Function

    '对数正弦积分 Ls_n(θ) = -∫0..θ ln^(n-1)|2sin(t/2)| dt，n 缺省为 2
    Public Function PluralLogSine(ByVal th As Plural, ByVal n As Plural) As Plural
        If n Is Nothing Then n = New Plural(2, 0)
        Dim e As Plural = n - 1.0
        If th.Imag <> 0 Then Return SpLsQuad(New Plural(0, 0), th, e)
        '实轴上被积函数以 2π 为周期
        Dim m As Double = Math.Floor(th.Real / (2 * Math.PI))
        Dim r As Plural = SpLsReal(th.Real - m * 2 * Math.PI, e)
        If m <> 0 Then r = r + m * SpLsReal(2 * Math.PI, e)
        Return r
    End Function

    'Erdélyi G(z) = ψ((z+1)/2) - ψ(z/2)
    Public Function PluralErdelyiG() As Plural
        Return SpDigamma((Me + 1.0) / 2) - SpDigamma(Me / 2)
    End Function

    '广义 Laguerre 函数 L_n^(a)(x)，terms 为级数项数上限（缺省 1000）
    Public Function PluralLaguerreL(ByVal n As Plural, ByVal a As Plural, ByVal x As Plural, ByVal terms As Plural) As Plural
        Dim sum As New Plural(0, 0)
        If SpIsInt(n) And n.Real >= 0 Then
            'Σ C(n+a, n-k)·(-x)^k/k!，系数由 k=n 向下递推
            Dim nn As Integer = CInt(n.Real)
            Dim c(nn) As Plural
            c(nn) = New Plural(1, 0)
            For k As Integer = nn To 1 Step -1
                c(k - 1) = c(k) * (a + CDbl(k)) / (nn - k + 1)
            Next
            Dim t As New Plural(1, 0), mx As Plural = SpNeg(x)
            For k As Integer = 0 To nn
                sum = sum + c(k) * t
                t = t * mx / (k + 1)
            Next
            Return sum
        End If
        'Γ(n+a+1)/Γ(n+1)·Σ (-n)_k x^k/(k!·Γ(a+1+k))
        Dim cap As Integer = If(terms Is Nothing, 1000, CInt(Math.Abs(terms.Real)))
        Dim k0 As Integer = 0, tk As Plural
        If SpNonPosInt(a + 1.0) Then
            k0 = CInt(-a.Real)
            tk = New Plural(1, 0)
            For k As Integer = 0 To k0 - 1
                tk = tk * (CDbl(k) - n) * x / (k + 1)
            Next
        Else
            tk = 1 / SpGamma(a + 1.0)
        End If
        For k As Integer = k0 To k0 + cap - 1
            sum = sum + tk
            tk = tk * (CDbl(k) - n) * x / ((k + 1) * (a + CDbl(k + 1)))
            If Abs(tk) <= 1.0E-17 * Abs(sum) Then Exit For
        Next
        Return SpExp(SpLnGamma(n + a + 1.0) - SpLnGamma(n + 1.0)) * sum
    End Function
End Class
