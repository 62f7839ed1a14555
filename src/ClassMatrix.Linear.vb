' 线性代数: 乘法、分解、求逆、解方程、特征值与奇异值
Partial Public Class ClassMatrix

#Region "共用的内部例程"
    Private Const Eps As Double = 2.2204460492503131E-16

    Private Shared Function MMul(ByVal A(,) As Double, ByVal B(,) As Double) As Double(,)
        Dim m As Integer = A.GetLength(0), p As Integer = A.GetLength(1), n As Integer = B.GetLength(1)
        Dim C(m - 1, n - 1) As Double
        For i As Integer = 0 To m - 1
            For k As Integer = 0 To p - 1
                Dim av As Double = A(i, k)
                If av <> 0 Then
                    For j As Integer = 0 To n - 1
                        C(i, j) += av * B(k, j)
                    Next
                End If
            Next
        Next
        Return C
    End Function

    Private Shared Function MT(ByVal A(,) As Double) As Double(,)
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1)
        Dim C(n - 1, m - 1) As Double
        For i As Integer = 0 To m - 1
            For j As Integer = 0 To n - 1
                C(j, i) = A(i, j)
            Next
        Next
        Return C
    End Function

    Private Shared Function MEye(ByVal n As Integer) As Double(,)
        Dim C(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            C(i, i) = 1
        Next
        Return C
    End Function

    Private Shared Function MaxAbs(ByVal A(,) As Double) As Double
        Dim s As Double = 0
        For Each v As Double In A
            If Math.Abs(v) > s Then s = Math.Abs(v)
        Next
        Return s
    End Function

    Private Shared Function AllFinite(ByVal A(,) As Double) As Boolean
        For Each v As Double In A
            If Double.IsNaN(v) Or Double.IsInfinity(v) Then Return False
        Next
        Return True
    End Function

    Private Shared Function IsSym(ByVal A(,) As Double) As Boolean
        Dim n As Integer = A.GetLength(0)
        If A.GetLength(1) <> n Then Return False
        Dim tol As Double = 1.0E-10 * Math.Max(1, MaxAbs(A))
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To i - 1
                If Math.Abs(A(i, j) - A(j, i)) > tol Then Return False
            Next
        Next
        Return True
    End Function

    Private Shared Function RoundTo(ByVal A(,) As Double, ByVal digits As Integer) As Double(,)
        digits = Math.Max(0, Math.Min(15, digits))
        Dim C(,) As Double = A.Clone
        For i As Integer = 0 To C.GetLength(0) - 1
            For j As Integer = 0 To C.GetLength(1) - 1
                C(i, j) = Math.Round(C(i, j), digits)
                If C(i, j) = 0 Then C(i, j) = 0 ' 去掉 -0
            Next
        Next
        Return C
    End Function

    ' 全主元 LU 分解 (就地): P A Q = LU (pc 为 Nothing 时只选列主元), 主元 <= tol (缺省为相对值) 时返回 False
    Private Shared Function LuFull(ByVal a(,) As Double, ByVal pr() As Integer, ByVal pc() As Integer, ByRef sign As Integer, Optional ByVal tol As Double = -1) As Boolean
        Dim n As Integer = a.GetLength(0)
        If tol < 0 Then tol = MaxAbs(a) * n * Eps * 10
        sign = 1
        For i As Integer = 0 To n - 1
            pr(i) = i
            If pc IsNot Nothing Then pc(i) = i
        Next
        For k As Integer = 0 To n - 1
            Dim p As Integer = k, q As Integer = k
            For i As Integer = k To n - 1
                For j As Integer = k To If(pc Is Nothing, k, n - 1)
                    If Math.Abs(a(i, j)) > Math.Abs(a(p, q)) Then p = i : q = j
                Next
            Next
            If Math.Abs(a(p, q)) <= tol OrElse a(p, q) = 0 Then Return False
            If p <> k Then
                SwapRows(a, k, p)
                Dim ti As Integer = pr(k) : pr(k) = pr(p) : pr(p) = ti
                sign = -sign
            End If
            If q <> k Then
                For i As Integer = 0 To n - 1
                    Dim t As Double = a(i, k) : a(i, k) = a(i, q) : a(i, q) = t
                Next
                Dim ti As Integer = pc(k) : pc(k) = pc(q) : pc(q) = ti
                sign = -sign
            End If
            LuStep(a, k)
        Next
        Return True
    End Function

    Private Shared Sub SwapRows(ByVal a(,) As Double, ByVal k As Integer, ByVal p As Integer)
        For j As Integer = 0 To a.GetLength(1) - 1
            Dim t As Double = a(k, j) : a(k, j) = a(p, j) : a(p, j) = t
        Next
    End Sub

    ' 以 a(k,k) 为主元消去第 k 列之下, 乘数存入 L 部分
    Private Shared Sub LuStep(ByVal a(,) As Double, ByVal k As Integer)
        Dim n As Integer = a.GetLength(0)
        For i As Integer = k + 1 To n - 1
            a(i, k) /= a(k, k)
            For j As Integer = k + 1 To n - 1
                a(i, j) -= a(i, k) * a(k, j)
            Next
        Next
    End Sub

    ' 用列主元 LuFull 的结果解 A X = B
    Private Shared Function LuSolve(ByVal lu(,) As Double, ByVal piv() As Integer, ByVal B(,) As Double) As Double(,)
        Dim n As Integer = lu.GetLength(0), p As Integer = B.GetLength(1)
        Dim X(n - 1, p - 1) As Double
        For c As Integer = 0 To p - 1
            For i As Integer = 0 To n - 1
                Dim s As Double = B(piv(i), c)
                For j As Integer = 0 To i - 1
                    s -= lu(i, j) * X(j, c)
                Next
                X(i, c) = s
            Next
        Next
        Return BackSub(lu, X, n)
    End Function

    ' 上三角 R 的回代: 解 R(0..n-1) X = Y
    Private Shared Function BackSub(ByVal R(,) As Double, ByVal Y(,) As Double, ByVal n As Integer) As Double(,)
        Dim p As Integer = Y.GetLength(1), X(n - 1, p - 1) As Double
        For c As Integer = 0 To p - 1
            For i As Integer = n - 1 To 0 Step -1
                Dim s As Double = Y(i, c)
                For j As Integer = i + 1 To n - 1
                    s -= R(i, j) * X(j, c)
                Next
                X(i, c) = s / R(i, i)
            Next
        Next
        Return X
    End Function

    ' 解方阵方程 A X = B, 奇异返回 Nothing
    Private Shared Function Solve(ByVal A(,) As Double, ByVal B(,) As Double) As Double(,)
        Dim lu(,) As Double = A.Clone, piv(A.GetLength(0) - 1) As Integer, sg As Integer
        If Not LuFull(lu, piv, Nothing, sg) Then Return Nothing
        Return LuSolve(lu, piv, B)
    End Function

    ' 无选主元的 Doolittle 分解 (L 单位下三角); crout=True 时改为 U 单位上三角
    Private Shared Function LuPlain(ByVal A(,) As Double, ByRef L(,) As Double, ByRef U(,) As Double, ByVal crout As Boolean) As Boolean
        Dim n As Integer = A.GetLength(0)
        Dim w(,) As Double = A.Clone
        Dim tol As Double = MaxAbs(A) * n * Eps * 10
        For k As Integer = 0 To n - 1
            If Math.Abs(w(k, k)) <= tol OrElse w(k, k) = 0 Then Return False
            LuStep(w, k)
        Next
        SplitLU(w, L, U, crout)
        Return True
    End Function

    ' 把紧凑存放的 LU 拆成 L 与 U
    Private Shared Sub SplitLU(ByVal a(,) As Double, ByRef L(,) As Double, ByRef U(,) As Double, ByVal crout As Boolean)
        Dim n As Integer = a.GetLength(0)
        L = New Double(n - 1, n - 1) {} : U = New Double(n - 1, n - 1) {}
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                If j < i Then
                    L(i, j) = a(i, j)
                Else
                    U(i, j) = a(i, j)
                End If
            Next
            L(i, i) = 1
        Next
        If crout Then
            For i As Integer = 0 To n - 1
                Dim d As Double = U(i, i)
                For j As Integer = i To n - 1
                    L(j, i) *= d
                    U(i, j) /= d
                Next
            Next
        End If
    End Sub

    Private Shared Function PermMatrix(ByVal p() As Integer, ByVal rows As Boolean) As Double(,)
        Dim n As Integer = p.Length
        Dim P1(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            If rows Then P1(i, p(i)) = 1 Else P1(p(i), i) = 1
        Next
        Return P1
    End Function

    ' Householder QR: A(m×n) = Q(m×m) R(m×n)
    Private Shared Sub HouseQR(ByVal A(,) As Double, ByRef Q(,) As Double, ByRef R(,) As Double)
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1)
        R = A.Clone : Q = MEye(m)
        For k As Integer = 0 To Math.Min(m - 1, n) - 1
            Dim v() As Double = Nothing, vv As Double
            If Not HouseVec(R, k, k, v, vv) Then Continue For
            House(R, v, 0, k, m - 1, 0, n - 1, vv, True)
            House(Q, v, 0, k, m - 1, 0, m - 1, vv, False)
            For i As Integer = k + 1 To m - 1
                R(i, k) = 0
            Next
        Next
    End Sub

    ' 单边 Jacobi 奇异值分解: A = U diag(s) V^T, U(m×k), V(n×k), k = min(m,n), s 降序
    Private Shared Function SvdCore(ByVal A(,) As Double, ByRef U(,) As Double, ByRef s() As Double, ByRef V(,) As Double) As Boolean
        If Not AllFinite(A) Then Return False
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1)
        If m < n Then
            If Not SvdCore(MT(A), V, s, U) Then Return False
            Return True
        End If
        Dim W(,) As Double = A.Clone, Vt(,) As Double = MEye(n)
        Dim sweep As Integer, rotated As Boolean = True, tiny As Double = A.Cast(Of Double).Sum(Function(y) y * y) * (m * Eps) ^ 2
        Do While rotated
            rotated = False
            sweep += 1
            If sweep > 80 Then Return False
            For p As Integer = 0 To n - 2
                For q As Integer = p + 1 To n - 1
                    Dim al As Double = 0, be As Double = 0, ga As Double = 0
                    For i As Integer = 0 To m - 1
                        al += W(i, p) * W(i, p) : be += W(i, q) * W(i, q) : ga += W(i, p) * W(i, q)
                    Next
                    ' 一列的范数相对整个矩阵可忽略(已塌缩)时也算正交
                    If Math.Abs(ga) <= Eps * Math.Sqrt(al * be) OrElse ga = 0 OrElse Math.Min(al, be) <= tiny Then Continue For
                    rotated = True
                    Dim z As Double = (be - al) / (2 * ga)
                    Dim t As Double = Math.Sign(z) / (Math.Abs(z) + Math.Sqrt(1 + z * z))
                    If z = 0 Then t = 1
                    Dim c As Double = 1 / Math.Sqrt(1 + t * t), sn As Double = c * t
                    Rotate(W, p, q, c, sn, True)
                    Rotate(Vt, p, q, c, sn, True)
                Next
            Next
        Loop
        Dim sv(n - 1) As Double, idx(n - 1) As Integer
        For j As Integer = 0 To n - 1
            Dim t As Double = 0
            For i As Integer = 0 To m - 1
                t += W(i, j) * W(i, j)
            Next
            sv(j) = Math.Sqrt(t) : idx(j) = j
        Next
        Array.Sort(idx, Function(x, y) sv(y).CompareTo(sv(x)))
        U = New Double(m - 1, n - 1) {} : V = New Double(n - 1, n - 1) {} : s = New Double(n - 1) {}
        For k As Integer = 0 To n - 1
            Dim j As Integer = idx(k)
            s(k) = sv(j)
            For i As Integer = 0 To n - 1
                V(i, k) = Vt(i, j)
            Next
            If sv(j) > 0 Then
                For i As Integer = 0 To m - 1
                    U(i, k) = W(i, j) / sv(j)
                Next
            End If
        Next
        Return True
    End Function

    Private Shared Function DefaultTol(ByVal A(,) As Double, ByVal s() As Double) As Double
        Return Math.Max(A.GetLength(0), A.GetLength(1)) * If(s.Length > 0, s(0), 0) * Eps * 4
    End Function

    ' 以 Q 的前 cnt 列(正交单位)为基础, 用 Gram-Schmidt 补成 m×m 正交阵
    Private Shared Function Complete(ByVal Q(,) As Double, ByVal cnt As Integer, ByVal m As Integer) As Double(,)
        Dim R(m - 1, m - 1) As Double
        For j As Integer = 0 To cnt - 1
            For i As Integer = 0 To m - 1
                R(i, j) = Q(i, j)
            Next
        Next
        Dim e As Integer = 0
        For j As Integer = cnt To m - 1
            Do
                Dim v(m - 1) As Double
                v(e) = 1 : e += 1
                For pass As Integer = 1 To 2
                    For c As Integer = 0 To j - 1
                        Dim d As Double = 0
                        For i As Integer = 0 To m - 1
                            d += R(i, c) * v(i)
                        Next
                        For i As Integer = 0 To m - 1
                            v(i) -= d * R(i, c)
                        Next
                    Next
                Next
                Dim nv As Double = Math.Sqrt(v.Sum(Function(x) x * x))
                If nv > 1.0E-8 Then
                    For i As Integer = 0 To m - 1
                        R(i, j) = v(i) / nv
                    Next
                    Exit Do
                End If
            Loop
        Next
        Return R
    End Function

    ' 伪逆: V diag(1/s) U^T, 小于 tol 的奇异值视为 0 (tol<=0 用默认值)
    Private Shared Function PinvCore(ByVal A(,) As Double, ByVal tol As Double) As Double(,)
        Dim U(,) As Double = Nothing, s() As Double = Nothing, V(,) As Double = Nothing
        If Not SvdCore(A, U, s, V) Then Return Nothing
        If tol <= 0 Then tol = DefaultTol(A, s)
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1)
        Dim P(n - 1, m - 1) As Double
        For k As Integer = 0 To s.Length - 1
            If s(k) > tol Then
                For i As Integer = 0 To n - 1
                    For j As Integer = 0 To m - 1
                        P(i, j) += V(i, k) * U(j, k) / s(k)
                    Next
                Next
            End If
        Next
        Return P
    End Function

    ' 平面旋转 x' = c x - s y, y' = s x + c y: cols 时作用于 a 的第 p、q 列, 否则第 p、q 行
    Private Shared Sub Rotate(ByVal a(,) As Double, ByVal p As Integer, ByVal q As Integer, ByVal c As Double, ByVal s As Double, ByVal cols As Boolean)
        For k As Integer = 0 To a.GetLength(If(cols, 0, 1)) - 1
            If cols Then
                Dim x As Double = a(k, p), y As Double = a(k, q)
                a(k, p) = c * x - s * y : a(k, q) = s * x + c * y
            Else
                Dim x As Double = a(p, k), y As Double = a(q, k)
                a(p, k) = c * x - s * y : a(q, k) = s * x + c * y
            End If
        Next
    End Sub

    ' 对称矩阵循环 Jacobi 法: 特征值 d 升序, V 的列为对应特征向量
    Private Shared Function JacobiEig(ByVal A(,) As Double, ByRef d() As Double, ByRef V(,) As Double) As Boolean
        Dim n As Integer = A.GetLength(0)
        Dim w(,) As Double = A.Clone, Qm(,) As Double = MEye(n)
        For sweep As Integer = 1 To 100
            Dim off As Double = 0, tot As Double = 0
            For i As Integer = 0 To n - 1
                For j As Integer = 0 To n - 1
                    If i <> j Then off += w(i, j) * w(i, j)
                    tot += w(i, j) * w(i, j)
                Next
            Next
            If off <= Eps * Eps * tot OrElse off = 0 Then
                Dim ds(n - 1) As Double, idx(n - 1) As Integer
                For i As Integer = 0 To n - 1
                    ds(i) = w(i, i) : idx(i) = i
                Next
                Array.Sort(idx, Function(x, y) ds(x).CompareTo(ds(y)))
                d = New Double(n - 1) {} : V = New Double(n - 1, n - 1) {}
                For k As Integer = 0 To n - 1
                    d(k) = ds(idx(k))
                    For i As Integer = 0 To n - 1
                        V(i, k) = Qm(i, idx(k))
                    Next
                Next
                Return True
            End If
            For p As Integer = 0 To n - 2
                For q As Integer = p + 1 To n - 1
                    If w(p, q) = 0 Then Continue For
                    Dim th As Double = (w(q, q) - w(p, p)) / (2 * w(p, q))
                    Dim t As Double = If(th >= 0, 1, -1) / (Math.Abs(th) + Math.Sqrt(1 + th * th))
                    Dim c As Double = 1 / Math.Sqrt(1 + t * t), s As Double = t * c
                    Rotate(w, p, q, c, s, True)
                    Rotate(w, p, q, c, s, False)
                    Rotate(Qm, p, q, c, s, True)
                Next
            Next
        Next
        Return False
    End Function

    ' Householder 相似变换化为上 Hessenberg 形 (对称阵得到三对角阵)
    Private Shared Function HessCore(ByVal A(,) As Double) As Double(,)
        Dim n As Integer = A.GetLength(0)
        Dim h(,) As Double = A.Clone
        For k As Integer = 0 To n - 3
            Dim v() As Double = Nothing, vv As Double
            If Not HouseVec(h, k, k + 1, v, vv) Then Continue For
            House(h, v, 0, k + 1, n - 1, 0, n - 1, vv, True)
            House(h, v, 0, k + 1, n - 1, 0, n - 1, vv, False)
            For i As Integer = k + 2 To n - 1
                h(i, k) = 0
            Next
        Next
        Return h
    End Function

    ' 对长为 2 或 3 的向量 x 求 Householder 向量, 并作用在 h 的行 r0.. 与列 r0.. 上
    Private Shared Sub Reflect(ByVal h(,) As Double, ByVal x() As Double, ByVal r0 As Integer, ByVal colFrom As Integer, ByVal rowTo As Integer)
        Dim n As Integer = h.GetLength(0), L As Integer = x.Length
        Dim s As Double = Math.Sqrt(x.Sum(Function(t) t * t))
        If s = 0 Then Exit Sub
        Dim v() As Double = x.Clone
        v(0) += If(x(0) >= 0, s, -s)
        Dim vv As Double = v.Sum(Function(t) t * t)
        House(h, v, r0, r0, r0 + L - 1, colFrom, n - 1, vv, True)
        House(h, v, r0, r0, r0 + L - 1, 0, rowTo, vv, False)
    End Sub

    ' a 的第 col 列 lo 行以下的 Householder 向量 v (长 = 行数), vv = v·v; 无需反射时返回 False
    Private Shared Function HouseVec(ByVal a(,) As Double, ByVal col As Integer, ByVal lo As Integer, ByRef v() As Double, ByRef vv As Double) As Boolean
        Dim m As Integer = a.GetLength(0), s As Double = 0
        v = New Double(m - 1) {}
        For i As Integer = lo To m - 1
            v(i) = a(i, col) : s += v(i) * v(i)
        Next
        s = Math.Sqrt(s)
        If s = 0 Then Return False
        v(lo) -= If(v(lo) > 0, -s, s)
        vv = 0
        For i As Integer = lo To m - 1
            vv += v(i) * v(i)
        Next
        Return vv <> 0
    End Function

    ' left 时行 lo..hi 左乘 I - 2vv^T/vv (列 t0..t1), 否则列 lo..hi 右乘 (行 t0..t1); v(i - off) 对应第 i 行/列
    Private Shared Sub House(ByVal a(,) As Double, ByVal v() As Double, ByVal off As Integer, ByVal lo As Integer, ByVal hi As Integer, ByVal t0 As Integer, ByVal t1 As Integer, ByVal vv As Double, ByVal left As Boolean)
        For t As Integer = t0 To t1
            Dim d As Double = 0
            For i As Integer = lo To hi
                d += v(i - off) * If(left, a(i, t), a(t, i))
            Next
            d = 2 * d / vv
            For i As Integer = lo To hi
                If left Then a(i, t) -= d * v(i - off) Else a(t, i) -= d * v(i - off)
            Next
        Next
    End Sub

    ' Francis 双位移 QR: 把 Hessenberg 阵 h 就地化为实 Schur 形, wr/wi 为特征值实部/虚部
    Private Shared Function FrancisQR(ByVal h(,) As Double, ByVal maxIter As Integer, ByVal wr() As Double, ByVal wi() As Double) As Boolean
        Dim n As Integer = h.GetLength(0)
        Dim u As Integer = n - 1, its As Integer = 0
        Do While u >= 0
            Dim l As Integer = u
            Do While l > 0
                Dim sc As Double = Math.Abs(h(l - 1, l - 1)) + Math.Abs(h(l, l))
                If sc = 0 Then sc = MaxAbs(h)
                If Math.Abs(h(l, l - 1)) <= Eps * sc Then h(l, l - 1) = 0 : Exit Do
                l -= 1
            Loop
            If l = u Then
                wr(u) = h(u, u) : wi(u) = 0 : u -= 1 : its = 0
            ElseIf l = u - 1 Then
                Dim a As Double = h(u - 1, u - 1), b As Double = h(u - 1, u), c As Double = h(u, u - 1), d As Double = h(u, u)
                Dim p As Double = (a - d) / 2, disc As Double = p * p + b * c
                If disc >= 0 Then
                    Dim lam As Double = (a + d) / 2 + If(p >= 0, 1, -1) * Math.Sqrt(disc)
                    ' 实特征值: 用旋转把 2×2 块化为上三角
                    Dim x As Double = b, y As Double = lam - a
                    If Math.Abs(lam - d) + Math.Abs(c) > Math.Abs(x) + Math.Abs(y) Then x = lam - d : y = c
                    Dim r As Double = Math.Sqrt(x * x + y * y)
                    If r > 0 Then
                        Dim cs As Double = x / r, sn As Double = y / r
                        Rotate(h, u - 1, u, cs, -sn, False)
                        Rotate(h, u - 1, u, cs, -sn, True)
                        h(u, u - 1) = 0
                    End If
                    wr(u - 1) = h(u - 1, u - 1) : wr(u) = h(u, u) : wi(u - 1) = 0 : wi(u) = 0
                Else
                    wr(u - 1) = (a + d) / 2 : wr(u) = wr(u - 1)
                    wi(u - 1) = Math.Sqrt(-disc) : wi(u) = -wi(u - 1)
                End If
                u -= 2 : its = 0
            Else
                its += 1
                If its > maxIter Then Return False
                Dim s As Double, t As Double
                If its Mod 10 = 0 Then
                    Dim w As Double = Math.Abs(h(u, u - 1)) + Math.Abs(h(u - 1, u - 2))
                    s = 1.5 * w : t = w * w
                Else
                    s = h(u - 1, u - 1) + h(u, u)
                    t = h(u - 1, u - 1) * h(u, u) - h(u - 1, u) * h(u, u - 1)
                End If
                Dim x As Double = h(l, l) * h(l, l) + h(l, l + 1) * h(l + 1, l) - s * h(l, l) + t
                Dim y As Double = h(l + 1, l) * (h(l, l) + h(l + 1, l + 1) - s)
                Dim z As Double = h(l + 1, l) * h(l + 2, l + 1)
                For k As Integer = l To u - 2
                    Reflect(h, New Double() {x, y, z}, k, Math.Max(l, k - 1), Math.Min(k + 3, u))
                    If k > l Then h(k + 1, k - 1) = 0 : h(k + 2, k - 1) = 0
                    x = h(k + 1, k) : y = h(k + 2, k)
                    If k < u - 2 Then z = h(k + 3, k)
                Next
                Reflect(h, New Double() {x, y}, u - 1, u - 2, u)
                h(u, u - 2) = 0
            End If
        Loop
        Return True
    End Function

    ' 行最简形求解 [A|B]: 返回特解(自由变量取 0)及零空间基; 无解返回 Nothing
    Private Shared Function GaussCore(ByVal A(,) As Double, ByVal B(,) As Double, ByVal tol As Double, ByRef basis(,) As Double) As Double(,)
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1), p As Integer = B.GetLength(1)
        Dim w(,) As Double = HCat(A, B)
        Dim pivCol As New List(Of Integer), r As Integer = 0
        For c As Integer = 0 To n - 1
            If r >= m Then Exit For
            Dim pr As Integer = r
            For i As Integer = r + 1 To m - 1
                If Math.Abs(w(i, c)) > Math.Abs(w(pr, c)) Then pr = i
            Next
            If Math.Abs(w(pr, c)) <= tol Then Continue For
            SwapRows(w, r, pr)
            Dim pv As Double = w(r, c)
            For j As Integer = 0 To n + p - 1
                w(r, j) /= pv
            Next
            For i As Integer = 0 To m - 1
                If i <> r AndAlso w(i, c) <> 0 Then
                    Dim f As Double = w(i, c)
                    For j As Integer = 0 To n + p - 1
                        w(i, j) -= f * w(r, j)
                    Next
                End If
            Next
            pivCol.Add(c) : r += 1
        Next
        For i As Integer = r To m - 1
            For j As Integer = 0 To p - 1
                If Math.Abs(w(i, n + j)) > tol Then Return Nothing
            Next
        Next
        Dim X(n - 1, p - 1) As Double
        For k As Integer = 0 To r - 1
            For j As Integer = 0 To p - 1
                X(pivCol(k), j) = w(k, n + j)
            Next
        Next
        Dim free As New List(Of Integer)
        For c As Integer = 0 To n - 1
            If Not pivCol.Contains(c) Then free.Add(c)
        Next
        basis = New Double(n - 1, Math.Max(free.Count, 1) - 1) {}
        For f As Integer = 0 To free.Count - 1
            basis(free(f), f) = 1
            For k As Integer = 0 To r - 1
                basis(pivCol(k), f) = -w(k, free(f))
            Next
        Next
        If free.Count = 0 Then basis = Nothing
        Return X
    End Function

    ' 左右拼接 [A|B]
    Private Shared Function HCat(ByVal A(,) As Double, ByVal B(,) As Double) As Double(,)
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1), p As Integer = B.GetLength(1)
        Dim w(m - 1, n + p - 1) As Double
        For i As Integer = 0 To m - 1
            For j As Integer = 0 To n - 1
                w(i, j) = A(i, j)
            Next
            For j As Integer = 0 To p - 1
                w(i, n + j) = B(i, j)
            Next
        Next
        Return w
    End Function

    ' 用 Cholesky 分解 A = L L^T, 不正定返回 Nothing
    Private Shared Function CholCore(ByVal A(,) As Double) As Double(,)
        Dim n As Integer = A.GetLength(0)
        Dim L(n - 1, n - 1) As Double
        For j As Integer = 0 To n - 1
            Dim s As Double = A(j, j)
            For k As Integer = 0 To j - 1
                s -= L(j, k) * L(j, k)
            Next
            If s <= Math.Abs(A(j, j)) * Eps * n * 4 OrElse s <= 0 Then Return Nothing
            L(j, j) = Math.Sqrt(s)
            For i As Integer = j + 1 To n - 1
                Dim t As Double = A(i, j)
                For k As Integer = 0 To j - 1
                    t -= L(i, k) * L(j, k)
                Next
                L(i, j) = t / L(j, j)
            Next
        Next
        Return L
    End Function

    Private Shared Function DetCore(ByVal A(,) As Double, ByVal full As Boolean) As Double
        Dim n As Integer = A.GetLength(0), w(,) As Double = A.Clone, sg As Integer
        Dim p1(n - 1) As Integer, p2(n - 1) As Integer
        If Not LuFull(w, p1, If(full, p2, Nothing), sg) Then Return 0
        Dim d As Double = sg
        For i As Integer = 0 To n - 1
            d *= w(i, i)
        Next
        Return d
    End Function
#End Region

#Region "基本运算"
    ''' <summary>矩阵乘法 re = A·B, m 为 B 的行数; 维数不合返回 False</summary>
    Public Function Math_Matrix_Mul(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Boolean
        If A.GetLength(1) <> m Or B.GetLength(0) <> m Then Return False
        re = MMul(A, B)
        Return True
    End Function

    ''' <summary>转置, n 为 A 的列数</summary>
    Public Sub Math_Matrix_T(ByVal A(,) As Double, ByVal n As Integer, ByRef re(,) As Double)
        re = MT(A)
    End Sub

    ''' <summary>方阵的迹</summary>
    Public Function Math_Matrix_Trace(ByVal A(,) As Double, ByVal n As Integer) As Double
        Dim s As Double = 0
        For i As Integer = 0 To n - 1
            s += A(i, i)
        Next
        Return s
    End Function

    ''' <summary>Kronecker 积, 返回结果行数</summary>
    Public Function Math_Matrix_Kronecker(ByVal A(,) As Double, ByVal B(,) As Double, ByVal ma As Integer, ByVal mb As Integer, ByRef re(,) As Double) As Integer
        Dim na As Integer = A.Length \ ma, nb As Integer = B.Length \ mb
        re = New Double(ma * mb - 1, na * nb - 1) {}
        For i As Integer = 0 To ma - 1
            For j As Integer = 0 To na - 1
                For k As Integer = 0 To mb - 1
                    For l As Integer = 0 To nb - 1
                        re(i * mb + k, j * nb + l) = A(i, j) * B(k, l)
                    Next
                Next
            Next
        Next
        Return ma * mb
    End Function

    ''' <summary>全部元素中每 k 个之积的和 (k 次初等对称多项式); k 不在 1..元素个数 时返回 0</summary>
    Public Function Math_MulSum(ByVal A(,) As Double, ByVal m As Integer, ByVal k As Integer) As Double
        If k < 1 Or k > A.Length Then Return 0
        Dim e(k) As Double
        e(0) = 1
        For Each x As Double In A
            For j As Integer = k To 1 Step -1
                e(j) += x * e(j - 1)
            Next
        Next
        Return e(k)
    End Function

    ''' <summary>各列的最大值(isMax)或最小值, 结果为 1 行</summary>
    Public Function Math_Matrix_PeakValue(ByVal A(,) As Double, ByVal m As Integer, ByVal isMax As Boolean) As Double(,)
        Dim n As Integer = A.Length \ m
        Dim re(0, n - 1) As Double
        For j As Integer = 0 To n - 1
            re(0, j) = A(0, j)
            For i As Integer = 1 To m - 1
                If (isMax And A(i, j) > re(0, j)) Or (Not isMax And A(i, j) < re(0, j)) Then re(0, j) = A(i, j)
            Next
        Next
        Return re
    End Function

    ''' <summary>散布矩阵 Σ(x_i-μ)(x_i-μ)^T, 每行为一个样本; 返回阶数</summary>
    Public Function Math_Matrix_Scatter(ByVal A(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Integer
        Dim n As Integer = A.Length \ m
        Dim mu(n - 1) As Double
        For j As Integer = 0 To n - 1
            For i As Integer = 0 To m - 1
                mu(j) += A(i, j) / m
            Next
        Next
        re = New Double(n - 1, n - 1) {}
        For i As Integer = 0 To m - 1
            For p As Integer = 0 To n - 1
                For q As Integer = 0 To n - 1
                    re(p, q) += (A(i, p) - mu(p)) * (A(i, q) - mu(q))
                Next
            Next
        Next
        Return n
    End Function

    ''' <summary>矩阵指数 e^A (缩放-平方 + Taylor 级数)</summary>
    Public Sub Expm(ByVal A(,) As Double, ByVal n As Integer, ByRef re(,) As Double)
        Dim nrm As Double = 0
        For i As Integer = 0 To n - 1
            Dim s As Double = 0
            For j As Integer = 0 To n - 1
                s += Math.Abs(A(i, j))
            Next
            nrm = Math.Max(nrm, s)
        Next
        Dim sq As Integer = 0
        Do While nrm > 0.5
            nrm /= 2 : sq += 1
        Loop
        Dim X(,) As Double = A.Clone
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                X(i, j) /= 2 ^ sq
            Next
        Next
        Dim E(,) As Double = MEye(n), T(,) As Double = MEye(n)
        For k As Integer = 1 To 20
            T = MMul(T, X)
            For i As Integer = 0 To n - 1
                For j As Integer = 0 To n - 1
                    T(i, j) /= k
                    E(i, j) += T(i, j)
                Next
            Next
        Next
        For k As Integer = 1 To sq
            E = MMul(E, E)
        Next
        re = E
    End Sub
#End Region

#Region "行列式、秩、条件数"
    ''' <summary>行列式 (列主元消去)</summary>
    Public Function Math_Matrix_Det(ByVal A(,) As Double, ByVal n As Integer) As Double
        Return DetCore(A, False)
    End Function

    ''' <summary>行列式 (全主元消去)</summary>
    Public Function Math_Matrix_Det2(ByVal A(,) As Double, ByVal n As Integer) As Double
        Return DetCore(A, True)
    End Function

    ''' <summary>秩: 大于 10^-digits 的奇异值个数 (digits&lt;=0 时用默认容差)</summary>
    Public Function Math_Matrix_Rank(ByVal A(,) As Double, ByVal digits As Double) As Integer
        Dim U(,) As Double = Nothing, s() As Double = Nothing, V(,) As Double = Nothing
        If Not SvdCore(A, U, s, V) Then Return 0
        Dim tol As Double = If(digits > 0, 10 ^ -digits, DefaultTol(A, s))
        Return s.Count(Function(x) x > tol)
    End Function

    ''' <summary>1-范数条件数 ||A||·||A^-1||; 非方阵或奇异返回 0</summary>
    Public Function Math_Matrix_Cond(ByVal A(,) As Double, ByVal m As Integer) As Double
        If A.Length <> m * m Then Return 0
        Dim inv(,) As Double = Solve(A, MEye(m))
        If inv Is Nothing Then Return 0
        Return Norm1(A) * Norm1(inv)
    End Function

    Private Shared Function Norm1(ByVal A(,) As Double) As Double
        Dim r As Double = 0
        For j As Integer = 0 To A.GetLength(1) - 1
            Dim s As Double = 0
            For i As Integer = 0 To A.GetLength(0) - 1
                s += Math.Abs(A(i, j))
            Next
            r = Math.Max(r, s)
        Next
        Return r
    End Function

    ''' <summary>谱条件数 σmax/σmin; 失败返回 0, σmin 可忽略(奇异)返回 ∞</summary>
    Public Function Math_Matrix_Spectral_norm_Cond(ByVal A(,) As Double, ByVal m As Integer) As Double
        Dim U(,) As Double = Nothing, s() As Double = Nothing, V(,) As Double = Nothing
        If Not SvdCore(A, U, s, V) Then Return 0
        If s(s.Length - 1) <= DefaultTol(A, s) Then Return Double.PositiveInfinity
        Return s(0) / s(s.Length - 1)
    End Function

    ''' <summary>对称正定性: -1 非对称, 0 对称不正定, 1 对称正定</summary>
    Public Function Math_Matrix_SPD(ByVal A(,) As Double) As Integer
        If Not IsSym(A) Then Return -1
        Return If(CholCore(A) Is Nothing, 0, 1)
    End Function
#End Region

#Region "求逆"
    ''' <summary>LU 分解求逆, re 为 n×n; 奇异返回 False</summary>
    Public Function Math_Matrix_Inv2(ByVal A(,) As Double, ByRef re(,) As Double, ByVal n As Integer) As Boolean
        Dim X(,) As Double = Solve(A, MEye(n))
        If X Is Nothing Then Return False
        re = X
        Return True
    End Function

    ''' <summary>QR 分解求逆 A^-1 = R^-1 Q^T; 奇异返回 False</summary>
    Public Function Math_Matrix_Inv_QR(ByVal A(,) As Double, ByRef re(,) As Double) As Boolean
        Dim n As Integer = A.GetLength(0), Q(,) As Double = Nothing, R(,) As Double = Nothing
        HouseQR(A, Q, R)
        Dim tol As Double = MaxAbs(R) * n * Eps * 10
        For i As Integer = 0 To n - 1
            If Math.Abs(R(i, i)) <= tol OrElse R(i, i) = 0 Then Return False
        Next
        re = BackSub(R, MT(Q), n)
        Return True
    End Function

    ''' <summary>全主元 Gauss-Jordan 求逆, up 为上界(阶数-1); 奇异返回 False</summary>
    Public Function Math_MatrixInv(ByVal A(,) As Double, ByRef re(,) As Double, ByVal up As Integer) As Boolean
        Dim n As Integer = up + 1, w(,) As Double = A.Clone
        Dim pr(n - 1) As Integer, pc(n - 1) As Integer, sg As Integer
        If Not LuFull(w, pr, pc, sg) Then Return False
        ' P A Q = LU  =>  A^-1 = Q (LU)^-1 P
        Dim id(n - 1) As Integer
        For i As Integer = 0 To n - 1
            id(i) = i
        Next
        Dim Y(,) As Double = LuSolve(w, id, PermMatrix(pr, True))
        re = New Double(n - 1, n - 1) {}
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                re(pc(i), j) = Y(i, j)
            Next
        Next
        Return True
    End Function

    ''' <summary>伴随矩阵 (代数余子式的转置)</summary>
    Public Function Math_Matrix_Adj(ByVal A(,) As Double, ByVal n As Integer, ByRef re(,) As Double) As Boolean
        If A.Length <> n * n Or n < 2 Then Return False
        re = New Double(n - 1, n - 1) {}
        Dim M(n - 2, n - 2) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                For r As Integer = 0 To n - 2
                    For c As Integer = 0 To n - 2
                        M(r, c) = A(If(r < i, r, r + 1), If(c < j, c, c + 1))
                    Next
                Next
                re(j, i) = If((i + j) Mod 2 = 0, 1, -1) * DetCore(M, True)
            Next
        Next
        Return True
    End Function

    ''' <summary>广义逆 (默认容差), 返回结果行数</summary>
    Public Function Math_Matrix_Pinv(ByVal A(,) As Double, ByRef re(,) As Double) As Integer
        Dim P(,) As Double = PinvCore(A, 0)
        If P Is Nothing Then Return 0
        re = P
        Return P.GetLength(0)
    End Function

    ''' <summary>广义逆, 小于 tol 的奇异值视为 0 (tol&lt;=0 用默认容差); 返回结果行数</summary>
    Public Function Math_Matrix_Pinv2(ByVal A(,) As Double, ByVal tol As Double, ByVal m As Integer, ByRef re(,) As Double) As Integer
        Dim P(,) As Double = PinvCore(A, tol)
        If P Is Nothing Then Return 0
        re = P
        Return P.GetLength(0)
    End Function
#End Region

#Region "分解"
    ''' <summary>Doolittle 分解 A = L U (不选主元)</summary>
    Public Function Math_Matrix_LU(ByVal A(,) As Double, ByVal n As Integer, ByRef L(,) As Double, ByRef U(,) As Double) As Boolean
        Return LuPlain(A, L, U, False)
    End Function

    ''' <summary>Crout 分解 A = L U, U 为单位上三角</summary>
    Public Function Math_Matrix_LU2(ByVal A(,) As Double, ByVal n As Integer, ByRef L(,) As Double, ByRef U(,) As Double) As Boolean
        Return LuPlain(A, L, U, True)
    End Function

    ''' <summary>列主元分解 P A = L U; crout 时 U 为单位上三角; up 为上界</summary>
    Public Function Math_Matrix_LUP(ByVal A(,) As Double, ByRef L(,) As Double, ByRef P(,) As Double, ByRef U(,) As Double, ByVal up As Integer, ByVal crout As Boolean) As Boolean
        Dim w(,) As Double = A.Clone, piv(up) As Integer, sg As Integer
        If Not LuFull(w, piv, Nothing, sg) Then Return False
        SplitLU(w, L, U, crout)
        P = PermMatrix(piv, True)
        Return True
    End Function

    ''' <summary>全主元分解 P A Q = L U; crout 时 U 为单位上三角; up 为上界</summary>
    Public Function Math_Matrix_LUPQ(ByVal A(,) As Double, ByRef L(,) As Double, ByRef U(,) As Double, ByRef Q(,) As Double, ByRef P(,) As Double, ByVal up As Integer, ByVal crout As Boolean) As Boolean
        Dim w(,) As Double = A.Clone, pr(up) As Integer, pc(up) As Integer, sg As Integer
        If Not LuFull(w, pr, pc, sg) Then Return False
        SplitLU(w, L, U, crout)
        P = PermMatrix(pr, True)
        Q = PermMatrix(pc, False)
        Return True
    End Function

    ''' <summary>修正 Gram-Schmidt 的 QR 分解 (Q 为 m×n, R 为 n×n); 列线性相关时返回 False</summary>
    Public Function Math_Matrix_QR(ByVal A(,) As Double, ByRef Q(,) As Double, ByRef R(,) As Double) As Boolean
        Dim m As Integer = A.GetLength(0), n As Integer = A.GetLength(1)
        If m <> n Then Return False
        Dim W(,) As Double = A.Clone, Rr(n - 1, n - 1) As Double
        Dim tol As Double = MaxAbs(A) * Math.Max(m, n) * Eps * 10
        For k As Integer = 0 To n - 1
            Dim s As Double = 0
            For i As Integer = 0 To m - 1
                s += W(i, k) * W(i, k)
            Next
            s = Math.Sqrt(s)
            If s <= tol OrElse s = 0 Then Return False
            Rr(k, k) = s
            For i As Integer = 0 To m - 1
                W(i, k) /= s
            Next
            For j As Integer = k + 1 To n - 1
                Dim d As Double = 0
                For i As Integer = 0 To m - 1
                    d += W(i, k) * W(i, j)
                Next
                Rr(k, j) = d
                For i As Integer = 0 To m - 1
                    W(i, j) -= d * W(i, k)
                Next
            Next
        Next
        Q = W : R = Rr
        Return True
    End Function

    ''' <summary>Householder 完全 QR 分解; 返回时 m 为 Q 的行数, n 为 R 的列数</summary>
    Public Function Math_Matrix_QR22(ByVal A(,) As Double, ByRef Q(,) As Double, ByRef R(,) As Double, ByRef m As Integer, ByRef n As Integer) As Boolean
        If Not AllFinite(A) Then Return False
        HouseQR(A, Q, R)
        m = Q.GetLength(0) : n = R.GetLength(1)
        Return True
    End Function

    ''' <summary>Cholesky 分解 A = L L^T (upper 时给出 L^T); 不正定返回 False</summary>
    Public Function Math_Matrix_LLt(ByVal A(,) As Double, ByRef re(,) As Double, ByVal upper As Boolean) As Boolean
        If Not IsSym(A) Then Return False
        Dim L(,) As Double = CholCore(A)
        If L Is Nothing Then Return False
        re = If(upper, MT(L), L)
        Return True
    End Function

    ''' <summary>Householder 化为上 Hessenberg 形</summary>
    Public Sub Math_Matrix_Hessenberg(ByVal A(,) As Double, ByVal n As Integer, ByRef re(,) As Double)
        re = HessCore(A)
    End Sub

    ''' <summary>对称阵 Householder 三对角化; noCheck 时不检查对称性; 非对称返回 False</summary>
    Public Function Math_Matrix_SymTridMatrix(ByVal A(,) As Double, ByVal n As Integer, ByVal noCheck As Boolean, ByRef re(,) As Double) As Boolean
        If Not noCheck AndAlso Not IsSym(A) Then Return False
        Dim h(,) As Double = HessCore(A)
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                If Math.Abs(i - j) > 1 Then h(i, j) = 0
            Next
            If i > 0 Then h(i - 1, i) = h(i, i - 1)
        Next
        re = h
        Return True
    End Function

    ''' <summary>奇异值分解 A = U·S·V: 第 1 个输出 U(m×m), 第 2 个 S(m×n), 第 3 个 V(n×n, 即右奇异向量的转置)</summary>
    Public Function Math_Matrix_SvdSplit(ByVal A(,) As Double, ByVal m1 As Integer, ByRef Vt(,) As Double, ByRef k As Integer, ByRef S(,) As Double, ByRef m As Integer, ByRef U(,) As Double, ByRef n As Integer) As Boolean
        Dim U0(,) As Double = Nothing, sv() As Double = Nothing, V0(,) As Double = Nothing
        If Not SvdCore(A, U0, sv, V0) Then Return False
        m = A.GetLength(0) : n = A.GetLength(1) : k = sv.Length
        Dim tol As Double = DefaultTol(A, sv), r As Integer = sv.Count(Function(x) x > tol)
        U = Complete(U0, r, m)
        Vt = MT(Complete(V0, k, n))
        S = New Double(m - 1, n - 1) {}
        For i As Integer = 0 To k - 1
            S(i, i) = sv(i)
        Next
        Return True
    End Function

    ''' <summary>非零奇异值(降序, 列向量); 返回其个数, 计算失败返回 -1</summary>
    Public Function Math_Matrix_Svd(ByVal A(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Integer
        Dim U(,) As Double = Nothing, s() As Double = Nothing, V(,) As Double = Nothing
        If Not SvdCore(A, U, s, V) Then Return -1
        Dim tol As Double = DefaultTol(A, s), r As Integer = s.Count(Function(x) x > tol)
        If r = 0 Then Return 0
        re = New Double(r - 1, 0) {}
        For i As Integer = 0 To r - 1
            re(i, 0) = s(i)
        Next
        Return r
    End Function

    ''' <summary>列空间的正交基 (m×秩); 返回行数, 零矩阵返回 0</summary>
    Public Function Math_Matrix_Orth(ByVal A(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Integer
        Dim U(,) As Double = Nothing, s() As Double = Nothing, V(,) As Double = Nothing
        If Not SvdCore(A, U, s, V) Then Return 0
        Dim tol As Double = DefaultTol(A, s), r As Integer = s.Count(Function(x) x > tol)
        If r = 0 Then Return 0
        re = New Double(m - 1, r - 1) {}
        For i As Integer = 0 To m - 1
            For j As Integer = 0 To r - 1
                re(i, j) = U(i, j)
            Next
        Next
        Return m
    End Function

    ''' <summary>Gram-Schmidt 把方阵的列正交单位化; 非方阵或列相关返回 False</summary>
    Public Function Math_Matrix_Schmidt(ByVal A(,) As Double, ByRef re(,) As Double) As Boolean
        If A.GetLength(0) <> A.GetLength(1) Then Return False
        Dim R(,) As Double = Nothing
        Return Math_Matrix_QR(A, re, R)
    End Function

    ''' <summary>右极分解 A = R·U (R 正交, U 对称正定); 奇异返回 False</summary>
    Public Function Math_Matrix_RU(ByVal A(,) As Double, ByVal n As Integer, ByRef R(,) As Double, ByRef U(,) As Double) As Boolean
        Dim S(,) As Double = Nothing, Us(,) As Double = Nothing, Vs(,) As Double = Nothing
        If Not PolarCore(A, R, S, Us, Vs) Then Return False
        U = MMul(MMul(Vs, S), MT(Vs))
        Return True
    End Function

    ''' <summary>左极分解 A = V·R (V 对称正定, R 正交); 奇异返回 False</summary>
    Public Function Math_Matrix_VR(ByVal A(,) As Double, ByVal n As Integer, ByRef V(,) As Double, ByRef R(,) As Double) As Boolean
        Dim S(,) As Double = Nothing, Us(,) As Double = Nothing, Vs(,) As Double = Nothing
        If Not PolarCore(A, R, S, Us, Vs) Then Return False
        V = MMul(MMul(Us, S), MT(Us))
        Return True
    End Function

    ' 极分解共用部分: A = Us S Vs^T, R = Us Vs^T
    Private Shared Function PolarCore(ByVal A(,) As Double, ByRef R(,) As Double, ByRef S(,) As Double, ByRef Us(,) As Double, ByRef Vs(,) As Double) As Boolean
        Dim sv() As Double = Nothing
        If Not SvdCore(A, Us, sv, Vs) Then Return False
        If sv(sv.Length - 1) <= DefaultTol(A, sv) Then Return False
        S = New Double(sv.Length - 1, sv.Length - 1) {}
        For i As Integer = 0 To sv.Length - 1
            S(i, i) = sv(i)
        Next
        R = MMul(Us, MT(Vs))
        Return True
    End Function

    ''' <summary>主成分分析(每行一个样本): V0 为前 k 个主成分得分, U0 为对应主轴; k&lt;=0 取全部</summary>
    Public Function Math_Matrix_PCA(ByVal X(,) As Double, ByRef U0(,) As Double, ByRef V0(,) As Double, ByVal k As Integer) As Boolean
        Dim m As Integer = X.GetLength(0), n As Integer = X.GetLength(1)
        If m < 2 Then Return False
        If k <= 0 Or k > n Then k = n
        Dim Xc(,) As Double = X.Clone
        For j As Integer = 0 To n - 1
            Dim mu As Double = 0
            For i As Integer = 0 To m - 1
                mu += X(i, j) / m
            Next
            For i As Integer = 0 To m - 1
                Xc(i, j) -= mu
            Next
        Next
        Dim C(,) As Double = MMul(MT(Xc), Xc)
        Dim d() As Double = Nothing, V(,) As Double = Nothing
        If Not JacobiEig(C, d, V) Then Return False
        U0 = New Double(n - 1, k - 1) {}
        For j As Integer = 0 To k - 1
            For i As Integer = 0 To n - 1
                U0(i, j) = V(i, n - 1 - j)
            Next
        Next
        V0 = MMul(Xc, U0)
        Return True
    End Function
#End Region

#Region "特征值"
    ''' <summary>一般方阵的全部特征值 (re 为 n×2: 实部, 虚部); isHess 表示 A 已是上 Hessenberg 形, 此时按求出的次序排列, 否则按实部升序</summary>
    Public Function Math_Matrix_EigenValue(ByVal A(,) As Double, ByVal n As Integer, ByVal loops As Integer, ByVal digits As Integer, ByRef re(,) As Double, ByVal isHess As Boolean) As Boolean
        If A.Length <> n * n Or n < 1 OrElse Not AllFinite(A) Then Return False
        Dim h(,) As Double = If(isHess, A.Clone, HessCore(A))
        Dim wr(n - 1) As Double, wi(n - 1) As Double
        If Not FrancisQR(h, Math.Max(loops, 30), wr, wi) Then Return False
        Dim idx(n - 1) As Integer
        For i As Integer = 0 To n - 1
            idx(i) = i
        Next
        If Not isHess Then Array.Sort(idx, Function(x, y) If(wr(x) = wr(y), wi(x).CompareTo(wi(y)), wr(x).CompareTo(wr(y))))
        Dim r(n - 1, 1) As Double
        For i As Integer = 0 To n - 1
            r(i, 0) = wr(idx(i)) : r(i, 1) = wi(idx(i))
        Next
        re = RoundTo(r, digits)
        Return True
    End Function

    ''' <summary>实 Schur 形 (拟上三角); isHess 表示 A 已是上 Hessenberg 形</summary>
    Public Function Math_Matrix_Schur(ByVal A(,) As Double, ByVal n As Integer, ByVal loops As Integer, ByVal digits As Integer, ByRef re(,) As Double, ByVal isHess As Boolean) As Boolean
        If A.Length <> n * n OrElse Not AllFinite(A) Then Return False
        Dim h(,) As Double = If(isHess, A.Clone, HessCore(A))
        Dim wr(n - 1) As Double, wi(n - 1) As Double
        If Not FrancisQR(h, loops, wr, wi) Then Return False
        re = RoundTo(h, digits)
        Return True
    End Function

    ''' <summary>对称阵特征值 (升序, 列向量) 及特征向量 (vec 非 Nothing 时给出, 各列对应); 非对称返回 False</summary>
    Public Function Math_Matrix_EigSym(ByVal A(,) As Double, ByVal n As Integer, ByVal digits As Integer, ByRef val(,) As Double, ByRef vec(,) As Double) As Boolean
        If A.Length <> n * n OrElse Not IsSym(A) Then Return False
        Dim d() As Double = Nothing, V(,) As Double = Nothing
        If Not JacobiEig(A, d, V) Then Return False
        Dim D1(n - 1, 0) As Double
        For i As Integer = 0 To n - 1
            D1(i, 0) = d(i)
        Next
        val = RoundTo(D1, digits)
        If vec IsNot Nothing Then vec = RoundTo(V, digits)
        Return True
    End Function

    ''' <summary>给定特征值 lambda 的特征向量 (单位化, 每列一个); lambda 不是特征值时返回 False</summary>
    Public Function Math_Matrix_EigTor(ByVal A(,) As Double, ByVal n As Integer, ByVal lambda As Double, ByRef re(,) As Double) As Boolean
        Dim M(,) As Double = A.Clone
        For i As Integer = 0 To n - 1
            M(i, i) -= lambda
        Next
        Dim basis(,) As Double = Nothing
        GaussCore(M, New Double(n - 1, 0) {}, 1.0E-6 * Math.Max(1, MaxAbs(M)), basis)
        If basis Is Nothing Then Return False
        For j As Integer = 0 To basis.GetLength(1) - 1
            Dim s As Double = 0
            For i As Integer = 0 To n - 1
                s += basis(i, j) * basis(i, j)
            Next
            For i As Integer = 0 To n - 1
                basis(i, j) /= Math.Sqrt(s)
            Next
        Next
        re = basis
        Return True
    End Function

    ''' <summary>主平方根; 对称阵用特征分解, 否则用 Denman-Beavers 迭代; 不存在返回 -1, 成功返回 1</summary>
    Public Function Math_Matrix_Sqrt(ByVal A(,) As Double, ByVal n As Integer, ByRef re(,) As Double) As Integer
        If IsSym(A) Then
            Dim d() As Double = Nothing, V(,) As Double = Nothing
            If Not JacobiEig(A, d, V) Then Return -1
            If d(0) < -1.0E-12 * Math.Max(1, Math.Abs(d(n - 1))) Then Return -1
            Dim W(,) As Double = V.Clone
            For j As Integer = 0 To n - 1
                For i As Integer = 0 To n - 1
                    W(i, j) *= Math.Sqrt(Math.Max(0, d(j)))
                Next
            Next
            re = MMul(W, MT(V))
            Return 1
        End If
        Dim Y(,) As Double = A.Clone, Z(,) As Double = MEye(n)
        For it As Integer = 1 To 100
            Dim Yi(,) As Double = Solve(Y, MEye(n)), Zi(,) As Double = Solve(Z, MEye(n))
            If Yi Is Nothing Or Zi Is Nothing Then Return -1
            Dim diff As Double = 0
            For i As Integer = 0 To n - 1
                For j As Integer = 0 To n - 1
                    Dim y1 As Double = (Y(i, j) + Zi(i, j)) / 2
                    diff = Math.Max(diff, Math.Abs(y1 - Y(i, j)))
                    Y(i, j) = y1 : Z(i, j) = (Z(i, j) + Yi(i, j)) / 2
                Next
            Next
            If Not AllFinite(Y) Then Return -1
            If diff <= 1.0E-13 * Math.Max(1, MaxAbs(Y)) Then re = Y : Return 1
        Next
        Return -1
    End Function
#End Region

#Region "解线性方程组"
    ''' <summary>Gauss-Jordan 解 A X = B; 有自由变量时在特解后附零空间基 (B 全为 0 时只给基); onlyParticular 时只给特解; 无解返回 Nothing</summary>
    Public Function Math_Matrix_Div_Gauss(ByVal A(,) As Double, ByVal B(,) As Double, ByVal onlyParticular As Boolean) As Double(,)
        Dim tol As Double = Math.Max(A.GetLength(0), A.GetLength(1)) * Eps * 100 * Math.Max(1, MaxAbs(A))
        Dim basis(,) As Double = Nothing
        Dim X(,) As Double = GaussCore(A, B, tol, basis)
        If X Is Nothing OrElse onlyParticular OrElse basis Is Nothing Then Return X
        If MaxAbs(B) = 0 Then Return basis
        Return HCat(X, basis)
    End Function

    ''' <summary>isRight 时 re = A·B^-1, 否则 re = A^-1·B; 维数不合或奇异返回 0, 否则返回结果行数</summary>
    Public Function Math_Matrix_Div(ByVal A(,) As Double, ByVal B(,) As Double, ByVal ma As Integer, ByVal mb As Integer, ByRef re(,) As Double, ByVal isRight As Boolean) As Integer
        Dim X(,) As Double
        If isRight Then
            If B.Length <> mb * mb Or A.Length \ ma <> mb Then Return 0
            X = Solve(MT(B), MT(A))
            If X Is Nothing Then Return 0
            re = MT(X)
        Else
            If A.Length <> ma * ma Or ma <> mb Then Return 0
            X = Solve(A, B)
            If X Is Nothing Then Return 0
            re = X
        End If
        Return re.GetLength(0)
    End Function

    Private Shared Function CramerCore(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef re(,) As Double, ByVal full As Boolean) As Boolean
        If A.Length <> m * m Or B.GetLength(0) <> m Then Return False
        Dim d As Double = DetCore(A, full)
        If d = 0 Then Return False
        Dim p As Integer = B.GetLength(1)
        re = New Double(m - 1, p - 1) {}
        For c As Integer = 0 To p - 1
            For k As Integer = 0 To m - 1
                Dim Ak(,) As Double = A.Clone
                For i As Integer = 0 To m - 1
                    Ak(i, k) = B(i, c)
                Next
                re(k, c) = DetCore(Ak, full) / d
            Next
        Next
        Return True
    End Function

    ''' <summary>Cramer 法则解方程 (列主元求行列式); 非方阵、行数不符或行列式为 0 返回 False</summary>
    Public Function Math_Matrix_Cramer(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Boolean
        Return CramerCore(A, B, m, re, False)
    End Function

    ''' <summary>Cramer 法则解方程 (全主元求行列式)</summary>
    Public Function Math_Matrix_Cramer2(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Boolean
        Return CramerCore(A, B, m, re, True)
    End Function

    ''' <summary>最小二乘解: 法方程 A^T A x = A^T B 用 Cramer 法则求解; m 为 A 的行数</summary>
    Public Function Math_Matrix_Cramer22(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Boolean
        If B.GetLength(0) <> m Or A.GetLength(0) <> m Then Return False
        Dim At(,) As Double = MT(A)
        Return CramerCore(MMul(At, A), MMul(At, B), A.GetLength(1), re, False)
    End Function

    ''' <summary>Cholesky 法解对称正定方程组: 1 成功, 0 维数不符, -1 非对称, -2 运算出错, -3 不正定</summary>
    Public Function Math_Matrix_Cholesky(ByVal A(,) As Double, ByVal B(,) As Double, ByRef re(,) As Double) As Integer
        Dim n As Integer = A.GetLength(0)
        If A.GetLength(1) <> n Or B.GetLength(0) <> n Then Return 0
        If Not IsSym(A) Then Return -1
        Dim L(,) As Double = CholCore(A)
        If L Is Nothing Then Return -3
        Dim p As Integer = B.GetLength(1), X(n - 1, p - 1) As Double
        For c As Integer = 0 To p - 1
            For i As Integer = 0 To n - 1
                Dim s As Double = B(i, c)
                For k As Integer = 0 To i - 1
                    s -= L(i, k) * X(k, c)
                Next
                X(i, c) = s / L(i, i)
            Next
            For i As Integer = n - 1 To 0 Step -1
                Dim s As Double = X(i, c)
                For k As Integer = i + 1 To n - 1
                    s -= L(k, i) * X(k, c)
                Next
                X(i, c) = s / L(i, i)
            Next
        Next
        If Not AllFinite(X) Then Return -2
        re = X
        Return 1
    End Function

    ''' <summary>改进平方根法 (A = L D L^T) 解方程, 代码同 Math_Matrix_Cholesky; noCheck 时不检查对称性</summary>
    Public Function Math_Matrix_Cholesky2(ByVal A(,) As Double, ByVal B(,) As Double, ByRef re(,) As Double, ByVal noCheck As Boolean) As Integer
        Dim n As Integer = A.GetLength(0)
        If A.GetLength(1) <> n Or B.GetLength(0) <> n Then Return 0
        If Not noCheck AndAlso Not IsSym(A) Then Return -1
        Dim L(,) As Double = MEye(n), d(n - 1) As Double
        For j As Integer = 0 To n - 1
            d(j) = A(j, j)
            For k As Integer = 0 To j - 1
                d(j) -= L(j, k) * L(j, k) * d(k)
            Next
            If d(j) <= Math.Abs(A(j, j)) * Eps * n * 4 OrElse d(j) <= 0 Then Return -3
            For i As Integer = j + 1 To n - 1
                Dim t As Double = A(i, j)
                For k As Integer = 0 To j - 1
                    t -= L(i, k) * L(j, k) * d(k)
                Next
                L(i, j) = t / d(j)
            Next
        Next
        Dim p As Integer = B.GetLength(1), X(n - 1, p - 1) As Double
        For c As Integer = 0 To p - 1
            For i As Integer = 0 To n - 1
                Dim s As Double = B(i, c)
                For k As Integer = 0 To i - 1
                    s -= L(i, k) * X(k, c)
                Next
                X(i, c) = s
            Next
            For i As Integer = n - 1 To 0 Step -1
                Dim s As Double = X(i, c) / d(i)
                For k As Integer = i + 1 To n - 1
                    s -= L(k, i) * X(k, c)
                Next
                X(i, c) = s
            Next
        Next
        If Not AllFinite(X) Then Return -2
        re = X
        Return 1
    End Function

    ''' <summary>用奇异值分解解 n 阶方程组; 奇异或维数不符返回 Nothing</summary>
    Public Function Math_Matrix_SolveSVD(ByVal A(,) As Double, ByVal B(,) As Double, ByVal n As Integer) As Double(,)
        If A.Length <> n * n Or B.GetLength(0) <> n Then Return Nothing
        Dim U(,) As Double = Nothing, s() As Double = Nothing, V(,) As Double = Nothing
        If Not SvdCore(A, U, s, V) Then Return Nothing
        If s(n - 1) <= DefaultTol(A, s) Then Return Nothing
        Dim Y(,) As Double = MMul(MT(U), B)
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To Y.GetLength(1) - 1
                Y(i, j) /= s(i)
            Next
        Next
        Return MMul(V, Y)
    End Function

    ''' <summary>Householder QR 求最小二乘解 (Golub 法); m 为行数, R 的对角元相对小于 tol 时返回 False</summary>
    Public Function Math_Matrix_GolubSolve(ByVal A(,) As Double, ByVal m As Integer, ByVal B(,) As Double, ByVal tol As Double, ByRef x(,) As Double) As Boolean
        Dim n As Integer = A.GetLength(1)
        If m < n Or B.GetLength(0) <> m Then Return False
        Dim Q(,) As Double = Nothing, R(,) As Double = Nothing
        HouseQR(A, Q, R)
        Dim rmax As Double = 0
        For i As Integer = 0 To n - 1
            rmax = Math.Max(rmax, Math.Abs(R(i, i)))
        Next
        For i As Integer = 0 To n - 1
            If Math.Abs(R(i, i)) <= tol * rmax OrElse R(i, i) = 0 Then Return False
        Next
        x = BackSub(R, MMul(MT(Q), B), n)
        Return True
    End Function

    ''' <summary>带状方程组: 由 A 中绝对值大于 10^-digits 的元素定出上下带宽, 在带内作不选主元的消去; 维数不符或主元为 0 返回 False</summary>
    Public Function Math_Matrix_BandWidthSolve(ByVal A(,) As Double, ByVal B(,) As Double, ByVal n As Integer, ByVal digits As Integer, ByRef re(,) As Double) As Boolean
        If A.Length <> n * n Or B.GetLength(0) <> n Then Return False
        Dim zt As Double = 10 ^ -digits, lo As Integer = 0, hi As Integer = 0
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                If Math.Abs(A(i, j)) > zt Then
                    If i > j Then lo = Math.Max(lo, i - j) Else hi = Math.Max(hi, j - i)
                End If
            Next
        Next
        Dim w(,) As Double = A.Clone, X(,) As Double = B.Clone, p As Integer = B.GetLength(1)
        For k As Integer = 0 To n - 1
            If Math.Abs(w(k, k)) <= zt Then Return False
            For i As Integer = k + 1 To Math.Min(n - 1, k + lo)
                Dim f As Double = w(i, k) / w(k, k)
                For j As Integer = k To Math.Min(n - 1, k + hi)
                    w(i, j) -= f * w(k, j)
                Next
                For c As Integer = 0 To p - 1
                    X(i, c) -= f * X(k, c)
                Next
            Next
        Next
        For c As Integer = 0 To p - 1
            For i As Integer = n - 1 To 0 Step -1
                Dim s As Double = X(i, c)
                For j As Integer = i + 1 To Math.Min(n - 1, i + hi)
                    s -= w(i, j) * X(j, c)
                Next
                X(i, c) = s / w(i, i)
            Next
        Next
        re = X
        Return True
    End Function

    ''' <summary>追赶法解三对角方程组; A 为 m×3 (下对角, 对角, 上对角), A(0,0) 与 A(m-1,2) 须为 0</summary>
    Public Function Math_Matrix_Sparse_3DiagSolve(ByVal A(,) As Double, ByVal B(,) As Double, ByVal m As Integer, ByRef re(,) As Double) As Boolean
        If m < 3 OrElse A.Length <> m * 3 OrElse B.GetLength(0) <> m OrElse A(0, 0) <> 0 OrElse A(m - 1, 2) <> 0 Then Return False
        Dim c(m - 1) As Double, X(m - 1, 0) As Double
        For i As Integer = 0 To m - 1
            Dim den As Double = A(i, 1) - If(i > 0, A(i, 0) * c(i - 1), 0)
            If den = 0 Then Return False
            c(i) = A(i, 2) / den
            X(i, 0) = (B(i, 0) - If(i > 0, A(i, 0) * X(i - 1, 0), 0)) / den
        Next
        For i As Integer = m - 2 To 0 Step -1
            X(i, 0) -= c(i) * X(i + 1, 0)
        Next
        re = X
        Return True
    End Function

    ''' <summary>按对角线存放的带状阵 (n×(2p+1), 第 p 列为主对角线, 第 p+d 列为第 d 条对角线) 的 LU 解法; 返回 1 成功, 0 奇异, -1 格式有误, -2 行数少于列数</summary>
    Public Function Math_DiagSolve(ByVal A(,) As Double, ByVal B(,) As Double, ByRef x(,) As Double) As Integer
        Dim n As Integer = A.GetLength(0), w As Integer = A.GetLength(1), p As Integer = w \ 2
        If w Mod 2 = 0 Then Return -1
        If n < w Then Return -2
        Dim F(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            For d As Integer = -p To p
                If i + d < 0 Or i + d >= n Then
                    If A(i, p + d) <> 0 Then Return -1
                Else
                    F(i, i + d) = A(i, p + d)
                End If
            Next
        Next
        Dim re(,) As Double = Nothing
        If Not Math_Matrix_BandWidthSolve(F, B, n, 300, re) Then Return 0
        x = re
        Return 1
    End Function

    ''' <summary>SOR 迭代 (初值 0); 对角元为 0 或发散时返回 Nothing</summary>
    Public Function Math_Matrix_SOR(ByVal A(,) As Double, ByVal n As Integer, ByVal B(,) As Double, ByVal w As Double, ByVal loops As Integer, ByVal err As Double) As Double(,)
        For i As Integer = 0 To n - 1
            If A(i, i) = 0 Then Return Nothing
        Next
        Dim X(n - 1, 0) As Double
        For it As Integer = 1 To loops
            Dim dmax As Double = 0
            For i As Integer = 0 To n - 1
                Dim s As Double = B(i, 0)
                For j As Integer = 0 To n - 1
                    If j <> i Then s -= A(i, j) * X(j, 0)
                Next
                Dim nx As Double = (1 - w) * X(i, 0) + w * s / A(i, i)
                dmax = Math.Max(dmax, Math.Abs(nx - X(i, 0)))
                X(i, 0) = nx
            Next
            If Double.IsNaN(dmax) Or Double.IsInfinity(dmax) Then Return Nothing
            If dmax < err Then Exit For
        Next
        Return X
    End Function
#End Region

End Class
