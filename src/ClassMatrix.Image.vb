Partial Public Class ClassMatrix
#Region "图像: 元素为 ToArgb 的有符号 32 位颜色值"
    '把元素转为 ARGB 整数, 非整数或超出 32 位范围(有符号或无符号)时返回 False
    Private Function ArgbOf(ByVal v As Double, ByRef c As Integer) As Boolean
        If Double.IsNaN(v) OrElse v < -2147483648.0 OrElse v > 4294967295.0 OrElse v <> Math.Floor(v) Then Return False
        If v > 2147483647.0 Then v -= 4294967296.0
        c = CInt(v)
        Return True
    End Function

    '取整到 0..255 的通道值
    Private Function Channel(ByVal v As Double) As Integer
        If Double.IsNaN(v) OrElse v < 0 Then Return 0
        If v > 255 Then Return 255
        Return CInt(Math.Round(v, MidpointRounding.AwayFromZero))
    End Function

    '由 A, R, G, B 组成有符号 ARGB 值
    Private Function PackArgb(ByVal a As Integer, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer) As Double
        Return Color.FromArgb(a, r, g, b).ToArgb()
    End Function

    '整幅图转为 ARGB 整数, 有非法元素时返回 Nothing
    Private Function ArgbMatrix(ByVal A(,) As Double) As Integer(,)
        Dim c(A.GetLength(0) - 1, A.GetLength(1) - 1) As Integer
        For i As Integer = 0 To A.GetLength(0) - 1
            For j As Integer = 0 To A.GetLength(1) - 1
                If Not ArgbOf(A(i, j), c(i, j)) Then Return Nothing
            Next
        Next
        Return c
    End Function

    '按权重求灰度; R 得到同透明度的灰色, 有元素超出颜色范围时返回 False
    Public Function ImageToGray(ByVal A(,) As Double, ByVal wR As Double, ByVal wG As Double, ByVal wB As Double, ByRef R(,) As Double) As Boolean
        Return GrayMap(A, R, Function(k) Channel(wR * k.R + wG * k.G + wB * k.B))
    End Function

    '每点换成同透明度的灰色 f(颜色); 有元素超出颜色范围时返回 False
    Private Function GrayMap(ByVal A(,) As Double, ByRef R(,) As Double, ByVal f As Func(Of Color, Integer)) As Boolean
        Dim c(,) As Integer = ArgbMatrix(A)
        If c Is Nothing Then Return False
        Dim o(A.GetLength(0) - 1, A.GetLength(1) - 1) As Double
        For i As Integer = 0 To o.GetLength(0) - 1
            For j As Integer = 0 To o.GetLength(1) - 1
                Dim k As Color = Color.FromArgb(c(i, j))
                Dim g As Integer = f(k)
                o(i, j) = PackArgb(k.A, g, g, g)
            Next
        Next
        R = o
        Return True
    End Function

    '灰度不小于 SplitValue 的点变白, 其余变黑(保留透明度)
    Public Function ImageToGrayBinary(ByVal A(,) As Double, ByVal wR As Single, ByVal wG As Single, ByVal wB As Single, ByRef R(,) As Double, ByVal SplitValue As Integer) As Boolean
        Return GrayMap(A, R, Function(k) If(wR * k.R + wG * k.G + wB * k.B >= SplitValue, 255, 0))
    End Function

    '颜色矩阵拆成 R, G, B, Alpha 四个同形矩阵
    Public Function ImageToArgb(ByVal A(,) As Double, ByRef R(,) As Double, ByRef G(,) As Double, ByRef B(,) As Double, ByRef Alpha(,) As Double) As Boolean
        Dim c(,) As Integer = ArgbMatrix(A)
        If c Is Nothing Then Return False
        For i As Integer = 0 To A.GetLength(0) - 1
            For j As Integer = 0 To A.GetLength(1) - 1
                Dim k As Color = Color.FromArgb(c(i, j))
                R(i, j) = k.R : G(i, j) = k.G : B(i, j) = k.B : Alpha(i, j) = k.A
            Next
        Next
        Return True
    End Function

    '位图拆成 R, G, B, Alpha, 下标为 (x, y)
    Public Function ImageToArgb(ByVal bmp As Bitmap, ByRef R(,) As Double, ByRef G(,) As Double, ByRef B(,) As Double, ByRef Alpha(,) As Double) As Boolean
        For i As Integer = 0 To bmp.Width - 1
            For j As Integer = 0 To bmp.Height - 1
                Dim k As Color = bmp.GetPixel(i, j)
                R(i, j) = k.R : G(i, j) = k.G : B(i, j) = k.B : Alpha(i, j) = k.A
            Next
        Next
        Return True
    End Function

    '由 R, G, B(及 Alpha, Nothing 为不透明)合成颜色矩阵到 K, 通道值截到 0..255
    Public Sub ImageFromArgb(ByRef K(,) As Double, ByVal R(,) As Double, ByVal G(,) As Double, ByVal B(,) As Double, ByVal Alpha(,) As Double)
        For i As Integer = 0 To K.GetLength(0) - 1
            For j As Integer = 0 To K.GetLength(1) - 1
                K(i, j) = PackArgb(If(Alpha Is Nothing, 255, Channel(Alpha(i, j))), Channel(R(i, j)), Channel(G(i, j)), Channel(B(i, j)))
            Next
        Next
    End Sub

    '色相(度, 0..360)
    Private Function Hue(ByVal r As Double, ByVal g As Double, ByVal b As Double, ByVal mx As Double, ByVal mn As Double) As Double
        Dim d As Double = mx - mn
        If d = 0 Then Return 0
        Dim h As Double
        If mx = r Then
            h = (g - b) / d
        ElseIf mx = g Then
            h = 2 + (b - r) / d
        Else
            h = 4 + (r - g) / d
        End If
        h *= 60
        If h < 0 Then h += 360
        Return h
    End Function

    '转为 HSV: H 为度, S、V 在 [0,1]
    Public Function ImageToHSV(ByVal A(,) As Double, ByRef H(,) As Double, ByRef S(,) As Double, ByRef V(,) As Double) As Boolean
        Return HueSplit(A, H, S, V, False)
    End Function

    '转为 HSB(色相、饱和度、亮度 (max+min)/2): H 为度, S、B 在 [0,1]
    Public Function ImageToHSB(ByVal A(,) As Double, ByRef H(,) As Double, ByRef S(,) As Double, ByRef B(,) As Double) As Boolean
        Return HueSplit(A, H, S, B, True)
    End Function

    'HSV 与 HSB 共用: hsb 时第三个分量为 (max+min)/2, S 按 HSL 定义
    Private Function HueSplit(ByVal A(,) As Double, ByRef H(,) As Double, ByRef S(,) As Double, ByRef V(,) As Double, ByVal hsb As Boolean) As Boolean
        Dim c(,) As Integer = ArgbMatrix(A)
        If c Is Nothing Then Return False
        Dim m As Integer = A.GetLength(0) - 1, n As Integer = A.GetLength(1) - 1
        ReDim H(m, n), S(m, n), V(m, n)
        For i As Integer = 0 To m
            For j As Integer = 0 To n
                Dim k As Color = Color.FromArgb(c(i, j))
                Dim r As Double = k.R / 255, g As Double = k.G / 255, b As Double = k.B / 255
                Dim mx As Double = Math.Max(r, Math.Max(g, b)), mn As Double = Math.Min(r, Math.Min(g, b))
                Dim l As Double = (mx + mn) / 2
                H(i, j) = Hue(r, g, b, mx, mn)
                If Not hsb Then
                    S(i, j) = If(mx = 0, 0, (mx - mn) / mx)
                    V(i, j) = mx
                Else
                    If mx = mn Then
                        S(i, j) = 0
                    ElseIf l <= 0.5 Then
                        S(i, j) = (mx - mn) / (mx + mn)
                    Else
                        S(i, j) = (mx - mn) / (2 - mx - mn)
                    End If
                    V(i, j) = l
                End If
            Next
        Next
        Return True
    End Function

    '由 H(度)、S、V 合成不透明颜色矩阵; H 取模 360, S、V 截到 [0,1]
    Public Sub ImageFromHSV(ByVal H(,) As Double, ByVal S(,) As Double, ByVal V(,) As Double, ByRef img(,) As Double)
        Dim m As Integer = H.GetLength(0) - 1, n As Integer = H.GetLength(1) - 1
        ReDim img(m, n)
        For i As Integer = 0 To m
            For j As Integer = 0 To n
                Dim hh As Double = H(i, j) Mod 360
                If hh < 0 Then hh += 360
                Dim ss As Double = Math.Max(0, Math.Min(1, S(i, j))), vv As Double = Math.Max(0, Math.Min(1, V(i, j)))
                Dim f As Double = hh / 60, sec As Integer = CInt(Math.Floor(f)) Mod 6
                f -= Math.Floor(f)
                Dim p As Double = vv * (1 - ss), q As Double = vv * (1 - ss * f), t As Double = vv * (1 - ss * (1 - f))
                Dim rgb() As Double = {vv, t, p}
                Select Case sec
                    Case 1 : rgb = {q, vv, p}
                    Case 2 : rgb = {p, vv, t}
                    Case 3 : rgb = {p, q, vv}
                    Case 4 : rgb = {t, p, vv}
                    Case 5 : rgb = {vv, p, q}
                End Select
                img(i, j) = PackArgb(255, Channel(rgb(0) * 255), Channel(rgb(1) * 255), Channel(rgb(2) * 255))
            Next
        Next
    End Sub

    'Otsu 法: 在候选阈值 levels 中取类间方差最大者(v < t 为一类, v >= t 为另一类)
    Public Function ImageAutoThreshold(ByVal A(,) As Double, ByVal levels(,) As Double) As Double
        Dim total As Double = A.Length, sumAll As Double = 0
        For Each v As Double In A
            sumAll += v
        Next
        Dim best As Double = Double.NaN, bestVar As Double = -1
        For Each t As Double In levels
            Dim n0 As Double = 0, s0 As Double = 0
            For Each v As Double In A
                If v < t Then n0 += 1 : s0 += v
            Next
            Dim var As Double = 0
            If n0 > 0 AndAlso n0 < total Then
                Dim d As Double = s0 / n0 - (sumAll - s0) / (total - n0)
                var = n0 * (total - n0) / (total * total) * d * d
            End If
            If var > bestVar Then bestVar = var : best = t
        Next
        Return best
    End Function

    '整数下标截到 [0, n]
    Private Function Clip(ByVal i As Integer, ByVal n As Integer) As Integer
        Return If(i < 0, 0, If(i > n, n, i))
    End Function

    '取 32 位颜色(超出的高位丢弃)
    Private Function WrapArgb(ByVal v As Double) As Color
        Dim L As Long = CLng(v) And &HFFFFFFFFL
        If L > Integer.MaxValue Then L -= 4294967296L
        Return Color.FromArgb(CInt(L))
    End Function

    '用模板 P 对 R, G, B 各通道做相关滤波(边界取最近点), Alpha 不变; P 行列数须为大于 2 的奇数, 否则 Nothing
    Public Function ImageFilter(ByVal A(,) As Double, ByVal P(,) As Double) As Double(,)
        Dim pr As Integer = P.GetLength(0), pc As Integer = P.GetLength(1)
        If pr < 3 OrElse pc < 3 OrElse pr Mod 2 = 0 OrElse pc Mod 2 = 0 Then Return Nothing
        Dim m As Integer = A.GetLength(0) - 1, n As Integer = A.GetLength(1) - 1
        Dim o(m, n) As Double
        For i As Integer = 0 To m
            For j As Integer = 0 To n
                Dim r As Double = 0, g As Double = 0, b As Double = 0
                For u As Integer = 0 To pr - 1
                    For w As Integer = 0 To pc - 1
                        Dim k As Color = WrapArgb(A(Clip(i + u - pr \ 2, m), Clip(j + w - pc \ 2, n)))
                        r += P(u, w) * k.R : g += P(u, w) * k.G : b += P(u, w) * k.B
                    Next
                Next
                o(i, j) = PackArgb(WrapArgb(A(i, j)).A, Channel(r), Channel(g), Channel(b))
            Next
        Next
        Return o
    End Function

    'N×N 中值滤波, 各通道分别取中值; IsModify 为 True 时为递推中值(窗口里用已滤过的值)
    Public Function ImageMedianFilter(ByVal A(,) As Double, ByVal N As Integer, ByVal IsModify As Boolean) As Double(,)
        Dim m As Integer = A.GetLength(0) - 1, n2 As Integer = A.GetLength(1) - 1, h As Integer = N \ 2
        Dim o(m, n2) As Double
        Dim src(,) As Double = If(IsModify, o, A)
        If IsModify Then Array.Copy(A, o, A.Length)
        Dim r(N * N - 1), g(N * N - 1), b(N * N - 1) As Integer
        For i As Integer = 0 To m
            For j As Integer = 0 To n2
                Dim t As Integer = 0
                For u As Integer = -h To h
                    For w As Integer = -h To h
                        Dim k As Color = WrapArgb(src(Clip(i + u, m), Clip(j + w, n2)))
                        r(t) = k.R : g(t) = k.G : b(t) = k.B : t += 1
                    Next
                Next
                Array.Sort(r) : Array.Sort(g) : Array.Sort(b)
                o(i, j) = PackArgb(WrapArgb(A(i, j)).A, r(t \ 2), g(t \ 2), b(t \ 2))
            Next
        Next
        Return o
    End Function

    'n×n 高斯模板, 和为 1
    Public Function ImageTemplateGauss(ByVal n As Integer, ByVal siga As Double) As Double(,)
        Dim T(n - 1, n - 1) As Double, s As Double = 0, h As Integer = n \ 2
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                T(i, j) = Math.Exp(-((i - h) ^ 2 + (j - h) ^ 2) / (2 * siga * siga))
                s += T(i, j)
            Next
        Next
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                T(i, j) /= s
            Next
        Next
        Return T
    End Function

    'n×n 高斯-拉普拉斯(LoG)模板 -(1-r²/2σ²)e^(-r²/2σ²)/(πσ⁴), 再减去均值使和为 0
    Public Function ImageTemplateGaussLaplacian(ByVal n As Integer, ByVal siga As Double) As Double(,)
        Dim T(n - 1, n - 1) As Double, s As Double = 0, h As Integer = n \ 2, s2 As Double = siga * siga
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                Dim r2 As Double = (i - h) ^ 2 + (j - h) ^ 2
                T(i, j) = -(1 - r2 / (2 * s2)) * Math.Exp(-r2 / (2 * s2)) / (Math.PI * s2 * s2)
                s += T(i, j)
            Next
        Next
        s /= n * n
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                T(i, j) -= s
            Next
        Next
        Return T
    End Function

    '浮雕: 灰度(0.299,0.587,0.114)减去偏移 (dx,dy) 处点的灰度再加 128, 边界取最近点
    Public Function ImageToEmboss(ByVal A(,) As Double, ByVal dx As Double, ByVal dy As Double, ByRef N(,) As Double) As Boolean
        Dim c(,) As Integer = ArgbMatrix(A)
        If c Is Nothing Then Return False
        Dim m As Integer = A.GetLength(0) - 1, n2 As Integer = A.GetLength(1) - 1
        Dim gray(m, n2) As Double
        For i As Integer = 0 To m
            For j As Integer = 0 To n2
                Dim k As Color = Color.FromArgb(c(i, j))
                gray(i, j) = 0.299 * k.R + 0.587 * k.G + 0.114 * k.B
            Next
        Next
        ReDim N(m, n2)
        For i As Integer = 0 To m
            For j As Integer = 0 To n2
                Dim v As Integer = Channel(gray(i, j) - gray(Clip(i + CInt(dx), m), Clip(j + CInt(dy), n2)) + 128)
                N(i, j) = PackArgb(Color.FromArgb(c(i, j)).A, v, v, v)
            Next
        Next
        Return True
    End Function

    '把水印 W(每点放大为 zoon×zoon 块, 超出时平铺)的明暗位写入 A 中以 (x,y) 起、
    '大小 (w+1)×(h+1) 区域各点 R、G、B 的最低位; 暗点(灰度<128)为 1, 有 key 时与 key 各值的最低位循环异或.
    '区域越界或数据不是颜色时返回 Nothing
    Public Function ImageToWaterMark(ByVal A(,) As Double, ByVal W(,) As Double, ByVal x As Integer, ByVal y As Integer, ByVal wd As Integer, ByVal ht As Integer, ByVal key() As Integer, ByVal zoon As Integer) As Double(,)
        If wd < 0 OrElse ht < 0 OrElse x + wd >= A.GetLength(0) OrElse y + ht >= A.GetLength(1) Then Return Nothing
        Dim c(,) As Integer = ArgbMatrix(A), wc(,) As Integer = ArgbMatrix(W)
        If c Is Nothing OrElse wc Is Nothing Then Return Nothing
        Dim o(,) As Double = CType(A.Clone(), Double(,))
        Dim t As Integer = 0
        For i As Integer = 0 To wd
            For j As Integer = 0 To ht
                Dim k As Color = Color.FromArgb(wc((i \ zoon) Mod W.GetLength(0), (j \ zoon) Mod W.GetLength(1)))
                Dim bit As Integer = If(0.299 * k.R + 0.587 * k.G + 0.114 * k.B < 128, 1, 0)
                If key IsNot Nothing Then bit = bit Xor (key(t Mod key.Length) And 1)
                t += 1
                Dim p As Color = Color.FromArgb(c(x + i, y + j))
                o(x + i, y + j) = PackArgb(p.A, (p.R And 254) Or bit, (p.G And 254) Or bit, (p.B And 254) Or bit)
            Next
        Next
        Return o
    End Function

    '字符画: 位图分为 rows 行 cols 列的格子, 暗格依次用 fill 的字符, 亮格依次用 space 的字符
    '(两数组均为倒序存放); 文字图以 0.5 为明暗分界, 图片以全图平均亮度为分界
    Public Function MapToString(ByVal bmp As Bitmap, ByVal cols As Integer, ByVal rows As Integer, ByVal space() As String, ByVal fill() As String, ByVal IsText As Boolean) As String
        Dim lum(rows - 1, cols - 1) As Double, mean As Double = 0
        For r As Integer = 0 To rows - 1
            Dim y0 As Integer = r * bmp.Height \ rows, y1 As Integer = Math.Max(y0 + 1, (r + 1) * bmp.Height \ rows)
            For c As Integer = 0 To cols - 1
                Dim x0 As Integer = c * bmp.Width \ cols, x1 As Integer = Math.Max(x0 + 1, (c + 1) * bmp.Width \ cols)
                Dim s As Double = 0, cnt As Integer = 0
                For yy As Integer = y0 To Math.Min(y1, bmp.Height) - 1
                    For xx As Integer = x0 To Math.Min(x1, bmp.Width) - 1
                        Dim k As Color = bmp.GetPixel(xx, yy)
                        s += (CInt(k.R) + k.G + k.B) / 765.0 : cnt += 1
                    Next
                Next
                lum(r, c) = If(cnt = 0, 1.0, s / cnt)
                mean += lum(r, c)
            Next
        Next
        Dim limit As Double = If(IsText, 0.5, mean / Math.Max(1, rows * cols))
        Dim sb As New System.Text.StringBuilder, nf As Integer = 0, ns As Integer = 0
        For r As Integer = 0 To rows - 1
            If r > 0 Then sb.Append(vbCrLf)
            For c As Integer = 0 To cols - 1
                If lum(r, c) < limit Then
                    sb.Append(fill(fill.Length - 1 - nf Mod fill.Length)) : nf += 1
                Else
                    sb.Append(space(space.Length - 1 - ns Mod space.Length)) : ns += 1
                End If
            Next
        Next
        Return sb.ToString()
    End Function
#End Region

#Region "几何"
    '多边形面积(鞋带公式), A 第 1 行为 x, 第 2 行为 y
    Public Function POlyArea(ByVal A(,) As Double) As Double
        Dim n As Integer = A.GetLength(1), s As Double = 0
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod n
            s += A(0, i) * A(1, j) - A(0, j) * A(1, i)
        Next
        Return Math.Abs(s) / 2
    End Function

    '多边形形心, 返回 2×1 的 (xc; yc)
    Public Function PolyCentroid(ByVal x() As Double, ByVal y() As Double) As Double(,)
        Dim n As Integer = x.Length, a As Double = 0, cx As Double = 0, cy As Double = 0
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod n
            Dim cr As Double = x(i) * y(j) - x(j) * y(i)
            a += cr : cx += (x(i) + x(j)) * cr : cy += (y(i) + y(j)) * cr
        Next
        Return New Double(,) {{cx / (3 * a)}, {cy / (3 * a)}}
    End Function

    '多边形对过点 P 方向为 D 的轴的惯性矩(0)及对过 P 垂直于它的轴的惯性矩(1)
    Public Function TriangleInertiaMoment(ByVal x() As Double, ByVal y() As Double, ByVal D() As Double, ByVal P() As Double) As Double()
        Dim l As Double = Math.Sqrt(D(0) * D(0) + D(1) * D(1))
        Dim ux As Double = D(0) / l, uy As Double = D(1) / l
        Dim n As Integer = x.Length, ia As Double = 0, ib As Double = 0
        Dim s(n - 1), t(n - 1) As Double
        For i As Integer = 0 To n - 1
            s(i) = (x(i) - P(0)) * ux + (y(i) - P(1)) * uy    '沿轴
            t(i) = -(x(i) - P(0)) * uy + (y(i) - P(1)) * ux   '离轴
        Next
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod n
            Dim cr As Double = s(i) * t(j) - s(j) * t(i)
            ia += cr * (t(i) * t(i) + t(i) * t(j) + t(j) * t(j))
            ib += cr * (s(i) * s(i) + s(i) * s(j) + s(j) * s(j))
        Next
        Return New Double() {Math.Abs(ia) / 12, Math.Abs(ib) / 12}
    End Function

    '三点的方向: 正为逆时针, 负为顺时针, 0 为共线
    Private Function Orient(ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double, ByVal cx As Double, ByVal cy As Double) As Integer
        Return Math.Sign((bx - ax) * (cy - ay) - (by - ay) * (cx - ax))
    End Function

    '点 c 在线段 ab 上
    Private Function OnSegment(ByVal ax As Double, ByVal ay As Double, ByVal bx As Double, ByVal by As Double, ByVal cx As Double, ByVal cy As Double) As Boolean
        Return Orient(ax, ay, bx, by, cx, cy) = 0 AndAlso Math.Min(ax, bx) <= cx AndAlso cx <= Math.Max(ax, bx) AndAlso Math.Min(ay, by) <= cy AndAlso cy <= Math.Max(ay, by)
    End Function

    '线段 P(i)P(i+1) 与 P(j)P(j+1) 相交(含端点接触)
    Private Function EdgesMeet(ByVal P(,) As Double, ByVal i As Integer, ByVal j As Integer) As Boolean
        Dim n As Integer = P.GetLength(0)
        Dim ax As Double = P(i, 0), ay As Double = P(i, 1), bx As Double = P((i + 1) Mod n, 0), by As Double = P((i + 1) Mod n, 1)
        Dim cx As Double = P(j, 0), cy As Double = P(j, 1), dx As Double = P((j + 1) Mod n, 0), dy As Double = P((j + 1) Mod n, 1)
        Dim o1 As Integer = Orient(ax, ay, bx, by, cx, cy), o2 As Integer = Orient(ax, ay, bx, by, dx, dy)
        Dim o3 As Integer = Orient(cx, cy, dx, dy, ax, ay), o4 As Integer = Orient(cx, cy, dx, dy, bx, by)
        If o1 * o2 < 0 AndAlso o3 * o4 < 0 Then Return True
        Return OnSegment(ax, ay, bx, by, cx, cy) OrElse OnSegment(ax, ay, bx, by, dx, dy) OrElse OnSegment(cx, cy, dx, dy, ax, ay) OrElse OnSegment(cx, cy, dx, dy, bx, by)
    End Function

    'n×2 顶点构成简单多边形(无重合点、面积非 0、边不自交、相邻边不折回)时返回 1, 否则 0
    Public Function Math_Matrix_PolyIsOK(ByVal P(,) As Double) As Double
        Dim n As Integer = P.GetLength(0), s As Double = 0
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod n, k As Integer = (i + 2) Mod n
            If P(i, 0) = P(j, 0) AndAlso P(i, 1) = P(j, 1) Then Return 0
            s += P(i, 0) * P(j, 1) - P(j, 0) * P(i, 1)
            '相邻两边共线且反向即折回
            If Orient(P(i, 0), P(i, 1), P(j, 0), P(j, 1), P(k, 0), P(k, 1)) = 0 AndAlso (P(j, 0) - P(i, 0)) * (P(k, 0) - P(j, 0)) + (P(j, 1) - P(i, 1)) * (P(k, 1) - P(j, 1)) < 0 Then Return 0
        Next
        If s = 0 Then Return 0
        For i As Integer = 0 To n - 1
            For j As Integer = i + 2 To n - 1
                If i = 0 AndAlso j = n - 1 Then Continue For
                If EdgesMeet(P, i, j) Then Return 0
            Next
        Next
        Return 1
    End Function

    '各点(k×2)相对多边形(n×2)的位置: 1 在内, 0 在边上, -1 在外; 多边形不合格时返回 Nothing
    Public Function Math_Matrix_PointIsInPoly(ByVal P(,) As Double, ByVal Q(,) As Double) As Double(,)
        If Math_Matrix_PolyIsOK(P) = 0 Then Return Nothing
        Dim n As Integer = P.GetLength(0), k As Integer = Q.GetLength(0)
        Dim r(k - 1, 0) As Double
        For pt As Integer = 0 To k - 1
            Dim x As Double = Q(pt, 0), y As Double = Q(pt, 1), inside As Boolean = False, onEdge As Boolean = False
            For i As Integer = 0 To n - 1
                Dim j As Integer = (i + 1) Mod n
                If OnSegment(P(i, 0), P(i, 1), P(j, 0), P(j, 1), x, y) Then onEdge = True : Exit For
                If (P(i, 1) > y) <> (P(j, 1) > y) AndAlso x < P(i, 0) + (y - P(i, 1)) * (P(j, 0) - P(i, 0)) / (P(j, 1) - P(i, 1)) Then inside = Not inside
            Next
            r(pt, 0) = If(onEdge, 0, If(inside, 1, -1))
        Next
        Return r
    End Function

    '绕旋转向量 (b, θn_y, θn_z) 转动各点: θ、n 使方向 (cos a cos c, sin a cos c, cos a sin c) 转到 x 轴上.
    '角度全部取反即为逆变换
    Public Sub CoordinateTransformation(ByRef X(,) As Double, ByRef Y(,) As Double, ByRef Z(,) As Double, ByVal a As Double, ByVal b As Double, ByVal c As Double)
        Dim dx As Double = Math.Cos(a) * Math.Cos(c), dy As Double = Math.Sin(a) * Math.Cos(c), dz As Double = Math.Cos(a) * Math.Sin(c)
        Dim s As Double = Math.Sqrt(dy * dy + dz * dz)
        Dim wx As Double = b, wy As Double = 0, wz As Double = 0
        If s > 0 Then
            Dim th As Double = Math.Atan2(s, dx)
            wy = th * dz / s : wz = -th * dy / s
        End If
        Dim phi As Double = Math.Sqrt(wx * wx + wy * wy + wz * wz)
        If phi = 0 Then Exit Sub
        Dim kx As Double = wx / phi, ky As Double = wy / phi, kz As Double = wz / phi
        Dim co As Double = Math.Cos(phi), si As Double = Math.Sin(phi)
        For i As Integer = 0 To X.GetLength(0) - 1
            For j As Integer = 0 To X.GetLength(1) - 1
                Dim px As Double = X(i, j), py As Double = Y(i, j), pz As Double = Z(i, j)
                Dim kp As Double = (kx * px + ky * py + kz * pz) * (1 - co)
                X(i, j) = px * co + (ky * pz - kz * py) * si + kx * kp
                Y(i, j) = py * co + (kz * px - kx * pz) * si + ky * kp
                Z(i, j) = pz * co + (kx * py - ky * px) * si + kz * kp
            Next
        Next
    End Sub
#End Region

#Region "按位运算(元素先取为 Long)"
    '第 2 个参数为数或同形矩阵
    Private Function BitOp(ByVal K(,) As Double, ByVal m As Integer, ByVal n As Integer, ByVal B As Object, ByVal f As Func(Of Long, Long, Long)) As Double(,)
        Dim r(m, n) As Double
        Dim Bm(,) As Double = TryCast(B, Double(,))
        For i As Integer = 0 To m
            For j As Integer = 0 To n
                r(i, j) = f(CLng(K(i, j)), CLng(If(Bm Is Nothing, CDbl(B), Bm(i, j))))
            Next
        Next
        Return r
    End Function

    Public Function Xor_Bit(ByVal K(,) As Double, ByVal m As Integer, ByVal n As Integer, ByVal B As Object) As Double(,)
        Return BitOp(K, m, n, B, Function(x, y) x Xor y)
    End Function

    Public Function And_Bit(ByVal K(,) As Double, ByVal m As Integer, ByVal n As Integer, ByVal B As Object) As Double(,)
        Return BitOp(K, m, n, B, Function(x, y) x And y)
    End Function

    Public Function Or_Bit(ByVal K(,) As Double, ByVal m As Integer, ByVal n As Integer, ByVal B As Object) As Double(,)
        Return BitOp(K, m, n, B, Function(x, y) x Or y)
    End Function

    Public Function Not_Bit(ByVal K(,) As Double, ByVal m As Integer, ByVal n As Integer) As Double(,)
        Return BitOp(K, m, n, 0.0, Function(x, y) Not x)
    End Function
#End Region

#Region "数独与填数游戏"
    '9×9 数独(0 为空格), 解放入 re: 0 非 9×9, 1 有非 0-9 整数, 2 已知数冲突, 3 无解, 4 求解成功
    Public Function Sudoku9(ByVal A(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Integer
        If m <> 9 OrElse A.Length <> 81 Then Return 0
        Dim g(80) As Integer, rowM(8), colM(8), boxM(8) As Integer
        For i As Integer = 0 To 8
            For j As Integer = 0 To 8
                Dim v As Double = A(i, j)
                If Double.IsNaN(v) OrElse v < 0 OrElse v > 9 OrElse v <> Math.Floor(v) Then Return 1
                g(i * 9 + j) = CInt(v)
            Next
        Next
        For k As Integer = 0 To 80
            If g(k) > 0 Then
                Dim bit As Integer = 1 << g(k), b As Integer = (k \ 27) * 3 + (k Mod 9) \ 3
                If ((rowM(k \ 9) Or colM(k Mod 9) Or boxM(b)) And bit) <> 0 Then Return 2
                rowM(k \ 9) = rowM(k \ 9) Or bit : colM(k Mod 9) = colM(k Mod 9) Or bit : boxM(b) = boxM(b) Or bit
            End If
        Next
        If Not SudokuSolve(g, rowM, colM, boxM) Then Return 3
        ReDim re(8, 8)
        For k As Integer = 0 To 80
            re(k \ 9, k Mod 9) = g(k)
        Next
        Return 4
    End Function

    '回溯, 每次选候选数最少的空格
    Private Function SudokuSolve(ByVal g() As Integer, ByVal rowM() As Integer, ByVal colM() As Integer, ByVal boxM() As Integer) As Boolean
        Dim best As Integer = -1, bestFree As Integer = 0, bestCnt As Integer = 10
        For k As Integer = 0 To 80
            If g(k) = 0 Then
                Dim free As Integer = (Not (rowM(k \ 9) Or colM(k Mod 9) Or boxM((k \ 27) * 3 + (k Mod 9) \ 3))) And &H3FE
                Dim cnt As Integer = 0
                For d As Integer = 1 To 9
                    If (free And (1 << d)) <> 0 Then cnt += 1
                Next
                If cnt < bestCnt Then best = k : bestFree = free : bestCnt = cnt
                If cnt = 0 Then Return False
            End If
        Next
        If best = -1 Then Return True
        Dim r As Integer = best \ 9, c As Integer = best Mod 9, b As Integer = (best \ 27) * 3 + c \ 3
        For d As Integer = 1 To 9
            Dim bit As Integer = 1 << d
            If (bestFree And bit) <> 0 Then
                g(best) = d
                rowM(r) = rowM(r) Or bit : colM(c) = colM(c) Or bit : boxM(b) = boxM(b) Or bit
                If SudokuSolve(g, rowM, colM, boxM) Then Return True
                rowM(r) = rowM(r) And Not bit : colM(c) = colM(c) And Not bit : boxM(b) = boxM(b) And Not bit
            End If
        Next
        g(best) = 0
        Return False
    End Function

    'Kakuro: Up、Down 均为 0 的格子为白格, 填 1-9; 白格左边格子的 Up(>0)为向右一段白格之和,
    '上边格子的 Down(>0)为向下一段之和, 同一段数字不重复. Ret 中白格的非 0 数为已知数, 解写回 Ret
    Public Function Kakuro(ByRef Ret(,) As Integer, ByVal Down(,) As Integer, ByVal Up(,) As Integer, ByVal M As Integer, ByVal N As Integer) As Boolean
        Dim white(M, N) As Boolean, hr(M, N), vr(M, N) As Integer
        Dim clue As New List(Of Integer)
        For i As Integer = 0 To M
            For j As Integer = 0 To N
                white(i, j) = Up(i, j) = 0 AndAlso Down(i, j) = 0
            Next
        Next
        '划分横段与竖段; 有正的和却没有白格跟随的线索格不合格
        For i As Integer = 0 To M
            For j As Integer = 0 To N
                If Not white(i, j) Then
                    If Up(i, j) > 0 AndAlso (j = N OrElse Not white(i, Math.Min(j + 1, N))) Then Return False
                    If Down(i, j) > 0 AndAlso (i = M OrElse Not white(Math.Min(i + 1, M), j)) Then Return False
                    Continue For
                End If
                If j = 0 OrElse Not white(i, j - 1) Then clue.Add(If(j = 0, 0, Math.Max(0, Up(i, j - 1))))
                hr(i, j) = clue.Count - 1
            Next
        Next
        For j As Integer = 0 To N
            For i As Integer = 0 To M
                If Not white(i, j) Then Continue For
                If i = 0 OrElse Not white(i - 1, j) Then clue.Add(If(i = 0, 0, Math.Max(0, Down(i - 1, j))))
                vr(i, j) = clue.Count - 1
            Next
        Next
        Dim nr As Integer = clue.Count, used(nr - 1), sum(nr - 1), left(nr - 1) As Integer
        Dim cells As New List(Of Integer)
        For i As Integer = 0 To M
            For j As Integer = 0 To N
                If white(i, j) Then
                    left(hr(i, j)) += 1 : left(vr(i, j)) += 1
                    cells.Add(i * (N + 1) + j)
                End If
            Next
        Next
        Dim todo As New List(Of Integer)
        For Each k As Integer In cells
            Dim i As Integer = k \ (N + 1), j As Integer = k Mod (N + 1), d As Integer = Ret(i, j)
            If d < 0 OrElse d > 9 Then Return False
            If d = 0 Then todo.Add(k) : Continue For
            If Not KakuroPut(d, hr(i, j), vr(i, j), clue, used, sum, left) Then Return False
        Next
        For r As Integer = 0 To nr - 1
            If Not KakuroFeasible(r, clue, used, sum, left) Then Return False
        Next
        Dim vals(todo.Count - 1) As Integer
        If Not KakuroSolve(0, todo, vals, N + 1, hr, vr, clue, used, sum, left) Then Return False
        For t As Integer = 0 To todo.Count - 1
            Ret(todo(t) \ (N + 1), todo(t) Mod (N + 1)) = vals(t)
        Next
        For i As Integer = 0 To M
            For j As Integer = 0 To N
                If Not white(i, j) Then Ret(i, j) = 0
            Next
        Next
        Return True
    End Function

    '把数字 d 放入横段 h、竖段 v, 重复时返回 False
    Private Function KakuroPut(ByVal d As Integer, ByVal h As Integer, ByVal v As Integer, ByVal clue As List(Of Integer), ByVal used() As Integer, ByVal sum() As Integer, ByVal left() As Integer) As Boolean
        Dim bit As Integer = 1 << d
        If ((used(h) Or used(v)) And bit) <> 0 Then Return False
        used(h) = used(h) Or bit : used(v) = used(v) Or bit
        sum(h) += d : sum(v) += d : left(h) -= 1 : left(v) -= 1
        Return True
    End Function

    Private Sub KakuroTake(ByVal d As Integer, ByVal h As Integer, ByVal v As Integer, ByVal used() As Integer, ByVal sum() As Integer, ByVal left() As Integer)
        Dim bit As Integer = 1 << d
        used(h) = used(h) And Not bit : used(v) = used(v) And Not bit
        sum(h) -= d : sum(v) -= d : left(h) += 1 : left(v) += 1
    End Sub

    '段 r 余下的格子能否用未用过的数字凑出余下的和
    Private Function KakuroFeasible(ByVal r As Integer, ByVal clue As List(Of Integer), ByVal used() As Integer, ByVal sum() As Integer, ByVal left() As Integer) As Boolean
        If clue(r) = 0 Then Return True
        Dim need As Integer = clue(r) - sum(r), lo As Integer = 0, hi As Integer = 0, c As Integer = 0
        For d As Integer = 1 To 9
            If c < left(r) AndAlso (used(r) And (1 << d)) = 0 Then lo += d : c += 1
        Next
        If c < left(r) Then Return False
        c = 0
        For d As Integer = 9 To 1 Step -1
            If c < left(r) AndAlso (used(r) And (1 << d)) = 0 Then hi += d : c += 1
        Next
        Return lo <= need AndAlso need <= hi
    End Function

    Private Function KakuroSolve(ByVal t As Integer, ByVal todo As List(Of Integer), ByVal vals() As Integer, ByVal w As Integer, ByVal hr(,) As Integer, ByVal vr(,) As Integer, ByVal clue As List(Of Integer), ByVal used() As Integer, ByVal sum() As Integer, ByVal left() As Integer) As Boolean
        If t = todo.Count Then Return True
        Dim h As Integer = hr(todo(t) \ w, todo(t) Mod w), v As Integer = vr(todo(t) \ w, todo(t) Mod w)
        For d As Integer = 1 To 9
            If KakuroPut(d, h, v, clue, used, sum, left) Then
                If KakuroFeasible(h, clue, used, sum, left) AndAlso KakuroFeasible(v, clue, used, sum, left) Then
                    vals(t) = d
                    If KakuroSolve(t + 1, todo, vals, w, hr, vr, clue, used, sum, left) Then Return True
                End If
                KakuroTake(d, h, v, used, sum, left)
            End If
        Next
        Return False
    End Function

    '数的文本, 负数加括号
    Private Function FgNum(ByVal x As Double) As String
        Dim s As String = x.ToString(Globalization.CultureInfo.InvariantCulture)
        Return If(x < 0, "(" & s & ")", s)
    End Function

    '与 target 相差不超过 tol, 另容许浮点舍入(如 1/49*49)
    Private Function FgNear(ByVal v As Double, ByVal target As Double, ByVal tol As Double) As Boolean
        Return Math.Abs(v - target) <= tol + 1E-12 * Math.Max(1, Math.Abs(target))
    End Function

    '按原顺序在数之间填 + - * /, 从左到右依次计算(必要时加括号), 与 target 相差不超过 tol 的算式
    '每行一个 "算式=值", 最多 count 个
    Public Function FillNumberGame(ByVal IsFirst As Boolean, ByVal data() As Double, ByVal expr As String, ByVal value As Double, ByVal target As Double, ByVal count As Integer, ByVal tol As Double) As String
        If IsFirst Then
            Return FillNumberGame(False, data.Skip(1).ToArray(), FgNum(data(0)), data(0), target, count, tol)
        End If
        If data.Length = 0 Then
            Return If(FgNear(value, target, tol), expr & "=" & FgNum(value), "")
        End If
        Dim x As Double = data(0), rest() As Double = data.Skip(1).ToArray(), out As New List(Of String)
        Dim wrapped As String = If(expr.Replace("(-", "(").IndexOfAny(New Char() {"+"c, "-"c}) >= 0, "(" & expr & ")", expr)
        For Each op As String In New String() {"+", "-", "*", "/"}
            Dim v As Double
            Select Case op
                Case "+" : v = value + x
                Case "-" : v = value - x
                Case "*" : v = value * x
                Case Else
                    If x = 0 Then Continue For
                    v = value / x
            End Select
            Dim e As String = If(op = "+" OrElse op = "-", expr, wrapped) & op & FgNum(x)
            Dim r As String = FillNumberGame(False, rest, e, v, target, count - out.Count, tol)
            If r <> "" Then out.AddRange(r.Split(New String() {vbCrLf}, StringSplitOptions.None))
            If out.Count >= count Then Exit For
        Next
        Return String.Join(vbCrLf, out.Take(count))
    End Function

    Private FG4Expr() As String
    Private FG4Out As List(Of String)

    '24 点式: 数的顺序任意、可任意加括号, 用 + - * / 组成值与 target 相差不超过 tol 的算式, 最多 count 个.
    'du 为各数是否已用的标志(0 未用), depth 为已合并的次数
    Public Function FillNumberGame4(ByVal data() As Double, ByVal du() As Double, ByVal count As Integer, ByVal tol As Double, ByVal target As Double, ByVal depth As Integer) As String
        If depth = 0 Then
            FG4Expr = data.Select(Function(x) FgNum(x)).ToArray()
            FG4Out = New List(Of String)
            data = CType(data.Clone(), Double())
        End If
        If depth = data.Length - 1 Then
            Dim k As Integer = Array.IndexOf(du, 0.0)
            Dim e As String = FG4Expr(k)
            If e.StartsWith("(") AndAlso e.EndsWith(")") AndAlso depth > 0 Then e = e.Substring(1, e.Length - 2)
            e &= "=" & FgNum(data(k))
            If FgNear(data(k), target, tol) AndAlso Not FG4Out.Contains(e) Then FG4Out.Add(e)
        Else
            For i As Integer = 0 To data.Length - 1
                If du(i) <> 0 Then Continue For
                For j As Integer = i + 1 To data.Length - 1
                    If du(j) <> 0 Then Continue For
                    Dim a As Double = data(i), b As Double = data(j), ea As String = FG4Expr(i), eb As String = FG4Expr(j)
                    Dim vs() As Double = {a + b, a * b, a - b, b - a, a / b, b / a}
                    Dim es() As String = {ea & "+" & eb, ea & "*" & eb, ea & "-" & eb, eb & "-" & ea, ea & "/" & eb, eb & "/" & ea}
                    du(j) = 1
                    For t As Integer = 0 To 5
                        If (t = 4 AndAlso b = 0) OrElse (t = 5 AndAlso a = 0) Then Continue For
                        data(i) = vs(t) : FG4Expr(i) = "(" & es(t) & ")"
                        FillNumberGame4(data, du, count, tol, target, depth + 1)
                        If FG4Out.Count >= count Then Exit For
                    Next
                    du(j) = 0 : data(i) = a : FG4Expr(i) = ea
                    If FG4Out.Count >= count Then Exit For
                Next
                If FG4Out.Count >= count Then Exit For
            Next
        End If
        If depth = 0 Then Return String.Join(vbCrLf, FG4Out)
        Return ""
    End Function

    '按原顺序在相邻数之间填运算符, 按通常优先级计算: All8 为 False 时只用 + -, 为 True 时用
    '+ - * / ^ % \ 与直接相连(如 1、2 连成 12)八种; 与 target 相差不超过 tol 的算式最多 count 个
    Public Function FillNumberGame2Or8(ByVal data() As Double, ByVal target As Double, ByVal count As Integer, ByVal tol As Double, ByVal All8 As Boolean) As String
        Dim ops() As String = If(All8, New String() {"+", "-", "*", "/", "^", "%", "\", ""}, New String() {"+", "-"})
        Dim n As Integer = data.Length, pick(Math.Max(0, n - 2)) As Integer, out As New List(Of String)
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Do
            '先处理直接相连
            Dim vals As New List(Of Double), txt As New List(Of String), op As New List(Of String), ok As Boolean = True
            vals.Add(data(0)) : txt.Add(FgNum(data(0)))
            For k As Integer = 0 To n - 2
                If ops(pick(k)) = "" Then
                    Dim s As String = vals(vals.Count - 1).ToString(inv) & data(k + 1).ToString(inv)
                    Dim v As Double
                    If data(k + 1) < 0 OrElse Not Double.TryParse(s, Globalization.NumberStyles.Float, inv, v) Then ok = False : Exit For
                    vals(vals.Count - 1) = v : txt(txt.Count - 1) = FgNum(v)
                Else
                    op.Add(ops(pick(k))) : vals.Add(data(k + 1)) : txt.Add(FgNum(data(k + 1)))
                End If
            Next
            If ok Then
                Dim e As String = txt(0)
                For k As Integer = 0 To op.Count - 1
                    e &= op(k) & txt(k + 1)
                Next
                Dim v As Double = EvalOps(vals, op)
                If FgNear(v, target, tol) Then
                    out.Add(e & "=" & FgNum(v))
                    If out.Count >= count Then Exit Do
                End If
            End If
            '下一个组合
            Dim p As Integer = 0
            Do While p <= n - 2
                pick(p) += 1
                If pick(p) < ops.Length Then Exit Do
                pick(p) = 0 : p += 1
            Loop
            If p > n - 2 Then Exit Do
        Loop
        Return String.Join(vbCrLf, out)
    End Function

    '按优先级计算: ^ 右结合最高, 其次 * / % \, 最后 + -
    Private Function EvalOps(ByVal vals As List(Of Double), ByVal op As List(Of String)) As Double
        vals = New List(Of Double)(vals) : op = New List(Of String)(op)
        For k As Integer = op.Count - 1 To 0 Step -1
            If op(k) = "^" Then vals(k) = vals(k) ^ vals(k + 1) : vals.RemoveAt(k + 1) : op.RemoveAt(k)
        Next
        Dim k2 As Integer = 0
        Do While k2 < op.Count
            Dim a As Double = vals(k2), b As Double = vals(k2 + 1), r As Double
            Select Case op(k2)
                Case "*" : r = a * b
                Case "/" : r = a / b
                Case "%" : r = a Mod b
                Case "\" : r = Math.Truncate(a / b)
                Case Else : k2 += 1 : Continue Do
            End Select
            vals(k2) = r : vals.RemoveAt(k2 + 1) : op.RemoveAt(k2)
        Loop
        Dim s As Double = vals(0)
        For k As Integer = 0 To op.Count - 1
            s = If(op(k) = "+", s + vals(k + 1), s - vals(k + 1))
        Next
        Return s
    End Function
#End Region
End Class
