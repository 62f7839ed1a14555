''' <summary>
''' Polynomials (coefficient rows, highest power first), orthogonal families, fitting, interpolation,
''' smoothing, DFT, convolution and wavelets.
''' </summary>
Partial Public Class ClassMatrix

#Region "多项式"

    ''' <summary>Orthogonal (and related) polynomial of degree n by type code: text in x, or its value at Value when IsValue.</summary>
    Public Function GetPoly(ByVal n As Integer, ByVal r As Double, ByVal type_ As String, ByRef Value As Double, ByVal IsValue As Boolean) As String
        Dim c() As Double = PolyFamily_(n, r, type_.Trim)
        If c Is Nothing Then Return ""
        If IsValue Then
            Dim v As Double = 0
            For i As Integer = c.Length - 1 To 0 Step -1
                v = v * Value + c(i)
            Next
            Value = v
            Return v.ToString
        End If
        Dim s As String = ""
        For i As Integer = c.Length - 1 To 0 Step -1
            If c(i) = 0 Then Continue For
            Dim a As Double = Math.Abs(c(i))
            s &= If(c(i) < 0, "-", If(s = "", "", "+"))
            If a <> 1 Or i = 0 Then s &= a.ToString("0.###############", Globalization.CultureInfo.InvariantCulture) & If(i > 0, "*", "")
            If i > 0 Then s &= "x" & If(i > 1, "^" & i.ToString, "")
        Next
        If s = "" Then s = "0"
        Return s
    End Function

    ''' <summary>Legendre polynomial P_n: n+1 coefficients, index k holding the x^k term.</summary>
    Public Function LegendrePoly(ByVal n As Integer) As Double()
        Return PolyFamily_(n, 0, "2")
    End Function

    ' 系数按升幂排列. 1 Laguerre, 2 Legendre, 3 Euler, 4 Bernoulli, 5 Chebyshev T, 6 Chebyshev U, 7 Hermite,
    ' 8 Lucas, 9 Pell, 10 rook, 11 spread, 12 Touchard; with r: 17 Laguerre L(r), 18 Gegenbauer C(r),
    ' 19 Charlier C(x;r), -1 Hermite He of variance r.
    Private Function PolyFamily_(ByVal n As Integer, ByVal r As Double, ByVal code As String) As Double()
        Dim p0(), p1() As Double
        Select Case code
            Case "1", "17"
                If code = "1" Then r = 0
                p0 = {1} : p1 = {1 + r, -1}
            Case "2", "5" : p0 = {1} : p1 = {0, 1}
            Case "6", "7" : p0 = {1} : p1 = {0, 2}
            Case "18" : p0 = {1} : p1 = {0, 2 * r}
            Case "19" : p0 = {1} : p1 = {1, -1 / r}
            Case "-1" : p0 = {1} : p1 = {0, 1}
            Case "8" : p0 = {2} : p1 = {0, 1}
            Case "9" : p0 = {0} : p1 = {1}
            Case "11" : p0 = {0} : p1 = {0, 1}
            Case "3", "4", "10", "12"
                Return PolyExplicit_(n, code)
            Case Else
                Return Nothing
        End Select
        If n = 0 Then Return p0
        For k As Integer = 1 To n - 1
            Dim a As Double = 0, b As Double = 0, c As Double = 0
            Select Case code
                Case "1", "17" : a = -1 / (k + 1) : b = (2 * k + 1 + r) / (k + 1) : c = (k + r) / (k + 1)
                Case "2" : a = (2 * k + 1) / (k + 1) : c = k / (k + 1)
                Case "18" : a = 2 * (k + r) / (k + 1) : c = (k + 2 * r - 1) / (k + 1)
                Case "5", "6" : a = 2 : c = 1
                Case "7" : a = 2 : c = 2 * k
                Case "-1" : a = 1 : c = r * k
                Case "19" : a = -1 / r : b = (k + r) / r : c = k / r
                Case "8" : a = 1 : c = -1
                Case "9" : a = 2 : c = -1
                Case "11" : a = -4 : b = 2 : c = 1
            End Select
            Dim p2(p1.Length) As Double
            For i As Integer = 0 To p1.Length
                If i < p1.Length Then p2(i) += b * p1(i)
                If i > 0 Then p2(i) += a * p1(i - 1)
                If i < p0.Length Then p2(i) -= c * p0(i)
            Next
            If code = "11" Then p2(1) += 2 ' S(k+1) = 2(1-2x)S(k) - S(k-1) + 2x
            p0 = p1 : p1 = p2
        Next
        Return p1
    End Function

    ' Euler, Bernoulli, rook and Touchard polynomials from their explicit sums.
    Private Function PolyExplicit_(ByVal n As Integer, ByVal code As String) As Double()
        Dim c(n) As Double, e(n) As Double, C_(n, n) As Double
        Dim i, k As Integer
        For i = 0 To n
            C_(i, 0) = 1
            For k = 1 To i
                C_(i, k) = C_(i - 1, k - 1) + If(k < i, C_(i - 1, k), 0)
            Next
        Next
        If code = "3" Or code = "4" Then
            ' Appell sequences: E_n(x) (or B_n(x)) = sum C(n,k) e_k x^(n-k)
            e(0) = 1
            For k = 1 To n
                Dim s As Double = 0
                For i = 0 To k - 1
                    s += C_(k, i) * e(i) * If(code = "3", 0.5, 1 / (k + 1 - i))
                Next
                e(k) = -s
            Next
            For k = 0 To n
                c(n - k) = C_(n, k) * e(k)
            Next
        ElseIf code = "10" Then
            Dim f As Double = 1
            For k = 0 To n
                If k > 0 Then f *= k
                c(k) = C_(n, k) * C_(n, k) * f
            Next
        Else
            ' Stirling numbers of the second kind S(n,k)
            Dim S(n, n) As Double
            S(0, 0) = 1
            For i = 1 To n
                For k = 1 To i
                    S(i, k) = k * S(i - 1, k) + S(i - 1, k - 1)
                Next
            Next
            For k = 0 To n
                c(k) = S(n, k)
            Next
        End If
        Return c
    End Function

    ' 取出系数行(按行展开的前 n 个元素), 去掉首部的 0, 至少保留一个.
    Private Function PolyRow_(ByVal A(,) As Double, ByVal n As Integer) As Double()
        Dim r As New List(Of Double)
        For Each v As Double In A
            If r.Count = n Then Exit For
            If r.Count > 0 Or v <> 0 Then r.Add(v)
        Next
        If r.Count = 0 Then r.Add(0)
        Return r.ToArray
    End Function

    ' 结果写成 1 行矩阵, 可按小数位 digits 四舍五入; 返回系数个数.
    Private Function PolyOut_(ByVal c() As Double, ByRef Ret(,) As Double, ByVal digits As Integer) As Integer
        Ret = New Double(0, c.Length - 1) {}
        For i As Integer = 0 To c.Length - 1
            Ret(0, i) = If(digits >= 0, Math.Round(c(i), Math.Min(digits, 15)), c(i))
        Next
        Return c.Length
    End Function

    ' 长除法: q 商, 返回余数(去掉首部的近零项, 阈值 tol).
    Private Function PolyDivide_(ByVal a() As Double, ByVal b() As Double, ByRef q() As Double, ByVal tol As Double) As Double()
        Dim r() As Double = CType(a.Clone, Double())
        If a.Length < b.Length Then
            q = {0}
            Return r
        End If
        q = New Double(a.Length - b.Length) {}
        For i As Integer = 0 To q.Length - 1
            q(i) = r(i) / b(0)
            For j As Integer = 0 To b.Length - 1
                r(i + j) -= q(i) * b(j)
            Next
        Next
        If b.Length = 1 Then Return New Double() {0}
        Dim k As Integer = q.Length
        Do While k < r.Length - 1 AndAlso Math.Abs(r(k)) <= tol
            k += 1
        Loop
        Dim rem_(r.Length - 1 - k) As Double
        Array.Copy(r, k, rem_, 0, rem_.Length)
        If Math.Abs(rem_(0)) <= tol Then rem_(0) = 0
        Return rem_
    End Function

    Private Function PolyTol_(ByVal a() As Double, ByVal digits As Integer) As Double
        Dim m As Double = 0
        For Each v As Double In a
            m = Math.Max(m, Math.Abs(v))
        Next
        Return m * 10 ^ -digits
    End Function

    ''' <summary>Product of two coefficient rows; returns the coefficient count.</summary>
    Public Function Math_Matrix_PolyMul(ByVal A(,) As Double, ByVal B(,) As Double, ByRef Ret(,) As Double) As Integer
        Dim a_() As Double = PolyRow_(A, A.Length), b_() As Double = PolyRow_(B, B.Length)
        Dim c(a_.Length + b_.Length - 2) As Double
        For i As Integer = 0 To a_.Length - 1
            For j As Integer = 0 To b_.Length - 1
                c(i + j) += a_(i) * b_(j)
            Next
        Next
        Return PolyOut_(c, Ret, -1)
    End Function

    ''' <summary>Quotient A/B in Ret and remainder in R, rounded to digits decimals; returns the quotient's coefficient count.</summary>
    Public Function Math_Matrix_PolyDiv(ByVal A(,) As Double, ByVal B(,) As Double, ByRef R(,) As Double, ByRef Ret(,) As Double, ByVal digits As Integer) As Integer
        Dim a_() As Double = PolyRow_(A, A.Length), q() As Double = Nothing
        Dim r_() As Double = PolyDivide_(a_, PolyRow_(B, B.Length), q, PolyTol_(a_, digits))
        PolyOut_(r_, R, digits)
        Return PolyOut_(q, Ret, digits)
    End Function

    ''' <summary>Remainder of A/B; returns its coefficient count.</summary>
    Public Function Math_Matrix_PolyMod(ByVal A(,) As Double, ByVal B(,) As Double, ByRef Ret(,) As Double, ByVal digits As Integer) As Integer
        Dim q(,) As Double = Nothing
        Math_Matrix_PolyDiv(A, B, Ret, q, digits)
        Return Ret.Length
    End Function

    ''' <summary>Monic greatest common factor of the first A_m and B_m coefficients (Euclid); returns its coefficient count.</summary>
    Public Function Math_Matrix_PolyGCF(ByVal A(,) As Double, ByVal A_m As Integer, ByVal B(,) As Double, ByVal B_m As Integer, ByRef Ret(,) As Double, ByVal digits As Integer) As Integer
        Dim a_() As Double = PolyRow_(A, A_m), b_() As Double = PolyRow_(B, B_m), q() As Double = Nothing
        Dim tol As Double = Math.Max(PolyTol_(a_, digits), PolyTol_(b_, digits))
        If a_.Length < b_.Length Then
            Dim t() As Double = a_ : a_ = b_ : b_ = t
        End If
        Do While Not (b_.Length = 1 AndAlso b_(0) = 0)
            Dim r_() As Double = PolyDivide_(a_, b_, q, tol)
            a_ = b_ : b_ = r_
        Loop
        Dim lead As Double = a_(0)
        For i As Integer = 0 To a_.Length - 1
            a_(i) /= lead
        Next
        Return PolyOut_(a_, Ret, digits)
    End Function

    ' Aberth-Ehrlich 求全部根, 再把相近的根合并为重根. 返回 (根, 重数) 列表; 不收敛时返回 Nothing.
    Private Function PolyRootGroups_(ByVal a() As Double) As List(Of KeyValuePair(Of Numerics.Complex, Integer))
        Dim groups As New List(Of KeyValuePair(Of Numerics.Complex, Integer))
        Dim n As Integer = a.Length - 1, zeros As Integer = 0
        Do While n > zeros AndAlso a(n - zeros) = 0
            zeros += 1
        Loop
        If zeros > 0 Then groups.Add(New KeyValuePair(Of Numerics.Complex, Integer)(0, zeros))
        n -= zeros
        If n = 0 Then Return groups
        Dim z(n - 1) As Numerics.Complex, i, j, it As Integer
        Dim rad As Double = 0
        For i = 1 To n
            rad = Math.Max(rad, Math.Abs(a(i) / a(0)) ^ (1.0 / i))
        Next
        For i = 0 To n - 1
            z(i) = Numerics.Complex.FromPolarCoordinates(rad, 2 * Math.PI * i / n + 0.4)
        Next
        Dim done As Boolean = False
        For it = 1 To 2000
            done = True
            For i = 0 To n - 1
                Dim p As Numerics.Complex = a(0), dp As Numerics.Complex = 0
                For j = 1 To n
                    dp = dp * z(i) + p
                    p = p * z(i) + a(j)
                Next
                If p = Numerics.Complex.Zero Then Continue For
                Dim s As Numerics.Complex = 0
                For j = 0 To n - 1
                    If j <> i AndAlso z(i) <> z(j) Then s += 1 / (z(i) - z(j))
                Next
                Dim ratio As Numerics.Complex = p / dp
                Dim w As Numerics.Complex = ratio / (1 - ratio * s)
                If Double.IsNaN(w.Real) Or Double.IsNaN(w.Imaginary) Then Return Nothing
                z(i) -= w
                If w.Magnitude > 0.0000000000001 * (1 + z(i).Magnitude) Then done = False
            Next
            If done Then Exit For
        Next
        Dim used(n - 1) As Boolean
        For i = 0 To n - 1
            If used(i) Then Continue For
            Dim sum As Numerics.Complex = z(i), cnt As Integer = 1
            For j = i + 1 To n - 1
                If Not used(j) AndAlso (z(j) - z(i)).Magnitude <= 0.0001 * (1 + z(i).Magnitude) Then
                    used(j) = True : sum += z(j) : cnt += 1
                End If
            Next
            sum /= cnt
            If Math.Abs(sum.Imaginary) <= 0.00000001 * (1 + sum.Magnitude) Then sum = New Numerics.Complex(sum.Real, 0)
            groups.Add(New KeyValuePair(Of Numerics.Complex, Integer)(sum, cnt))
        Next
        Return groups
    End Function

    ''' <summary>Real factors of a monic row: _A columns (c, power) for (x+c)^power, _B columns (b, c, power) for (x^2+bx+c)^power.
    ''' Returns 1 (linear only), -1 (quadratic only), 0 (both) or 2 when the roots are not found.</summary>
    Public Function Math_Matrix_PolyRoots(ByVal A(,) As Double, ByRef _A(,) As Double, ByRef _B(,) As Double) As Short
        Dim g = PolyRootGroups_(PolyRow_(A, A.Length))
        If g Is Nothing Then Return 2
        Dim lin As New List(Of Double()), quad As New List(Of Double())
        For Each t In g
            If t.Key.Imaginary = 0 Then
                lin.Add({Math.Round(-t.Key.Real, 10), t.Value})
            ElseIf t.Key.Imaginary > 0 Then
                quad.Add({Math.Round(-2 * t.Key.Real, 10), Math.Round(t.Key.Magnitude ^ 2, 10), t.Value})
            End If
        Next
        _A = New Double(1, lin.Count - 1) {}
        _B = New Double(2, quad.Count - 1) {}
        For i As Integer = 0 To lin.Count - 1
            _A(0, i) = lin(i)(0) : _A(1, i) = lin(i)(1)
        Next
        For i As Integer = 0 To quad.Count - 1
            _B(0, i) = quad(i)(0) : _B(1, i) = quad(i)(1) : _B(2, i) = quad(i)(2)
        Next
        If quad.Count = 0 Then Return 1
        If lin.Count = 0 Then Return -1
        Return 0
    End Function

    ''' <summary>Real factorisation of the first m coefficients: rows (a, b, c, power) for (ax^2+bx+c)^power, the leading
    ''' coefficient first as (0, 0, lead, 1) when it is not 1. Returns the row count, 0 when the roots are not found.</summary>
    Public Function Math_Matrix_PolyFactor(ByVal A(,) As Double, ByVal m As Integer, ByRef Ret(,) As Double) As Integer
        Dim c() As Double = PolyRow_(A, m)
        Dim g = PolyRootGroups_(c)
        If g Is Nothing Then Return 0
        Dim rows As New List(Of Double())
        If c(0) <> 1 Or c.Length = 1 Then rows.Add({0, 0, c(0), 1})
        For Each t In g
            If t.Key.Imaginary = 0 Then
                rows.Add({0, 1, Math.Round(-t.Key.Real, 10), t.Value})
            ElseIf t.Key.Imaginary > 0 Then
                rows.Add({1, Math.Round(-2 * t.Key.Real, 10), Math.Round(t.Key.Magnitude ^ 2, 10), t.Value})
            End If
        Next
        Ret = New Double(rows.Count - 1, 3) {}
        For i As Integer = 0 To rows.Count - 1
            For j As Integer = 0 To 3
                Ret(i, j) = rows(i)(j)
            Next
        Next
        Return rows.Count
    End Function

    ''' <summary>Math_Matrix_PolyFactor on the first n elements read row by row; 0 for an all-zero polynomial.</summary>
    Public Function Math_Matrix_PolyFactor2(ByVal A(,) As Double, ByVal n As Integer, ByRef re(,) As Double) As Integer
        Dim c() As Double = PolyRow_(A, n)
        If c(0) = 0 Then Return 0
        Dim B(0, c.Length - 1) As Double
        For i As Integer = 0 To c.Length - 1
            B(0, i) = c(i)
        Next
        Return Math_Matrix_PolyFactor(B, c.Length, re)
    End Function

    ''' <summary>Sign changes of the Sturm sequence of A at x; -1 when x is a root.</summary>
    Public Function Math_Matrix_PolySturm(ByVal A(,) As Double, ByVal x As Double) As Integer
        Dim p0() As Double = PolyRow_(A, A.Length), q() As Double = Nothing
        Dim seq As New List(Of Double())
        seq.Add(p0)
        If p0.Length > 1 Then
            Dim p1(p0.Length - 2) As Double
            For i As Integer = 0 To p1.Length - 1
                p1(i) = p0(i) * (p0.Length - 1 - i)
            Next
            Dim tol As Double = PolyTol_(p0, 12)
            Do While Not (p1.Length = 1 AndAlso p1(0) = 0)
                seq.Add(p1)
                Dim r() As Double = PolyDivide_(p0, p1, q, tol)
                For i As Integer = 0 To r.Length - 1
                    r(i) = -r(i)
                Next
                p0 = p1 : p1 = r
            Loop
        End If
        Dim count As Integer = 0, last As Integer = 0
        For k As Integer = 0 To seq.Count - 1
            Dim v As Double = 0, scale As Double = 0
            For Each c As Double In seq(k)
                v = v * x + c
                scale = scale * Math.Abs(x) + Math.Abs(c)
            Next
            If k = 0 AndAlso Math.Abs(v) <= 0.000000000001 * scale Then Return -1
            Dim sg As Integer = Math.Sign(v)
            If sg <> 0 Then
                If last <> 0 AndAlso sg <> last Then count += 1
                last = sg
            End If
        Next
        Return count
    End Function

    ' Householder QR 最小二乘 M*s=b (行数>=列数); 秩亏时返回 Nothing.
    Private Function PolyLeastSquares_(ByVal M(,) As Double, ByVal b() As Double) As Double()
        Dim r As Integer = M.GetLength(0), c As Integer = M.GetLength(1), i, j, k As Integer
        M = CType(M.Clone, Double(,)) : b = CType(b.Clone, Double())
        Dim big As Double = 0
        For Each v As Double In M
            big = Math.Max(big, Math.Abs(v))
        Next
        For j = 0 To c - 1
            Dim nrm As Double = 0
            For i = j To r - 1
                nrm += M(i, j) ^ 2
            Next
            nrm = Math.Sqrt(nrm)
            If nrm <= 0.000000000001 * big Then Return Nothing
            Dim alpha As Double = If(M(j, j) > 0, -nrm, nrm)
            Dim v(r - 1) As Double, vv As Double = 0
            For i = j To r - 1
                v(i) = M(i, j)
            Next
            v(j) -= alpha
            For i = j To r - 1
                vv += v(i) ^ 2
            Next
            For k = j To c
                Dim s As Double = 0
                For i = j To r - 1
                    s += v(i) * If(k < c, M(i, k), b(i))
                Next
                s = 2 * s / vv
                For i = j To r - 1
                    If k < c Then M(i, k) -= s * v(i) Else b(i) -= s * v(i)
                Next
            Next
        Next
        Dim x(c - 1) As Double
        For j = c - 1 To 0 Step -1
            Dim s As Double = b(j)
            For k = j + 1 To c - 1
                s -= M(j, k) * x(k)
            Next
            x(j) = s / M(j, j)
        Next
        Return x
    End Function

    ''' <summary>Least-squares polynomial of degree k through all element pairs: rows 0..k the coefficients (highest
    ''' power first), row k+1 the sum of squared residuals.</summary>
    Public Function Math_Matrix_PolyFit(ByVal x(,) As Double, ByVal y(,) As Double, ByVal k As Integer) As Double(,)
        Dim xs() As Double = x.Cast(Of Double).ToArray, ys() As Double = y.Cast(Of Double).ToArray
        Dim n As Integer = xs.Length, i, j As Integer
        Dim M(Math.Max(n, k + 1) - 1, k) As Double, b(Math.Max(n, k + 1) - 1) As Double
        For i = 0 To n - 1
            For j = 0 To k
                M(i, j) = xs(i) ^ (k - j)
            Next
            b(i) = ys(i)
        Next
        Dim s() As Double = PolyLeastSquares_(M, b)
        Dim ret(k + 1, 0) As Double
        For j = 0 To k
            ret(j, 0) = If(s Is Nothing, Double.NaN, s(j))
        Next
        For i = 0 To n - 1
            Dim v As Double = 0
            For j = 0 To k
                v = v * xs(i) + ret(j, 0)
            Next
            ret(k + 1, 0) += (ys(i) - v) ^ 2
        Next
        Return ret
    End Function

    ''' <summary>Least-squares line B = y + z*A over all elements; False for unequal sizes, under 2 points or equal x.</summary>
    Public Function Math_Matrix_LineFit(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef y As Double, ByRef z As Double) As Boolean
        If A.Length <> B.Length Or A.Length < 2 Then Return False
        Dim xs() As Double = A.Cast(Of Double).ToArray, ys() As Double = B.Cast(Of Double).ToArray
        Dim mx As Double = xs.Average, mean_y As Double = ys.Average, sxx As Double = 0, sxy As Double = 0
        For i As Integer = 0 To xs.Length - 1
            sxx += (xs(i) - mx) ^ 2
            sxy += (xs(i) - mx) * (ys(i) - mean_y)
        Next
        If sxx = 0 Then Return False
        z = sxy / sxx
        y = mean_y - z * mx
        Return True
    End Function

    ''' <summary>Gram-Schmidt (modified) A = Q*R: Q in B with A's shape, R (columns x columns) in re; returns the column count.</summary>
    Public Function Math_Matrix_SG(ByVal A(,) As Double, ByRef B(,) As Double, ByRef re(,) As Double) As Integer
        Dim r As Integer = A.GetLength(0), c As Integer = A.GetLength(1), i, j, k As Integer
        B = CType(A.Clone, Double(,))
        re = New Double(c - 1, c - 1) {}
        For j = 0 To c - 1
            Dim nrm As Double = 0
            For i = 0 To r - 1
                nrm += B(i, j) ^ 2
            Next
            nrm = Math.Sqrt(nrm)
            re(j, j) = nrm
            For i = 0 To r - 1
                B(i, j) = If(nrm = 0, 0, B(i, j) / nrm)
            Next
            For k = j + 1 To c - 1
                Dim s As Double = 0
                For i = 0 To r - 1
                    s += B(i, j) * B(i, k)
                Next
                re(j, k) = s
                For i = 0 To r - 1
                    B(i, k) -= s * B(i, j)
                Next
            Next
        Next
        Return c
    End Function

#End Region

#Region "插值"

    ' 按行展开 x, y; sorted 时按 x 升序排列.
    Private Sub InterpData_(ByVal X(,) As Double, ByVal Y(,) As Double, ByRef xs() As Double, ByRef ys() As Double, ByVal sorted As Boolean)
        xs = X.Cast(Of Double).ToArray
        ys = Y.Cast(Of Double).Take(xs.Length).ToArray
        If sorted Then Array.Sort(xs, ys)
    End Sub

    ' 对 Z 的每个元素求值, 结果与 Z 同形.
    Private Function InterpMap_(ByVal Z(,) As Double, ByVal f As Func(Of Double, Double)) As Double(,)
        Dim r(Z.GetLength(0) - 1, Z.GetLength(1) - 1) As Double
        For i As Integer = 0 To r.GetLength(0) - 1
            For j As Integer = 0 To r.GetLength(1) - 1
                r(i, j) = f(Z(i, j))
            Next
        Next
        Return r
    End Function

    ' Lagrange 多项式, 节点 xs(s..s+cnt-1).
    Private Function InterpLagrange_(ByVal xs() As Double, ByVal ys() As Double, ByVal s As Integer, ByVal cnt As Integer, ByVal q As Double, ByVal eps As Double) As Double
        Dim sum As Double = 0
        For j As Integer = s To s + cnt - 1
            If Math.Abs(q - xs(j)) <= eps Then Return ys(j)
            Dim l As Double = ys(j)
            For k As Integer = s To s + cnt - 1
                If k <> j Then l *= (q - xs(k)) / (xs(j) - xs(k))
            Next
            sum += l
        Next
        Return sum
    End Function

    ''' <summary>Lagrange polynomial through all (X, Y) pairs at every element of Z; returns Z's row count, 0 for unequal
    ''' shapes, under 2 points or a repeated x.</summary>
    Public Function Math_Matrix_LagrangeInterplation(ByVal X(,) As Double, ByVal Y(,) As Double, ByVal X_m As Integer, ByVal Y_m As Integer, ByVal Z(,) As Double, ByVal Z_m As Integer, ByRef Ret(,) As Double) As Integer
        If X_m <> Y_m Or X.Length <> Y.Length Or X.Length < 2 Then Return 0
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        InterpData_(X, Y, xs, ys, True)
        For i As Integer = 1 To xs.Length - 1
            If xs(i) = xs(i - 1) Then Return 0
        Next
        Ret = InterpMap_(Z, Function(q) InterpLagrange_(xs, ys, 0, xs.Length, q, 0))
        Return Z_m
    End Function

    ' 分段插值: 取离 q 最近的 np 个相邻节点(np<1 时取 2)作 Lagrange 插值, 两端外推.
    Private Function InterpPiecewise_(ByVal xs() As Double, ByVal ys() As Double, ByVal np As Integer, ByVal q As Double, ByVal eps As Double) As Double
        Dim n As Integer = xs.Length, i As Integer = 0, s As Integer
        If np < 1 Then np = 2
        np = Math.Min(np, n)
        Do While i < n - 2 AndAlso xs(i + 1) <= q
            i += 1
        Loop
        If np = 1 Then
            s = If(n > 1 AndAlso q - xs(i) > xs(i + 1) - q, i + 1, i)
        Else
            s = Math.Max(0, Math.Min(n - np, i + 1 - np \ 2))
        End If
        Return InterpLagrange_(xs, ys, s, np, q, eps)
    End Function

    ''' <summary>Piecewise Lagrange interpolation on np neighbouring nodes at every element of Z; returns Z's row count.</summary>
    Public Function Math_Matrix_PiecewiseInterpolation(ByVal X(,) As Double, ByVal Y(,) As Double, ByVal X_m As Integer, ByVal Z(,) As Double, ByVal Z_m As Integer, ByRef Ret(,) As Double, ByVal eps As Double, ByVal np As Integer) As Integer
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        InterpData_(X, Y, xs, ys, True)
        Ret = InterpMap_(Z, Function(q) InterpPiecewise_(xs, ys, np, q, eps))
        Return Z_m
    End Function

    ''' <summary>VB source of a function Interpolation(x) doing the piecewise interpolation (with extrapolation) of the data.</summary>
    Public Function Math_Matrix_InterpolationFunctionCode(ByVal X(,) As Double, ByVal Y(,) As Double, ByVal X_m As Integer, ByVal eps As Double, ByVal np As Integer) As String
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        InterpData_(X, Y, xs, ys, True)
        Dim f As Func(Of Double(), String) = Function(v) String.Join(", ", v.Select(Function(d) d.ToString("R", Globalization.CultureInfo.InvariantCulture)))
        Dim s As New Text.StringBuilder
        s.AppendLine("Public Function Interpolation(ByVal x As Double) As Double")
        s.AppendLine("    Dim xs() As Double = {" & f(xs) & "}")
        s.AppendLine("    Dim ys() As Double = {" & f(ys) & "}")
        s.AppendLine("    Dim n As Integer = xs.Length, np As Integer = " & np.ToString & ", i As Integer = 0, s As Integer, j As Integer, k As Integer")
        s.AppendLine("    Dim eps As Double = " & eps.ToString("R", Globalization.CultureInfo.InvariantCulture) & ", sum As Double = 0, l As Double")
        s.AppendLine("    If np < 1 Then np = 2")
        s.AppendLine("    np = System.Math.Min(np, n)")
        s.AppendLine("    Do While i < n - 2 AndAlso xs(i + 1) <= x")
        s.AppendLine("        i += 1")
        s.AppendLine("    Loop")
        s.AppendLine("    If np = 1 Then")
        s.AppendLine("        s = If(n > 1 AndAlso x - xs(i) > xs(i + 1) - x, i + 1, i)")
        s.AppendLine("    Else")
        s.AppendLine("        s = System.Math.Max(0, System.Math.Min(n - np, i + 1 - np \ 2))")
        s.AppendLine("    End If")
        s.AppendLine("    For j = s To s + np - 1")
        s.AppendLine("        If System.Math.Abs(x - xs(j)) <= eps Then Return ys(j)")
        s.AppendLine("        l = ys(j)")
        s.AppendLine("        For k = s To s + np - 1")
        s.AppendLine("            If k <> j Then l *= (x - xs(k)) / (xs(j) - xs(k))")
        s.AppendLine("        Next")
        s.AppendLine("        sum += l")
        s.AppendLine("    Next")
        s.AppendLine("    Return sum")
        s.AppendLine("End Function")
        Return s.ToString
    End Function

    ''' <summary>Bezier curve with control points (X, Y) in order, read at x = Z (bisection on t to eps); returns Z's row
    ''' count, 0 when x is not strictly monotone, under 2 points or a z lies outside the x range.</summary>
    Public Function Math_Matrix_BezierInterpolation(ByVal X(,) As Double, ByVal Y(,) As Double, ByVal X_m As Integer, ByVal Z(,) As Double, ByVal Z_m As Integer, ByRef Ret(,) As Double, ByVal eps As Double) As Integer
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        InterpData_(X, Y, xs, ys, False)
        Dim n As Integer = xs.Length
        If n < 2 Then Return 0
        Dim up As Boolean = xs(n - 1) > xs(0)
        For i As Integer = 1 To n - 1
            If (xs(i) > xs(i - 1)) <> up Or xs(i) = xs(i - 1) Then Return 0
        Next
        For Each q As Double In Z
            If q < Math.Min(xs(0), xs(n - 1)) Or q > Math.Max(xs(0), xs(n - 1)) Then Return 0
        Next
        Dim casteljau As Func(Of Double(), Double, Double) = Function(p, t)
                                                                  Dim w() As Double = CType(p.Clone, Double())
                                                                  For k As Integer = n - 1 To 1 Step -1
                                                                      For i As Integer = 0 To k - 1
                                                                          w(i) = w(i) * (1 - t) + w(i + 1) * t
                                                                      Next
                                                                  Next
                                                                  Return w(0)
                                                              End Function
        Ret = InterpMap_(Z, Function(q)
                                Dim lo As Double = 0, hi As Double = 1, t As Double = 0.5
                                For it As Integer = 1 To 200
                                    t = (lo + hi) / 2
                                    Dim d As Double = casteljau(xs, t) - q
                                    If Math.Abs(d) <= eps Or hi - lo <= eps Then Exit For
                                    If (d < 0) = up Then lo = t Else hi = t
                                Next
                                Return casteljau(ys, t)
                            End Function)
        Return Z_m
    End Function

    ''' <summary>Shape-preserving piecewise cubic Hermite interpolation (Fritsch-Carlson slopes) at every element of Z;
    ''' Nothing for under 2 points or a repeated x.</summary>
    Public Function Math_Matrix_HermiteInterpolation(ByVal X(,) As Double, ByVal Y(,) As Double, ByVal X_m As Integer, ByVal Z(,) As Double, ByVal Z_m As Integer) As Double(,)
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        InterpData_(X, Y, xs, ys, True)
        Dim n As Integer = xs.Length, i As Integer
        If n < 2 Then Return Nothing
        Dim h(n - 2) As Double, dl(n - 2) As Double, d(n - 1) As Double
        For i = 0 To n - 2
            h(i) = xs(i + 1) - xs(i)
            If h(i) = 0 Then Return Nothing
            dl(i) = (ys(i + 1) - ys(i)) / h(i)
        Next
        If n = 2 Then
            d(0) = dl(0) : d(1) = dl(0)
        Else
            For i = 1 To n - 2
                If dl(i - 1) * dl(i) > 0 Then
                    Dim w1 As Double = 2 * h(i) + h(i - 1), w2 As Double = h(i) + 2 * h(i - 1)
                    d(i) = (w1 + w2) / (w1 / dl(i - 1) + w2 / dl(i))
                End If
            Next
            d(0) = HermiteEnd_(h(0), h(1), dl(0), dl(1))
            d(n - 1) = HermiteEnd_(h(n - 2), h(n - 3), dl(n - 2), dl(n - 3))
        End If
        Return InterpMap_(Z, Function(q)
                                 Dim k As Integer = 0
                                 Do While k < n - 2 AndAlso xs(k + 1) <= q
                                     k += 1
                                 Loop
                                 Dim t As Double = (q - xs(k)) / h(k)
                                 Return ys(k) * (1 + 2 * t) * (1 - t) ^ 2 + h(k) * d(k) * t * (1 - t) ^ 2 +
                                        ys(k + 1) * t * t * (3 - 2 * t) + h(k) * d(k + 1) * t * t * (t - 1)
                             End Function)
    End Function

    ' 端点斜率: 三点公式, 再保持单调.
    Private Function HermiteEnd_(ByVal h0 As Double, ByVal h1 As Double, ByVal d0 As Double, ByVal d1 As Double) As Double
        Dim d As Double = ((2 * h0 + h1) * d0 - h0 * d1) / (h0 + h1)
        If Math.Sign(d) <> Math.Sign(d0) Then
            d = 0
        ElseIf Math.Sign(d0) <> Math.Sign(d1) AndAlso Math.Abs(d) > Math.Abs(3 * d0) Then
            d = 3 * d0
        End If
        Return d
    End Function

    ''' <summary>Natural cubic spline through the (x, y) pairs, evaluated at every element of v (end pieces extrapolate).</summary>
    Public Function InterpolationSpline(ByVal x(,) As Double, ByVal y(,) As Double, ByVal v(,) As Double) As Double(,)
        Dim xs() As Double = Nothing, ys() As Double = Nothing
        InterpData_(x, y, xs, ys, True)
        Dim n As Integer = xs.Length, i As Integer
        If n = 1 Then Return InterpMap_(v, Function(q) ys(0))
        Dim h(n - 2) As Double, M(n - 1) As Double
        For i = 0 To n - 2
            h(i) = xs(i + 1) - xs(i)
        Next
        ' 三对角方程 (Thomas), 自然边界 M(0)=M(n-1)=0
        Dim c(n - 1) As Double, r(n - 1) As Double
        For i = 1 To n - 2
            Dim diag As Double = 2 * (h(i - 1) + h(i)) - h(i - 1) * c(i - 1)
            c(i) = h(i) / diag
            r(i) = (6 * ((ys(i + 1) - ys(i)) / h(i) - (ys(i) - ys(i - 1)) / h(i - 1)) - h(i - 1) * r(i - 1)) / diag
        Next
        For i = n - 2 To 1 Step -1
            M(i) = r(i) - c(i) * M(i + 1)
        Next
        Return InterpMap_(v, Function(q)
                                 Dim k As Integer = 0
                                 Do While k < n - 2 AndAlso xs(k + 1) <= q
                                     k += 1
                                 Loop
                                 Dim a As Double = xs(k + 1) - q, b As Double = q - xs(k)
                                 Return (M(k) * a ^ 3 + M(k + 1) * b ^ 3) / (6 * h(k)) + (ys(k) / h(k) - M(k) * h(k) / 6) * a +
                                        (ys(k + 1) / h(k) - M(k + 1) * h(k) / 6) * b
                             End Function)
    End Function

    ' 径向基核. code 0..18: r, r^3, r^5, r^7, MQ, 逆MQ, 逆二次, Gauss, r^2lnr, r^4lnr, r^6lnr, (r^2+c^2)^1.5,
    ' Matern 1/2, 3/2, 5/2, Wendland C0, C2, C4, 1/(1+(r/c)^2)^2; c 为形状参数.
    Private Function RbfKernel_(ByVal code As Integer, ByVal r As Double, ByVal c As Double) As Double
        Dim u As Double = r / c
        Select Case code
            Case 0 : Return r
            Case 1 : Return r ^ 3
            Case 2 : Return r ^ 5
            Case 3 : Return r ^ 7
            Case 4 : Return Math.Sqrt(r * r + c * c)
            Case 5 : Return 1 / Math.Sqrt(r * r + c * c)
            Case 6 : Return 1 / (r * r + c * c)
            Case 7 : Return Math.Exp(-u * u)
            Case 8, 9, 10 : Return If(r = 0, 0, r ^ (2 * code - 14) * Math.Log(r))
            Case 11 : Return (r * r + c * c) ^ 1.5
            Case 12 : Return Math.Exp(-u)
            Case 13 : Return (1 + u) * Math.Exp(-u)
            Case 14 : Return (1 + u + u * u / 3) * Math.Exp(-u)
            Case 15 : Return Math.Max(0, 1 - u) ^ 2
            Case 16 : Return Math.Max(0, 1 - u) ^ 4 * (4 * u + 1)
            Case 17 : Return Math.Max(0, 1 - u) ^ 6 * (35 * u * u + 18 * u + 3)
            Case Else : Return 1 / (1 + u * u) ^ 2
        End Select
    End Function

    ' 局部核插值: 每个查询点取最近的 step 个数据点(距离按列加权 w), 核 + 常数/线性项, 解方程后求值; 返回一列.
    Private Function KernelInterp_(ByVal X0(,) As Double, ByVal Y0(,) As Double, ByVal X(,) As Double, ByVal [step] As Integer,
                                   ByVal kernel As Func(Of Double, Double), ByVal w() As Double) As Double(,)
        Dim N As Integer = X0.GetLength(0), d As Integer = X0.GetLength(1), Q As Integer = X.GetLength(0)
        Dim k As Integer = Math.Max(1, Math.Min([step], N)), i, j, l As Integer
        Dim p As Integer = If(k > d + 1, d + 1, 1)
        Dim ret(Q - 1, 0) As Double
        For qi As Integer = 0 To Q - 1
            Dim dist(N - 1) As Double, idx(N - 1) As Integer
            For i = 0 To N - 1
                idx(i) = i
                For l = 0 To d - 1
                    dist(i) += w(l) * (X0(i, l) - X(qi, l)) ^ 2
                Next
            Next
            Array.Sort(dist, idx)
            Dim A(k + p - 1, k + p - 1) As Double, b(k + p - 1) As Double
            For i = 0 To k - 1
                For j = 0 To k - 1
                    Dim r As Double = 0
                    For l = 0 To d - 1
                        r += w(l) * (X0(idx(i), l) - X0(idx(j), l)) ^ 2
                    Next
                    A(i, j) = kernel(Math.Sqrt(r))
                Next
                For j = 0 To p - 1
                    A(i, k + j) = If(j = 0, 1, Math.Sqrt(w(j - 1)) * (X0(idx(i), j - 1) - X(qi, j - 1)))
                    A(k + j, i) = A(i, k + j)
                Next
                b(i) = Y0(idx(i), 0)
            Next
            Dim s() As Double = PolyLeastSquares_(A, b)
            If s Is Nothing Then
                ret(qi, 0) = Double.NaN
            Else
                ret(qi, 0) = s(k)
                For i = 0 To k - 1
                    ret(qi, 0) += s(i) * kernel(Math.Sqrt(dist(i)))
                Next
            End If
        Next
        Return ret
    End Function

    ''' <summary>Radial basis function interpolation of Y0 (one value per row of X0) at the rows of X: kernel code n, shape c,
    ''' the nearest step points per query, column weights w. Returns one column.</summary>
    Public Function InterpolationRBF(ByVal X0(,) As Double, ByVal Y0(,) As Double, ByVal X(,) As Double, ByVal [step] As Integer,
                                     ByVal c As Double, ByVal n As Integer, ByVal w() As Double) As Double(,)
        Return KernelInterp_(X0, Y0, X, [step], Function(r) RbfKernel_(n, r, c), w)
    End Function

    ''' <summary>Radial spline interpolation of order n (0..5: linear r, cubic r^3, multiquadric (1+r^2)^c, thin plate,
    ''' quintic r^5, Gauss), c the scale (the exponent for n = 2); otherwise as InterpolationRBF.</summary>
    Public Function InterpolationWF(ByVal X0(,) As Double, ByVal Y0(,) As Double, ByVal X(,) As Double, ByVal [step] As Integer,
                                    ByVal c As Double, ByVal n As Integer, ByVal w() As Double) As Double(,)
        Dim codes() As Integer = {0, 1, -1, 8, 2, 7}
        Return KernelInterp_(X0, Y0, X, [step], Function(r) If(n = 2, (1 + r * r) ^ c, RbfKernel_(codes(n), r / c, 1)), w)
    End Function

#End Region

#Region "平滑与变换"

    ''' <summary>Smooths a grid n times. Type_ 0 Savitzky-Golay (quadratic on 5x5), 1 loess (tricube-weighted linear on
    ''' 5x5), 2 moving average of the 4-neighbour cross, 3 3x3 box average, 4 3x3 Gaussian, 5 3x3 moving median; the
    ''' windows are clipped at the edges.</summary>
    Public Function SmoothData(ByVal K(,) As Double, ByVal n As Integer, ByVal Type_ As Integer) As Double(,)
        Dim R As Integer = K.GetLength(0), C As Integer = K.GetLength(1)
        Dim cur(,) As Double = CType(K.Clone, Double(,))
        Dim h As Integer = If(Type_ <= 1, 2, 1)
        For pass As Integer = 1 To n
            Dim nxt(R - 1, C - 1) As Double
            For i As Integer = 0 To R - 1
                For j As Integer = 0 To C - 1
                    Dim i0 As Integer = Math.Max(0, i - h), i1 As Integer = Math.Min(R - 1, i + h)
                    Dim j0 As Integer = Math.Max(0, j - h), j1 As Integer = Math.Min(C - 1, j + h)
                    Dim vals As New List(Of Double), wts As New List(Of Double), rows As New List(Of Double())
                    For a As Integer = i0 To i1
                        For b As Integer = j0 To j1
                            Dim di As Integer = a - i, dj As Integer = b - j
                            If Type_ = 2 AndAlso di <> 0 AndAlso dj <> 0 Then Continue For
                            vals.Add(cur(a, b))
                            Dim t As New List(Of Double) From {1}
                            If Type_ <= 1 Then
                                If i1 > i0 Then t.Add(di)
                                If j1 > j0 Then t.Add(dj)
                                If Type_ = 0 Then
                                    If i1 - i0 >= 2 Then t.Add(di * di)
                                    If j1 - j0 >= 2 Then t.Add(dj * dj)
                                    If i1 > i0 AndAlso j1 > j0 Then t.Add(di * dj)
                                End If
                            End If
                            rows.Add(t.ToArray)
                            Select Case Type_
                                Case 1 : wts.Add((1 - (Math.Sqrt(di * di + dj * dj) / (Math.Sqrt(2) * (h + 1))) ^ 3) ^ 3)
                                Case 4 : wts.Add(Math.Exp(-(di * di + dj * dj) / 2))
                                Case Else : wts.Add(1)
                            End Select
                        Next
                    Next
                    If Type_ = 5 Then
                        vals.Sort()
                        Dim m As Integer = vals.Count
                        nxt(i, j) = If(m Mod 2 = 1, vals(m \ 2), (vals(m \ 2 - 1) + vals(m \ 2)) / 2)
                    ElseIf Type_ <= 1 Then
                        ' 加权最小二乘拟合, 取中心处的常数项
                        Dim M_(vals.Count - 1, rows(0).Length - 1) As Double, y(vals.Count - 1) As Double
                        For a As Integer = 0 To vals.Count - 1
                            Dim sw As Double = Math.Sqrt(wts(a))
                            For b As Integer = 0 To rows(0).Length - 1
                                M_(a, b) = rows(a)(b) * sw
                            Next
                            y(a) = vals(a) * sw
                        Next
                        Dim s() As Double = PolyLeastSquares_(M_, y)
                        nxt(i, j) = If(s Is Nothing, cur(i, j), s(0))
                    Else
                        Dim sv As Double = 0, sw As Double = 0
                        For a As Integer = 0 To vals.Count - 1
                            sv += vals(a) * wts(a) : sw += wts(a)
                        Next
                        nxt(i, j) = sv / sw
                    End If
                Next
            Next
            cur = nxt
        Next
        Return cur
    End Function

    ' 复数列: 1 列为实部, 2 列为实部与虚部; 长度 n, 不足补 0.
    Private Function ComplexColumn_(ByVal K(,) As Double, ByVal n As Integer) As Numerics.Complex()
        Dim z(n - 1) As Numerics.Complex
        For i As Integer = 0 To Math.Min(n, K.GetLength(0)) - 1
            z(i) = New Numerics.Complex(K(i, 0), If(K.GetLength(1) > 1, K(i, 1), 0))
        Next
        Return z
    End Function

    Private Function DftCore_(ByVal src(,) As Double, ByVal n As Integer, ByRef ret(,) As Double, ByVal sign As Integer) As Boolean
        If n < 1 Then Return False
        Dim z() As Numerics.Complex = ComplexColumn_(src, n)
        ret = New Double(n - 1, 1) {}
        For k As Integer = 0 To n - 1
            Dim s As Numerics.Complex = 0
            For j As Integer = 0 To n - 1
                s += z(j) * Numerics.Complex.FromPolarCoordinates(1, sign * 2 * Math.PI * ((CLng(j) * k) Mod n) / n)
            Next
            If sign > 0 Then s /= n
            ret(k, 0) = s.Real : ret(k, 1) = s.Imaginary
        Next
        Return True
    End Function

    ''' <summary>n-point DFT X(k) = sum x(j) e^(-2 pi i jk/n) of a 1- or 2-column (real, imag) matrix, zero-padded or cut
    ''' to n; result n x 2. False when n is 0.</summary>
    Public Function Math_Matrix_DFT(ByVal K(,) As Double, ByVal n As Integer, ByRef ret(,) As Double) As Boolean
        Return DftCore_(K, n, ret, -1)
    End Function

    ''' <summary>Inverse of Math_Matrix_DFT (1/n scaled).</summary>
    Public Function Math_Matrix_IDFT(ByVal K(,) As Double, ByVal n As Integer, ByRef ret(,) As Double) As Boolean
        Return DftCore_(K, n, ret, 1)
    End Function

    ''' <summary>Linear convolution of two complex columns (n x 2 and m x 2); result (n+m-1) x 2.</summary>
    Public Function Convolution(ByVal a(,) As Double, ByVal b(,) As Double) As Double(,)
        Dim x() As Numerics.Complex = ComplexColumn_(a, a.GetLength(0)), y() As Numerics.Complex = ComplexColumn_(b, b.GetLength(0))
        Dim r(x.Length + y.Length - 2, 1) As Double
        For i As Integer = 0 To x.Length - 1
            For j As Integer = 0 To y.Length - 1
                Dim p As Numerics.Complex = x(i) * y(j)
                r(i + j, 0) += p.Real : r(i + j, 1) += p.Imaginary
            Next
        Next
        Return r
    End Function

    ' Daubechies 低通滤波器: |Type_| <= 1 Haar, 2 db2 (4 系数), >= 3 db3 (6 系数).
    Private Function WaveFilter_(ByVal Type_ As Integer) As Double()
        Dim t As Integer = Math.Abs(Type_), s2 As Double = Math.Sqrt(2)
        If t <= 1 Then Return {1 / s2, 1 / s2}
        If t = 2 Then
            Dim s3 As Double = Math.Sqrt(3)
            Return {(1 + s3) / (4 * s2), (3 + s3) / (4 * s2), (3 - s3) / (4 * s2), (1 - s3) / (4 * s2)}
        End If
        Dim a As Double = Math.Sqrt(10), b As Double = Math.Sqrt(5 + 2 * Math.Sqrt(10))
        Return New Double() {1 + a + b, 5 + a + 3 * b, 10 - 2 * a + 2 * b, 10 - 2 * a - 2 * b, 5 + a - 3 * b, 1 + a - b}.Select(Function(v) v * s2 / 32).ToArray
    End Function

    ' 一层周期小波分解; 奇数长度时重复最后一个点.
    Private Sub WaveStep_(ByVal x() As Double, ByVal h() As Double, ByRef a() As Double, ByRef d() As Double)
        If x.Length Mod 2 = 1 Then x = x.Concat({x(x.Length - 1)}).ToArray
        Dim n As Integer = x.Length, L As Integer = h.Length
        a = New Double(n \ 2 - 1) {} : d = New Double(n \ 2 - 1) {}
        For i As Integer = 0 To n \ 2 - 1
            For k As Integer = 0 To L - 1
                Dim v As Double = x((2 * i + k) Mod n)
                a(i) += h(k) * v
                d(i) += If(k Mod 2 = 0, 1, -1) * h(L - 1 - k) * v
            Next
        Next
    End Sub

    Private Function WaveInv_(ByVal a() As Double, ByVal d() As Double, ByVal h() As Double) As Double()
        Dim n As Integer = 2 * a.Length, L As Integer = h.Length
        Dim x(n - 1) As Double
        For i As Integer = 0 To a.Length - 1
            For k As Integer = 0 To L - 1
                x((2 * i + k) Mod n) += h(k) * a(i) + If(k Mod 2 = 0, 1, -1) * h(L - 1 - k) * d(i)
            Next
        Next
        Return x
    End Function

    Private Function WaveRow_(ByVal v() As Double) As Double(,)
        Dim r(0, v.Length - 1) As Double
        For i As Integer = 0 To v.Length - 1
            r(0, i) = v(i)
        Next
        Return r
    End Function

    ''' <summary>j_n-level periodic wavelet decomposition of X: the last approximation in LL0 and the last detail in HL0
    ''' (rows). False when j_n is under 1 or the signal becomes shorter than 2.</summary>
    Public Function WaveletTransformOneDimensional(ByVal X() As Double, ByVal j_n As Integer, ByVal Type_ As Integer, ByRef LL0(,) As Double, ByRef HL0(,) As Double) As Boolean
        If j_n < 1 Then Return False
        Dim h() As Double = WaveFilter_(Type_), a() As Double = X, d() As Double = Nothing
        For lv As Integer = 1 To j_n
            If a.Length < 2 Then Return False
            WaveStep_(a, h, a, d)
        Next
        LL0 = WaveRow_(a) : HL0 = WaveRow_(d)
        Return True
    End Function

    ''' <summary>One-level inverse of WaveletTransformOneDimensional; a row of twice the length.</summary>
    Public Function WaveletTransformOneDimensional_Inv(ByVal a() As Double, ByVal b() As Double, ByVal Type_ As Integer) As Double(,)
        Return WaveRow_(WaveInv_(a, b, WaveFilter_(Type_)))
    End Function

    ' 对矩阵的每行(byRows)或每列作一层分解/重构.
    Private Function WaveLines_(ByVal S(,) As Double, ByVal byRows As Boolean, ByVal h() As Double, ByRef D(,) As Double) As Double(,)
        Dim lines As Integer = S.GetLength(If(byRows, 0, 1)), len As Integer = S.GetLength(If(byRows, 1, 0))
        Dim lo(,) As Double = Nothing
        For t As Integer = 0 To lines - 1
            Dim v(len - 1) As Double, a() As Double = Nothing, dd() As Double = Nothing
            For i As Integer = 0 To len - 1
                v(i) = If(byRows, S(t, i), S(i, t))
            Next
            WaveStep_(v, h, a, dd)
            If lo Is Nothing Then
                lo = If(byRows, New Double(lines - 1, a.Length - 1) {}, New Double(a.Length - 1, lines - 1) {})
                D = CType(lo.Clone, Double(,))
            End If
            For i As Integer = 0 To a.Length - 1
                If byRows Then lo(t, i) = a(i) : D(t, i) = dd(i) Else lo(i, t) = a(i) : D(i, t) = dd(i)
            Next
        Next
        Return lo
    End Function

    Private Function WaveLinesInv_(ByVal S(,) As Double, ByVal D(,) As Double, ByVal byRows As Boolean, ByVal h() As Double) As Double(,)
        Dim lines As Integer = S.GetLength(If(byRows, 0, 1)), len As Integer = S.GetLength(If(byRows, 1, 0))
        Dim r(,) As Double = If(byRows, New Double(lines - 1, 2 * len - 1) {}, New Double(2 * len - 1, lines - 1) {})
        For t As Integer = 0 To lines - 1
            Dim a(len - 1) As Double, dd(len - 1) As Double
            For i As Integer = 0 To len - 1
                a(i) = If(byRows, S(t, i), S(i, t)) : dd(i) = If(byRows, D(t, i), D(i, t))
            Next
            Dim x() As Double = WaveInv_(a, dd, h)
            For i As Integer = 0 To x.Length - 1
                If byRows Then r(t, i) = x(i) Else r(i, t) = x(i)
            Next
        Next
        Return r
    End Function

    ''' <summary>j_n-level 2-D wavelet decomposition (rows, then columns): LL0 approximation, UL0 row-low/column-high,
    ''' HL0 row-high/column-low, HH0 both high. False when j_n is under 1 or a side becomes shorter than 2.</summary>
    Public Function WaveletTransformTwoDimensional(ByVal A(,) As Double, ByVal j_n As Integer, ByVal Type_ As Integer, ByRef LL0(,) As Double,
                                                   ByRef UL0(,) As Double, ByRef HL0(,) As Double, ByRef HH0(,) As Double) As Boolean
        If j_n < 1 Then Return False
        Dim h() As Double = WaveFilter_(Type_), L(,) As Double = A
        For lv As Integer = 1 To j_n
            If L.GetLength(0) < 2 Or L.GetLength(1) < 2 Then Return False
            Dim Hi(,) As Double = Nothing
            Dim Lo(,) As Double = WaveLines_(L, True, h, Hi)
            L = WaveLines_(Lo, False, h, UL0)
            HL0 = WaveLines_(Hi, False, h, HH0)
        Next
        LL0 = L
        Return True
    End Function

    ''' <summary>One-level inverse of WaveletTransformTwoDimensional from LL, LH (=UL0), HL and HH.</summary>
    Public Function WaveletTransformTwoDimensional_Inv(ByVal LL(,) As Double, ByVal LH(,) As Double, ByVal HL(,) As Double, ByVal HH(,) As Double, ByVal Type_ As Integer) As Double(,)
        Dim h() As Double = WaveFilter_(Type_)
        Return WaveLinesInv_(WaveLinesInv_(LL, LH, False, h), WaveLinesInv_(HL, HH, False, h), True, h)
    End Function

#End Region

End Class
