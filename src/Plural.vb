''' <summary>
''' A complex number of the complex console: Real + Imag * i, with the variable's Name.
''' </summary>
Partial Public Class Plural
    Public Real As Double
    Public Imag As Double
    Public Name As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal re As Double, ByVal im As Double)
        Real = re
        Imag = im
    End Sub

    Public Shared Operator +(ByVal a As Plural, ByVal b As Plural) As Plural
        Return New Plural(a.Real + b.Real, a.Imag + b.Imag)
    End Operator

    Public Shared Operator -(ByVal a As Plural, ByVal b As Plural) As Plural
        Return New Plural(a.Real - b.Real, a.Imag - b.Imag)
    End Operator

    Public Shared Operator -(ByVal a As Plural) As Plural
        Return New Plural(0 - a.Real, 0 - a.Imag)
    End Operator

    Public Shared Operator *(ByVal a As Plural, ByVal b As Plural) As Plural
        Return New Plural(a.Real * b.Real - a.Imag * b.Imag, a.Real * b.Imag + a.Imag * b.Real)
    End Operator

    '除法先按较大的分量缩放，避免中间结果溢出
    Public Shared Operator /(ByVal a As Plural, ByVal b As Plural) As Plural
        Dim r, d As Double
        If Math.Abs(b.Real) >= Math.Abs(b.Imag) Then
            r = b.Imag / b.Real
            d = b.Real + r * b.Imag
            Return New Plural((a.Real + a.Imag * r) / d, (a.Imag - a.Real * r) / d)
        Else
            r = b.Real / b.Imag
            d = b.Imag + r * b.Real
            Return New Plural((a.Real * r + a.Imag) / d, (a.Imag * r - a.Real) / d)
        End If
    End Operator

    Public Shared Operator ^(ByVal a As Plural, ByVal b As Plural) As Plural
        If a.Real = 0 And a.Imag = 0 Then
            If b.Real = 0 And b.Imag = 0 Then Return New Plural(1, 0)
            If b.Real > 0 Then Return New Plural(0, 0)
            If b.Real < 0 Then Return New Plural(Double.PositiveInfinity, 0)
            Return New Plural(Double.NaN, Double.NaN)
        End If
        '整数次幂用连乘，结果更精确
        If b.Imag = 0 AndAlso b.Real = Math.Floor(b.Real) AndAlso Math.Abs(b.Real) <= 1024 Then
            Dim n As Integer = CInt(Math.Abs(b.Real)), q As Plural = a, w As New Plural(1, 0)
            While n > 0
                If (n And 1) = 1 Then w = w * q
                q = q * q
                n >>= 1
            End While
            If b.Real < 0 Then Return New Plural(1, 0) / w
            Return w
        End If
        Dim lnr As Double = Math.Log(Math.Sqrt(a.Real * a.Real + a.Imag * a.Imag))
        Dim arg As Double = Math.Atan2(a.Imag, a.Real)
        Dim re As Double = b.Real * lnr - b.Imag * arg
        Dim im As Double = b.Imag * lnr + b.Real * arg
        Dim r As Double = Math.Exp(re)
        Return New Plural(r * Math.Cos(im), r * Math.Sin(im))
    End Operator

    Public Shared Widening Operator CType(ByVal x As Double) As Plural
        Return New Plural(x, 0)
    End Operator

    '复数的模
    Private Shared Function Abs(ByVal z As Plural) As Double
        Dim a As Double = Math.Abs(z.Real), b As Double = Math.Abs(z.Imag)
        If a < b Then
            Dim t As Double = a : a = b : b = t
        End If
        If a = 0 Then Return 0
        b /= a
        Return a * Math.Sqrt(1 + b * b)
    End Function

    'e^z
    Public Function PluralExp(ByVal z As Plural) As Plural
        Dim r As Double = Math.Exp(z.Real)
        If z.Imag = 0 Then Return New Plural(r, 0)
        Return New Plural(r * Math.Cos(z.Imag), r * Math.Sin(z.Imag))
    End Function

    '主值对数 ln|z| + i arg z
    Public Function PluralLog(ByVal z As Plural) As Plural
        Return New Plural(Math.Log(Abs(z)), Math.Atan2(z.Imag, z.Real))
    End Function

    '主值平方根，实部非负
    Public Function PluralSqrt(ByVal z As Plural) As Plural
        Dim r As Double = Abs(z)
        If r = 0 Then Return New Plural(0, 0)
        Dim t As Double = Math.Sqrt((r + Math.Abs(z.Real)) / 2)
        If z.Real >= 0 Then Return New Plural(t, z.Imag / (2 * t))
        If z.Imag < 0 Then t = -t
        Return New Plural(z.Imag / (2 * t), t)
    End Function

    Public Function PluralSin(ByVal z As Plural) As Plural
        Return New Plural(Math.Sin(z.Real) * Math.Cosh(z.Imag), Math.Cos(z.Real) * Math.Sinh(z.Imag))
    End Function

    Public Function PluralCos(ByVal z As Plural) As Plural
        Return New Plural(Math.Cos(z.Real) * Math.Cosh(z.Imag), -Math.Sin(z.Real) * Math.Sinh(z.Imag))
    End Function

    Public Function PluralSinh(ByVal z As Plural) As Plural
        Return New Plural(Math.Sinh(z.Real) * Math.Cos(z.Imag), Math.Cosh(z.Real) * Math.Sin(z.Imag))
    End Function

    Public Function PluralCosh(ByVal z As Plural) As Plural
        Return New Plural(Math.Cosh(z.Real) * Math.Cos(z.Imag), Math.Sinh(z.Real) * Math.Sin(z.Imag))
    End Function

    'tan z = (sin2x + i sinh2y)/(cos2x + cosh2y)，|y|很大时取极限避免溢出
    Public Function PluralTan(ByVal z As Plural) As Plural
        Dim x2 As Double = 2 * z.Real, y2 As Double = 2 * z.Imag
        If Math.Abs(y2) > 40 Then Return New Plural(2 * Math.Sin(x2) * Math.Exp(-Math.Abs(y2)), Math.Sign(y2))
        Dim d As Double = Math.Cos(x2) + Math.Cosh(y2)
        Return New Plural(Math.Sin(x2) / d, Math.Sinh(y2) / d)
    End Function

    'tanh z = -i tan(iz)
    Public Function PluralTanh(ByVal z As Plural) As Plural
        Dim t As Plural = PluralTan(New Plural(-z.Imag, z.Real))
        Return New Plural(t.Imag, -t.Real)
    End Function

    '已知(a+b)(a-b)=1时求ln(a+b)，取模较大的一侧避免相消
    Private Function LnPair(ByVal a As Plural, ByVal b As Plural) As Plural
        Dim u As Plural = a + b, v As Plural = a - b
        If Abs(u) >= Abs(v) Then Return PluralLog(u)
        Return -PluralLog(v)
    End Function

    '反正弦：True 为主值 -i ln(iz+sqrt(1-z^2))，False 为另一支 π-主值
    Public Function PluralAsin(ByVal z As Plural, ByVal IsMain As Boolean) As Plural
        Dim l As Plural = LnPair(PluralSqrt(1 - z * z), New Plural(-z.Imag, z.Real))
        If IsMain Then Return New Plural(l.Imag, -l.Real)
        Return New Plural(Math.PI - l.Imag, l.Real)
    End Function

    '反余弦：True 为主值 π/2-asin z，False 为另一支 -主值
    Public Function PluralAcos(ByVal z As Plural, ByVal IsMain As Boolean) As Plural
        Dim w As Plural = Math.PI / 2 - PluralAsin(z, True)
        If IsMain Then Return w
        Return -w
    End Function

    '反正切：True 为主值 (i/2)(ln(1-iz)-ln(1+iz))，False 为另一支 主值+π
    Public Function PluralAtan(ByVal z As Plural, ByVal IsMain As Boolean) As Plural
        Dim w As Plural
        If Abs(z) < 0.0001 Then
            w = z * (1 - z * z * (1 / 3 - z * z / 5))
        Else
            Dim iz As New Plural(-z.Imag, z.Real)
            Dim l As Plural = PluralLog(1 - iz) - PluralLog(1 + iz)
            w = New Plural(-l.Imag / 2, l.Real / 2)
        End If
        If Not IsMain Then w.Real += Math.PI
        Return w
    End Function

    '反双曲正弦：True 为主值 ln(z+sqrt(z^2+1))，False 为另一支 iπ-主值
    Public Function PluralAsinh(ByVal z As Plural, ByVal IsMain As Boolean) As Plural
        Dim w As Plural = LnPair(PluralSqrt(z * z + 1), z)
        If IsMain Then Return w
        Return New Plural(-w.Real, Math.PI - w.Imag)
    End Function

    '反双曲余弦：True 为主值 ln(z+sqrt(z+1)sqrt(z-1))，False 为另一支 -主值
    Public Function PluralAcosh(ByVal z As Plural, ByVal IsMain As Boolean) As Plural
        Dim w As Plural = LnPair(z, PluralSqrt(z + 1) * PluralSqrt(z - 1))
        If IsMain Then Return w
        Return -w
    End Function

    '反双曲正切：True 为主值 (ln(1+z)-ln(1-z))/2，False 为另一支 主值+iπ
    Public Function PluralAtanh(ByVal z As Plural, ByVal IsMain As Boolean) As Plural
        Dim w As Plural
        If Abs(z) < 0.0001 Then
            w = z * (1 + z * z * (1 / 3 + z * z / 5))
        Else
            w = (PluralLog(1 + z) - PluralLog(1 - z)) / 2
        End If
        If Not IsMain Then w.Imag += Math.PI
        Return w
    End Function

    '符号函数 z/|z|，0 的符号为 0
    Public Function PluralSign(ByVal z As Plural) As Plural
        Dim r As Double = Abs(z)
        If r = 0 Then Return New Plural(0, 0)
        Return New Plural(z.Real / r, z.Imag / r)
    End Function

    '乘积对数(Lambert W 主支)：Halley 迭代 w e^w = z，最多 n 次，步长小于 eps 时停止
    Public Function PluralMulLog(ByVal z As Plural, ByVal n As Integer, ByVal eps As Double) As Plural
        If z.Real = 0 And z.Imag = 0 Then Return New Plural(0, 0)
        Dim w As Plural, d As Plural = Math.E * z + 1
        If Abs(d) < 2.5 Then
            Dim p As Plural = PluralSqrt(2 * d)
            w = -1 + p - p * p / 3
        ElseIf Abs(z) < 3 Then
            w = PluralLog(1 + z)
        Else
            Dim l As Plural = PluralLog(z)
            w = l - PluralLog(l)
        End If
        For k As Integer = 1 To n
            Dim ew As Plural = PluralExp(w), f As Plural = w * ew - z, w1 As Plural = w + 1
            If f.Real = 0 And f.Imag = 0 Then Exit For
            Dim st As Plural = f / (ew * w1 - (w + 2) * f / (2 * w1))
            w = w - st
            If Abs(st) < eps Then Exit For
        Next
        Return w
    End Function

    '算术几何平均：最多 n 次，|a-b|<=eps 时停止；开方取使 |a-b| 较小的一支
    Public Function PluralArithmeticGeometricMean(ByVal a As Plural, ByVal b As Plural, ByVal n As Integer, ByVal eps As Double) As Plural
        For k As Integer = 1 To n
            If Abs(a - b) <= eps Then Exit For
            Dim an As Plural = (a + b) / 2, bn As Plural = PluralSqrt(a * b)
            If Abs(an - bn) > Abs(an + bn) Then bn = -bn
            If an.Real = a.Real And an.Imag = a.Imag And bn.Real = b.Real And bn.Imag = b.Imag Then Exit For
            a = an : b = bn
        Next
        Return a
    End Function

    '几何调和平均：g=sqrt(ab)，h=2ab/(a+b)，迭代规则同上
    Public Function PluralGeometryHarmonicMean(ByVal a As Plural, ByVal b As Plural, ByVal n As Integer, ByVal eps As Double) As Plural
        For k As Integer = 1 To n
            If Abs(a - b) <= eps Then Exit For
            Dim ab As Plural = a * b
            Dim gn As Plural = PluralSqrt(ab), hn As Plural = 2 * ab / (a + b)
            If Abs(gn - hn) > Abs(gn + hn) Then gn = -gn
            If gn.Real = a.Real And gn.Imag = a.Imag And hn.Real = b.Real And hn.Imag = b.Imag Then Exit For
            a = gn : b = hn
        Next
        Return a
    End Function

    '多项式 n 次值(n 取第一参数实部的整数)：1 Laguerre,2 Legendre,3 Euler,4 Bernoulli,5 Chebyshev T,
    '6 Chebyshev U,7 Hermite,8 Lucas,9 Pell,10 rook,11 spread,12 Touchard；n<0 时为 NaN
    Public Function PluralPolyGetValue(ByVal nz As Plural, ByVal x As Plural, ByVal type As Integer) As Plural
        Dim n As Integer = CInt(Math.Round(nz.Real))
        If n < 0 Then Return New Plural(Double.NaN, Double.NaN)
        Dim k As Integer, p0 As Plural, p1 As Plural, p2 As Plural
        Select Case type
            Case 3, 4, 10
                '二项式系数 C(n,k) 逐项递推
                Dim c(n) As Double
                c(0) = 1
                For k = 1 To n
                    c(k) = c(k - 1) * (n - k + 1) / k
                Next
                If type = 10 Then
                    'R_n(x)=Σ C(n,k)^2 k! x^k
                    p0 = New Plural(0, 0) : p1 = New Plural(1, 0)
                    Dim f As Double = 1
                    For k = 0 To n
                        If k > 0 Then f *= k
                        p0 = p0 + c(k) * c(k) * f * p1
                        p1 = p1 * x
                    Next
                    Return p0
                End If
                'E_k(0) 或 Bernoulli 数 B_k，再由 Σ C(n,k) a_k x^(n-k) 求值
                Dim e(n) As Double, cc(n + 1) As Double
                e(0) = 1
                For k = 1 To n
                    '第 k 行二项式系数
                    cc(0) = 1
                    For m As Integer = 1 To k + 1
                        cc(m) = cc(m - 1) * (k + 1 - m + 1) / m
                    Next
                    Dim s As Double = 0
                    If type = 3 Then
                        For m As Integer = 0 To k - 1
                            s += cc(m) * (k + 1 - m) / (k + 1) * e(m)
                        Next
                        e(k) = -s / 2
                    Else
                        For m As Integer = 0 To k - 1
                            s += cc(m) * e(m)
                        Next
                        e(k) = -s / (k + 1)
                    End If
                Next
                p0 = New Plural(0, 0)
                For k = 0 To n
                    p0 = p0 * x + c(k) * e(k)
                Next
                Return p0
            Case 12
                'T_{m+1}(x) = x Σ C(m,k) T_k(x)
                Dim t(n) As Plural, c(n) As Double
                t(0) = New Plural(1, 0)
                For m As Integer = 0 To n - 1
                    c(0) = 1
                    For k = 1 To m
                        c(k) = c(k - 1) * (m - k + 1) / k
                    Next
                    p0 = New Plural(0, 0)
                    For k = 0 To m
                        p0 = p0 + c(k) * t(k)
                    Next
                    t(m + 1) = x * p0
                Next
                Return t(n)
        End Select
        '三项递推 p_{k+1} = f(k, p_k, p_{k-1})
        Select Case type
            Case 1 : p0 = 1 : p1 = 1 - x
            Case 2, 5 : p0 = 1 : p1 = x
            Case 6, 7 : p0 = 1 : p1 = 2 * x
            Case 8 : p0 = 2 : p1 = x
            Case 9, 11 : p0 = 0 : p1 = If(type = 9, New Plural(1, 0), x)
            Case Else : Return New Plural(Double.NaN, Double.NaN)
        End Select
        If n = 0 Then Return p0
        For k = 1 To n - 1
            Select Case type
                Case 1 : p2 = ((2 * k + 1 - x) * p1 - k * p0) / (k + 1)
                Case 2 : p2 = ((2 * k + 1) * x * p1 - k * p0) / (k + 1)
                Case 5, 6 : p2 = 2 * x * p1 - p0
                Case 7 : p2 = 2 * x * p1 - 2 * k * p0
                Case 8 : p2 = x * p1 + p0
                Case 9 : p2 = 2 * x * p1 + p0
                Case Else : p2 = 2 * (1 - 2 * x) * p1 - p0 + 2 * x
            End Select
            p0 = p1 : p1 = p2
        Next
        Return p1
    End Function

    'Lentz 法的防零
    Private Shared Function NotTiny(ByVal z As Plural) As Plural
        If Abs(z) < 1.0E-300 Then Return New Plural(1.0E-300, 0)
        Return z
    End Function

    '误差函数：|z|较小或靠近虚轴用 Taylor 级数，否则用 erfc 的连分式
    Private Function Erf(ByVal z As Plural) As Plural
        If z.Real < 0 Then Return -Erf(-z)
        If Abs(z) < 3 Or z.Real < 1 Then
            Dim z2 As Plural = -z * z, t As Plural = z, s As Plural = z
            For k As Integer = 1 To 2000
                t = t * z2 / k
                Dim u As Plural = t / (2 * k + 1)
                s = s + u
                If Abs(u) <= 1.0E-17 * Abs(s) Then Exit For
            Next
            Return 1.1283791670955126 * s
        End If
        'erfc z = e^(-z^2)/(√π f)，f = z + (1/2)/(z + 1/(z + (3/2)/(z + ...)))
        Dim f As Plural = z, c As Plural = z, d As New Plural(0, 0)
        For k As Integer = 1 To 5000
            d = 1 / NotTiny(z + k / 2 * d)
            c = NotTiny(z + k / 2 / c)
            Dim del As Plural = c * d
            f = f * del
            If Abs(del - 1) < 1.0E-16 Then Exit For
        Next
        Return 1 - PluralExp(-z * z) / (1.7724538509055160 * f)
    End Function

    '正则化下不完全伽马函数 P(a,x)：级数，或 Re x>0 且 |x|>|a|+1 时用 Q 的连分式
    Private Function GammaP(ByVal a As Plural, ByVal x As Plural) As Plural
        If x.Real = 0 And x.Imag = 0 Then Return New Plural(0, 0)
        Dim pre As Plural = PluralExp(a * PluralLog(x) - x - SpLnGamma(a))
        If x.Real > 0 And Abs(x) > Abs(a) + 1 Then
            Dim b As Plural = x + 1 - a, c As New Plural(1.0E+300, 0), d As Plural = 1 / b, h As Plural = d
            For n As Integer = 1 To 5000
                Dim an As Plural = -n * (n - a)
                b = b + 2
                d = 1 / NotTiny(an * d + b)
                c = NotTiny(b + an / c)
                Dim del As Plural = d * c
                h = h * del
                If Abs(del - 1) < 1.0E-16 Then Exit For
            Next
            Return 1 - pre * h
        End If
        Dim t As Plural = 1 / a, s As Plural = t
        For n As Integer = 1 To 5000
            t = t * x / (a + n)
            s = s + t
            If Abs(t) <= 1.0E-17 * Abs(s) Then Exit For
        Next
        Return pre * s
    End Function

    '正则化不完全贝塔函数 I_x(a,b)：连分式，x 偏右时用 1-I_(1-x)(b,a)
    Private Function BetaI(ByVal a As Plural, ByVal b As Plural, ByVal x As Plural) As Plural
        If x.Real = 0 And x.Imag = 0 Then Return New Plural(0, 0)
        If x.Real > (a.Real + 1) / (a.Real + b.Real + 2) Then Return 1 - BetaI(b, a, 1 - x)
        Dim front As Plural = PluralExp(a * PluralLog(x) + b * PluralLog(1 - x) - SpLnGamma(a) - SpLnGamma(b) + SpLnGamma(a + b)) / a
        Dim c As New Plural(1, 0), d As Plural = 1 / NotTiny(1 - (a + b) * x / (a + 1)), h As Plural = d
        For m As Integer = 1 To 5000
            Dim aa As Plural = m * (b - m) * x / ((a + 2 * m - 1) * (a + 2 * m))
            d = 1 / NotTiny(1 + aa * d)
            c = NotTiny(1 + aa / c)
            h = h * d * c
            aa = -(a + m) * (a + b + m) * x / ((a + 2 * m) * (a + 2 * m + 1))
            d = 1 / NotTiny(1 + aa * d)
            c = NotTiny(1 + aa / c)
            Dim del As Plural = d * c
            h = h * del
            If Abs(del - 1) < 1.0E-16 Then Exit For
        Next
        Return front * h
    End Function

    '反函数：type=1 解 P(d,x)=p，type=2 解 I_x(d,s)=p，type=3 解 erf(x)=p；阻尼 Newton 迭代，不收敛时为 NaN
    Public Function PluralInverseFunction(ByVal p As Plural, ByVal d As Plural, ByVal s As Plural, ByVal type As Integer) As Plural
        Dim x As Plural
        Select Case type
            Case 1 : x = PluralExp((PluralLog(p) + SpLnGamma(d + 1)) / d)
            Case 2 : x = d / (d + s)
            Case Else : x = 0.88622692545275801 * p
        End Select
        '从 F(x0) 到 p 分步延拓，每步 Newton 迭代
        Dim df As Plural = Nothing, f0 As Plural = InverseResidual(type, x, p, d, s, df)
        For k As Integer = 1 To 16
            Dim g As Plural = f0 * (1 - k / 16)
            For it As Integer = 1 To 50
                Dim st As Plural = (InverseResidual(type, x, p, d, s, df) - g) / df
                x = x - st
                If Not Abs(st) > 1.0E-14 * Math.Max(1, Abs(x)) Then Exit For
            Next
        Next
        If Abs(InverseResidual(type, x, p, d, s, df)) <= 0.0000000001 * Math.Max(1, Abs(p)) Then Return x
        Return New Plural(Double.NaN, Double.NaN)
    End Function

    '反函数迭代的残差 F(x)-p 及导数 F'(x)
    Private Function InverseResidual(ByVal type As Integer, ByVal x As Plural, ByVal p As Plural, ByVal a As Plural, ByVal b As Plural, ByRef df As Plural) As Plural
        Select Case type
            Case 1
                df = PluralExp((a - 1) * PluralLog(x) - x - SpLnGamma(a))
                Return GammaP(a, x) - p
            Case 2
                df = PluralExp((a - 1) * PluralLog(x) + (b - 1) * PluralLog(1 - x) - SpLnGamma(a) - SpLnGamma(b) + SpLnGamma(a + b))
                Return BetaI(a, b, x) - p
            Case Else
                df = 1.1283791670955126 * PluralExp(-x * x)
                Return Erf(x) - p
        End Select
    End Function
End Class
