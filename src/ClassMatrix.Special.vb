''' <summary>
''' 实数特殊函数、整数数列、概率分布、统计检验与随机数。私有辅助函数都以 Sp 开头。
''' </summary>
Partial Public Class ClassMatrix
    Private Const SpEulerGamma As Double = 0.57721566490153287
    Private Const SpLnSqrt2Pi As Double = 0.91893853320467274

    '------------------------------ 基础：Gamma 与不完全 Gamma/Beta ------------------------------

    'sin(πx)，先把 x 约化到 [0,2)
    Private Shared Function SpSinPi(ByVal x As Double) As Double
        Dim r As Double = x - 2 * Math.Floor(x / 2)
        Return Math.Sin(Math.PI * r)
    End Function

    'ln|Γ(x)|，sign 返回 Γ(x) 的符号；非正整数处为 +∞
    Private Shared Function SpLnGamma(ByVal x As Double, Optional ByRef sign As Integer = 1) As Double
        sign = 1
        If x <= 0 Then
            If x = Math.Floor(x) Then Return Double.PositiveInfinity
            Dim s As Double = SpSinPi(x)
            If s < 0 Then sign = -1
            Return Math.Log(Math.PI / Math.Abs(s)) - SpLnGamma(1 - x)
        End If
        Dim p As Double = 1
        While x < 15
            p *= x
            x += 1
        End While
        Dim x2 As Double = 1 / (x * x)
        Return (x - 0.5) * Math.Log(x) - x + SpLnSqrt2Pi - Math.Log(p) +
            (1.0 / 12 - x2 * (1.0 / 360 - x2 * (1.0 / 1260 - x2 * (1.0 / 1680 - x2 / 1188)))) / x
    End Function

    'Γ(x)：正整数用连乘，负数用反射公式
    Private Shared Function SpGamma(ByVal x As Double) As Double
        If x <= 0 AndAlso x = Math.Floor(x) Then Return Double.NaN
        If x < 0.5 Then Return Math.PI / (SpSinPi(x) * SpGamma(1 - x))
        If x > 171.7 Then Return Double.PositiveInfinity
        If x = Math.Floor(x) Then
            Dim p As Double = 1
            For i As Integer = 2 To CInt(x) - 1
                p *= i
            Next
            Return p
        End If
        Return Math.Exp(SpLnGamma(x))
    End Function

    '正则化下不完全 Gamma 函数 P(a,x)，q 返回 Q(a,x)=1-P
    Private Shared Function SpGammaPQ(ByVal a As Double, ByVal x As Double, ByRef q As Double) As Double
        If x <= 0 Then
            q = 1
            Return 0
        End If
        Dim lnPre As Double = a * Math.Log(x) - x - SpLnGamma(a)
        If x < a + 1 Then
            Dim ap As Double = a, del As Double = 1 / a, sum As Double = 1 / a
            For n As Integer = 1 To 100000
                ap += 1
                del *= x / ap
                sum += del
                If Math.Abs(del) < Math.Abs(sum) * 1.0E-16 Then Exit For
            Next
            Dim p As Double = sum * Math.Exp(lnPre)
            q = 1 - p
            Return p
        End If
        Dim b As Double = x + 1 - a, c As Double = 1.0E+300, d As Double = 1 / b, h As Double = 1 / b
        For i As Integer = 1 To 100000
            Dim an As Double = -i * (i - a)
            b += 2
            d = an * d + b
            If Math.Abs(d) < 1.0E-300 Then d = 1.0E-300
            c = b + an / c
            If Math.Abs(c) < 1.0E-300 Then c = 1.0E-300
            d = 1 / d
            Dim del As Double = d * c
            h *= del
            If Math.Abs(del - 1) < 1.0E-16 Then Exit For
        Next
        q = Math.Exp(lnPre) * h
        Return 1 - q
    End Function

    '正则化不完全 Beta 函数 I_x(a,b)
    Private Shared Function SpBetaI(ByVal a As Double, ByVal b As Double, ByVal x As Double) As Double
        If x <= 0 Then Return 0
        If x >= 1 Then Return 1
        Dim lnFront As Double = SpLnGamma(a + b) - SpLnGamma(a) - SpLnGamma(b) + a * Math.Log(x) + b * Math.Log(1 - x)
        If x < (a + 1) / (a + b + 2) Then Return Math.Exp(lnFront) * SpBetaCF(a, b, x) / a
        Return 1 - Math.Exp(lnFront) * SpBetaCF(b, a, 1 - x) / b
    End Function

    '不完全 Beta 的连分式（修正 Lentz 法）
    Private Shared Function SpBetaCF(ByVal a As Double, ByVal b As Double, ByVal x As Double) As Double
        Dim c As Double = 1, d As Double = 1 - (a + b) * x / (a + 1)
        If Math.Abs(d) < 1.0E-300 Then d = 1.0E-300
        d = 1 / d
        Dim h As Double = d
        For m As Integer = 1 To 100000
            Dim aa As Double = m * (b - m) * x / ((a + 2 * m - 1) * (a + 2 * m))
            d = 1 + aa * d
            If Math.Abs(d) < 1.0E-300 Then d = 1.0E-300
            c = 1 + aa / c
            If Math.Abs(c) < 1.0E-300 Then c = 1.0E-300
            d = 1 / d
            h *= d * c
            aa = -(a + m) * (a + b + m) * x / ((a + 2 * m) * (a + 2 * m + 1))
            d = 1 + aa * d
            If Math.Abs(d) < 1.0E-300 Then d = 1.0E-300
            c = 1 + aa / c
            If Math.Abs(c) < 1.0E-300 Then c = 1.0E-300
            d = 1 / d
            Dim del As Double = d * c
            h *= del
            If Math.Abs(del - 1) < 1.0E-16 Then Exit For
        Next
        Return h
    End Function

    '单调递增分布函数 cdf 的反函数：先扩展区间再二分
    Private Shared Function SpInvert(ByVal cdf As Func(Of Double, Double), ByVal p As Double, ByVal lo As Double, ByVal hi As Double) As Double
        Dim k As Integer
        While cdf(lo) > p AndAlso k < 2100
            hi = lo
            lo *= 2
            k += 1
        End While
        While cdf(hi) < p AndAlso k < 2100
            lo = hi
            hi *= 2
            k += 1
        End While
        For i As Integer = 1 To 2200
            Dim mid As Double = (lo + hi) / 2
            If mid <= lo OrElse mid >= hi Then Exit For
            If cdf(mid) < p Then lo = mid Else hi = mid
        Next
        Return (lo + hi) / 2
    End Function

    '标准正态分布函数 Φ(x)
    Private Shared Function SpNormCdf(ByVal x As Double) As Double
        Dim q As Double
        SpGammaPQ(0.5, x * x / 2, q)
        If x < 0 Then Return q / 2
        Return 1 - q / 2
    End Function

    '------------------------------ Gamma 族 ------------------------------

    'Γ(x)，ok=False 表示极点或溢出
    Public Function Gamma(ByVal x As Double, ByRef ok As Boolean) As Double
        Dim g As Double = SpGamma(x)
        ok = Not (Double.IsNaN(g) OrElse Double.IsInfinity(g))
        Return g
    End Function

    '正则化下不完全 Gamma 函数 P(a,x)，a<=0 或 x<0 时 ok=False
    Public Function Gamma(ByVal a As Double, ByVal x As Double, ByRef ok As Boolean) As Double
        If a <= 0 OrElse x < 0 OrElse Double.IsNaN(x) Then
            ok = False
            Return 0
        End If
        Dim q As Double, p As Double = SpGammaPQ(a, x, q)
        ok = Not (Double.IsNaN(p) OrElse Double.IsInfinity(p))
        Return p
    End Function

    'ln|Γ(x)|
    Public Function Gammln(ByVal x As Double) As Double
        Return SpLnGamma(x)
    End Function

    'Gamma 分布（形状 a，尺度 b）在 x 处的概率密度；参数无效或结果溢出时 flag=False
    Public Function GammaP(ByVal a As Double, ByVal b As Double, ByVal x As Double, ByRef flag As Boolean) As Double
        If a <= 0 OrElse b <= 0 Then
            flag = False
            Return 0
        End If
        Dim f As Double
        If x < 0 Then
            f = 0
        ElseIf x = 0 Then
            f = If(a < 1, Double.PositiveInfinity, If(a = 1, 1 / b, 0))
        Else
            f = Math.Exp((a - 1) * Math.Log(x) - x / b - SpLnGamma(a) - a * Math.Log(b))
        End If
        flag = Not (Double.IsNaN(f) OrElse Double.IsInfinity(f))
        Return f
    End Function

    'Digamma ψ(x)；在极点（非正整数）返回 0
    Public Function Digamma(ByVal x As Double) As Double
        If x <= 0 AndAlso x = Math.Floor(x) Then Return 0
        Dim r As Double = 0
        If x < 0 Then
            r = -Math.PI / Math.Tan(Math.PI * (x - Math.Floor(x)))
            x = 1 - x
        End If
        While x < 10
            r -= 1 / x
            x += 1
        End While
        Dim x2 As Double = 1 / (x * x)
        Return r + Math.Log(x) - 0.5 / x - x2 * (1.0 / 12 - x2 * (1.0 / 120 - x2 * (1.0 / 252 - x2 * (1.0 / 240 - x2 / 132))))
    End Function

    '不完全 Gamma 的反函数：求 x 使 P(a,x)=p；p 不在 (0,1) 或 a<=0 时返回 0
    Public Function InverseGamma(ByVal p As Double, ByVal a As Double) As Double
        If a <= 0 OrElse p <= 0 OrElse p >= 1 Then Return 0
        Dim q As Double
        Return SpInvert(Function(t) SpGammaPQ(a, t, q), p, 0, Math.Max(a, 1))
    End Function

    '虚误差函数 erfi(x)=2/√π∫₀ˣexp(t²)dt；结果溢出时 ok=False
    Public Function Erfi(ByVal x As Double, ByRef ok As Boolean) As Double
        Dim x2 As Double = x * x, t As Double = x, s As Double = x
        For k As Integer = 1 To 100000
            t *= x2 / k
            Dim d As Double = t / (2 * k + 1)
            s += d
            If Math.Abs(d) <= Math.Abs(s) * 1.0E-17 OrElse Double.IsInfinity(s) Then Exit For
        Next
        s *= 2 / Math.Sqrt(Math.PI)
        ok = Not (Double.IsNaN(s) OrElse Double.IsInfinity(s))
        Return s
    End Function

    '------------------------------ Beta 族 ------------------------------

    'Euler Beta 函数 B(x,y)=Γ(x)Γ(y)/Γ(x+y)；x 或 y 为非正整数时 ok=False
    Public Function Beta(ByVal x As Double, ByVal y As Double, ByRef ok As Boolean) As Double
        If (x <= 0 AndAlso x = Math.Floor(x)) OrElse (y <= 0 AndAlso y = Math.Floor(y)) Then
            ok = False
            Return 0
        End If
        ok = True
        If x + y <= 0 AndAlso x + y = Math.Floor(x + y) Then Return 0
        Dim sx, sy, sxy As Integer
        Dim l As Double = SpLnGamma(x, sx) + SpLnGamma(y, sy) - SpLnGamma(x + y, sxy)
        Dim b As Double = sx * sy * sxy * Math.Exp(l)
        ok = Not Double.IsInfinity(b)
        Return b
    End Function

    '正则化不完全 Beta 函数 I_x(a,b)；a、b<=0 或 x 不在 [0,1] 时 ok=False
    Public Function Beta2(ByVal a As Double, ByVal b As Double, ByVal x As Double, ByRef ok As Boolean) As Double
        If a <= 0 OrElse b <= 0 OrElse x < 0 OrElse x > 1 OrElse Double.IsNaN(x) Then
            ok = False
            Return 0
        End If
        ok = True
        Return SpBetaI(a, b, x)
    End Function

    'Beta 分布 Beta(a,b) 在 x 处的概率密度
    Public Function BetaDis3(ByVal x As Double, ByVal a As Double, ByVal b As Double) As Double
        If x < 0 OrElse x > 1 Then Return 0
        Dim lnB As Double = SpLnGamma(a) + SpLnGamma(b) - SpLnGamma(a + b)
        If x = 0 OrElse x = 1 Then Return Math.Pow(x, a - 1) * Math.Pow(1 - x, b - 1) / Math.Exp(lnB)
        Return Math.Exp((a - 1) * Math.Log(x) + (b - 1) * Math.Log(1 - x) - lnB)
    End Function

    '不完全 Beta 的反函数：求 x 使 I_x(a,b)=p；p 不在 [0,1] 或 a、b<=0 时返回 0
    Public Function InverseBeta(ByVal a As Double, ByVal b As Double, ByVal p As Double) As Double
        If a <= 0 OrElse b <= 0 OrElse p < 0 OrElse p > 1 Then Return 0
        If p = 1 Then Return 1
        Return SpInvert(Function(t) SpBetaI(a, b, t), p, 0, 1)
    End Function

    '二项分布 B(n,p) 取值 k 的概率
    Public Function Binomial(ByVal k As Double, ByVal p As Double, ByVal n As Double) As Double
        If k < 0 OrElse k > n OrElse k <> Math.Floor(k) Then Return 0
        If p = 0 Then Return If(k = 0, 1, 0)
        If p = 1 Then Return If(k = n, 1, 0)
        Return Math.Exp(SpLnGamma(n + 1) - SpLnGamma(k + 1) - SpLnGamma(n - k + 1) + k * Math.Log(p) + (n - k) * Math.Log(1 - p))
    End Function

    '------------------------------ 分布分位数（下侧概率 p） ------------------------------

    Public Function Tdis(ByVal x As Double, ByVal n As Integer) As Double
        'Student t 分布函数 P(T<=x)
        Dim t As Double = 0.5 * SpBetaI(n / 2, 0.5, n / (n + x * x))
        If x > 0 Then Return 1 - t
        Return t
    End Function

    '标准正态分布的分位数
    Public Function NorDisp(ByVal p As Double) As Double
        If p <= 0 Then Return Double.NegativeInfinity
        If p >= 1 Then Return Double.PositiveInfinity
        Return SpInvert(AddressOf SpNormCdf, p, -1, 1)
    End Function

    '自由度 n 的 t 分布的分位数
    Public Function Tdisp(ByVal p As Double, ByVal n As Double) As Double
        If p <= 0 Then Return Double.NegativeInfinity
        If p >= 1 Then Return Double.PositiveInfinity
        Return SpInvert(Function(t) Tdis(t, CInt(n)), p, -1, 1)
    End Function

    '自由度 n 的卡方分布的分位数
    Public Function X2disp(ByVal p As Double, ByVal n As Double) As Double
        If p <= 0 Then Return 0
        If p >= 1 Then Return Double.PositiveInfinity
        Dim q As Double
        Return SpInvert(Function(t) SpGammaPQ(n / 2, t / 2, q), p, 0, Math.Max(n, 1))
    End Function

    '自由度 (a,b) 的 F 分布的分位数
    Public Function FdisP(ByVal p As Double, ByVal a As Double, ByVal b As Double) As Double
        If p <= 0 Then Return 0
        If p >= 1 Then Return Double.PositiveInfinity
        Return SpInvert(Function(t) SpBetaI(a / 2, b / 2, a * t / (a * t + b)), p, 0, 1)
    End Function

    '------------------------------ Zeta、Bernoulli、Airy ------------------------------

    'Riemann ζ(s)：s>=0 用 Borwein 交错级数加速，s<0 用函数方程
    Public Function Zeta(ByVal s As Double) As Double
        If s = 1 Then Return Double.PositiveInfinity
        If s < 0 Then
            If s / 2 = Math.Floor(s / 2) Then Return 0
            Dim sg As Integer
            Dim l As Double = s * Math.Log(2) + (s - 1) * Math.Log(Math.PI) + SpLnGamma(1 - s, sg)
            Return SpSinPi(s / 2) * Math.Exp(l) * Zeta(1 - s)
        End If
        Const n As Integer = 30
        Dim d(n) As Double, t As Double = 1.0 / n
        d(0) = 1
        For i As Integer = 1 To n
            t *= 4.0 * (n + i - 1) * (n - i + 1) / ((2.0 * i) * (2.0 * i - 1))
            d(i) = d(i - 1) + n * t
        Next
        Dim sum As Double = 0
        For k As Integer = n - 1 To 0 Step -1
            Dim term As Double = (d(k) - d(n)) * Math.Exp(-s * Math.Log(k + 1))
            If k Mod 2 = 1 Then sum -= term Else sum += term
        Next
        Return -sum / (d(n) * (1 - Math.Pow(2, 1 - s)))
    End Function

    'Bernoulli 数 B_n（B_1=-1/2），由 B_2k=(-1)^(k+1)·2(2k)!ζ(2k)/(2π)^(2k) 求得
    Public Function BernoulliNumber(ByVal n As Integer) As Double
        If n = 0 Then Return 1
        If n = 1 Then Return -0.5
        If n Mod 2 = 1 Then Return 0
        Dim v As Double = 2 * Math.Exp(SpLnGamma(n + 1) - n * Math.Log(2 * Math.PI)) * Zeta(n)
        If (n \ 2) Mod 2 = 0 Then Return -v
        Return v
    End Function

    'Airy 函数的 Maclaurin 级数 f、g
    Private Shared Sub SpAiryFG(ByVal x As Double, ByRef f As Double, ByRef g As Double)
        Dim x3 As Double = x * x * x, tf As Double = 1, tg As Double = x
        f = 1 : g = x
        For k As Integer = 1 To 1000
            tf *= x3 / ((3 * k - 1) * (3 * k))
            tg *= x3 / ((3 * k) * (3 * k + 1))
            f += tf
            g += tg
            If Math.Abs(tf) <= 1.0E-17 * Math.Abs(f) AndAlso Math.Abs(tg) <= 1.0E-17 * Math.Abs(g) Then Exit For
        Next
    End Sub

    'x<-7 时 Airy 函数的振荡渐近式，isBi 选 Bi
    Private Shared Function SpAiryNeg(ByVal x As Double, ByVal isBi As Boolean) As Double
        Dim y As Double = -x, z As Double = 2.0 / 3 * y * Math.Sqrt(y)
        Dim u As Double = 1, pe As Double = 1, po As Double = 0, zk As Double = 1, last As Double = 1
        For k As Integer = 1 To 200
            u *= (6 * k - 5) * (6 * k - 3) * (6 * k - 1) / ((2 * k - 1) * 216.0 * k)
            zk /= z
            Dim term As Double = u * zk
            If term > last OrElse term < 1.0E-17 Then Exit For
            last = term
            Select Case k Mod 4
                Case 1 : po += term
                Case 2 : pe -= term
                Case 3 : po -= term
                Case 0 : pe += term
            End Select
        Next
        Dim c As Double = Math.Cos(z + Math.PI / 4), s As Double = Math.Sin(z + Math.PI / 4)
        Dim f As Double = 1 / (Math.Sqrt(Math.PI) * Math.Sqrt(Math.Sqrt(y)))
        If isBi Then Return f * (c * pe + s * po)
        Return f * (s * pe - c * po)
    End Function

    'Airy 函数 Ai(x)
    Public Function Ai(ByVal x As Double) As Double
        If x < -7 Then Return SpAiryNeg(x, False)
        If x <= 1 Then
            Dim f, g As Double
            SpAiryFG(x, f, g)
            Return f / (Math.Pow(3, 2.0 / 3) * SpGamma(2.0 / 3)) - g / (Math.Pow(3, 1.0 / 3) * SpGamma(1.0 / 3))
        End If
        'Ai(x)=√(x/3)/π·K_{1/3}(ζ)，K 用 ∫₀^∞exp(-ζcosh t)cosh(t/3)dt 的梯形公式
        Dim z As Double = 2.0 / 3 * x * Math.Sqrt(x), h As Double = 0.1, sum As Double = 0.5 * Math.Exp(-z)
        For j As Integer = 1 To 100000
            Dim e As Double = Math.Exp(-z * Math.Cosh(j * h)) * Math.Cosh(j * h / 3)
            sum += e
            If e <= 1.0E-18 * sum Then Exit For
        Next
        Return Math.Sqrt(x / 3) / Math.PI * sum * h
    End Function

    'Airy 函数 Bi(x)
    Public Function Bi(ByVal x As Double) As Double
        If x < -7 Then Return SpAiryNeg(x, True)
        Dim f, g As Double
        SpAiryFG(x, f, g)
        Return Math.Sqrt(3) * (f / (Math.Pow(3, 2.0 / 3) * SpGamma(2.0 / 3)) + g / (Math.Pow(3, 1.0 / 3) * SpGamma(1.0 / 3)))
    End Function

    '------------------------------ Bessel ------------------------------

    '整数阶第一类 Bessel 函数 J_n(x)：小 x 用幂级数，x>=max(30,n²) 用 Hankel 展开，其余用 (1/π)∫₀^π cos(nτ-x sinτ)dτ 的梯形公式
    Private Shared Function SpBesselJ(ByVal n As Integer, ByVal x As Double) As Double
        Dim sg As Double = 1
        If n < 0 Then
            n = -n
            If n Mod 2 = 1 Then sg = -sg
        End If
        If x < 0 Then
            x = -x
            If n Mod 2 = 1 Then sg = -sg
        End If
        If x = 0 Then Return If(n = 0, 1.0, 0.0)
        If x >= 30 AndAlso x >= n * n Then
            Dim jv, yv As Double
            SpHankel(n, x, jv, yv)
            Return sg * jv
        End If
        If x < 1 OrElse x * x / 4 < n + 1 Then
            Dim t As Double = Math.Exp(n * Math.Log(x / 2) - SpLnGamma(n + 1)), s As Double = t
            For m As Integer = 1 To 1000
                t *= -(x * x / 4) / (m * (m + n))
                s += t
                If Math.Abs(t) <= 1.0E-17 * Math.Abs(s) Then Exit For
            Next
            Return sg * s
        End If
        Dim k As Integer = CInt(Math.Ceiling(x)) + n + 40
        Dim sum As Double = 0.5 + 0.5 * If(n Mod 2 = 0, 1, -1)
        For j As Integer = 1 To k - 1
            Dim tau As Double = j * Math.PI / k
            sum += Math.Cos(n * tau - x * Math.Sin(tau))
        Next
        Return sg * sum / k
    End Function

    '大 x 的 Hankel 渐近展开，同时给出 J_n(x) 与 Y_n(x)
    Private Shared Sub SpHankel(ByVal n As Integer, ByVal x As Double, ByRef jv As Double, ByRef yv As Double)
        Dim mu As Double = 4.0 * n * n, a As Double = 1, p As Double = 1, q As Double = 0, last As Double = 1
        For k As Integer = 1 To 1000
            a *= (mu - (2 * k - 1) * (2 * k - 1)) / (8.0 * k * x)
            If Math.Abs(a) > last OrElse Math.Abs(a) < 1.0E-17 Then Exit For
            last = Math.Abs(a)
            Select Case k Mod 4
                Case 1 : q += a
                Case 2 : p -= a
                Case 3 : q -= a
                Case 0 : p += a
            End Select
        Next
        Dim chi As Double = x - (n / 2.0 + 0.25) * Math.PI, f As Double = Math.Sqrt(2 / (Math.PI * x))
        jv = f * (p * Math.Cos(chi) - q * Math.Sin(chi))
        yv = f * (p * Math.Sin(chi) + q * Math.Cos(chi))
    End Sub

    'Y0、Y1：x<12 用级数，否则用 Hankel 渐近展开
    Private Shared Function SpBesselY01(ByVal n As Integer, ByVal x As Double) As Double
        If x < 12 Then
            Dim y As Double = 2 / Math.PI * Math.Log(x / 2) * SpBesselJ(n, x)
            If n = 1 Then y -= 2 / (Math.PI * x)
            Dim w As Double = -x * x / 4, t As Double = If(n = 0, 1, x / 2), h As Double = 0, s As Double = 0
            For k As Integer = 0 To 1000
                If k > 0 Then
                    t *= w / (k * (k + n))
                    h += 1.0 / k
                End If
                Dim psi As Double = 2 * (h - SpEulerGamma) + If(n = 1, 1.0 / (k + 1), 0)
                Dim d As Double = psi * t
                s += d
                If k > 5 AndAlso Math.Abs(d) < 1.0E-18 Then Exit For
            Next
            Return y - s / Math.PI
        End If
        Dim jv, yv As Double
        SpHankel(n, x, jv, yv)
        Return yv
    End Function

    '整数阶第二类 Bessel 函数 Y_n(x)，由 Y0、Y1 向上递推；x<=0 无定义
    Private Shared Function SpBesselY(ByVal n As Integer, ByVal x As Double) As Double
        If x < 0 Then Return Double.NaN
        If x = 0 Then Return Double.NegativeInfinity
        Dim sg As Double = 1
        If n < 0 Then
            n = -n
            If n Mod 2 = 1 Then sg = -1
        End If
        Dim y0 As Double = SpBesselY01(0, x)
        If n = 0 Then Return y0
        Dim y1 As Double = SpBesselY01(1, x)
        For k As Integer = 1 To n - 1
            Dim y2 As Double = 2 * k / x * y1 - y0
            y0 = y1
            y1 = y2
        Next
        Return sg * y1
    End Function

    '把矩阵 k 的每个元素 x 换成 J_n(x)
    Public Sub Bessel1(ByVal k(,) As Double, ByVal m As Integer, ByVal n As Integer)
        SpEach(k, Function(x) SpBesselJ(n, x))
    End Sub

    '把矩阵 k 的每个元素 x 换成 Y_n(x)
    Public Sub Bessel2(ByVal k(,) As Double, ByVal m As Integer, ByVal n As Integer)
        SpEach(k, Function(x) SpBesselY(n, x))
    End Sub

    '就地把矩阵每个元素 x 换成 f(x)
    Private Shared Sub SpEach(ByVal k(,) As Double, ByVal f As Func(Of Double, Double))
        For i As Integer = 0 To k.GetLength(0) - 1
            For j As Integer = 0 To k.GetLength(1) - 1
                k(i, j) = f(k(i, j))
            Next
        Next
    End Sub

    '------------------------------ 正弦、余弦、指数积分 ------------------------------

    '-E1(ix) 的连分式，返回 Ci(x)-i(Si(x)-π/2)，x>4
    Private Shared Function SpCiSiLarge(ByVal x As Double) As System.Numerics.Complex
        Dim z As New System.Numerics.Complex(0, x)
        Dim b As System.Numerics.Complex = z + 1, tiny As Double = 1.0E-300
        Dim c As System.Numerics.Complex = 1 / tiny, d As System.Numerics.Complex = 1 / b, h As System.Numerics.Complex = d
        For i As Integer = 1 To 100000
            Dim an As Double = -CDbl(i) * i
            b += 2
            d = 1 / (an * d + b)
            c = b + an / c
            Dim del As System.Numerics.Complex = c * d
            h *= del
            If System.Numerics.Complex.Abs(del - 1) < 1.0E-16 Then Exit For
        Next
        Return -h * System.Numerics.Complex.Exp(-z)
    End Function

    Private Shared Function SpSi(ByVal x As Double) As Double
        Dim ax As Double = Math.Abs(x), s As Double
        If ax <= 4 Then
            Dim t As Double = ax
            s = ax
            For k As Integer = 1 To 200
                t *= -ax * ax / ((2 * k) * (2 * k + 1))
                s += t / (2 * k + 1)
                If Math.Abs(t) < 1.0E-18 Then Exit For
            Next
        Else
            s = Math.PI / 2 - SpCiSiLarge(ax).Imaginary
        End If
        Return If(x < 0, -s, s)
    End Function

    Private Shared Function SpCi(ByVal x As Double) As Double
        If x < 0 Then Return Double.NaN
        If x = 0 Then Return Double.NegativeInfinity
        If x > 4 Then Return SpCiSiLarge(x).Real
        Dim t As Double = 1, s As Double = 0
        For k As Integer = 1 To 200
            t *= -x * x / ((2 * k - 1) * (2 * k))
            s += t / (2 * k)
            If Math.Abs(t) < 1.0E-18 Then Exit For
        Next
        Return SpEulerGamma + Math.Log(x) + s
    End Function

    '指数积分 Ei(x)；x<0 时 Ei(x)=-E1(-x)
    Private Shared Function SpEi(ByVal x As Double) As Double
        If x = 0 Then Return Double.NegativeInfinity
        If x > 0 Then
            Dim t As Double = 1, s As Double = 0
            For k As Integer = 1 To 100000
                t *= x / k
                s += t / k
                If t / k < 1.0E-17 * s Then Exit For
            Next
            Return SpEulerGamma + Math.Log(x) + s
        End If
        Dim y As Double = -x
        If y <= 1 Then
            Dim t As Double = 1, s As Double = 0
            For k As Integer = 1 To 200
                t *= -y / k
                s += t / k
                If Math.Abs(t) < 1.0E-18 Then Exit For
            Next
            Return SpEulerGamma + Math.Log(y) + s
        End If
        Dim b As Double = y + 1, c As Double = 1.0E+300, d As Double = 1 / b, h As Double = d
        For i As Integer = 1 To 100000
            Dim an As Double = -CDbl(i) * i
            b += 2
            d = 1 / (an * d + b)
            c = b + an / c
            Dim del As Double = c * d
            h *= del
            If Math.Abs(del - 1) < 1.0E-16 Then Exit For
        Next
        Return -h * Math.Exp(-y)
    End Function

    '∫ₐˣ sin t/t dt = Si(x)-Si(a)
    Public Function SinInt(ByVal x As Double, ByVal a As Double) As Double
        Return SpSi(x) - SpSi(a)
    End Function

    'a=0 时为 Ci(x)，否则为 ∫ₐˣ cos t/t dt = Ci(x)-Ci(a)
    Public Function CosInt(ByVal x As Double, ByVal a As Double) As Double
        If a = 0 Then Return SpCi(x)
        Return SpCi(x) - SpCi(a)
    End Function

    'a=0 时为 Ei(x)，否则为 ∫ₐˣ e^t/t dt = Ei(x)-Ei(a)
    Public Function ExpInt(ByVal x As Double, ByVal a As Double) As Double
        If a = 0 Then Return SpEi(x)
        Return SpEi(x) - SpEi(a)
    End Function

    '------------------------------ Mittag-Leffler ------------------------------

    'E_{α,β}(z)：|z|^(1/α)<20 用幂级数，否则用渐近展开；n 为有效位数（误差 10^-n）
    Public Function MittagLeffler(ByVal alpha As Double, ByVal beta As Double, ByVal z As Plural, ByVal n As Integer) As Plural
        Dim zc As New System.Numerics.Complex(z.Real, z.Imag)
        Dim r As Double = System.Numerics.Complex.Abs(zc), th As Double = Math.Atan2(z.Imag, z.Real)
        Dim tol As Double = Math.Pow(10, -Math.Max(n, 1))
        Dim res As System.Numerics.Complex = 0
        If r = 0 OrElse Math.Pow(r, 1 / alpha) < 20 Then
            Dim lnr As Double = If(r = 0, 0, Math.Log(r)), small As Integer = 0
            For k As Integer = 0 To 100000
                Dim sg As Integer, lg As Double = SpLnGamma(alpha * k + beta, sg)
                Dim term As System.Numerics.Complex = 0
                If Not Double.IsInfinity(lg) AndAlso Not (r = 0 AndAlso k > 0) Then
                    term = System.Numerics.Complex.FromPolarCoordinates(sg * Math.Exp(k * lnr - lg), k * th)
                End If
                res += term
                If r = 0 AndAlso k > 0 Then Exit For
                If System.Numerics.Complex.Abs(term) <= tol * Math.Max(1, System.Numerics.Complex.Abs(res)) AndAlso alpha * k + beta > 1 Then
                    small += 1
                    If small > 2 Then Exit For
                Else
                    small = 0
                End If
            Next
        Else
            '指数项：θ_m=θ+2πm ∈ (-απ, απ]
            Dim rr As Double = Math.Pow(r, 1 / alpha)
            Dim m0 As Integer = CInt(Math.Ceiling((-alpha * Math.PI - th) / (2 * Math.PI)))
            For m As Integer = m0 To m0 + CInt(Math.Ceiling(alpha)) + 1
                Dim tm As Double = th + 2 * Math.PI * m
                If tm > -alpha * Math.PI AndAlso tm <= alpha * Math.PI Then
                    Dim zeta As System.Numerics.Complex = System.Numerics.Complex.FromPolarCoordinates(rr, tm / alpha)
                    res += System.Numerics.Complex.Exp(zeta + (1 - beta) * System.Numerics.Complex.Log(zeta)) / alpha
                End If
            Next
            '代数项：-Σ z^-k/Γ(β-αk)，1/Γ(x)=sin(πx)Γ(1-x)/π
            Dim last As Double = Double.MaxValue
            For k As Integer = 1 To 1000
                Dim x As Double = beta - alpha * k
                If x <= 0 AndAlso x = Math.Floor(x) Then Continue For
                Dim mag As Double
                If x > 0 Then
                    mag = Math.Exp(-SpLnGamma(x) - k * Math.Log(r))
                Else
                    mag = SpSinPi(x) / Math.PI * Math.Exp(SpLnGamma(1 - x) - k * Math.Log(r))
                End If
                If Math.Abs(mag) > last Then Exit For
                last = Math.Abs(mag)
                res -= System.Numerics.Complex.FromPolarCoordinates(mag, -k * th)
                If last <= tol * Math.Max(1, System.Numerics.Complex.Abs(res)) Then Exit For
            Next
        End If
        Return New Plural(res.Real, res.Imaginary)
    End Function

    '------------------------------ 整数数列（大数：10^9 进制，低位在前） ------------------------------

    Private Shared Function SpLimbs(ByVal v As System.Numerics.BigInteger) As Long()
        v = System.Numerics.BigInteger.Abs(v)
        Dim l As New List(Of Long)
        Dim b As New System.Numerics.BigInteger(1000000000)
        Do
            Dim r As System.Numerics.BigInteger
            v = System.Numerics.BigInteger.DivRem(v, b, r)
            l.Add(CLng(r))
        Loop While v > 0
        Return l.ToArray()
    End Function

    '连乘 a·(a+1)···b（二分递归）
    Private Shared Function SpProduct(ByVal a As Long, ByVal b As Long) As System.Numerics.BigInteger
        If a > b Then Return 1
        If b - a < 8 Then
            Dim p As System.Numerics.BigInteger = a
            For i As Long = a + 1 To b
                p *= i
            Next
            Return p
        End If
        Dim m As Long = (a + b) \ 2
        Return SpProduct(a, m) * SpProduct(m + 1, b)
    End Function

    'Euler 数 |E_2k|（符号由调用者加）
    Public Function Euler(ByVal k As Integer) As Long()
        'E_2n = -Σ_{j<n} C(2n,2j)E_2j
        Dim e(k) As System.Numerics.BigInteger
        e(0) = 1
        For n As Integer = 1 To k
            Dim c As System.Numerics.BigInteger = 1, s As System.Numerics.BigInteger = 0
            For j As Integer = 0 To n - 1
                s += c * e(j)
                c = c * (2 * n - 2 * j) * (2 * n - 2 * j - 1) / ((2 * j + 1) * (2 * j + 2))
            Next
            e(n) = -s
        Next
        Return SpLimbs(e(k))
    End Function

    'Catalan 数 C_n = C(2n,n)/(n+1)
    Public Function Catalan(ByVal n As Integer) As Long()
        Return SpLimbs(SpProduct(n + 2, 2 * n) / SpProduct(1, n))
    End Function

    '第二类 Stirling 数 S(n,k)
    Public Function Stirling2(ByVal n As Integer, ByVal k As Integer) As Long()
        If k > n Then Return SpLimbs(0)
        Dim s(k) As System.Numerics.BigInteger
        s(0) = 1
        For i As Integer = 1 To n
            For j As Integer = Math.Min(i, k) To 1 Step -1
                s(j) = j * s(j) + s(j - 1)
            Next
            s(0) = 0
        Next
        Return SpLimbs(s(k))
    End Function

    '第一类 Stirling 数 s(n,k) 的绝对值，neg 返回符号 (-1)^(n-k)；参数为负时返回 Nothing
    Public Function Stirling1(ByVal n As Integer, ByVal k As Integer, ByRef neg As Boolean) As Long()
        If n < 0 OrElse k < 0 Then Return Nothing
        neg = False
        If k > n Then Return SpLimbs(0)
        Dim c(k) As System.Numerics.BigInteger
        c(0) = 1
        For i As Integer = 1 To n
            For j As Integer = Math.Min(i, k) To 1 Step -1
                c(j) = c(j - 1) + (i - 1) * c(j)
            Next
            c(0) = 0
        Next
        neg = (n - k) Mod 2 = 1 AndAlso Not c(k).IsZero
        Return SpLimbs(c(k))
    End Function

    'IsLucas=True 给 Lucas 数 L_n（L0=2），否则给 Fibonacci 数 F_n（F0=0）
    Public Function LucasNumberOrFibonacciNumber(ByVal n As Integer, ByVal IsLucas As Boolean) As Long()
        Dim a As System.Numerics.BigInteger = If(IsLucas, 2, 0), b As System.Numerics.BigInteger = 1
        For i As Integer = 1 To n
            Dim t As System.Numerics.BigInteger = a + b
            a = b
            b = t
        Next
        Return SpLimbs(a)
    End Function

    'Jacobsthal 数 J_n=(2^n-(-1)^n)/3
    Public Function JacobsthalNumber(ByVal n As Integer) As Long()
        Dim p As System.Numerics.BigInteger = System.Numerics.BigInteger.Pow(2, n)
        If n Mod 2 = 0 Then p -= 1 Else p += 1
        Return SpLimbs(p / 3)
    End Function

    'a·(a+1)···b 的精确值（a<=b）
    Public Function Factorials_(ByVal a As Long, ByVal b As Long) As String
        Return SpProduct(a, b).ToString()
    End Function

    'n! 的快速计算（二分连乘）；digits 为正整数时只保留这么多位有效数字（科学计数法），n 无效时返回 ""
    Public Function FactorialSpeed_(ByVal n As String, ByVal digits As String) As String
        Dim k As Long
        If Not Long.TryParse(n.Trim(), k) OrElse k < 0 Then Return ""
        Dim f As System.Numerics.BigInteger = SpProduct(2, k)
        Dim d As Integer
        If Not Integer.TryParse(If(digits, "").Trim(), d) OrElse d < 1 Then Return f.ToString()
        Dim e As Integer = CInt(Math.Floor(System.Numerics.BigInteger.Log10(f)))
        If System.Numerics.BigInteger.Pow(10, e) > f Then e -= 1
        If e < d Then Return f.ToString()
        Dim head As String = System.Numerics.BigInteger.Divide(f, System.Numerics.BigInteger.Pow(10, e - d + 1)).ToString()
        head = head.TrimEnd("0"c)
        If head.Length > 1 Then head = head.Substring(0, 1) & "." & head.Substring(1)
        Return head & "E+" & e.ToString()
    End Function

    '实数的连分数展开，最多 n 项，写入 1 行矩阵 re
    Public Sub ContinueFraction(ByVal x As Double, ByRef re(,) As Double, ByVal n As Integer)
        If n < 1 Then n = 1
        Dim a(n - 1) As Double, cnt As Integer = 0
        Dim h0 As Double = 1, h1 As Double = 0, k0 As Double = 0, k1 As Double = 1, v As Double = x
        For i As Integer = 0 To n - 1
            Dim t As Double = Math.Floor(v)
            a(i) = t
            cnt += 1
            Dim h As Double = t * h0 + h1, k As Double = t * k0 + k1
            h1 = h0 : h0 = h : k1 = k0 : k0 = k
            Dim f As Double = v - t
            If f = 0 OrElse Math.Abs(h / k - x) <= 4.0E-16 * Math.Abs(x) Then Exit For
            v = 1 / f
        Next
        ReDim re(0, cnt - 1)
        For i As Integer = 0 To cnt - 1
            re(0, i) = a(i)
        Next
    End Sub

    '------------------------------ 统计 ------------------------------

    Private Shared Sub SpMeanVar(ByVal x(,) As Double, ByRef n As Integer, ByRef mean As Double, ByRef var As Double)
        n = x.Length
        mean = 0
        For Each v As Double In x
            mean += v
        Next
        mean /= n
        var = 0
        For Each v As Double In x
            var += (v - mean) * (v - mean)
        Next
        var /= n - 1
    End Sub

    '两样本 t 检验统计量（合并方差）
    Public Function Test_T(ByVal x(,) As Double, ByVal y(,) As Double) As Double
        Dim nx, ny As Integer, mx, my, vx, vy As Double
        SpMeanVar(x, nx, mx, vx)
        SpMeanVar(y, ny, my, vy)
        Dim sp2 As Double = ((nx - 1) * vx + (ny - 1) * vy) / (nx + ny - 2)
        Return (mx - my) / Math.Sqrt(sp2 * (1.0 / nx + 1.0 / ny))
    End Function

    'F 检验统计量 s1²/s2²
    Public Function Test_F(ByVal x(,) As Double, ByVal y(,) As Double) As Double
        Dim nx, ny As Integer, mx, my, vx, vy As Double
        SpMeanVar(x, nx, mx, vx)
        SpMeanVar(y, ny, my, vy)
        Return vx / vy
    End Function

    '卡方检验统计量 Σ(O-E)²/E，o 为观测频数，e 为理论频数
    Public Function Test_X2(ByVal o(,) As Double, ByVal e(,) As Double) As Double
        Dim s As Double = 0
        For i As Integer = 0 To o.GetLength(0) - 1
            For j As Integer = 0 To o.GetLength(1) - 1
                s += (o(i, j) - e(i, j)) ^ 2 / e(i, j)
            Next
        Next
        Return s
    End Function

    '两样本 Z 检验统计量（样本方差代替总体方差）
    Public Function Test_Z(ByVal x(,) As Double, ByVal y(,) As Double) As Double
        Dim nx, ny As Integer, mx, my, vx, vy As Double
        SpMeanVar(x, nx, mx, vx)
        SpMeanVar(y, ny, my, vy)
        Return (mx - my) / Math.Sqrt(vx / nx + vy / ny)
    End Function

    '累加生成（按行优先顺序的前缀和），形状不变
    Public Function SumAdd(ByVal x(,) As Double) As Double(,)
        Dim r(x.GetLength(0) - 1, x.GetLength(1) - 1) As Double, s As Double = 0
        For i As Integer = 0 To x.GetLength(0) - 1
            For j As Integer = 0 To x.GetLength(1) - 1
                s += x(i, j)
                r(i, j) = s
            Next
        Next
        Return r
    End Function

    '累减生成（SumAdd 的逆：首项不变，其后为相邻差）
    Public Function SumSub(ByVal x(,) As Double) As Double(,)
        Dim r(x.GetLength(0) - 1, x.GetLength(1) - 1) As Double, prev As Double = 0
        For i As Integer = 0 To x.GetLength(0) - 1
            For j As Integer = 0 To x.GetLength(1) - 1
                r(i, j) = x(i, j) - prev
                prev = x(i, j)
            Next
        Next
        Return r
    End Function

    '正态总体均值的置信区间 [下限,上限]，P 为置信水平；给出方差 r 时用 Z，否则用 t
    Public Function NormalDistributionConfidenceInterval(ByVal K(,) As Double, ByVal m As Integer, ByVal P As Double, Optional ByVal r As Double = Double.NaN) As Double(,)
        Dim n As Integer, mean, v As Double
        SpMeanVar(K, n, mean, v)
        Dim half As Double
        If Double.IsNaN(r) Then
            half = Tdisp((1 + P) / 2, n - 1) * Math.Sqrt(v / n)
        Else
            half = NorDisp((1 + P) / 2) * Math.Sqrt(r / n)
        End If
        Return New Double(,) {{mean - half, mean + half}}
    End Function

    '两正态总体均值差 μx-μy 的置信区间；给出方差 rx、ry 时用 Z，否则用合并方差的 t
    Public Function DoubleNormalDistributionConfidenceInterval(ByVal X(,) As Double, ByVal mx As Integer, ByVal Y(,) As Double, ByVal my As Integer, ByVal conf As Double, Optional ByVal rx As Double = Double.NaN, Optional ByVal ry As Double = Double.NaN) As Double(,)
        Dim nx, ny As Integer, ax, ay, vx, vy As Double
        SpMeanVar(X, nx, ax, vx)
        SpMeanVar(Y, ny, ay, vy)
        Dim half As Double
        If Double.IsNaN(rx) Then
            Dim sp2 As Double = ((nx - 1) * vx + (ny - 1) * vy) / (nx + ny - 2)
            half = Tdisp((1 + conf) / 2, nx + ny - 2) * Math.Sqrt(sp2 * (1.0 / nx + 1.0 / ny))
        Else
            half = NorDisp((1 + conf) / 2) * Math.Sqrt(rx / nx + ry / ny)
        End If
        Return New Double(,) {{ax - ay - half, ax - ay + half}}
    End Function

    'Pearson 相关系数矩阵：mat 的第 0..n 行为样本，第 0..p 列为变量
    Public Function DataPearson(ByVal mat(,) As Double, ByVal n As Integer, ByVal p As Integer) As Double(,)
        Dim mean(p), sd(p) As Double
        For j As Integer = 0 To p
            For i As Integer = 0 To n
                mean(j) += mat(i, j)
            Next
            mean(j) /= n + 1
            For i As Integer = 0 To n
                sd(j) += (mat(i, j) - mean(j)) ^ 2
            Next
            sd(j) = Math.Sqrt(sd(j))
        Next
        Dim r(p, p) As Double
        For a As Integer = 0 To p
            For b As Integer = a To p
                Dim s As Double = 0
                For i As Integer = 0 To n
                    s += (mat(i, a) - mean(a)) * (mat(i, b) - mean(b))
                Next
                r(a, b) = If(a = b, 1, s / (sd(a) * sd(b)))
                r(b, a) = r(a, b)
            Next
        Next
        Return r
    End Function

    'Spearman 秩相关矩阵：各列换成秩（相同值取平均秩）后求 Pearson 相关
    Public Function DataSpearman(ByVal mat(,) As Double, ByVal n As Integer, ByVal p As Integer) As Double(,)
        Dim rk(n, p) As Double
        For j As Integer = 0 To p
            Dim idx(n) As Integer, v(n) As Double
            For i As Integer = 0 To n
                idx(i) = i
                v(i) = mat(i, j)
            Next
            Array.Sort(v, idx)
            Dim s As Integer = 0
            While s <= n
                Dim e As Integer = s
                While e < n AndAlso v(e + 1) = v(s)
                    e += 1
                End While
                For t As Integer = s To e
                    rk(idx(t), j) = (s + e) / 2 + 1
                Next
                s = e + 1
            End While
        Next
        Return DataPearson(rk, n, p)
    End Function

    '------------------------------ 随机数 ------------------------------

    '线性同余序列 x_{k+1}=(a·x_k+b) mod m 的前 n 项
    Private Shared Function SpLcg(ByVal a As Long, ByVal b As Long, ByVal m As Long, ByVal x0 As Long, ByVal n As Integer) As Long()
        Dim r(n - 1) As Long, x As System.Numerics.BigInteger = x0
        For i As Integer = 0 To n - 1
            x = (a * x + b) Mod m
            If x < 0 Then x += m
            r(i) = CLng(x)
        Next
        Return r
    End Function

    '线性同余法生成 [u,r) 上的 n 个均匀分布随机数（1 行）
    Public Function RandLCG(ByVal a As Long, ByVal b As Long, ByVal m As Long, ByVal x0 As Long, ByVal u As Double, ByVal r As Double, ByVal n As Integer) As Double(,)
        Dim x() As Long = SpLcg(a, b, m, x0, n)
        Dim res(0, n - 1) As Double
        For i As Integer = 0 To n - 1
            res(0, i) = u + (r - u) * x(i) / m
        Next
        Return res
    End Function

    '线性同余均匀数经 Box-Muller 变换得 n 个均值 u、方差 r 的正态随机数（1 行）
    Public Function RandNormalDistribution(ByVal a As Long, ByVal b As Long, ByVal m As Long, ByVal x0 As Long, ByVal u As Double, ByVal r As Double, ByVal n As Integer) As Double(,)
        Dim x() As Long = SpLcg(a, b, m, x0, n + 1)
        Dim res(0, n - 1) As Double, sd As Double = Math.Sqrt(r)
        For i As Integer = 0 To n - 1 Step 2
            Dim u1 As Double = (x(i) + 1.0) / (m + 1.0), u2 As Double = (x(i + 1) + 1.0) / (m + 1.0)
            Dim rad As Double = Math.Sqrt(-2 * Math.Log(u1))
            res(0, i) = u + sd * rad * Math.Cos(2 * Math.PI * u2)
            If i + 1 < n Then res(0, i + 1) = u + sd * rad * Math.Sin(2 * Math.PI * u2)
        Next
        Return res
    End Function

    '以 a 为基的 Halton 序列前 n 项（1 行）
    Public Function RandHalton(ByVal a As Long, ByVal n As Integer) As Double(,)
        If a < 2 Then Throw New ArgumentException("Halton序列的基数必须不小于2")
        Dim res(0, n - 1) As Double
        For i As Integer = 1 To n
            Dim k As Long = i, f As Double = 1, h As Double = 0
            While k > 0
                f /= a
                h += f * (k Mod a)
                k \= a
            End While
            res(0, i - 1) = h
        Next
        Return res
    End Function

    '随机重排 obj 的元素（随机交换，只接受使与 con 的相关系数朝 sign 方向变化的交换），
    '直到 sign·r >= 1-err 或交换 maxLoop 次；返回与 obj 同形的矩阵
    Private Shared Function SpShuffle(ByVal obj(,) As Double, ByVal con(,) As Double, ByVal err As Double, ByVal maxLoop As Integer, ByVal sign As Integer) As Double(,)
        Dim rows As Integer = obj.GetLength(0), cols As Integer = obj.GetLength(1), n As Integer = obj.Length
        Dim v(n - 1), c(n - 1) As Double, i As Integer = 0
        For Each t As Double In obj
            v(i) = t : i += 1
        Next
        i = 0
        For Each t As Double In con
            c(i) = t : i += 1
        Next
        Dim rnd As New Random()
        For i = n - 1 To 1 Step -1
            Dim j As Integer = rnd.Next(i + 1), t As Double = v(i)
            v(i) = v(j) : v(j) = t
        Next
        Dim mv, mc, sv, sc, svc As Double
        For i = 0 To n - 1
            mv += v(i) : mc += c(i)
        Next
        mv /= n : mc /= n
        For i = 0 To n - 1
            sv += (v(i) - mv) ^ 2 : sc += (c(i) - mc) ^ 2 : svc += (v(i) - mv) * (c(i) - mc)
        Next
        Dim den As Double = Math.Sqrt(sv * sc)
        For loopK As Integer = 1 To maxLoop
            If n < 2 OrElse den = 0 OrElse sign * svc / den >= 1 - err Then Exit For
            Dim a As Integer = rnd.Next(n), b As Integer = rnd.Next(n)
            Dim d As Double = (v(b) - v(a)) * (c(a) - c(b))
            If sign * d > 0 Then
                Dim t As Double = v(a)
                v(a) = v(b) : v(b) = t
                svc += d
            End If
        Next
        Dim res(rows - 1, cols - 1) As Double
        For i = 0 To n - 1
            res(i \ cols, i Mod cols) = v(i)
        Next
        Return res
    End Function

    '随机重排 obj，使其与 con 的相关系数不小于 1-err（正相关）
    Public Function RandShuff(ByVal obj(,) As Double, ByVal con(,) As Double, ByVal err As Double, ByVal maxLoop As Integer) As Double(,)
        Return SpShuffle(obj, con, err, maxLoop, 1)
    End Function

    '随机重排 obj，使其与 con 的相关系数不大于 -(1-err)（负相关）
    Public Function RandShuffInv(ByVal obj(,) As Double, ByVal con(,) As Double, ByVal err As Double, ByVal maxLoop As Integer) As Double(,)
        Return SpShuffle(obj, con, err, maxLoop, -1)
    End Function
End Class
