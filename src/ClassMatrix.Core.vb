Imports System.Globalization
Imports System.Text.RegularExpressions

Partial Public Class ClassMatrix
    '大数运算用的 log10 常数文本, FormNumber 第一次用到时从 MyLog10.sym 读入
    Public MyLog10 As String

    '按行展开为一维数组
    Public Function CopyArry2DTo1D(ByVal A(,) As Double) As Double()
        Dim n As Integer = A.GetLength(1)
        Dim r(A.Length - 1) As Double
        For i As Integer = 0 To A.GetLength(0) - 1
            For j As Integer = 0 To n - 1
                r(i * n + j) = A(i, j)
            Next
        Next
        Return r
    End Function

    '把 K(0..M,0..N) 四舍五入为整数放入 R, 有超出 Integer 范围或非数时返回 False
    Public Function DoubleToInteger(ByVal K(,) As Double, ByVal M As Integer, ByVal N As Integer, ByRef R(,) As Integer) As Boolean
        For i As Integer = 0 To M
            For j As Integer = 0 To N
                Dim v As Double = Math.Round(K(i, j), MidpointRounding.AwayFromZero)
                If Double.IsNaN(v) OrElse v > Integer.MaxValue OrElse v < Integer.MinValue Then Return False
                R(i, j) = CInt(v)
            Next
        Next
        Return True
    End Function

    '矩阵中有 NaN 返回 1, 否则 0
    Public Function IsNaN(ByVal A(,) As Double) As Integer
        For Each v As Double In A
            If Double.IsNaN(v) Then Return 1
        Next
        Return 0
    End Function

    '矩阵中有正负无穷返回 1, 否则 0
    Public Function IsInfinity(ByVal A(,) As Double) As Integer
        For Each v As Double In A
            If Double.IsInfinity(v) Then Return 1
        Next
        Return 0
    End Function

    '四舍五入(中点远离 0)
    Public Function Rounding(ByVal x As Double) As Double
        Return Math.Round(x, MidpointRounding.AwayFromZero)
    End Function

    'x 在 π/2 的整数倍附近(相对 1e-13)时返回该倍数 k, 否则返回 Nothing
    Private Function HalfPiMultiple(ByVal x As Double) As Long?
        Dim k As Double = Math.Round(x / (Math.PI / 2))
        If Math.Abs(x - k * (Math.PI / 2)) <= 0.0000000000001 * Math.Max(1.0, Math.Abs(x)) AndAlso Math.Abs(k) < 1.0E+15 Then Return CLng(k)
        Return Nothing
    End Function

    '正弦, π/2 的整数倍处给出准确的 0、±1
    Public Function Sin(ByVal x As Double) As Double
        Dim k As Long? = HalfPiMultiple(x)
        If k.HasValue Then Return New Double() {0, 1, 0, -1}(CInt(((k.Value Mod 4) + 4) Mod 4))
        Return Math.Sin(x)
    End Function

    '余弦, π/2 的整数倍处给出准确的 0、±1
    Public Function Cos(ByVal x As Double) As Double
        Dim k As Long? = HalfPiMultiple(x)
        If k.HasValue Then Return New Double() {1, 0, -1, 0}(CInt(((k.Value Mod 4) + 4) Mod 4))
        Return Math.Cos(x)
    End Function

    '正切, kπ 处为 0, kπ+π/2 处为无穷大
    Public Function Tan(ByVal x As Double) As Double
        Dim k As Long? = HalfPiMultiple(x)
        If k.HasValue Then Return If(k.Value Mod 2 = 0, 0.0, Double.PositiveInfinity)
        Return Math.Tan(x)
    End Function

    '去掉首尾的空白、换行及多余的逗号分号
    Public Function Trim_(ByVal s As String) As String
        Return s.Trim(New Char() {" "c, ChrW(9), ChrW(10), ChrW(13), ChrW(&H3000), ","c, ";"c})
    End Function

    '在 exe 目录下 Calculator\TempFile\ 中取一个尚不存在的文件名
    Public Function GetTempFilePath() As String
        Dim dir As String = My.Computer.FileSystem.GetFileInfo(Application.ExecutablePath).DirectoryName & "\Calculator\TempFile\"
        If Not My.Computer.FileSystem.DirectoryExists(dir) Then My.Computer.FileSystem.CreateDirectory(dir)
        Dim p As String
        Do
            p = dir & Guid.NewGuid().ToString("N") & ".txt"
        Loop While My.Computer.FileSystem.FileExists(p)
        Return p
    End Function

    '从 0 起的按行展开下标 start 开始, 每隔 step_ 取一个, 共 count 个, 返回 1 行
    Public Function GetDataByIndex(ByVal A As Matrix, ByVal start As Integer, ByVal count As Integer, ByVal step_ As Integer) As Double(,)
        Dim n As Integer = A.K1.Length \ A.m
        Dim r(0, count - 1) As Double
        For i As Integer = 0 To count - 1
            Dim k As Integer = start + i * step_
            r(0, i) = A.K1(k \ n, k Mod n)
        Next
        Return r
    End Function

    '把 A 复制到 K, 满足条件(0 =, 1 >, 2 <, 4 >=, 8 <=) value0 的元素改为 value
    Public Sub Math_Matrix_SetDataByCondition(ByVal A(,) As Double, ByRef K(,) As Double, ByVal value0 As Double, ByVal value As Double, ByVal Type_ As Integer)
        For i As Integer = 0 To K.GetLength(0) - 1
            For j As Integer = 0 To K.GetLength(1) - 1
                Dim v As Double = A(i, j), hit As Boolean
                Select Case Type_
                    Case 0 : hit = v = value0
                    Case 1 : hit = v > value0
                    Case 2 : hit = v < value0
                    Case 4 : hit = v >= value0
                    Case Else : hit = v <= value0
                End Select
                K(i, j) = If(hit, value, v)
            Next
        Next
    End Sub

    '把 R 中下标 (r0..r1, c0..c1) 的数据线性映射到 [Down, Up], 全部相等时取区间中点
    Private Sub MapRange(ByRef R(,) As Double, ByVal r0 As Integer, ByVal r1 As Integer, ByVal c0 As Integer, ByVal c1 As Integer, ByVal Up As Double, ByVal Down As Double)
        Dim mx As Double = Double.NegativeInfinity, mn As Double = Double.PositiveInfinity
        For i As Integer = r0 To r1
            For j As Integer = c0 To c1
                mx = Math.Max(mx, R(i, j)) : mn = Math.Min(mn, R(i, j))
            Next
        Next
        For i As Integer = r0 To r1
            For j As Integer = c0 To c1
                R(i, j) = If(mx = mn, (Up + Down) / 2, Down + (R(i, j) - mn) * (Up - Down) / (mx - mn))
            Next
        Next
    End Sub

    '整个矩阵线性映射到 [Down, Up]
    Public Sub Math_Matrix_ValueMapping(ByRef R(,) As Double, ByVal m As Integer, ByVal Up As Double, ByVal Down As Double)
        MapRange(R, 0, m - 1, 0, R.Length \ m - 1, Up, Down)
    End Sub

    '每一行各自线性映射到 [Down, Up]
    Public Sub Math_Matrix_ValueMappingRow(ByRef R(,) As Double, ByVal m As Integer, ByVal Up As Double, ByVal Down As Double)
        For i As Integer = 0 To m - 1
            MapRange(R, i, i, 0, R.Length \ m - 1, Up, Down)
        Next
    End Sub

    '每一列各自线性映射到 [Down, Up]
    Public Sub Math_Matrix_ValueMappingCol(ByRef R(,) As Double, ByVal m As Integer, ByVal Up As Double, ByVal Down As Double)
        For j As Integer = 0 To R.Length \ m - 1
            MapRange(R, 0, m - 1, j, j, Up, Down)
        Next
    End Sub

    '标准化: 1 除以 2-范数, 2 z 分数 (x-均值)/样本标准差, 3 除以样本标准差, 4 映射到 [0,1]
    Public Function Standardization(ByVal A(,) As Double, ByVal Type_ As Integer) As Double(,)
        Dim n As Integer = A.Length, sum As Double = 0, sq As Double = 0
        Dim mx As Double = Double.NegativeInfinity, mn As Double = Double.PositiveInfinity
        For Each v As Double In A
            sum += v : sq += v * v
            mx = Math.Max(mx, v) : mn = Math.Min(mn, v)
        Next
        Dim mean As Double = sum / n, ss As Double = 0
        For Each v As Double In A
            ss += (v - mean) ^ 2
        Next
        Dim sd As Double = Math.Sqrt(ss / (n - 1))
        Dim r(A.GetLength(0) - 1, A.GetLength(1) - 1) As Double
        For i As Integer = 0 To A.GetLength(0) - 1
            For j As Integer = 0 To A.GetLength(1) - 1
                Select Case Type_
                    Case 1 : r(i, j) = A(i, j) / Math.Sqrt(sq)
                    Case 2 : r(i, j) = (A(i, j) - mean) / sd
                    Case 3 : r(i, j) = A(i, j) / sd
                    Case Else : r(i, j) = (A(i, j) - mn) / (mx - mn)
                End Select
            Next
        Next
        Return r
    End Function

    '---------------- 公式文本: 解析、求值、化简、求导 ----------------

    '表达式树: Op 为 "n" 数, "v" 变量, "f" 函数, "neg" 取负, "'" 转置, 或 + - * / \ % ^
    Private Class ExprNode
        Public Op As String
        Public Value As Double
        Public Name As String
        Public Args As New List(Of ExprNode)
    End Class

    Private Shared Function NNum(ByVal v As Double) As ExprNode
        Return New ExprNode With {.Op = "n", .Value = v}
    End Function

    Private Shared Function NOp(ByVal op As String, ByVal ParamArray a() As ExprNode) As ExprNode
        Dim r As New ExprNode With {.Op = op}
        r.Args.AddRange(a)
        Return r
    End Function

    Private Shared Function NFun(ByVal name As String, ByVal a As ExprNode) As ExprNode
        Dim r As New ExprNode With {.Op = "f", .Name = name}
        r.Args.Add(a)
        Return r
    End Function

    '解析公式文本, 语法错误返回 Nothing
    Private Function ParseExpr(ByVal s As String) As ExprNode
        If s Is Nothing Then Return Nothing
        Dim p As Integer = 0
        Try
            Dim r As ExprNode = ParseSum(s, p)
            SkipSpace(s, p)
            If p <> s.Length Then Return Nothing
            Return r
        Catch ex As FormatException
            Return Nothing
        Catch ex As OverflowException
            Return Nothing
        End Try
    End Function

    Private Sub SkipSpace(ByVal s As String, ByRef p As Integer)
        While p < s.Length AndAlso Char.IsWhiteSpace(s(p))
            p += 1
        End While
    End Sub

    Private Function Peek(ByVal s As String, ByRef p As Integer) As Char
        SkipSpace(s, p)
        Return If(p < s.Length, s(p), ChrW(0))
    End Function

    Private Function ParseSum(ByVal s As String, ByRef p As Integer) As ExprNode
        Dim r As ExprNode = ParseTerm(s, p)
        While Peek(s, p) = "+"c OrElse Peek(s, p) = "-"c
            Dim op As String = s(p) : p += 1
            r = NOp(op, r, ParseTerm(s, p))
        End While
        Return r
    End Function

    Private Function ParseTerm(ByVal s As String, ByRef p As Integer) As ExprNode
        Dim r As ExprNode = ParseUnary(s, p)
        While "*/\%".IndexOf(Peek(s, p)) >= 0
            Dim op As String = s(p) : p += 1
            r = NOp(op, r, ParseUnary(s, p))
        End While
        Return r
    End Function

    '一元负号比 ^ 低: -2^2 = -4, 2^-1 = 0.5
    Private Function ParseUnary(ByVal s As String, ByRef p As Integer) As ExprNode
        Dim c As Char = Peek(s, p)
        If c = "-"c Then p += 1 : Return NOp("neg", ParseUnary(s, p))
        If c = "+"c Then p += 1 : Return ParseUnary(s, p)
        Dim b As ExprNode = ParsePostfix(s, p)
        If Peek(s, p) = "^"c Then
            p += 1
            Return NOp("^", b, ParseUnary(s, p))
        End If
        Return b
    End Function

    Private Function ParsePostfix(ByVal s As String, ByRef p As Integer) As ExprNode
        Dim r As ExprNode = ParsePrimary(s, p)
        While Peek(s, p) = "'"c
            p += 1
            r = NOp("'", r)
        End While
        Return r
    End Function

    Private Function ParsePrimary(ByVal s As String, ByRef p As Integer) As ExprNode
        Dim c As Char = Peek(s, p)
        If c = "("c Then
            p += 1
            Dim r As ExprNode = ParseSum(s, p)
            If Peek(s, p) <> ")"c Then Throw New FormatException
            p += 1
            Return r
        End If
        Dim m As Match = Regex.Match(s.Substring(p), "^(\d+\.?\d*|\.\d+)([eE][+-]?\d+)?|^[A-Za-z_][A-Za-z0-9_]*")
        If Not m.Success Then Throw New FormatException
        p += m.Length
        If Char.IsDigit(m.Value(0)) OrElse m.Value(0) = "."c Then
            Return NNum(Double.Parse(m.Value, CultureInfo.InvariantCulture))
        End If
        If Peek(s, p) <> "("c Then Return New ExprNode With {.Op = "v", .Name = m.Value.ToLower}
        p += 1
        Dim f As New ExprNode With {.Op = "f", .Name = m.Value.ToLower}
        f.Args.Add(ParseSum(s, p))
        While Peek(s, p) = ","c
            p += 1
            f.Args.Add(ParseSum(s, p))
        End While
        If Peek(s, p) <> ")"c Then Throw New FormatException
        p += 1
        Return f
    End Function

    '控制台逐元素函数 (与 FormNumber.MathCalculate 同一组), 未知函数名时 ok=False
    Private Function ScalarFunction(ByVal name As String, ByVal x As Double, ByRef ok As Boolean) As Double
        ok = True
        Select Case name
            Case "abs" : Return Math.Abs(x)
            Case "acos" : Return Math.Acos(x)
            Case "asin" : Return Math.Asin(x)
            Case "atan" : Return Math.Atan(x)
            Case "ceiling" : Return Math.Ceiling(x)
            Case "cos" : Return Cos(x)
            Case "cosh" : Return Math.Cosh(x)
            Case "exp" : Return Math.Exp(x)
            Case "floor" : Return Math.Floor(x)
            Case "rounding" : Return Rounding(x)
            Case "log", "ln" : Return Math.Log(x)
            Case "log10" : Return Math.Log10(x)
            Case "round" : Return Math.Round(x)
            Case "sign" : Return Math.Sign(x)
            Case "sin" : Return Sin(x)
            Case "sinh" : Return Math.Sinh(x)
            Case "sqrt" : Return Math.Sqrt(x)
            Case "tan" : Return Tan(x)
            Case "tanh" : Return Math.Tanh(x)
            Case "truncate" : Return Math.Truncate(x)
            Case "cot" : Return 1 / Tan(x)
            Case "acot" : Return Math.Atan(1 / x)
            Case "coth" : Return 1 / Math.Tanh(x)
            Case "acoth" : Return 0.5 * Math.Log((x + 1) / (x - 1))
            Case "csc" : Return 1 / Sin(x)
            Case "sec" : Return 1 / Cos(x)
            Case "asinh" : Return Math.Log(x + Math.Sqrt(x * x + 1))
            Case "acosh" : Return Math.Log(x + Math.Sqrt(x * x - 1))
            Case "atanh" : Return 0.5 * Math.Log((1 + x) / (1 - x))
            Case "asec" : Return Math.Acos(1 / x)
            Case "acsc" : Return Math.Asin(1 / x)
            Case "asech" : Return Math.Log(1 / x + Math.Sqrt(1 / (x * x) - 1))
            Case "acsch" : Return Math.Log(1 / x + Math.Sqrt(1 / (x * x) + 1))
            Case "sech" : Return 1 / Math.Cosh(x)
            Case "csch" : Return 1 / Math.Sinh(x)
        End Select
        ok = False
        Return 0
    End Function

    '---- 矩阵表达式求值 (MatrixExpress 用), Lookup 按名字给出矩阵变量或 Nothing ----

    Private Function EvalMatrixExpress(ByVal Express As String, ByVal Lookup As Func(Of String, Matrix)) As Double(,)
        Dim t As ExprNode = ParseExpr(Express)
        If t Is Nothing Then Return Nothing
        Try
            Return EvalMatrix(t, Lookup)
        Catch ex As ArithmeticException
            Return Nothing
        End Try
    End Function

    Private Function EvalMatrix(ByVal t As ExprNode, ByVal Lookup As Func(Of String, Matrix)) As Double(,)
        Select Case t.Op
            Case "n"
                Return New Double(,) {{t.Value}}
            Case "v"
                Dim mt As Matrix = Lookup(t.Name)
                If mt Is Nothing Then
                    If t.Name = "inf" Then Return New Double(,) {{Double.PositiveInfinity}}
                    Return Nothing
                End If
                Dim n As Integer = mt.K1.Length \ mt.m
                Dim r(mt.m - 1, n - 1) As Double
                For i As Integer = 0 To mt.m - 1
                    For j As Integer = 0 To n - 1
                        r(i, j) = mt.K1(i, j)
                    Next
                Next
                Return r
        End Select
        Dim a(t.Args.Count - 1)(,) As Double
        For k As Integer = 0 To t.Args.Count - 1
            a(k) = EvalMatrix(t.Args(k), Lookup)
            If a(k) Is Nothing Then Return Nothing
        Next
        Select Case t.Op
            Case "f"
                Dim ok As Boolean
                ScalarFunction(t.Name, 0, ok)
                If Not ok OrElse a.Length <> 1 Then Return Nothing
                Return MapElements(a(0), Nothing, Function(x, y) ScalarFunction(t.Name, x, ok))
            Case "neg" : Return MapElements(a(0), Nothing, Function(x, y) -x)
            Case "'" : Return MatT(a(0))
            Case "+" : Return MapElements(a(0), a(1), Function(x, y) x + y)
            Case "-" : Return MapElements(a(0), a(1), Function(x, y) x - y)
            Case "%" : Return MapElements(a(0), a(1), Function(x, y) x Mod y)
            Case "*"
                If a(0).Length = 1 OrElse a(1).Length = 1 Then Return MapElements(a(0), a(1), Function(x, y) x * y)
                Return MatMul(a(0), a(1))
            Case "/"
                If a(0).Length = 1 OrElse a(1).Length = 1 Then Return MapElements(a(0), a(1), Function(x, y) x / y)
                Dim bi(,) As Double = MatInv(a(1))
                Return If(bi Is Nothing, Nothing, MatMul(a(0), bi))
            Case "\"
                If a(0).Length = 1 OrElse a(1).Length = 1 Then Return MapElements(a(0), a(1), Function(x, y) Math.Truncate(x / y))
                Dim ai(,) As Double = MatInv(a(0))
                Return If(ai Is Nothing, Nothing, MatMul(ai, a(1)))
            Case Else '^
                Dim e As Double = a(1)(0, 0)
                If a(0).Length > 1 AndAlso a(1).Length = 1 AndAlso a(0).GetLength(0) = a(0).GetLength(1) AndAlso e = Math.Floor(e) Then
                    Return MatPow(a(0), CLng(e))
                End If
                Return MapElements(a(0), a(1), Function(x, y) Math.Pow(x, y))
        End Select
    End Function

    '逐元素运算, 1x1 的一方与另一方每个元素运算; b 为 Nothing 时是一元运算; 维数不符返回 Nothing
    Private Function MapElements(ByVal a(,) As Double, ByVal b(,) As Double, ByVal f As Func(Of Double, Double, Double)) As Double(,)
        If b Is Nothing Then b = New Double(,) {{0}}
        Dim big(,) As Double = If(a.Length = 1, b, a)
        If a.Length > 1 AndAlso b.Length > 1 AndAlso (a.GetLength(0) <> b.GetLength(0) OrElse a.GetLength(1) <> b.GetLength(1)) Then Return Nothing
        Dim r(big.GetLength(0) - 1, big.GetLength(1) - 1) As Double
        For i As Integer = 0 To r.GetLength(0) - 1
            For j As Integer = 0 To r.GetLength(1) - 1
                r(i, j) = f(If(a.Length = 1, a(0, 0), a(i, j)), If(b.Length = 1, b(0, 0), b(i, j)))
            Next
        Next
        Return r
    End Function

    Private Function MatT(ByVal a(,) As Double) As Double(,)
        Dim r(a.GetLength(1) - 1, a.GetLength(0) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To a.GetLength(1) - 1
                r(j, i) = a(i, j)
            Next
        Next
        Return r
    End Function

    '矩阵乘法, 左矩阵列数与右矩阵行数不同时返回 Nothing
    Private Function MatMul(ByVal a(,) As Double, ByVal b(,) As Double) As Double(,)
        If a.GetLength(1) <> b.GetLength(0) Then Return Nothing
        Dim r(a.GetLength(0) - 1, b.GetLength(1) - 1) As Double
        For i As Integer = 0 To a.GetLength(0) - 1
            For j As Integer = 0 To b.GetLength(1) - 1
                Dim s As Double = 0
                For k As Integer = 0 To a.GetLength(1) - 1
                    s += a(i, k) * b(k, j)
                Next
                r(i, j) = s
            Next
        Next
        Return r
    End Function

    '高斯-约当列主元求逆, 非方阵或奇异时返回 Nothing
    Private Function MatInv(ByVal a(,) As Double) As Double(,)
        Dim n As Integer = a.GetLength(0)
        If a.GetLength(1) <> n Then Return Nothing
        Dim w(n - 1, 2 * n - 1) As Double, scale As Double = 0
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                w(i, j) = a(i, j) : scale = Math.Max(scale, Math.Abs(a(i, j)))
            Next
            w(i, n + i) = 1
        Next
        For c As Integer = 0 To n - 1
            Dim piv As Integer = c
            For i As Integer = c + 1 To n - 1
                If Math.Abs(w(i, c)) > Math.Abs(w(piv, c)) Then piv = i
            Next
            If Math.Abs(w(piv, c)) <= 0.000000000001 * scale OrElse scale = 0 Then Return Nothing
            For j As Integer = 0 To 2 * n - 1
                Dim t As Double = w(c, j) : w(c, j) = w(piv, j) : w(piv, j) = t
            Next
            Dim d As Double = w(c, c)
            For j As Integer = 0 To 2 * n - 1
                w(c, j) /= d
            Next
            For i As Integer = 0 To n - 1
                If i <> c AndAlso w(i, c) <> 0 Then
                    Dim f As Double = w(i, c)
                    For j As Integer = 0 To 2 * n - 1
                        w(i, j) -= f * w(c, j)
                    Next
                End If
            Next
        Next
        Dim r(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            For j As Integer = 0 To n - 1
                r(i, j) = w(i, n + j)
            Next
        Next
        Return r
    End Function

    '方阵的整数次幂 (负次幂先求逆), 平方求幂
    Private Function MatPow(ByVal a(,) As Double, ByVal e As Long) As Double(,)
        If e < 0 Then
            a = MatInv(a)
            If a Is Nothing Then Return Nothing
            e = -e
        End If
        Dim n As Integer = a.GetLength(0)
        Dim r(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            r(i, i) = 1
        Next
        While e > 0
            If e Mod 2 = 1 Then r = MatMul(r, a)
            e \= 2
            If e > 0 Then a = MatMul(a, a)
        End While
        Return r
    End Function

    '---- 公式文本输出 ----

    Private Shared Function NumText(ByVal v As Double) As String
        Return v.ToString(CultureInfo.InvariantCulture)
    End Function

    '优先级: + - 为 1, * / \ % 为 2, 负号(含负数) 为 3, ^ 为 4, 转置 5, 其它 6
    Private Shared Function Prec(ByVal t As ExprNode) As Integer
        Select Case t.Op
            Case "+", "-" : Return 1
            Case "*", "/", "\", "%" : Return 2
            Case "neg" : Return 3
            Case "^" : Return 4
            Case "'" : Return 5
            Case "n" : Return If(t.Value < 0, 3, 6)
        End Select
        Return 6
    End Function

    Private Function ExprText(ByVal t As ExprNode) As String
        Select Case t.Op
            Case "n" : Return NumText(t.Value)
            Case "v" : Return t.Name
            Case "f"
                Dim s As New List(Of String)
                For Each a As ExprNode In t.Args
                    s.Add(ExprText(a))
                Next
                Return t.Name & "(" & String.Join(",", s) & ")"
            Case "neg" : Return "-" & Wrap(t.Args(0), Prec(t.Args(0)) < 3)
            Case "'" : Return Wrap(t.Args(0), Prec(t.Args(0)) < 5) & "'"
        End Select
        Dim l As ExprNode = t.Args(0), r As ExprNode = t.Args(1), pt As Integer = Prec(t)
        If t.Op = "^" Then Return Wrap(l, Prec(l) <= 4) & "^" & Wrap(r, Prec(r) < 5)
        Dim rp As Boolean = Prec(r) = 3 OrElse Prec(r) < pt OrElse (Prec(r) = pt AndAlso t.Op <> "+" AndAlso t.Op <> "*")
        Return Wrap(l, Prec(l) < pt) & t.Op & Wrap(r, rp)
    End Function

    Private Function Wrap(ByVal t As ExprNode, ByVal paren As Boolean) As String
        Return If(paren, "(" & ExprText(t) & ")", ExprText(t))
    End Function

    '---- 化简: 把式子展开为多项式 (系数 × 各原子的幂之积), 不能展开的部分作为原子 ----

    Private Const MaxPolyTerms As Integer = 400

    Private Class SymPoly
        '单项式键 -> 系数; 单项式键 -> (原子文本 -> 指数)
        Public Coef As New Dictionary(Of String, Double)
        Public Mono As New Dictionary(Of String, SortedDictionary(Of String, Double))
    End Class

    Private Shared Function MonoKey(ByVal m As SortedDictionary(Of String, Double)) As String
        Dim s As New List(Of String)
        For Each kv In m
            s.Add(kv.Key & "^" & NumText(kv.Value))
        Next
        Return String.Join("·", s)
    End Function

    Private Shared Sub AddTerm(ByVal p As SymPoly, ByVal m As SortedDictionary(Of String, Double), ByVal c As Double)
        Dim k As String = MonoKey(m)
        If p.Coef.ContainsKey(k) Then
            Dim old As Double = p.Coef(k), s As Double = old + c
            If s = 0 OrElse Math.Abs(s) <= 0.00000000000001 * (Math.Abs(old) + Math.Abs(c)) Then
                p.Coef.Remove(k) : p.Mono.Remove(k)
            Else
                p.Coef(k) = s
            End If
        ElseIf c <> 0 Then
            p.Coef(k) = c : p.Mono(k) = m
        End If
    End Sub

    Private Shared Function PConst(ByVal c As Double) As SymPoly
        Dim p As New SymPoly
        AddTerm(p, New SortedDictionary(Of String, Double)(StringComparer.Ordinal), c)
        Return p
    End Function

    Private Shared Function PAtom(ByVal atom As String, ByVal e As Double) As SymPoly
        Dim p As New SymPoly, m As New SortedDictionary(Of String, Double)(StringComparer.Ordinal)
        m(atom) = e
        AddTerm(p, m, 1)
        Return p
    End Function

    '是常数时返回 True 并给出其值
    Private Shared Function IsConst(ByVal p As SymPoly, ByRef v As Double) As Boolean
        If p.Coef.Count = 0 Then v = 0 : Return True
        If p.Coef.Count = 1 AndAlso p.Coef.ContainsKey("") Then v = p.Coef("") : Return True
        Return False
    End Function

    Private Shared Function PAdd(ByVal a As SymPoly, ByVal b As SymPoly, ByVal sign As Double) As SymPoly
        Dim r As New SymPoly
        For Each k In a.Coef.Keys
            AddTerm(r, a.Mono(k), a.Coef(k))
        Next
        For Each k In b.Coef.Keys
            AddTerm(r, b.Mono(k), sign * b.Coef(k))
        Next
        Return r
    End Function

    '乘积项数超过上限时返回 Nothing
    Private Shared Function PMulRaw(ByVal a As SymPoly, ByVal b As SymPoly) As SymPoly
        If a.Coef.Count * b.Coef.Count > MaxPolyTerms Then Return Nothing
        Dim r As New SymPoly
        For Each ka In a.Coef.Keys
            For Each kb In b.Coef.Keys
                Dim m As New SortedDictionary(Of String, Double)(a.Mono(ka), StringComparer.Ordinal)
                For Each kv In b.Mono(kb)
                    Dim e As Double = kv.Value
                    If m.ContainsKey(kv.Key) Then e += m(kv.Key)
                    If e = 0 Then m.Remove(kv.Key) Else m(kv.Key) = e
                Next
                AddTerm(r, m, a.Coef(ka) * b.Coef(kb))
            Next
        Next
        Return r
    End Function

    '多项式不展开时整体作为一个括号原子
    Private Function AsAtom(ByVal p As SymPoly) As SymPoly
        If p.Coef.Count <= 1 Then Return p
        Return PAtom("(" & PolyText(p) & ")", 1)
    End Function

    Private Function PMul(ByVal a As SymPoly, ByVal b As SymPoly) As SymPoly
        Dim r As SymPoly = PMulRaw(a, b)
        If r Is Nothing Then r = PMulRaw(AsAtom(a), AsAtom(b))
        Return r
    End Function

    '单项式(系数 c)的 e 次幂, 其余情况返回 Nothing
    Private Shared Function PMonoPow(ByVal p As SymPoly, ByVal e As Double) As SymPoly
        If p.Coef.Count <> 1 Then Return Nothing
        Dim k As String = p.Coef.Keys.First(), c As Double = Math.Pow(p.Coef(k), e)
        If Double.IsNaN(c) Then Return Nothing
        Dim m As New SortedDictionary(Of String, Double)(StringComparer.Ordinal)
        For Each kv In p.Mono(k)
            m(kv.Key) = kv.Value * e
        Next
        Dim r As New SymPoly
        AddTerm(r, m, c)
        Return r
    End Function

    Private Function ToPoly(ByVal t As ExprNode) As SymPoly
        Dim v As Double, w As Double
        Select Case t.Op
            Case "n" : Return PConst(t.Value)
            Case "v" : Return PAtom(t.Name, 1)
            Case "neg" : Return PAdd(New SymPoly, ToPoly(t.Args(0)), -1)
            Case "+" : Return PAdd(ToPoly(t.Args(0)), ToPoly(t.Args(1)), 1)
            Case "-" : Return PAdd(ToPoly(t.Args(0)), ToPoly(t.Args(1)), -1)
            Case "*" : Return PMul(ToPoly(t.Args(0)), ToPoly(t.Args(1)))
            Case "/"
                Dim a As SymPoly = ToPoly(t.Args(0)), b As SymPoly = ToPoly(t.Args(1))
                If IsConst(b, v) Then
                    If v = 0 Then Throw New FormatException
                    Return PMul(a, PConst(1 / v))
                End If
                Dim bi As SymPoly = PMonoPow(b, -1)
                If bi Is Nothing Then bi = PAtom("(" & PolyText(b) & ")", -1)
                Return PMul(a, bi)
            Case "^"
                Dim a As SymPoly = ToPoly(t.Args(0)), b As SymPoly = ToPoly(t.Args(1))
                If IsConst(b, w) Then
                    If IsConst(a, v) Then
                        v = Math.Pow(v, w)
                        If Double.IsNaN(v) Then Throw New FormatException
                        Return PConst(v)
                    End If
                    If w = Math.Floor(w) AndAlso w >= 0 AndAlso w <= 64 Then
                        Dim r As SymPoly = PConst(1)
                        For k As Integer = 1 To CInt(w)
                            r = PMulRaw(r, a)
                            If r Is Nothing Then Exit For
                        Next
                        If r IsNot Nothing Then Return r
                        Return PAtom("(" & PolyText(a) & ")", w)
                    End If
                    Dim pm As SymPoly = PMonoPow(a, w)
                    '非整数次幂只合并到单个原子上 (x^2)^0.5 -> x
                    If pm IsNot Nothing AndAlso a.Coef.Values.First() = 1 AndAlso a.Mono(a.Coef.Keys.First()).Count = 1 Then Return pm
                    If w = Math.Floor(w) AndAlso pm IsNot Nothing Then Return pm
                    Return PAtom(AtomText(a), w)
                End If
                Return PAtom(AtomText(a) & "^" & AtomText(b), 1)
            Case "f"
                Dim s As New List(Of String)
                Dim allConst As Boolean = True
                Dim args As New List(Of Double)
                For Each a As ExprNode In t.Args
                    Dim pa As SymPoly = ToPoly(a)
                    If IsConst(pa, v) Then args.Add(v) Else allConst = False
                    s.Add(PolyText(pa))
                Next
                If allConst AndAlso args.Count = 1 Then
                    Dim ok As Boolean
                    v = ScalarFunction(t.Name, args(0), ok)
                    If ok AndAlso Not Double.IsNaN(v) AndAlso Not Double.IsInfinity(v) Then Return PConst(v)
                End If
                Return PAtom(t.Name & "(" & String.Join(",", s) & ")", 1)
        End Select
        '\ % 转置: 子式化简后整体作为原子
        Dim c As New ExprNode With {.Op = t.Op}
        For Each a As ExprNode In t.Args
            Dim pa As SymPoly = ToPoly(a)
            c.Args.Add(If(IsConst(pa, v), NNum(v), New ExprNode With {.Op = "v", .Name = AtomText(pa)}))
        Next
        Return PAtom("(" & ExprText(c) & ")", 1)
    End Function

    '作为一个因子时的文本: 非单个名字/函数/括号时加括号
    Private Function AtomText(ByVal p As SymPoly) As String
        Dim s As String = PolyText(p)
        If IsSimpleAtom(s) Then Return s
        Return "(" & s & ")"
    End Function

    '是名字、数、函数调用或整体括号
    Private Shared Function IsSimpleAtom(ByVal s As String) As Boolean
        If Regex.IsMatch(s, "^([A-Za-z_][A-Za-z0-9_]*|\d+(\.\d+)?)$") Then Return True
        Dim k As Integer = s.IndexOf("("c)
        If k < 0 OrElse Not s.EndsWith(")") OrElse Not Regex.IsMatch(s.Substring(0, k), "^([A-Za-z_][A-Za-z0-9_]*)?$") Then Return False
        Dim depth As Integer = 0
        For i As Integer = k To s.Length - 1
            If s(i) = "("c Then depth += 1
            If s(i) = ")"c Then depth -= 1
            If depth = 0 AndAlso i < s.Length - 1 Then Return False
        Next
        Return True
    End Function

    Private Function PolyText(ByVal p As SymPoly) As String
        If p.Coef.Count = 0 Then Return "0"
        Dim keys As New List(Of String)(p.Coef.Keys)
        Dim deg As Func(Of String, Double) = Function(k)
                                                  Dim d As Double = 0
                                                  For Each e In p.Mono(k).Values
                                                      If e > 0 Then d += e
                                                  Next
                                                  Return d
                                              End Function
        keys.Sort(Function(x, y)
                      Dim c As Integer = deg(y).CompareTo(deg(x))
                      Return If(c <> 0, c, String.CompareOrdinal(x, y))
                  End Function)
        Dim sb As New System.Text.StringBuilder
        For Each k In keys
            Dim c As Double = p.Coef(k)
            Dim num As New List(Of String), den As New List(Of String)
            For Each kv In p.Mono(k)
                Dim a As String = kv.Key, e As Double = Math.Abs(kv.Value)
                If e <> 1 AndAlso Not IsSimpleAtom(a) Then a = "(" & a & ")"
                If e <> 1 Then a &= "^" & NumText(e)
                If kv.Value > 0 Then num.Add(a) Else den.Add(a)
            Next
            Dim term As String
            If num.Count = 0 Then
                term = NumText(Math.Abs(c))
            ElseIf Math.Abs(c) = 1 Then
                term = String.Join("*", num)
            Else
                term = NumText(Math.Abs(c)) & "*" & String.Join("*", num)
            End If
            If den.Count = 1 Then term &= "/" & den(0)
            If den.Count > 1 Then term &= "/(" & String.Join("*", den) & ")"
            If c < 0 Then
                sb.Append("-")
            ElseIf sb.Length > 0 Then
                sb.Append("+")
            End If
            sb.Append(term)
        Next
        Return sb.ToString
    End Function

    '化简公式: 展开并合并同类项, 多项式按次数降序; 式子有误时返回 ""
    Public Function Simplef(ByVal f As String) As String
        Dim t As ExprNode = ParseExpr(f)
        If t Is Nothing Then Return ""
        Try
            Return PolyText(ToPoly(t))
        Catch ex As FormatException
            Return ""
        End Try
    End Function

    '检查公式是否合乎表达式的语法
    Public Function SimpleIsOK(ByVal f As String) As Boolean
        Return ParseExpr(f) IsNot Nothing
    End Function

    '---- 符号求导 ----

    Private Shared Function DependsOn(ByVal t As ExprNode, ByVal x As String) As Boolean
        If t.Op = "v" Then Return t.Name = x
        For Each a As ExprNode In t.Args
            If DependsOn(a, x) Then Return True
        Next
        Return False
    End Function

    Private Shared Function IsNum(ByVal t As ExprNode, ByVal v As Double) As Boolean
        Return t.Op = "n" AndAlso t.Value = v
    End Function

    Private Shared Function MkNeg(ByVal a As ExprNode) As ExprNode
        If a.Op = "n" Then Return NNum(-a.Value)
        If a.Op = "neg" Then Return a.Args(0)
        Return NOp("neg", a)
    End Function

    Private Shared Function MkAdd(ByVal a As ExprNode, ByVal b As ExprNode) As ExprNode
        If a.Op = "n" AndAlso b.Op = "n" Then Return NNum(a.Value + b.Value)
        If IsNum(a, 0) Then Return b
        If IsNum(b, 0) Then Return a
        If b.Op = "neg" Then Return NOp("-", a, b.Args(0))
        If b.Op = "n" AndAlso b.Value < 0 Then Return NOp("-", a, NNum(-b.Value))
        Return NOp("+", a, b)
    End Function

    Private Shared Function MkSub(ByVal a As ExprNode, ByVal b As ExprNode) As ExprNode
        If a.Op = "n" AndAlso b.Op = "n" Then Return NNum(a.Value - b.Value)
        If IsNum(b, 0) Then Return a
        If IsNum(a, 0) Then Return MkNeg(b)
        If b.Op = "neg" Then Return NOp("+", a, b.Args(0))
        Return NOp("-", a, b)
    End Function

    Private Shared Function MkMul(ByVal a As ExprNode, ByVal b As ExprNode) As ExprNode
        If a.Op = "n" AndAlso b.Op = "n" Then Return NNum(a.Value * b.Value)
        If IsNum(a, 0) OrElse IsNum(b, 0) Then Return NNum(0)
        If IsNum(a, 1) Then Return b
        If IsNum(b, 1) Then Return a
        If IsNum(a, -1) Then Return MkNeg(b)
        If IsNum(b, -1) Then Return MkNeg(a)
        If a.Op = "neg" Then Return MkNeg(MkMul(a.Args(0), b))
        If b.Op = "neg" Then Return MkNeg(MkMul(a, b.Args(0)))
        If b.Op = "n" Then Return NOp("*", b, a)
        Return NOp("*", a, b)
    End Function

    Private Shared Function MkDiv(ByVal a As ExprNode, ByVal b As ExprNode) As ExprNode
        If a.Op = "n" AndAlso b.Op = "n" AndAlso b.Value <> 0 Then Return NNum(a.Value / b.Value)
        If IsNum(a, 0) Then Return NNum(0)
        If IsNum(b, 1) Then Return a
        If a.Op = "neg" Then Return MkNeg(MkDiv(a.Args(0), b))
        Return NOp("/", a, b)
    End Function

    Private Shared Function MkPow(ByVal a As ExprNode, ByVal b As ExprNode) As ExprNode
        If IsNum(b, 0) Then Return NNum(1)
        If IsNum(b, 1) Then Return a
        If a.Op = "n" AndAlso b.Op = "n" Then Return NNum(Math.Pow(a.Value, b.Value))
        Return NOp("^", a, b)
    End Function

    Private Function D(ByVal t As ExprNode, ByVal x As String) As ExprNode
        If Not DependsOn(t, x) Then Return NNum(0)
        Select Case t.Op
            Case "v" : Return NNum(1)
            Case "neg" : Return MkNeg(D(t.Args(0), x))
            Case "+" : Return MkAdd(D(t.Args(0), x), D(t.Args(1), x))
            Case "-" : Return MkSub(D(t.Args(0), x), D(t.Args(1), x))
        End Select
        Dim u As ExprNode = t.Args(0)
        Select Case t.Op
            Case "*"
                Dim v As ExprNode = t.Args(1)
                Return MkAdd(MkMul(D(u, x), v), MkMul(u, D(v, x)))
            Case "/"
                Dim v As ExprNode = t.Args(1)
                If Not DependsOn(v, x) Then Return MkDiv(D(u, x), v)
                Return MkDiv(MkSub(MkMul(D(u, x), v), MkMul(u, D(v, x))), MkPow(v, NNum(2)))
            Case "^"
                Dim v As ExprNode = t.Args(1)
                If Not DependsOn(v, x) Then Return MkMul(MkMul(v, MkPow(u, MkSub(v, NNum(1)))), D(u, x))
                If Not DependsOn(u, x) Then Return MkMul(MkMul(t, NFun("ln", u)), D(v, x))
                Return MkMul(t, MkAdd(MkMul(D(v, x), NFun("ln", u)), MkDiv(MkMul(v, D(u, x)), u)))
            Case "f"
                If t.Args.Count <> 1 Then Throw New FormatException
                Dim g As ExprNode
                Dim one As ExprNode = NNum(1), sq As ExprNode = MkPow(u, NNum(2))
                Select Case t.Name
                    Case "sin" : g = NFun("cos", u)
                    Case "cos" : g = MkNeg(NFun("sin", u))
                    Case "tan" : g = MkDiv(one, MkPow(NFun("cos", u), NNum(2)))
                    Case "cot" : g = MkNeg(MkDiv(one, MkPow(NFun("sin", u), NNum(2))))
                    Case "sec" : g = MkDiv(NFun("sin", u), MkPow(NFun("cos", u), NNum(2)))
                    Case "csc" : g = MkNeg(MkDiv(NFun("cos", u), MkPow(NFun("sin", u), NNum(2))))
                    Case "asin" : g = MkDiv(one, NFun("sqrt", MkSub(one, sq)))
                    Case "acos" : g = MkNeg(MkDiv(one, NFun("sqrt", MkSub(one, sq))))
                    Case "atan" : g = MkDiv(one, MkAdd(one, sq))
                    Case "acot" : g = MkNeg(MkDiv(one, MkAdd(one, sq)))
                    Case "sinh" : g = NFun("cosh", u)
                    Case "cosh" : g = NFun("sinh", u)
                    Case "tanh" : g = MkDiv(one, MkPow(NFun("cosh", u), NNum(2)))
                    Case "coth" : g = MkNeg(MkDiv(one, MkPow(NFun("sinh", u), NNum(2))))
                    Case "asinh" : g = MkDiv(one, NFun("sqrt", MkAdd(sq, one)))
                    Case "acosh" : g = MkDiv(one, NFun("sqrt", MkSub(sq, one)))
                    Case "atanh", "acoth" : g = MkDiv(one, MkSub(one, sq))
                    Case "exp" : g = t
                    Case "ln", "log" : g = MkDiv(one, u)
                    Case "log10", "lg" : g = MkDiv(one, MkMul(u, NNum(Math.Log(10))))
                    Case "sqrt" : g = MkDiv(one, MkMul(NNum(2), t))
                    Case "abs" : g = NFun("sign", u)
                    Case Else : Throw New FormatException
                End Select
                Return MkMul(g, D(u, x))
        End Select
        Throw New FormatException
    End Function

    '对 x 求导; IsSimple=True 时结果再展开化简 (逐阶求导时式子不膨胀, 常数导数为 "0"); 式子有误返回 ""
    Public Function Diff(ByVal f As String, ByVal x As String, ByVal IsSimple As Boolean) As String
        Dim t As ExprNode = ParseExpr(f)
        If t Is Nothing Then Return ""
        Try
            Dim d As ExprNode = Me.D(t, x.ToLower)
            Return If(IsSimple, PolyText(ToPoly(d)), ExprText(d))
        Catch ex As FormatException
            Return ""
        End Try
    End Function

    '把控制台写法的函数名 (sin, ln, lg ...) 换成生成代码可用的 Math 调用
    Public Function GetShortFunctionExpress(ByVal f As String) As String
        Return Regex.Replace(f, "(?<![\w.])(asin|acos|atan2|atan|sinh|cosh|tanh|sin|cos|tan|exp|sqrt|abs|sign|floor|ceiling|round|truncate|log10|lg|ln|log|pow|max|min)\s*\(",
                             Function(m As Match)
                                 Dim n As String = m.Groups(1).Value.ToLower
                                 If n = "ln" Then n = "log"
                                 If n = "lg" Then n = "log10"
                                 Return "Math." & Char.ToUpper(n(0)) & n.Substring(1) & "("
                             End Function, RegexOptions.IgnoreCase)
    End Function
End Class
