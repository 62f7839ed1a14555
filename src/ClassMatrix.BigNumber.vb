Partial Public Class ClassMatrix
    '没有位数参数的大数函数输出的小数位数
    Private Const BgDigits As Integer = 300
    Private Shared ReadOnly BgLimb As New BigInteger(1000000000)

    Private Shared Function BgP10(ByVal k As Integer) As BigInteger
        Return BigInteger.Pow(10, k)
    End Function

    '十进制文本 -> m / 10^sc
    Private Function BgParse(ByVal s As String, ByRef m As BigInteger, ByRef sc As Integer) As Boolean
        Dim ip As String = "", fp As String = "", pos As Boolean
        If s Is Nothing OrElse Not BigNumberGet(s, ip, fp, pos) Then Return False
        m = BigInteger.Parse(ip & fp) : sc = fp.Length
        If Not pos Then m = -m
        Return True
    End Function

    'v / 10^P 的十进制文本, 去掉小数末尾的 0
    Private Shared Function BgDec(ByVal v As BigInteger, ByVal P As Integer) As String
        Dim s As String = BigInteger.Abs(v).ToString.PadLeft(P + 1, "0"c)
        Dim fp As String = s.Substring(s.Length - P).TrimEnd("0"c)
        Return If(v.Sign < 0, "-", "") & s.Substring(0, s.Length - P) & If(fp = "", "", "." & fp)
    End Function

    '定点数 v (1 = 10^W) 四舍五入到 P 位小数
    Private Shared Function BgFmt(ByVal v As BigInteger, ByVal W As Integer, ByVal P As Integer) As String
        Return BgDec(v.Sign * ((BigInteger.Abs(v) + 5 * BgP10(W - P - 1)) / BgP10(W - P)), P)
    End Function

    'num/den 四舍五入到 digits 位小数
    Private Shared Function BgRatio(ByVal num As BigInteger, ByVal den As BigInteger, ByVal digits As Integer) As String
        If den.IsZero Or digits < 0 Then Return ""
        Dim q As BigInteger = (2 * BigInteger.Abs(num) * BgP10(digits) + BigInteger.Abs(den)) / (2 * BigInteger.Abs(den))
        Return BgDec(num.Sign * den.Sign * q, digits)
    End Function

    'm / 10^sc 换成 10^W 定点数
    Private Shared Function BgFix(ByVal m As BigInteger, ByVal sc As Integer, ByVal W As Integer) As BigInteger
        Return If(W >= sc, m * BgP10(W - sc), m / BgP10(sc - W))
    End Function

    Private Shared Function BgToLimbs(ByVal v As BigInteger) As Long()
        Dim r As New List(Of Long)
        v = BigInteger.Abs(v)
        Do
            r.Add(CLng(v Mod BgLimb)) : v /= BgLimb
        Loop While v.Sign > 0
        Return r.ToArray
    End Function

    Private Shared Function BgFromLimbs(ByVal x() As Long) As BigInteger
        Dim v As BigInteger = 0
        For i As Integer = x.Length - 1 To 0 Step -1
            v = v * BgLimb + x(i)
        Next
        Return v
    End Function

    '整数 k 次方根的下取整 (牛顿迭代)
    Private Shared Function BgIRoot(ByVal N As BigInteger, ByVal k As Integer) As BigInteger
        If N.Sign <= 0 Then Return BigInteger.Zero
        Dim x As BigInteger = BigInteger.One << (CInt(Math.Floor(BigInteger.Log(N, 2))) \ k + 2)
        Do
            Dim y As BigInteger = ((k - 1) * x + N / BigInteger.Pow(x, k - 1)) / k
            If y >= x Then Return x
            x = y
        Loop
    End Function

    'arctan(1/k), 10^W 定点
    Private Shared Function BgAtanInv(ByVal k As Integer, ByVal W As Integer) As BigInteger
        Dim t As BigInteger = BgP10(W) / k, s As BigInteger = t, j As Integer = 1
        Do
            t /= k * k
            If t.IsZero Then Return s
            s += If(j Mod 2 = 1, -1, 1) * t / (2 * j + 1)
            j += 1
        Loop
    End Function

    Private Shared Function BgPiF(ByVal W As Integer) As BigInteger
        Return (16 * BgAtanInv(5, W + 10) - 4 * BgAtanInv(239, W + 10)) / BgP10(10)
    End Function

    'ln 2 = 2 artanh(1/3)
    Private Shared Function BgLn2F(ByVal W As Integer) As BigInteger
        Dim t As BigInteger = BgP10(W + 10) / 3, s As BigInteger = t, j As Integer = 1
        Do
            t /= 9
            If t.IsZero Then Return 2 * s / BgP10(10)
            s += t / (2 * j + 1) : j += 1
        Loop
    End Function

    'e^x 定点: x = n ln2 + r, r/2^h 用泰勒级数后平方 h 次
    Private Shared Function BgExpF(ByVal x As BigInteger, ByVal W As Integer) As BigInteger
        Dim h As Integer = Math.Max(8, CInt(Math.Sqrt(W))), e As Integer = 12 + h \ 3
        Dim g As Integer = W + e, one As BigInteger = BgP10(g), L2 As BigInteger = BgLn2F(g + 8)
        x *= BgP10(e + 8)
        Dim n As BigInteger = (x + x.Sign * L2 / 2) / L2
        Dim r As BigInteger = (x - n * L2) / BgP10(8) / (BigInteger.One << h), s As BigInteger = one, t As BigInteger = one, k As Integer = 1
        Do
            t = t * r / (one * k)
            If t.IsZero Then Exit Do
            s += t : k += 1
        Loop
        For k = 1 To h : s = s * s / one : Next
        s = If(n.Sign >= 0, s << CInt(n), s >> CInt(-n))
        Return s / BgP10(e)
    End Function

    'ln x 定点 (x > 0): x = 2^k y, y 开平方 8 次后用 artanh 级数
    Private Shared Function BgLnF(ByVal x As BigInteger, ByVal W As Integer) As BigInteger
        Dim g As Integer = W + 12, one As BigInteger = BgP10(g)
        x *= BgP10(12)
        Dim k As Integer = CInt(Math.Round(BigInteger.Log(x, 2) - g * Math.Log(10, 2)))
        Dim y As BigInteger = If(k >= 0, x >> k, x << -k)
        For i As Integer = 1 To 8 : y = BgIRoot(y * one, 2) : Next
        Dim t As BigInteger = (y - one) * one / (y + one), t2 As BigInteger = t * t / one, p As BigInteger = t, s As BigInteger = t, j As Integer = 1
        Do
            p = p * t2 / one
            If p.IsZero Then Exit Do
            s += p / (2 * j + 1) : j += 1
        Loop
        Return (k * BgLn2F(g + 8) / BgP10(8) + 512 * s) / BgP10(12)
    End Function

    '整数 n > 0 的 ln
    Private Shared Function BgLnInt(ByVal n As BigInteger, ByVal W As Integer) As BigInteger
        Return BgLnF(n * BgP10(W), W)
    End Function

    'arctan x 定点: |x|>1 时用 π/2 - arctan(1/x), 半角公式缩小 3 次后用泰勒级数
    Private Shared Function BgAtanF(ByVal x As BigInteger, ByVal W As Integer) As BigInteger
        Dim g As Integer = W + 12, one As BigInteger = BgP10(g), sg As Integer = x.Sign
        x = BigInteger.Abs(x) * BgP10(12)
        If x.IsZero Then Return x
        Dim inv As Boolean = x > one
        If inv Then x = one * one / x
        For i As Integer = 1 To 3 : x = x * one / (one + BgIRoot(one * one + x * x, 2)) : Next
        Dim x2 As BigInteger = x * x / one, p As BigInteger = x, s As BigInteger = x, j As Integer = 1
        Do
            p = -p * x2 / one
            If p.IsZero Then Exit Do
            s += p / (2 * j + 1) : j += 1
        Loop
        s *= 8
        If inv Then s = BgPiF(g) / 2 - s
        Return sg * s / BgP10(12)
    End Function

    'sin x 与 cos x 定点: 先减去 π/2 的整数倍
    Private Shared Sub BgSinCosF(ByVal x As BigInteger, ByVal W As Integer, ByRef sn As BigInteger, ByRef cs As BigInteger)
        Dim e As Integer = Math.Max(0, CInt(Math.Ceiling(BigInteger.Log10(BigInteger.Abs(x) + 1))) - W) + 12
        Dim g As Integer = W + e, one As BigInteger = BgP10(g), hp As BigInteger = BgPiF(g) / 2
        x *= BgP10(e)
        Dim q As BigInteger = (2 * x + x.Sign * hp) / (2 * hp), r As BigInteger = x - q * hp, r2 As BigInteger = r * r / one
        Dim s As BigInteger = r, c As BigInteger = one, t As BigInteger = r, k As Integer = 1
        Do
            t = -t * r2 / (one * (2 * k) * (2 * k + 1))
            If t.IsZero Then Exit Do
            s += t : k += 1
        Loop
        t = one : k = 1
        Do
            t = -t * r2 / (one * (2 * k - 1) * (2 * k))
            If t.IsZero Then Exit Do
            c += t : k += 1
        Loop
        Select Case CInt(((q Mod 4) + 4) Mod 4)
            Case 0 : sn = s : cs = c
            Case 1 : sn = c : cs = -s
            Case 2 : sn = -s : cs = -c
            Case Else : sn = -c : cs = s
        End Select
        sn /= BgP10(e) : cs /= BgP10(e)
    End Sub

    '把数的文本拆成整数数字、去掉末尾 0 的小数数字与符号 (非负为 True), 不是十进制数时返回 False
    Public Function BigNumberGet(ByVal s As String, ByRef IntPart As String, ByRef DecPart As String, ByRef IsOver0 As Boolean) As Boolean
        Dim r As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(s.Trim, "^([+-]?)(\d*)(?:\.(\d*))?$")
        If Not r.Success OrElse r.Groups(2).Length + r.Groups(3).Length = 0 Then Return False
        IntPart = r.Groups(2).Value.TrimStart("0"c)
        If IntPart = "" Then IntPart = "0"
        DecPart = r.Groups(3).Value.TrimEnd("0"c)
        IsOver0 = r.Groups(1).Value <> "-" OrElse (IntPart = "0" And DecPart = "")
        Return True
    End Function

    '数字文本 -> 10^9 进制数组, 低位在前
    Public Sub BigNumberGetArry(ByVal s As String, ByRef x() As Long)
        x = BgToLimbs(BigInteger.Parse(s))
    End Sub

    '10^9 进制数组 -> 十进制文本
    Public Function BigNumberToString(ByVal x() As Long) As String
        Return BgFromLimbs(x).ToString
    End Function

    '大数运算, 需要时保留 digits 位小数(四舍五入): 0 平方根 1 加 2 减 3 乘 4 除 5 乘方(b 为整数) 6 截尾整商 7 余数 8 b 次方根
    Public Function BigNumberRun(ByVal a As String, ByVal b As String, ByVal digits As Integer, ByVal typ As Integer) As String
        Dim x, y As BigInteger, sx, sy As Integer
        If Not BgParse(a, x, sx) Then Return ""
        If typ = 0 Then Return BgRootText(x, sx, 2, digits)
        If Not BgParse(b, y, sy) Then Return ""
        If typ = 5 Or typ = 8 Then
            If sy > 0 Or BigInteger.Abs(y) > Integer.MaxValue Then Return ""
            Dim n As Integer = CInt(y)
            If typ = 8 Then Return If(n > 0, BgRootText(x, sx, n, digits), "")
            If n >= 0 Then Return BgDec(BigInteger.Pow(x, n), sx * n)
            Return BgRatio(BgP10(-sx * n), BigInteger.Pow(x, -n), digits)
        End If
        Dim s As Integer = Math.Max(sx, sy)
        x *= BgP10(s - sx) : y *= BgP10(s - sy)
        Select Case typ
            Case 1 : Return BgDec(x + y, s)
            Case 2 : Return BgDec(x - y, s)
            Case 3 : Return BgDec(x * y, 2 * s)
            Case 4 : Return BgRatio(x, y, digits)
            Case 6 : Return If(y.IsZero, "", (x / y).ToString)
            Case 7 : Return If(y.IsZero, "", BgDec(BigInteger.Remainder(x, y), s))
        End Select
        Return ""
    End Function

    'n 次方根保留 digits 位小数; 负数只能开奇次方
    Private Shared Function BgRootText(ByVal x As BigInteger, ByVal sx As Integer, ByVal n As Integer, ByVal digits As Integer) As String
        If digits < 0 Or (x.Sign < 0 And n Mod 2 = 0) Then Return ""
        Dim e As Integer = n * (digits + 1) - sx
        Dim N0 As BigInteger = If(e >= 0, BigInteger.Abs(x) * BgP10(e), BigInteger.Abs(x) / BgP10(-e))
        Return BgDec(x.Sign * ((BgIRoot(N0, n) + 5) / 10), digits)
    End Function

    '进制转换 mode: 1 二→十 2 十→二 3 十六→十 4 十→十六 5 二→十六 6 十六→二; 小数部分最多 digits 位(截尾)
    Public Function Cov_2_10_16(ByVal s As String, ByVal digits As Integer, ByVal mode As Integer) As String
        If mode < 1 Or mode > 6 Then Return ""
        Dim fb As Integer = New Integer() {2, 10, 16, 10, 2, 16}(mode - 1), tb As Integer = New Integer() {10, 2, 10, 16, 16, 2}(mode - 1)
        Const DG As String = "0123456789ABCDEF"
        s = s.Trim.ToUpper
        Dim neg As Boolean = s.StartsWith("-")
        If neg Or s.StartsWith("+") Then s = s.Substring(1)
        Dim parts() As String = s.Split("."c)
        If parts.Length > 2 OrElse s.Replace(".", "") = "" Then Return ""
        Dim N As BigInteger = 0, f As Integer = If(parts.Length = 2, parts(1).Length, 0)
        For Each ch As Char In s.Replace(".", "")
            Dim d As Integer = DG.IndexOf(ch)
            If d < 0 Or d >= fb Then Return ""
            N = N * fb + d
        Next
        Dim den As BigInteger = BigInteger.Pow(fb, f), rm As BigInteger
        Dim ip As BigInteger = BigInteger.DivRem(N, den, rm), r As String = ""
        Do
            r = DG(CInt(ip Mod tb)) & r : ip /= tb
        Loop While ip.Sign > 0
        Dim fr As New Text.StringBuilder
        Do While fr.Length < digits And Not rm.IsZero
            rm *= tb
            fr.Append(DG(CInt(BigInteger.DivRem(rm, den, rm))))
        Loop
        If fr.Length > 0 Then r &= "." & fr.ToString
        If neg And r.Trim("0"c, "."c) <> "" Then r = "-" & r
        Return r
    End Function

    'arctan x
    Public Function BigNumberArctan(ByVal s As String) As String
        Dim m As BigInteger, sc As Integer, W As Integer = BgDigits + 20
        If Not BgParse(s, m, sc) Then Return ""
        Return BgFmt(BgAtanF(BgFix(m, sc, W), W), W, BgDigits)
    End Function

    'arccot x = π/2 - arctan x, 值域 (0, π)
    Public Function BigNumberArccot(ByVal s As String) As String
        Dim m As BigInteger, sc As Integer, W As Integer = BgDigits + 20
        If Not BgParse(s, m, sc) Then Return ""
        Return BgFmt(BgPiF(W) / 2 - BgAtanF(BgFix(m, sc, W), W), W, BgDigits)
    End Function

    'arcsin x 定点, |x| > 1 时返回 False
    Private Function BgAsin(ByVal s As String, ByVal W As Integer, ByRef r As BigInteger) As Boolean
        Dim m As BigInteger, sc As Integer
        If Not BgParse(s, m, sc) Then Return False
        Dim x As BigInteger = BgFix(m, sc, W), one As BigInteger = BgP10(W), D As BigInteger = one * one - x * x
        If D.Sign < 0 Then Return False
        r = If(D.IsZero, x.Sign * BgPiF(W) / 2, BgAtanF(x * one / BgIRoot(D, 2), W))
        Return True
    End Function

    'arcsin x, |x| <= 1
    Public Function BigNumberArcsin(ByVal s As String) As String
        Dim r As BigInteger, W As Integer = BgDigits + 20
        Return If(BgAsin(s, W, r), BgFmt(r, W, BgDigits), "")
    End Function

    'arccos x = π/2 - arcsin x, |x| <= 1
    Public Function BigNumberArccos(ByVal s As String) As String
        Dim r As BigInteger, W As Integer = BgDigits + 20
        Return If(BgAsin(s, W, r), BgFmt(BgPiF(W) / 2 - r, W, BgDigits), "")
    End Function

    '自然对数 ln x, x > 0
    Public Function BigNumberLog(ByVal s As String) As String
        Dim m As BigInteger, sc As Integer, W As Integer = BgDigits + 20
        If Not BgParse(s, m, sc) OrElse m.Sign <= 0 Then Return ""
        Return BgFmt(BgLnInt(m, W) - sc * BgLnInt(10, W), W, BgDigits)
    End Function

    '解析 s 并估计 e^|x| 的整数位数; 超过 1000 位时返回 False
    Private Function BgExpArg(ByVal s As String, ByRef m As BigInteger, ByRef sc As Integer, ByRef digs As Integer) As Boolean
        If Not BgParse(s, m, sc) Then Return False
        Dim xd As Double = Math.Abs(CDbl(BgDec(m, sc)))
        If Double.IsInfinity(xd) Or xd > 2300 Then Return False
        digs = CInt(Math.Ceiling(xd / Math.Log(10)))
        Return True
    End Function

    'e^x
    Public Function BigNumberExp(ByVal s As String) As String
        Dim m As BigInteger, sc, digs As Integer
        If Not BgExpArg(s, m, sc, digs) Then Return ""
        If m.Sign < 0 Then digs = 0
        Dim W As Integer = BgDigits + 20 + digs
        Return BgFmt(BgExpF(BgFix(m, sc, W), W), W, BgDigits)
    End Function

    '双曲函数 t: 1 sinh 2 cosh 4 tanh 8 coth, 负值为其反函数 -1 arsinh -2 arcosh -4 artanh -8 arcoth
    Public Function BigNumberHyperbolic(ByVal s As String, ByVal t As Integer) As String
        Dim m As BigInteger, sc, digs As Integer, P As Integer = BgDigits, W As Integer = BgDigits + 20
        If t > 0 Then
            If Not BgParse(s, m, sc) Then Return ""
            If t >= 4 Then   'tanh, coth: |x| > 400 时 e^(-2|x|) 已小于输出精度
                If BigInteger.Abs(m) > 400 * BgP10(sc) Then m = m.Sign * 400 * BgP10(sc)
                If t = 8 Then
                    If m.IsZero Then Return ""
                    W += sc
                End If
                digs = 174
            ElseIf Not BgExpArg(s, m, sc, digs) Then
                Return ""
            End If
            W += digs
            Dim one As BigInteger = BgP10(W), ex As BigInteger = BgExpF(BgFix(m, sc, W), W)
            Dim en As BigInteger = one * one / ex
            Select Case t
                Case 1 : Return BgFmt((ex - en) / 2, W, P)
                Case 2 : Return BgFmt((ex + en) / 2, W, P)
                Case 4 : Return BgFmt((ex - en) * one / (ex + en), W, P)
                Case 8 : Return BgFmt((ex + en) * one / (ex - en), W, P)
            End Select
            Return ""
        End If
        If Not BgParse(s, m, sc) Then Return ""
        Dim x As BigInteger = BgFix(BigInteger.Abs(m), sc, W), o As BigInteger = BgP10(W), u As BigInteger = BgP10(sc), r As BigInteger
        Select Case t
            Case -1 : r = m.Sign * BgLnF(x + BgIRoot(x * x + o * o, 2), W)
            Case -2
                If m < u Then Return ""
                r = BgLnF(x + BgIRoot(x * x - o * o, 2), W)
            Case -4
                If BigInteger.Abs(m) >= u Then Return ""
                r = m.Sign * (BgLnInt(u + BigInteger.Abs(m), W) - BgLnInt(u - BigInteger.Abs(m), W)) / 2
            Case -8
                If BigInteger.Abs(m) <= u Then Return ""
                r = m.Sign * (BgLnInt(BigInteger.Abs(m) + u, W) - BgLnInt(BigInteger.Abs(m) - u, W)) / 2
            Case Else : Return ""
        End Select
        Return BgFmt(r, W, P)
    End Function

    '三角函数 typ: 0 sin 1 cos 2 tan 3 cot 4 sec
    Public Function BigNumberTriCal(ByVal s As String, ByVal typ As Integer) As String
        Dim m As BigInteger, sc As Integer, sn, cs As BigInteger
        If typ < 0 Or typ > 4 OrElse Not BgParse(s, m, sc) Then Return ""
        Dim W As Integer = BgDigits + 20 + If(typ > 1, 2 * sc, 0), one As BigInteger = BgP10(W)
        BgSinCosF(BgFix(m, sc, W), W, sn, cs)
        Select Case typ
            Case 0 : Return BgFmt(sn, W, BgDigits)
            Case 1 : Return BgFmt(cs, W, BgDigits)
            Case 2 : If cs.IsZero Then Return "" Else Return BgFmt(sn * one / cs, W, BgDigits)
            Case 3 : If sn.IsZero Then Return "" Else Return BgFmt(cs * one / sn, W, BgDigits)
            Case Else : If cs.IsZero Then Return "" Else Return BgFmt(one * one / cs, W, BgDigits)
        End Select
    End Function

    'Γ(x): 递推到 z >= W 后用 Stirling 级数 (Bernoulli 数由正切数求得); 极点或结果超过 1000 位时返回空
    Public Function BigNumberGamma(ByVal s As String) As String
        Dim m As BigInteger, sc As Integer
        If Not BgParse(s, m, sc) Then Return ""
        Dim u As BigInteger = BgP10(sc), d As BigInteger = BigInteger.Abs(BigInteger.Remainder(m, u))
        If d.IsZero And m.Sign <= 0 Then Return ""
        Dim xd As Double = CDbl(BgDec(m, sc)), est As Double
        If xd < -5000 Or xd > 1000 Then Return ""
        If xd >= 0.5 Then
            est = SpLnGamma(xd) / Math.Log(10)
        Else   '反射公式的上界: |Γ(x)| <= π / (2 dist(x,Z) Γ(1-x))
            If 2 * d > u Then d = u - d
            est = Math.Log10(Math.PI / 2) - (BigInteger.Log10(d) - sc) - SpLnGamma(1 - xd) / Math.Log(10)
        End If
        If est > 1000 Then Return ""
        Dim W As Integer = BgDigits + 30 + Math.Max(0, CInt(Math.Ceiling(est))), one As BigInteger = BgP10(W)
        Dim x As BigInteger = BgFix(m, sc, W), N As Integer = Math.Max(0, CInt(Math.Ceiling(W - xd)))
        Dim mant As BigInteger = 1, e10 As Integer = 0, sg As Integer = 1
        For k As Integer = 0 To N - 1   'x(x+1)...(x+N-1), 只保留前 W+40 位有效数字
            Dim t As BigInteger = x + k * one
            If t.Sign < 0 Then sg = -sg
            mant *= BigInteger.Abs(t)
            Dim dg As Integer = CInt(BigInteger.Log10(mant))
            If dg > W + 60 Then mant /= BgP10(dg - W - 40) : e10 += dg - W - 40
        Next
        Dim ln10 As BigInteger = BgLnInt(10, W), z As BigInteger = x + N * one
        Dim lg As BigInteger = (z - one / 2) * BgLnF(z, W) / one - z + (BgLn2F(W) + BgLnF(BgPiF(W), W)) / 2
        Dim KB As Integer = 2 * W \ 5 + 10, Tn(KB) As BigInteger
        Tn(1) = 1
        For i As Integer = 2 To KB : Tn(i) = (i - 1) * Tn(i - 1) : Next
        For i As Integer = 2 To KB
            For j As Integer = i To KB : Tn(j) = (j - i) * Tn(j - 1) + (j - i + 2) * Tn(j) : Next
        Next
        Dim S2 As Integer = W + CInt(2 * KB * (BigInteger.Log10(z) - W)) + 10, one2 As BigInteger = BgP10(S2)   'z 的负幂用更多位数, 以免下溢
        Dim zi As BigInteger = one2 * one / z, zi2 As BigInteger = zi * zi / one2, pw As BigInteger = zi
        For i As Integer = 1 To KB   'B_2i/(2i(2i-1)z^(2i-1)), B_2i = (-1)^(i-1) 2i T_i / (4^i (4^i-1))
            Dim q As BigInteger = BigInteger.Pow(4, i)
            Dim term As BigInteger = pw * Tn(i) / (q * (q - 1) * (2 * i - 1) * BgP10(S2 - W))
            If term.IsZero Then Exit For
            lg += If(i Mod 2 = 1, term, -term)
            pw = pw * zi2 / one2
        Next
        lg -= BgLnInt(mant, W) + (e10 - CLng(W) * N) * ln10
        Return BgFmt(sg * BgExpF(lg, W), W, BgDigits)
    End Function

    'π 的 n 位小数 (截尾)
    Public Function BigNumberGetPi(ByVal n As Integer) As String
        If n < 1 Then Return ""
        Dim s As String = (BgPiF(n + 10) / BgP10(10)).ToString
        Return s.Substring(0, 1) & "." & s.Substring(1)
    End Function

    'e 的 n 位小数 (截尾)
    Public Function BigNumberGetE(ByVal n As Integer) As String
        If n < 1 Then Return ""
        Dim t As BigInteger = BgP10(n + 10), e As BigInteger = t, k As Integer = 1
        Do While Not t.IsZero
            t /= k : e += t : k += 1
        Loop
        Dim s As String = (e / BgP10(10)).ToString
        Return s.Substring(0, 1) & "." & s.Substring(1)
    End Function

    '有限小数化为最简分数 p/q (整数时只有 p)
    Public Function BigNumberToFraction(ByVal s As String) As String
        Dim m As BigInteger, sc As Integer
        If Not BgParse(s, m, sc) Then Return ""
        Dim q As BigInteger = BgP10(sc), g As BigInteger = BigInteger.GreatestCommonDivisor(m, q)
        m /= g : q /= g
        Return m.ToString & If(q.IsOne, "", "/" & q.ToString)
    End Function

    '连乘 a (a+step) (a+2step) ... 共 n 项, n = 0 时为 1
    Public Function BigNumberContinueMul(ByVal a As String, ByVal stp As Long, ByVal n As Integer) As String
        Dim m As BigInteger, sc As Integer, p As BigInteger = 1
        If Not BgParse(a, m, sc) Then Return ""
        For k As Integer = 0 To n - 1
            p *= m + New BigInteger(stp) * k * BgP10(sc)
        Next
        Return BgDec(p, sc * n)
    End Function

    '精确乘方 f^n, n 为非负整数
    Public Function BigNumberPow6(ByVal f As String, ByVal n As String) As String
        Dim m As BigInteger, sc As Integer, e As Integer
        If Not BgParse(f, m, sc) OrElse Not Integer.TryParse(n.Trim, e) OrElse e < 0 Then Return ""
        Return BgDec(BigInteger.Pow(m, e), sc * e)
    End Function

    '组合数 C(n, m), 10^9 进制低位在前; m > n 时返回 Nothing
    Public Function BigNumberCombination(ByVal n As Integer, ByVal m As Integer) As Long()
        If m > n Then Return Nothing
        m = Math.Min(m, n - m)
        Dim c As BigInteger = 1
        For i As Integer = 1 To m
            c = c * (n - m + i) / i
        Next
        Return BgToLimbs(c)
    End Function

    'Pell 数 P(k): P0 = 0, P1 = 1, P(k) = 2P(k-1) + P(k-2)
    Public Function BigNumberGetPellNumber(ByVal k As Integer) As Long()
        Dim a As BigInteger = 0, b As BigInteger = 1
        For i As Integer = 1 To k
            Dim c As BigInteger = 2 * b + a
            a = b : b = c
        Next
        Return BgToLimbs(a)
    End Function

    '大数除法 a = q b + r (10^9 进制数组); b = 0 时返回 False, q、r 不变
    Public Function BigNumberDiv_(ByRef a() As Long, ByRef b() As Long, ByRef q() As Long, ByRef r() As Long) As Boolean
        Dim B0 As BigInteger = BgFromLimbs(b), R0 As BigInteger
        If B0.IsZero Then Return False
        Dim Q0 As BigInteger = BigInteger.DivRem(BgFromLimbs(a), B0, R0)
        q = BgToLimbs(Q0) : r = BgToLimbs(R0)
        Return True
    End Function

    'a^p mod n (10^9 进制数组)
    Public Function BigNumberModAll(ByVal a() As Long, ByVal p() As Long, ByVal n() As Long) As Long()
        Return BgToLimbs(BigInteger.ModPow(BgFromLimbs(a), BgFromLimbs(p), BgFromLimbs(n)))
    End Function

    '扩展欧几里得: u a + v b = g = gcd(a, b), 返回 u, v, g
    Private Shared Sub BgExtGCD(ByVal a As BigInteger, ByVal b As BigInteger, ByRef u As BigInteger, ByRef v As BigInteger, ByRef g As BigInteger)
        Dim r0 As BigInteger = a, r1 As BigInteger = b, s0 As BigInteger = 1, s1 As BigInteger = 0, t0 As BigInteger = 0, t1 As BigInteger = 1, q, tmp As BigInteger
        Do While Not r1.IsZero
            q = r0 / r1
            tmp = r0 - q * r1 : r0 = r1 : r1 = tmp
            tmp = s0 - q * s1 : s0 = s1 : s1 = tmp
            tmp = t0 - q * t1 : t0 = t1 : t1 = tmp
        Loop
        u = s0 : v = t0 : g = r0
    End Sub

    '非负大数 x, y 的扩展 GCD: P x ± n y = Q; P、n 给出绝对值, 符号在 bl、bl0 (True 为非负)
    Public Sub BigNumberExtendGCD(ByVal x() As Long, ByVal y() As Long, ByRef P() As Long, ByRef n() As Long, ByRef Q() As Long, ByRef bl As Boolean, ByRef bl0 As Boolean)
        Dim u, v, g As BigInteger
        BgExtGCD(BgFromLimbs(x), BgFromLimbs(y), u, v, g)
        P = BgToLimbs(u) : bl = u.Sign >= 0
        n = BgToLimbs(v) : bl0 = v.Sign >= 0
        Q = BgToLimbs(g)
    End Sub

    '二元一次不定方程 a X + b Y = c (绝对值 x, y, m, 符号 okx, oky, okm 为非负): 有解返回 1 与 X (最小非负) 、Y, 无解返回 0
    Public Function BigNumberIndeterminateEquation21(ByVal x() As Long, ByVal y() As Long, ByVal m() As Long, ByVal okx As Boolean, ByVal oky As Boolean, ByVal okm As Boolean,
                                                     ByRef P() As Long, ByRef n() As Long, ByRef bl As Boolean, ByRef bl0 As Boolean) As Integer
        Dim a As BigInteger = BgFromLimbs(x), b As BigInteger = BgFromLimbs(y), c As BigInteger = BgFromLimbs(m)
        If Not okx Then a = -a
        If Not oky Then b = -b
        If Not okm Then c = -c
        Dim u, v, g, X0, Y0 As BigInteger
        BgExtGCD(BigInteger.Abs(a), BigInteger.Abs(b), u, v, g)
        If g.IsZero Then
            If Not c.IsZero Then Return 0
        ElseIf Not BigInteger.Remainder(c, g).IsZero Then
            Return 0
        ElseIf b.IsZero Then
            X0 = c / a
        Else
            Dim t As BigInteger = BigInteger.Abs(b) / g
            X0 = ((a.Sign * u * (c / g)) Mod t + t) Mod t
            Y0 = (c - a * X0) / b
        End If
        P = BgToLimbs(X0) : bl = X0.Sign >= 0
        n = BgToLimbs(Y0) : bl0 = Y0.Sign >= 0
        Return 1
    End Function

    '线性同余方程组 x(i) X ≡ y(i) (mod e(i)): n 最小非负解, c 解的模 (X = n + c t), d 各模的最小公倍数, f = d / c 为模 d 的解数; 无解或有模为 0 时返回 False
    Public Function BgLinearCongruenceEquation(ByVal x() As ClassBgInteger, ByVal y() As ClassBgInteger, ByVal e() As ClassBgInteger,
                                               ByRef c As ClassBgInteger, ByRef d As ClassBgInteger, ByRef f As ClassBgInteger, ByRef n As ClassBgInteger) As Boolean
        Dim r As BigInteger = 0, M As BigInteger = 1, L As BigInteger = 1, u, v, g As BigInteger
        For i As Integer = 0 To x.Length - 1
            Dim a As BigInteger = BgFromLimbs(x(i).Value), b As BigInteger = BgFromLimbs(y(i).Value), md As BigInteger = BgFromLimbs(e(i).Value)
            If md.IsZero Then Return False
            BgExtGCD(a Mod md, md, u, v, g)
            If Not (b Mod g).IsZero Then Return False
            md /= g
            Dim s As BigInteger = ((u * (b / g)) Mod md + md) Mod md
            L = L / BigInteger.GreatestCommonDivisor(L, md * g) * md * g
            BgExtGCD(M, md, u, v, g)   '合并 X ≡ r (mod M) 与 X ≡ s (mod md)
            If Not ((s - r) Mod g).IsZero Then Return False
            Dim M2 As BigInteger = M / g * md
            r = ((r + M * (u * ((s - r) / g))) Mod M2 + M2) Mod M2
            M = M2
        Next
        n.Value = BgToLimbs(r) : c.Value = BgToLimbs(M) : d.Value = BgToLimbs(L) : f.Value = BgToLimbs(L / M)
        Return True
    End Function

    '精确有理数表达式 (+ - * / ^ 括号 与 十进制数) 求值: 整数或最简分数 p/q, 有误时返回空
    Public Function BgExpressRun(ByVal f As String) As String
        Dim pos As Integer = 0, v() As BigInteger
        f = f.Replace(" ", "")
        v = BgExprSum(f, pos)
        If v Is Nothing OrElse pos <> f.Length Then Return ""
        Return v(0).ToString & If(v(1).IsOne, "", "/" & v(1).ToString)
    End Function

    '约分, 分母为正; 分母为 0 时返回 Nothing
    Private Shared Function BgQ(ByVal p As BigInteger, ByVal q As BigInteger) As BigInteger()
        If q.IsZero Then Return Nothing
        Dim g As BigInteger = BigInteger.GreatestCommonDivisor(p, q) * q.Sign
        Return {p / g, q / g}
    End Function

    Private Function BgExprSum(ByVal f As String, ByRef pos As Integer) As BigInteger()
        Dim a() As BigInteger = BgExprMul(f, pos)
        Do While a IsNot Nothing AndAlso pos < f.Length AndAlso (f(pos) = "+"c Or f(pos) = "-"c)
            Dim op As Char = f(pos) : pos += 1
            Dim b() As BigInteger = BgExprMul(f, pos)
            If b Is Nothing Then Return Nothing
            a = BgQ(a(0) * b(1) + If(op = "+"c, 1, -1) * b(0) * a(1), a(1) * b(1))
        Loop
        Return a
    End Function

    Private Function BgExprMul(ByVal f As String, ByRef pos As Integer) As BigInteger()
        Dim a() As BigInteger = BgExprUnary(f, pos)
        Do While a IsNot Nothing AndAlso pos < f.Length AndAlso (f(pos) = "*"c Or f(pos) = "/"c)
            Dim op As Char = f(pos) : pos += 1
            Dim b() As BigInteger = BgExprUnary(f, pos)
            If b Is Nothing Then Return Nothing
            a = If(op = "*"c, BgQ(a(0) * b(0), a(1) * b(1)), BgQ(a(0) * b(1), a(1) * b(0)))
        Loop
        Return a
    End Function

    '正负号作用于乘方: -2^2 = -4; ^ 右结合, 指数须为整数
    Private Function BgExprUnary(ByVal f As String, ByRef pos As Integer) As BigInteger()
        If pos < f.Length AndAlso (f(pos) = "-"c Or f(pos) = "+"c) Then
            Dim neg As Boolean = f(pos) = "-"c
            pos += 1
            Dim a() As BigInteger = BgExprUnary(f, pos)
            If a Is Nothing Or Not neg Then Return a
            Return {-a(0), a(1)}
        End If
        Dim x() As BigInteger = BgExprAtom(f, pos)
        If x Is Nothing OrElse pos >= f.Length OrElse f(pos) <> "^"c Then Return x
        pos += 1
        Dim e() As BigInteger = BgExprUnary(f, pos)
        If e Is Nothing OrElse Not e(1).IsOne OrElse BigInteger.Abs(e(0)) > Integer.MaxValue Then Return Nothing
        Dim k As Integer = CInt(e(0))
        If k >= 0 Then Return {BigInteger.Pow(x(0), k), BigInteger.Pow(x(1), k)}
        Return BgQ(BigInteger.Pow(x(1), -k), BigInteger.Pow(x(0), -k))
    End Function

    Private Function BgExprAtom(ByVal f As String, ByRef pos As Integer) As BigInteger()
        If pos >= f.Length Then Return Nothing
        If f(pos) = "("c Then
            pos += 1
            Dim a() As BigInteger = BgExprSum(f, pos)
            If a Is Nothing OrElse pos >= f.Length OrElse f(pos) <> ")"c Then Return Nothing
            pos += 1
            Return a
        End If
        Dim st As Integer = pos
        Do While pos < f.Length AndAlso (Char.IsDigit(f(pos)) Or f(pos) = "."c)
            pos += 1
        Loop
        Dim m As BigInteger, sc As Integer
        If pos = st OrElse Not BgParse(f.Substring(st, pos - st), m, sc) Then Return Nothing
        Return BgQ(m, BgP10(sc))
    End Function
End Class
