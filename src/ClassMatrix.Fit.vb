Imports System.CodeDom.Compiler
Imports System.Reflection

''' <summary>Fitting, root finding, nonlinear systems, optimisation and linear programming.</summary>
Partial Public Class ClassMatrix
    Private Shared ReadOnly C4Rnd As New Random()

#Region "共用工具"
    ''' <summary>Compiles each formula as VB code in the named variables; Nothing when it does not compile.</summary>
    Private Function C4Compile(ByVal formulas() As String, ByVal names() As String) As Func(Of Double(), Double)()
        Dim src As New System.Text.StringBuilder
        src.AppendLine("Imports System" & vbCrLf & "Imports System.Math" & vbCrLf & "Imports Microsoft.VisualBasic")
        src.AppendLine("Public Module FitCode")
        For k As Integer = 0 To formulas.Length - 1
            Dim f As String = formulas(k).Replace("--", "+").Replace("+-", "-")
            f = System.Text.RegularExpressions.Regex.Replace(f, "(?i)\binf\b", "Double.PositiveInfinity")
            src.AppendLine("Public Function F" & k & "(ByVal v__() As Double) As Double")
            For j As Integer = 0 To names.Length - 1
                If names(j).Trim <> "" Then src.AppendLine("Dim " & names(j).Trim & " As Double = v__(" & j & ")")
            Next
            src.AppendLine("Return " & f & vbCrLf & "End Function")
        Next
        src.AppendLine("End Module")
        Try
            Dim pars As New CompilerParameters With {.GenerateExecutable = False, .GenerateInMemory = True}
            pars.ReferencedAssemblies.Add("System.dll")
            Dim res = New VBCodeProvider().CompileAssemblyFromSource(pars, src.ToString)
            If res.Errors.HasErrors Then Return Nothing
            Dim t As Type = res.CompiledAssembly.GetType("FitCode")
            Dim fs(formulas.Length - 1) As Func(Of Double(), Double)
            For k As Integer = 0 To formulas.Length - 1
                fs(k) = CType([Delegate].CreateDelegate(GetType(Func(Of Double(), Double)), t.GetMethod("F" & k)), Func(Of Double(), Double))
            Next
            Return fs
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>Reads a number from text; False when it is not one.</summary>
    Private Function C4Num(ByVal s As String, ByRef v As Double) As Boolean
        Return Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) OrElse
            Double.TryParse(s, v)
    End Function

    ''' <summary>Joins values and a trailing extra value with commas.</summary>
    Private Function C4Join(ByVal x() As Double, ByVal extra As Double) As String
        Dim s As New List(Of String)
        For Each v As Double In x
            s.Add(CStr(v))
        Next
        s.Add(CStr(extra))
        Return String.Join(",", s)
    End Function

    Private Function C4Bad(ByVal v As Double) As Boolean
        Return Double.IsNaN(v) OrElse Double.IsInfinity(v)
    End Function

    ''' <summary>Solves A·x = b by the column-pivoted LU of ClassMatrix.Linear; Nothing when a pivot is below 1E-300 or not finite.</summary>
    Private Function C4Solve(ByVal A(,) As Double, ByVal b() As Double) As Double()
        Dim n As Integer = b.Length, lu(,) As Double = A.Clone, piv(n - 1) As Integer, sg As Integer, B1(n - 1, 0) As Double
        If Not LuFull(lu, piv, Nothing, sg, 1.0E-300) Then Return Nothing
        For i As Integer = 0 To n - 1
            If C4Bad(lu(i, i)) Then Return Nothing
            B1(i, 0) = b(i)
        Next
        Dim X1(,) As Double = LuSolve(lu, piv, B1), r(n - 1) As Double
        For i As Integer = 0 To n - 1
            r(i) = X1(i, 0)
        Next
        Return r
    End Function

    ''' <summary>Least squares for the design matrix G (rows = samples) by the normal equations.</summary>
    Private Function C4LinLS(ByVal G(,) As Double, ByVal y() As Double) As Double()
        Dim n As Integer = G.GetLength(0), k As Integer = G.GetLength(1)
        Dim N_(k - 1, k - 1), r(k - 1) As Double
        For i As Integer = 0 To n - 1
            For a As Integer = 0 To k - 1
                r(a) += G(i, a) * y(i)
                For b As Integer = a To k - 1
                    N_(a, b) += G(i, a) * G(i, b)
                Next
            Next
        Next
        For a As Integer = 0 To k - 1
            For b As Integer = 0 To a - 1
                N_(a, b) = N_(b, a)
            Next
        Next
        Return C4Solve(N_, r)
    End Function

    ''' <summary>Forward-difference Jacobian of Rf at p (r0 = Rf(p)); step h(j) when given and positive.</summary>
    Private Function C4Jac(ByVal Rf As Func(Of Double(), Double()), ByVal p() As Double, ByVal r0() As Double, Optional ByVal h() As Double = Nothing) As Double(,)
        Dim J(r0.Length - 1, p.Length - 1) As Double
        For c As Integer = 0 To p.Length - 1
            Dim q() As Double = CType(p.Clone, Double())
            Dim d As Double = 0.0000001 * Math.Max(1, Math.Abs(p(c)))
            If h IsNot Nothing AndAlso h(c) > 0 Then d = h(c)
            q(c) += d
            Dim r1() As Double = Rf(q)
            For i As Integer = 0 To r0.Length - 1
                J(i, c) = (r1(i) - r0(i)) / d
            Next
        Next
        Return J
    End Function

    Private Function C4SSE(ByVal r() As Double) As Double
        Dim s As Double = 0
        For Each v As Double In r
            s += v * v
        Next
        Return s
    End Function

    ''' <summary>
    ''' Levenberg–Marquardt on Σr²: damping lam·D (D = diag(JᵀJ) when W is Nothing, else W); nu
    ''' scales lam (nu &lt;= 1 keeps it fixed and takes every step); lam &lt; 0 starts at 1e-3·max diag.
    ''' Stops on SSE &lt;= sseTol, or all |Δp| &lt;= stepTol. Returns the SSE, NaN on failure.
    ''' </summary>
    Private Function C4LM(ByVal Rf As Func(Of Double(), Double()), ByRef p() As Double, ByVal maxIter As Integer, ByVal sseTol As Double,
                          ByVal stepTol() As Double, ByVal lam As Double, ByVal nu As Double, ByVal W() As Double,
                          Optional ByVal lo() As Double = Nothing, Optional ByVal hi() As Double = Nothing,
                          Optional ByVal trace As Boolean = False, Optional ByRef used As Integer = 0) As Double
        Dim n As Integer = p.Length, r() As Double = Rf(p), sse As Double = C4SSE(r)
        If C4Bad(sse) Then Return Double.NaN
        used = 0
        For it As Integer = 1 To maxIter
            used = it
            If sse <= sseTol Then Exit For
            Dim J(,) As Double = C4Jac(Rf, p, r), JtJ(n - 1, n - 1), g(n - 1) As Double
            For a As Integer = 0 To n - 1
                For i As Integer = 0 To r.Length - 1
                    g(a) -= J(i, a) * r(i)
                Next
                For b As Integer = 0 To n - 1
                    Dim s As Double = 0
                    For i As Integer = 0 To r.Length - 1
                        s += J(i, a) * J(i, b)
                    Next
                    JtJ(a, b) = s
                Next
            Next
            If lam < 0 Then
                lam = 0
                For a As Integer = 0 To n - 1
                    lam = Math.Max(lam, JtJ(a, a))
                Next
                lam = Math.Max(lam * 0.001, 1.0E-12)
            End If
            Dim improved As Boolean = False, dp() As Double = Nothing
            For tries As Integer = 0 To 40
                Dim Bm(n - 1, n - 1) As Double
                For a As Integer = 0 To n - 1
                    For b As Integer = 0 To n - 1
                        Bm(a, b) = JtJ(a, b)
                    Next
                    Dim d As Double = If(W Is Nothing, Math.Max(JtJ(a, a), 1.0E-12), W(a))
                    Bm(a, a) += lam * d
                Next
                dp = C4Solve(Bm, g)
                Dim q(n - 1) As Double
                If dp IsNot Nothing Then
                    For a As Integer = 0 To n - 1
                        q(a) = p(a) + dp(a)
                        If lo IsNot Nothing AndAlso lo(a) < hi(a) Then q(a) = Math.Min(hi(a), Math.Max(lo(a), q(a)))
                        dp(a) = q(a) - p(a)
                    Next
                    Dim rq() As Double = Rf(q), sq As Double = C4SSE(rq)
                    If nu <= 1 Then
                        If C4Bad(sq) Then Return Double.NaN
                        p = q : r = rq : sse = sq : improved = True : Exit For
                    End If
                    If Not C4Bad(sq) AndAlso sq <= sse Then
                        p = q : r = rq : sse = sq : improved = True
                        lam = Math.Max(lam / nu, 1.0E-15)
                        Exit For
                    End If
                ElseIf nu <= 1 Then
                    Return Double.NaN
                End If
                lam *= nu
            Next
            If trace Then Debug.WriteLine("LM " & it & ": " & sse)
            If Not improved Then Exit For
            If stepTol IsNot Nothing Then
                Dim small As Boolean = True
                For a As Integer = 0 To n - 1
                    If Math.Abs(dp(a)) > stepTol(a) Then small = False
                Next
                If small Then Exit For
            End If
        Next
        Return sse
    End Function

    ''' <summary>f(), or NaN when it throws.</summary>
    Private Function C4Try(ByVal f As Func(Of Double)) As Double
        Try
            Return f()
        Catch ex As Exception
            Return Double.NaN
        End Try
    End Function

    ''' <summary>Residuals of the equation formulas at x; NaN entries when evaluation fails.</summary>
    Private Function C4System(ByVal eqs() As String, ByVal vars() As String) As Func(Of Double(), Double())
        Dim list As New List(Of String)
        For Each s As String In eqs
            If s.Trim <> "" Then list.Add(s)
        Next
        Dim fs = C4Compile(list.ToArray, vars)
        If fs Is Nothing Then Return Nothing
        Return Function(x() As Double)
                   Dim r(fs.Length - 1) As Double
                   For i As Integer = 0 To fs.Length - 1
                       r(i) = C4Try(Function() fs(i)(x))
                   Next
                   Return r
               End Function
    End Function
#End Region

#Region "一元方程求根"
    ''' <summary>Newton's method for f(x)=0 with a Richardson-extrapolated derivative of loopk levels; "root,|f|" or "".</summary>
    Public Function SolveRootNewton(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal error_ As String, ByVal loopn As String, ByVal loopk As String) As String
        Dim v, e, nd, kd As Double
        If Not (C4Num(x0, v) And C4Num(error_, e) And C4Num(loopn, nd) And C4Num(loopk, kd)) Then Return ""
        Dim fs = C4Compile(New String() {f}, New String() {x})
        If fs Is Nothing Then Return ""
        Dim Fx As Func(Of Double, Double) = Function(t) fs(0)(New Double() {t})
        Dim levels As Integer = Math.Max(1, CInt(kd))
        Try
            For it As Integer = 1 To CInt(nd)
                Dim fv As Double = Fx(v)
                If C4Bad(fv) Then Return ""
                If Math.Abs(fv) = 0 Then Return C4Join(New Double() {v}, 0)
                Dim h As Double = 0.01 * Math.Max(1, Math.Abs(v)), Td(levels - 1) As Double
                For i As Integer = 0 To levels - 1
                    Td(i) = (Fx(v + h) - Fx(v - h)) / (2 * h)
                    Dim p As Double = 4
                    For k As Integer = i - 1 To 0 Step -1
                        Td(k) = Td(k + 1) + (Td(k + 1) - Td(k)) / (p - 1)
                        p *= 4
                    Next
                    h /= 2
                Next
                Dim d As Double = Td(0)
                If d = 0 OrElse C4Bad(d) Then Return ""
                Dim nx As Double = v - fv / d
                If C4Bad(nx) Then Return ""
                Dim dx As Double = Math.Abs(nx - v)
                v = nx
                If dx <= e Then Return C4Join(New Double() {v}, Math.Abs(Fx(v)))
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>Steffensen's method for f(x)=0; "root,|f|" or "".</summary>
    Public Function SolveRootSteffensen(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal Error_ As String, ByVal loopn As String) As String
        Dim v, e, nd As Double
        If Not (C4Num(x0, v) And C4Num(Error_, e) And C4Num(loopn, nd)) Then Return ""
        Dim fs = C4Compile(New String() {f}, New String() {x})
        If fs Is Nothing Then Return ""
        Try
            For it As Integer = 1 To CInt(nd)
                Dim fv As Double = fs(0)(New Double() {v})
                If C4Bad(fv) Then Return ""
                If fv = 0 Then Return C4Join(New Double() {v}, 0)
                Dim d As Double = fs(0)(New Double() {v + fv}) - fv
                If d = 0 OrElse C4Bad(d) Then Return ""
                Dim nx As Double = v - fv * fv / d
                If C4Bad(nx) Then Return ""
                Dim dx As Double = Math.Abs(nx - v)
                v = nx
                If dx <= e Then Return C4Join(New Double() {v}, Math.Abs(fs(0)(New Double() {v})))
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function
#End Region

#Region "非线性方程组"
    ''' <summary>Newton iteration with a difference Jacobian (least-squares step, so fewer equations than unknowns work); 1×n row or Nothing.</summary>
    Public Function NonLinerSolve(ByVal eqs() As String, ByVal vars() As String, ByVal x0() As String, ByVal tol As String, ByVal step_ As String, ByVal loops As Integer) As Double(,)
        Dim t, h As Double
        If Not (C4Num(tol, t) And C4Num(step_, h)) Then Return Nothing
        Dim x(vars.Length - 1), hs(vars.Length - 1) As Double
        For i As Integer = 0 To vars.Length - 1
            If Not C4Num(x0(i), x(i)) Then Return Nothing
            hs(i) = h
        Next
        Dim Rf = C4System(eqs, vars)
        If Rf Is Nothing Then Return Nothing
        For it As Integer = 1 To loops
            Dim r0() As Double = Rf(x)
            If C4Bad(C4SSE(r0)) Then Return Nothing
            If Math.Sqrt(C4SSE(r0)) <= t Then Exit For
            Dim J(,) As Double = C4Jac(Rf, x, r0, hs), m As Integer = r0.Length, n As Integer = x.Length
            ' 最小范数步: dx = -Jᵀ(JJᵀ + εI)⁻¹ r
            Dim JJ(m - 1, m - 1) As Double
            For a As Integer = 0 To m - 1
                For b As Integer = 0 To m - 1
                    For c As Integer = 0 To n - 1
                        JJ(a, b) += J(a, c) * J(b, c)
                    Next
                Next
                JJ(a, a) += 1.0E-12
            Next
            Dim y() As Double = C4Solve(JJ, r0)
            If y Is Nothing Then Return Nothing
            Dim dmax As Double = 0
            For c As Integer = 0 To n - 1
                Dim d As Double = 0
                For a As Integer = 0 To m - 1
                    d += J(a, c) * y(a)
                Next
                x(c) -= d : dmax = Math.Max(dmax, Math.Abs(d))
            Next
            If dmax <= t * 0.001 Then Exit For
        Next
        Dim rr() As Double = Rf(x)
        If C4Bad(C4SSE(rr)) OrElse Math.Sqrt(C4SSE(rr)) > Math.Max(t, 1.0E-12) * 1000 Then Return Nothing
        Dim res(0, x.Length - 1) As Double
        For i As Integer = 0 To x.Length - 1
            res(0, i) = x(i)
        Next
        Return res
    End Function

    ''' <summary>Levenberg–Marquardt with automatic damping; stops when every |Δx_j| &lt;= d(j) or ‖F‖ &lt;= tol; "x…,‖F‖" or "".</summary>
    Public Function nonlin_LM(ByVal eqs() As String, ByVal vars() As String, ByVal x0() As Double, ByVal d() As Double, ByVal tol As Double, ByVal loops As Integer) As String
        Dim Rf = C4System(eqs, vars)
        If Rf Is Nothing Then Return ""
        Dim x() As Double = CType(x0.Clone, Double())
        Dim sse As Double = C4LM(Rf, x, loops, tol * tol, d, -1, 2, Nothing)
        If C4Bad(sse) Then Return ""
        Return C4Join(x, Math.Sqrt(sse))
    End Function

    ''' <summary>Levenberg–Marquardt with damping d(j)·lam, lam scaled by v (v &gt; 1); trace writes each step to Debug; "x…,‖F‖" or "".</summary>
    Public Function NonLinerSolve_LM(ByVal eqs() As String, ByVal vars() As String, ByVal d() As Double, ByVal x0() As Double, ByVal v As Double, ByVal tol As Double, ByVal loops As Integer, ByVal trace As Boolean) As String
        Dim Rf = C4System(eqs, vars)
        If Rf Is Nothing Then Return ""
        Dim x() As Double = CType(x0.Clone, Double()), W(x0.Length - 1) As Double
        For i As Integer = 0 To W.Length - 1
            W(i) = If(d(i) > 0, d(i), 1)
        Next
        Dim sse As Double = C4LM(Rf, x, loops, tol * tol, Nothing, 1, If(v > 1, v, 2.5), W, Nothing, Nothing, trace)
        If C4Bad(sse) Then Return ""
        Return C4Join(x, Math.Sqrt(sse))
    End Function

    ''' <summary>
    ''' Quasi-Newton on F(x)=0: type 0 BFGS and type -1 DFP on ½‖F‖² with backtracking, type 1
    ''' Broyden's update of the Jacobian; "x…,‖F‖" or "".
    ''' </summary>
    Public Function nonlin_BFS_BSM(ByVal eqs() As String, ByVal vars() As String, ByVal x0() As Double, ByVal tol As Double, ByVal loops As Integer, ByVal type_ As Integer) As String
        Dim Rf = C4System(eqs, vars)
        If Rf Is Nothing Then Return ""
        Dim n As Integer = x0.Length, x() As Double = CType(x0.Clone, Double()), r() As Double = Rf(x)
        If C4Bad(C4SSE(r)) Then Return ""
        Dim J(,) As Double = C4Jac(Rf, x, r), m As Integer = r.Length
        Dim H(n - 1, n - 1) As Double
        For i As Integer = 0 To n - 1
            H(i, i) = 1
        Next
        Dim grad As Func(Of Double(,), Double(), Double()) = Function(Jm, rv)
                                                               Dim g(n - 1) As Double
                                                               For c As Integer = 0 To n - 1
                                                                   For a As Integer = 0 To m - 1
                                                                       g(c) += Jm(a, c) * rv(a)
                                                                   Next
                                                               Next
                                                               Return g
                                                           End Function
        Dim gv() As Double = grad(J, r)
        For it As Integer = 1 To loops
            If Math.Sqrt(C4SSE(r)) <= tol Then Exit For
            Dim dx(n - 1) As Double
            If type_ = 1 Then
                If m <> n Then Return ""
                Dim neg(m - 1) As Double
                For a As Integer = 0 To m - 1
                    neg(a) = -r(a)
                Next
                dx = C4Solve(J, neg)
                If dx Is Nothing Then J = C4Jac(Rf, x, r) : dx = C4Solve(J, neg)
                If dx Is Nothing Then Return ""
            Else
                For a As Integer = 0 To n - 1
                    For b As Integer = 0 To n - 1
                        dx(a) -= H(a, b) * gv(b)
                    Next
                Next
            End If
            ' 回溯线搜索
            Dim t As Double = 1, xn(n - 1) As Double, rn() As Double = Nothing, f0 As Double = C4SSE(r)
            For k As Integer = 0 To 50
                For a As Integer = 0 To n - 1
                    xn(a) = x(a) + t * dx(a)
                Next
                rn = Rf(xn)
                If Not C4Bad(C4SSE(rn)) AndAlso C4SSE(rn) < f0 Then Exit For
                t /= 2
            Next
            If C4Bad(C4SSE(rn)) OrElse C4SSE(rn) >= f0 Then Exit For
            Dim s(n - 1) As Double
            For a As Integer = 0 To n - 1
                s(a) = xn(a) - x(a)
            Next
            If type_ = 1 Then
                ' Broyden: J += (Δr - J s) sᵀ / sᵀs
                Dim ss As Double = 0
                For a As Integer = 0 To n - 1
                    ss += s(a) * s(a)
                Next
                For a As Integer = 0 To m - 1
                    Dim u As Double = rn(a) - r(a)
                    For c As Integer = 0 To n - 1
                        u -= J(a, c) * s(c)
                    Next
                    For c As Integer = 0 To n - 1
                        J(a, c) += u * s(c) / ss
                    Next
                Next
                x = xn : r = rn
            Else
                Dim Jn(,) As Double = C4Jac(Rf, xn, rn), gn() As Double = grad(Jn, rn), y(n - 1), Hy(n - 1) As Double, sy, yHy As Double
                For a As Integer = 0 To n - 1
                    y(a) = gn(a) - gv(a) : sy += s(a) * y(a)
                Next
                For a As Integer = 0 To n - 1
                    For b As Integer = 0 To n - 1
                        Hy(a) += H(a, b) * y(b)
                    Next
                    yHy += y(a) * Hy(a)
                Next
                If sy > 1.0E-300 AndAlso yHy > 1.0E-300 Then
                    For a As Integer = 0 To n - 1
                        For b As Integer = 0 To n - 1
                            If type_ = -1 Then
                                H(a, b) += s(a) * s(b) / sy - Hy(a) * Hy(b) / yHy
                            Else
                                H(a, b) += (sy + yHy) * s(a) * s(b) / (sy * sy) - (Hy(a) * s(b) + s(a) * Hy(b)) / sy
                            End If
                        Next
                    Next
                End If
                x = xn : r = rn : J = Jn : gv = gn
            End If
        Next
        Return C4Join(x, Math.Sqrt(C4SSE(r)))
    End Function
#End Region
#Region "直接搜索与罚函数"
    ''' <summary>Rosenbrock's rotating-direction search minimising F from x (steps grow by a, shrink by b in (-1,0)); the minimum value.</summary>
    Private Function C4Rosen(ByVal F As Func(Of Double(), Double), ByVal x() As Double, ByVal a As Double, ByVal b As Double, ByVal tol As Double, ByVal loops As Integer) As Double
        Dim n As Integer = x.Length, D(n - 1, n - 1), st(n - 1), moved(n - 1) As Double
        Dim ok(n - 1), fail(n - 1) As Boolean
        For i As Integer = 0 To n - 1
            D(i, i) = 1 : st(i) = 0.1 * Math.Max(1, Math.Abs(x(i)))
        Next
        Dim fx As Double = F(x)
        If C4Bad(fx) Then Return Double.NaN
        For it As Integer = 1 To loops
            For i As Integer = 0 To n - 1
                Dim y(n - 1) As Double
                For k As Integer = 0 To n - 1
                    y(k) = x(k) + st(i) * D(i, k)
                Next
                Dim fy As Double = F(y)
                If Not C4Bad(fy) AndAlso fy < fx Then
                    Array.Copy(y, x, n) : fx = fy : moved(i) += st(i) : st(i) *= a : ok(i) = True
                Else
                    st(i) *= b : fail(i) = True
                End If
            Next
            Dim done As Boolean = True
            For i As Integer = 0 To n - 1
                If Math.Abs(st(i)) > tol Then done = False
            Next
            If done Then Exit For
            If ok.All(Function(q) q) AndAlso fail.All(Function(q) q) Then
                ' 旋转坐标: Gram-Schmidt 正交化累计移动方向
                Dim Av(n - 1, n - 1) As Double
                For i As Integer = 0 To n - 1
                    For j As Integer = i To n - 1
                        For k As Integer = 0 To n - 1
                            Av(i, k) += moved(j) * D(j, k)
                        Next
                    Next
                Next
                Dim Dn(n - 1, n - 1) As Double, good As Boolean = True
                For i As Integer = 0 To n - 1
                    For j As Integer = 0 To i - 1
                        Dim pr As Double = 0
                        For k As Integer = 0 To n - 1
                            pr += Av(i, k) * Dn(j, k)
                        Next
                        For k As Integer = 0 To n - 1
                            Av(i, k) -= pr * Dn(j, k)
                        Next
                    Next
                    Dim nr As Double = 0
                    For k As Integer = 0 To n - 1
                        nr += Av(i, k) * Av(i, k)
                    Next
                    nr = Math.Sqrt(nr)
                    If nr < 1.0E-12 Then good = False : Exit For
                    For k As Integer = 0 To n - 1
                        Dn(i, k) = Av(i, k) / nr
                    Next
                Next
                If good Then D = Dn
                For i As Integer = 0 To n - 1
                    moved(i) = 0 : ok(i) = False : fail(i) = False
                    st(i) = Math.Max(Math.Abs(st(i)), tol * 10)
                Next
            End If
        Next
        Return fx
    End Function

    ''' <summary>Rosenbrock search minimising the formula f; the unknowns' values and then the minimum value, joined by commas ("x…,f"), or "".</summary>
    Public Function Rosenbrock(ByVal f As String, ByVal vars() As String, ByVal x0() As Double, ByVal a As Double, ByVal b As Double, ByVal erro As Double, ByVal loops As Integer) As String
        Dim fs = C4Compile(New String() {f}, vars)
        If fs Is Nothing Then Return ""
        Dim x() As Double = CType(x0.Clone, Double())
        Dim fmin As Double
        Try
            fmin = C4Rosen(fs(0), x, a, b, erro, loops)
        Catch ex As Exception
            Return ""
        End Try
        If C4Bad(fmin) Then Return ""
        Return C4Join(x, fmin)
    End Function

    ''' <summary>
    ''' Exterior penalty: minimises f + M·Σviolation² by Rosenbrock (a, b, tol2, loops2); M grows by
    ''' c until M·Σviolation² &lt;= tol1 or loops1 rounds. Constraints "g&lt;=h", "g&gt;=h", "g=h", or "g" for g &lt;= 0.
    ''' "x…,f" or "".
    ''' </summary>
    Public Function PenaltyFunction(ByVal f As String, ByVal vars() As String, ByVal x0() As Double, ByVal a As Double, ByVal b As Double, ByVal tol2 As Double, ByVal loops2 As Integer,
                                    ByVal M As Double, ByVal c As Double, ByVal loops1 As Integer, ByVal tol1 As Double, ByVal cons() As String) As String
        Dim forms As New List(Of String) From {f}, kinds As New List(Of Integer)
        For Each g As String In cons
            If g.Trim = "" Then Continue For
            Dim mt = System.Text.RegularExpressions.Regex.Match(g, "<=|>=|=<|=>|<|>|=")
            If mt.Success Then
                Dim l As String = g.Substring(0, mt.Index), rs As String = g.Substring(mt.Index + mt.Length)
                If mt.Value.Contains("<") Then
                    forms.Add("(" & l & ")-(" & rs & ")") : kinds.Add(0)
                ElseIf mt.Value.Contains(">") Then
                    forms.Add("(" & rs & ")-(" & l & ")") : kinds.Add(0)
                Else
                    forms.Add("(" & l & ")-(" & rs & ")") : kinds.Add(1)
                End If
            Else
                forms.Add(g) : kinds.Add(0)
            End If
        Next
        Dim fs = C4Compile(forms.ToArray, vars)
        If fs Is Nothing Then Return ""
        Dim viol As Func(Of Double(), Double) = Function(x)
                                                   Dim s As Double = 0
                                                   For k As Integer = 1 To fs.Length - 1
                                                       Dim g As Double = fs(k)(x)
                                                       If kinds(k - 1) = 1 OrElse g > 0 Then s += g * g
                                                   Next
                                                   Return s
                                               End Function
        Dim xv() As Double = CType(x0.Clone, Double())
        Try
            For it As Integer = 1 To Math.Max(1, loops1)
                Dim Mk As Double = M
                If C4Bad(C4Rosen(Function(x) fs(0)(x) + Mk * viol(x), xv, a, b, tol2, loops2)) Then Return ""
                If M * viol(xv) <= tol1 Then Exit For
                M *= c
            Next
            Dim fv As Double = fs(0)(xv)
            If C4Bad(fv) Then Return ""
            Return C4Join(xv, fv)
        Catch ex As Exception
            Return ""
        End Try
    End Function
#End Region

#Region "非线性拟合"
    ''' <summary>Residuals yᵢ - f(v) of a compiled model, v = parameters then the data row (y Nothing: -f).</summary>
    Private Function C4Resid(ByVal fm As Func(Of Double(), Double), ByVal np As Integer, ByVal X(,) As Double, ByVal y() As Double) As Func(Of Double(), Double())
        Dim n As Integer = X.GetLength(0), nx As Integer = X.GetLength(1)
        Return Function(p() As Double)
                   Dim r(n - 1), v(np + nx - 1) As Double
                   Array.Copy(p, v, np)
                   For i As Integer = 0 To n - 1
                       For j As Integer = 0 To nx - 1
                           v(np + j) = X(i, j)
                       Next
                       r(i) = C4Try(Function() If(y Is Nothing, 0, y(i)) - fm(v))
                   Next
                   Return r
               End Function
    End Function

    ''' <summary>Damped Newton–Raphson (Gauss–Newton) fit of y = f(x; b), damping d(j) per parameter; "b…,SSE" or "".</summary>
    Public Function NewtonRapsonFit(ByVal f As String, ByVal xs() As String, ByVal X(,) As Double, ByVal y() As Double, ByVal bs() As String, ByVal b0() As Double,
                                    ByVal erro As Double, ByVal loops As Integer, ByVal d() As Double) As String
        Dim fs = C4Compile(New String() {f}, bs.Concat(xs).ToArray)
        If fs Is Nothing Then Return ""
        Dim p() As Double = CType(b0.Clone, Double()), st(p.Length - 1) As Double
        For i As Integer = 0 To st.Length - 1
            st(i) = erro
        Next
        Dim sse As Double = C4LM(C4Resid(fs(0), p.Length, X, y), p, loops, 0, st, 1, 1, d)
        If C4Bad(sse) Then Return ""
        Return C4Join(p, sse)
    End Function

    ''' <summary>LM fit minimising Σ f(row; p)² over the data rows (columns named xs); d = step tolerance per parameter, v the damping multiplier; "p…,SSE" or "".</summary>
    Public Function nlinFitLM(ByVal f As String, ByVal xs() As String, ByVal data(,) As Double, ByVal ps() As String, ByVal p0() As Double, ByVal d() As Double,
                              ByVal err As Double, ByVal loops As Integer, ByVal v As Double) As String
        Dim fs = C4Compile(New String() {f}, ps.Concat(xs).ToArray)
        If fs Is Nothing Then Return ""
        Dim p() As Double = CType(p0.Clone, Double())
        Dim sse As Double = C4LM(C4Resid(fs(0), p.Length, data, Nothing), p, loops, err, d, -1, Math.Max(v, 1.5), Nothing)
        If C4Bad(sse) Then Return ""
        Return C4Join(p, sse)
    End Function

    ''' <summary>Differential evolution (rand/1/bin, factor F, CR 0.9) within [lo, hi]; returns the best SSE, p holds the best.</summary>
    Private Function C4DE(ByVal Rf As Func(Of Double(), Double()), ByRef p() As Double, ByVal lo() As Double, ByVal hi() As Double, ByVal NP As Integer,
                          ByVal loops As Integer, ByVal tol As Double, ByVal F As Double) As Double
        Dim n As Integer = p.Length
        NP = Math.Max(NP, 4)
        Dim pop(NP - 1)() As Double, cost(NP - 1) As Double
        Dim cst As Func(Of Double(), Double) = Function(q)
                                                  Dim s As Double = C4SSE(Rf(q))
                                                  Return If(C4Bad(s), Double.MaxValue, s)
                                              End Function
        For k As Integer = 0 To NP - 1
            pop(k) = New Double(n - 1) {}
            For j As Integer = 0 To n - 1
                pop(k)(j) = If(k = 0, Math.Min(hi(j), Math.Max(lo(j), p(j))), lo(j) + C4Rnd.NextDouble * (hi(j) - lo(j)))
            Next
            cost(k) = cst(pop(k))
        Next
        Dim best As Integer = Array.IndexOf(cost, cost.Min)
        For it As Integer = 1 To loops
            If cost(best) <= tol Then Exit For
            For k As Integer = 0 To NP - 1
                Dim r1, r2, r3 As Integer
                Do : r1 = C4Rnd.Next(NP) : Loop While r1 = k
                Do : r2 = C4Rnd.Next(NP) : Loop While r2 = k Or r2 = r1
                Do : r3 = C4Rnd.Next(NP) : Loop While r3 = k Or r3 = r1 Or r3 = r2
                Dim jr As Integer = C4Rnd.Next(n), tr(n - 1) As Double
                For j As Integer = 0 To n - 1
                    If j = jr OrElse C4Rnd.NextDouble < 0.9 Then
                        tr(j) = pop(r1)(j) + F * (pop(r2)(j) - pop(r3)(j))
                        If tr(j) < lo(j) OrElse tr(j) > hi(j) Then tr(j) = lo(j) + C4Rnd.NextDouble * (hi(j) - lo(j))
                    Else
                        tr(j) = pop(k)(j)
                    End If
                Next
                Dim c As Double = cst(tr)
                If c <= cost(k) Then
                    pop(k) = tr : cost(k) = c
                    If c < cost(best) Then best = k
                End If
            Next
        Next
        p = CType(pop(best).Clone, Double())
        Return cost(best)
    End Function

    ''' <summary>Differential-evolution fit of y = f(x; a) with a in [aMin, aMax]; "a…,SSE" or "".</summary>
    Public Function nlinFitDE(ByVal f As String, ByVal xs() As String, ByVal ps() As String, ByVal a0() As Double, ByVal X(,) As Double, ByVal y() As Double,
                              ByVal zoom As Double, ByVal loops As Integer, ByVal err As Double, ByVal NP As Integer, ByVal aMax() As Double, ByVal aMin() As Double) As String
        Dim fs = C4Compile(New String() {f}, ps.Concat(xs).ToArray)
        If fs Is Nothing Then Return ""
        Dim lo(aMax.Length - 1), hi(aMax.Length - 1) As Double
        For j As Integer = 0 To lo.Length - 1
            lo(j) = Math.Min(aMin(j), aMax(j)) : hi(j) = Math.Max(aMin(j), aMax(j))
        Next
        Dim p() As Double = CType(a0.Clone, Double())
        Dim sse As Double = C4DE(C4Resid(fs(0), p.Length, X, y), p, lo, hi, NP, loops, err, zoom)
        If sse = Double.MaxValue Then Return ""
        Return C4Join(p, sse)
    End Function

    ''' <summary>
    ''' Fits standard model forms to y against x (LM from loopn starts each), ranks them by AIC,
    ''' copies the ranking to the clipboard and shows it.
    ''' </summary>
    Public Sub nlinFitAutoFind(ByVal y As Matrix, ByVal x As Matrix, ByVal loopn As Integer, ByRef e As KeyEventArgs)
        Dim n As Integer = y.m, nc As Integer = x.K1.Length \ x.m, yv(n - 1), X1(n - 1, 0) As Double
        For i As Integer = 0 To n - 1
            yv(i) = y.K1(i, 0) : X1(i, 0) = x.K1(i, 0)
        Next
        Dim models As New List(Of Tuple(Of String, Integer, Func(Of Double(), Double)))
        Dim add = Sub(t As String, k As Integer, g As Func(Of Double(), Double)) models.Add(Tuple.Create(t, k, g))
        If nc > 1 Then
            add("y=a0+Σai*xi", nc + 1, Function(v)
                                           Dim s As Double = v(0)
                                           For j As Integer = 1 To nc
                                               s += v(j) * v(nc + j)
                                           Next
                                           Return s
                                       End Function)
        End If
        add("y=a+b*x", 2, Function(v) v(0) + v(1) * v(2))
        add("y=a+b*x+c*x^2", 3, Function(v) v(0) + v(1) * v(3) + v(2) * v(3) * v(3))
        add("y=a+b*x+c*x^2+d*x^3", 4, Function(v) v(0) + v(4) * (v(1) + v(4) * (v(2) + v(4) * v(3))))
        add("y=a*exp(b*x)", 2, Function(v) v(0) * Math.Exp(v(1) * v(2)))
        add("y=a*exp(b*x)+c", 3, Function(v) v(0) * Math.Exp(v(1) * v(3)) + v(2))
        add("y=a*x^b", 2, Function(v) v(0) * Math.Pow(v(2), v(1)))
        add("y=a+b*log(x)", 2, Function(v) v(0) + v(1) * Math.Log(v(2)))
        add("y=a+b/x", 2, Function(v) v(0) + v(1) / v(2))
        add("y=1/(a+b*x)", 2, Function(v) 1 / (v(0) + v(1) * v(2)))
        add("y=a/(1+b*exp(-c*x))", 3, Function(v) v(0) / (1 + v(1) * Math.Exp(-v(2) * v(3))))
        add("y=a*exp(-(x-b)^2/(2*c^2))", 3, Function(v) v(0) * Math.Exp(-(v(3) - v(1)) ^ 2 / (2 * v(2) * v(2))))
        add("y=a*sin(b*x+c)+d", 4, Function(v) v(0) * Math.Sin(v(1) * v(4) + v(2)) + v(3))
        Dim found As New List(Of Tuple(Of Double, String))
        For Each md In models
            Dim bestP() As Double = Nothing, bestS As Double = Double.MaxValue
            Dim Xd(,) As Double = If(md.Item1.Contains("Σ"), x.K1, X1)
            For t As Integer = 0 To Math.Max(1, loopn) - 1
                Dim p(md.Item2 - 1) As Double
                For j As Integer = 0 To p.Length - 1
                    p(j) = If(t = 0, 1, C4Rnd.NextDouble * 4 - 2)
                Next
                Dim s As Double = C4LM(C4Resid(md.Item3, p.Length, Xd, yv), p, 500, 0, Nothing, -1, 3, Nothing)
                If Not C4Bad(s) AndAlso s < bestS Then bestS = s : bestP = p
            Next
            If bestP IsNot Nothing Then
                Dim aic As Double = n * Math.Log(Math.Max(bestS, 1.0E-300) / n) + 2 * md.Item2
                found.Add(Tuple.Create(aic, md.Item1 & "  [" & String.Join(",", bestP.Select(Function(q) q.ToString("G10"))) & "]  SSE=" & bestS.ToString("G6")))
            End If
        Next
        Dim report As String = String.Join(vbCrLf, found.OrderBy(Function(q) q.Item1).Select(Function(q) q.Item2))
        If report = "" Then report = "没有找到合适的拟合函数"
        Clipboard.SetText(report)
        MessageBox.Show(report, "nlinFitAutoMatch")
    End Sub
#End Region

#Region "曲线拟合"
    ''' <summary>Least squares on the columns of G; SSE of y - G·c, coefficients in c (NaN when singular).</summary>
    Private Function C4Proj(ByVal G(,) As Double, ByVal y() As Double, ByRef c() As Double) As Double
        c = C4LinLS(G, y)
        If c Is Nothing Then Return Double.NaN
        Dim s As Double = 0
        For i As Integer = 0 To y.Length - 1
            Dim r As Double = y(i)
            For j As Integer = 0 To c.Length - 1
                r -= G(i, j) * c(j)
            Next
            s += r * r
        Next
        Return s
    End Function

    Private Function C4Flat(ByVal K(,) As Double) As Double()
        Dim v(K.Length - 1) As Double, t As Integer = 0
        For i As Integer = 0 To K.GetLength(0) - 1
            For j As Integer = 0 To K.GetLength(1) - 1
                v(t) = K(i, j) : t += 1
            Next
        Next
        Return v
    End Function

    ''' <summary>
    ''' Gaussian fit: type 1 y = a·exp(-(x-b)²/(2c²)) from the log-parabola start, type 2
    ''' y = y0 + a·exp(-(x-b)²/(2c²)) within the bounds hi/lo (rows y0,a,b,c; all zero = free).
    ''' A_ gets the parameters and the SSE; 0 on success, 1 on failure.
    ''' </summary>
    Public Function GaussionFit(ByVal y(,) As Double, ByVal x(,) As Double, ByRef A_(,) As Double, ByVal hi(,) As Double, ByVal lo(,) As Double, ByVal type_ As Integer) As Integer
        Dim xv() As Double = C4Flat(x), yv() As Double = C4Flat(y), n As Integer = xv.Length
        Dim np As Integer = If(type_ = 1, 3, 4)
        If n < np Then Return 1
        Dim im As Integer = Array.IndexOf(yv, yv.Max), p(np - 1) As Double
        Dim b As Double = xv(im), c As Double = (xv.Max - xv.Min) / 4, a As Double = yv.Max - If(type_ = 1, 0, yv.Min)
        If type_ = 1 Then
            ' ln y = A + Bx + Cx²  (仅用正值)
            Dim pos = Enumerable.Range(0, n).Where(Function(i) yv(i) > 0).ToArray
            If pos.Length >= 3 Then
                Dim G(pos.Length - 1, 2), ly(pos.Length - 1) As Double
                For k As Integer = 0 To pos.Length - 1
                    G(k, 0) = 1 : G(k, 1) = xv(pos(k)) : G(k, 2) = xv(pos(k)) ^ 2 : ly(k) = Math.Log(yv(pos(k)))
                Next
                Dim q() As Double = C4LinLS(G, ly)
                If q IsNot Nothing AndAlso q(2) < 0 Then
                    b = -q(1) / (2 * q(2)) : c = Math.Sqrt(-1 / (2 * q(2))) : a = Math.Exp(q(0) - q(1) ^ 2 / (4 * q(2)))
                End If
            End If
            p = New Double() {a, b, c}
        Else
            p = New Double() {yv.Min, a, b, c}
        End If
        Dim lov(), hiv() As Double
        If type_ <> 1 AndAlso hi IsNot Nothing AndAlso (C4Flat(hi).Any(Function(v) v <> 0) OrElse C4Flat(lo).Any(Function(v) v <> 0)) Then
            hiv = C4Flat(hi) : lov = C4Flat(lo)
            For j As Integer = 0 To 3
                p(j) = Math.Min(hiv(j), Math.Max(lov(j), p(j)))
            Next
        Else
            lov = Nothing : hiv = Nothing
        End If
        Dim X1(n - 1, 0) As Double
        For i As Integer = 0 To n - 1
            X1(i, 0) = xv(i)
        Next
        Dim fm As Func(Of Double(), Double)
        If type_ = 1 Then
            fm = Function(v) v(0) * Math.Exp(-(v(3) - v(1)) ^ 2 / (2 * v(2) * v(2)))
        Else
            fm = Function(v) v(0) + v(1) * Math.Exp(-(v(4) - v(2)) ^ 2 / (2 * v(3) * v(3)))
        End If
        Dim sse As Double = C4LM(C4Resid(fm, np, X1, yv), p, 1000, 0, Nothing, -1, 3, Nothing, lov, hiv)
        If C4Bad(sse) Then Return 1
        p(np - 1) = Math.Abs(p(np - 1))
        ReDim A_(0, np)
        For j As Integer = 0 To np - 1
            A_(0, j) = p(j)
        Next
        A_(0, np) = sse
        Return 0
    End Function

    ''' <summary>Least-squares Fourier series of period T with n terms: [a0, a1, b1, …, an, bn, SSE] for a0 + Σ ak·cos(2πkx/T) + bk·sin(2πkx/T).</summary>
    Public Function FourierSeriesFit(ByVal x(,) As Double, ByVal y(,) As Double, ByVal T As Double, ByVal n As Integer) As Double(,)
        Dim xv() As Double = C4Flat(x), yv() As Double = C4Flat(y), G(xv.Length - 1, 2 * n) As Double
        For i As Integer = 0 To xv.Length - 1
            G(i, 0) = 1
            For k As Integer = 1 To n
                G(i, 2 * k - 1) = Math.Cos(2 * Math.PI * k * xv(i) / T)
                G(i, 2 * k) = Math.Sin(2 * Math.PI * k * xv(i) / T)
            Next
        Next
        Dim c() As Double = Nothing, sse As Double = C4Proj(G, yv, c), res(0, 2 * n + 1) As Double
        For j As Integer = 0 To 2 * n
            res(0, j) = If(c Is Nothing, Double.NaN, c(j))
        Next
        res(0, 2 * n + 1) = sse
        Return res
    End Function

    ''' <summary>Rational fit y = Σaᵢxⁱ / (1 + Σbⱼxʲ) (ascending powers, sizes from a0 and b0) by reweighted linearisation; returns the SSE.</summary>
    Public Function RationalFit(ByVal y(,) As Double, ByVal x(,) As Double, ByRef a0(,) As Double, ByRef b0(,) As Double) As Double
        Dim xv() As Double = C4Flat(x), yv() As Double = C4Flat(y), N As Integer = xv.Length
        Dim m As Integer = a0.GetLength(1) - 1, nd As Integer = b0.GetLength(1) - 1
        Dim w(N - 1) As Double, c() As Double = Nothing
        For i As Integer = 0 To N - 1
            w(i) = 1
        Next
        For it As Integer = 1 To 20
            Dim G(N - 1, m + nd), wy(N - 1) As Double
            For i As Integer = 0 To N - 1
                For j As Integer = 0 To m
                    G(i, j) = w(i) * xv(i) ^ j
                Next
                For j As Integer = 1 To nd
                    G(i, m + j) = -w(i) * yv(i) * xv(i) ^ j
                Next
                wy(i) = w(i) * yv(i)
            Next
            Dim cn() As Double = C4LinLS(G, wy)
            If cn Is Nothing Then Exit For
            c = cn
            If nd = 0 Then Exit For
            For i As Integer = 0 To N - 1
                Dim q As Double = 1
                For j As Integer = 1 To nd
                    q += c(m + j) * xv(i) ^ j
                Next
                w(i) = If(Math.Abs(q) > 1.0E-12, 1 / q, 1)
            Next
        Next
        If c Is Nothing Then Return Double.NaN
        Dim sse As Double = 0
        For j As Integer = 0 To m
            a0(0, j) = c(j)
        Next
        b0(0, 0) = 1
        For j As Integer = 1 To nd
            b0(0, j) = c(m + j)
        Next
        For i As Integer = 0 To N - 1
            Dim P As Double = 0, q As Double = 0
            For j As Integer = 0 To m
                P += a0(0, j) * xv(i) ^ j
            Next
            For j As Integer = 0 To nd
                q += b0(0, j) * xv(i) ^ j
            Next
            sse += (yv(i) - P / q) ^ 2
        Next
        Return sse
    End Function

    ''' <summary>Jacobi eigen-decomposition of a symmetric matrix; eigenvalues returned, eigenvectors in the columns of V.</summary>
    Private Function C4Eig(ByVal S(,) As Double, ByRef V(,) As Double) As Double()
        Dim n As Integer = S.GetLength(0), A(,) As Double = CType(S.Clone, Double(,))
        ReDim V(n - 1, n - 1)
        For i As Integer = 0 To n - 1
            V(i, i) = 1
        Next
        For sweep As Integer = 1 To 100
            Dim off As Double = 0
            For p As Integer = 0 To n - 1
                For q As Integer = p + 1 To n - 1
                    off += A(p, q) ^ 2
                Next
            Next
            If off < 1.0E-30 Then Exit For
            For p As Integer = 0 To n - 1
                For q As Integer = p + 1 To n - 1
                    If Math.Abs(A(p, q)) < 1.0E-300 Then Continue For
                    Dim th As Double = 0.5 * Math.Atan2(2 * A(p, q), A(q, q) - A(p, p))
                    Dim cs As Double = Math.Cos(th), sn As Double = Math.Sin(th)
                    Rotate(A, p, q, cs, sn, True)
                    Rotate(A, p, q, cs, sn, False)
                    Rotate(V, p, q, cs, sn, True)
                Next
            Next
        Next
        Dim ev(n - 1) As Double
        For i As Integer = 0 To n - 1
            ev(i) = A(i, i)
        Next
        Return ev
    End Function

    ''' <summary>
    ''' Conic (Z Nothing) or quadric least-squares fit with trace normalisation. Result is
    ''' [xc, yc, major, minor, angle] for an ellipse, [xc, yc, zc, r1 ≥ r2 ≥ r3] for an ellipsoid;
    ''' returns Σ(q(p)/q0 - 1)² over the points.
    ''' </summary>
    Public Function EllipseFit(ByVal X() As Double, ByVal Y() As Double, ByVal Z() As Double, ByRef Result(,) As Double) As Double
        Dim n As Integer = X.Length, d As Integer = If(Z Is Nothing, 2, 3)
        Dim pts(n - 1, d - 1) As Double
        For i As Integer = 0 To n - 1
            pts(i, 0) = X(i) : pts(i, 1) = Y(i)
            If d = 3 Then pts(i, 2) = Z(i)
        Next
        ' 未知数: 对角项(最后一个由迹=1给出)、交叉项、一次项、常数
        Dim nq As Integer = d * (d + 1) \ 2, nu As Integer = nq - 1 + d + 1
        Dim G(n - 1, nu - 1), rhs(n - 1) As Double
        For i As Integer = 0 To n - 1
            Dim c As Integer = 0, last As Double = pts(i, d - 1) ^ 2
            For k As Integer = 0 To d - 2
                G(i, c) = pts(i, k) ^ 2 - last : c += 1
            Next
            For k As Integer = 0 To d - 1
                For l As Integer = k + 1 To d - 1
                    G(i, c) = pts(i, k) * pts(i, l) : c += 1
                Next
            Next
            For k As Integer = 0 To d - 1
                G(i, c) = pts(i, k) : c += 1
            Next
            G(i, c) = 1 : rhs(i) = -last
        Next
        Dim u() As Double = C4LinLS(G, rhs)
        If u Is Nothing Then Result = New Double(0, d + 2) {} : Return Double.NaN
        Dim M(d - 1, d - 1), lin(d - 1) As Double, ci As Integer = 0, tr As Double = 0
        For k As Integer = 0 To d - 2
            M(k, k) = u(ci) : tr += u(ci) : ci += 1
        Next
        M(d - 1, d - 1) = 1 - tr
        For k As Integer = 0 To d - 1
            For l As Integer = k + 1 To d - 1
                M(k, l) = u(ci) / 2 : M(l, k) = u(ci) / 2 : ci += 1
            Next
        Next
        Dim M2(d - 1, d - 1), nl(d - 1) As Double
        For k As Integer = 0 To d - 1
            lin(k) = u(ci) : ci += 1 : nl(k) = -lin(k)
            For l As Integer = 0 To d - 1
                M2(k, l) = 2 * M(k, l)
            Next
        Next
        Dim cen() As Double = C4Solve(M2, nl)
        If cen Is Nothing Then Result = New Double(0, d + 2) {} : Return Double.NaN
        Dim q0 As Double = u(ci)
        For k As Integer = 0 To d - 1
            q0 += lin(k) * cen(k) / 2
        Next
        q0 = -q0
        Dim V(,) As Double = Nothing, ev() As Double = C4Eig(M, V)
        Dim rad(d - 1) As Double
        For k As Integer = 0 To d - 1
            rad(k) = Math.Sqrt(q0 / ev(k))
        Next
        Dim err As Double = 0
        For i As Integer = 0 To n - 1
            Dim q As Double = 0
            For k As Integer = 0 To d - 1
                For l As Integer = 0 To d - 1
                    q += (pts(i, k) - cen(k)) * M(k, l) * (pts(i, l) - cen(l))
                Next
            Next
            err += (q / q0 - 1) ^ 2
        Next
        If d = 2 Then
            Dim mj As Integer = If(rad(0) >= rad(1) OrElse Double.IsNaN(rad(1)), 0, 1)
            Result = New Double(,) {{cen(0), cen(1), rad(mj), rad(1 - mj), Math.Atan2(V(1, mj), V(0, mj))}}
        Else
            Dim r() As Double = rad.OrderByDescending(Function(rr) rr).ToArray
            Result = New Double(,) {{cen(0), cen(1), cen(2), r(0), r(1), r(2)}}
        End If
        Return err
    End Function

    ''' <summary>Cylinder fit: axis x = a·z + b, y = c·z + d, radius r; cyl = [a, b, c, d, r], returns Σ(distance - r)².</summary>
    Public Function CylindricalSurfaceFit(ByVal x() As Double, ByVal y() As Double, ByVal z() As Double, ByRef cyl(,) As Double) As Double
        Dim n As Integer = x.Length, mx As Double = x.Average, my As Double = y.Average
        Dim Rf As Func(Of Double(), Double()) = Function(p)
                                                   Dim r(n - 1) As Double, nn As Double = Math.Sqrt(p(0) * p(0) + p(2) * p(2) + 1)
                                                   For i As Integer = 0 To n - 1
                                                       Dim dx As Double = x(i) - p(1), dy As Double = y(i) - p(3), dz As Double = z(i)
                                                       Dim cx As Double = dy * 1 - dz * p(2), cy As Double = dz * p(0) - dx * 1, cz As Double = dx * p(2) - dy * p(0)
                                                       r(i) = Math.Sqrt(cx * cx + cy * cy + cz * cz) / nn - p(4)
                                                   Next
                                                   Return r
                                               End Function
        Dim p0() As Double = {0, mx, 0, my, 0}
        p0(4) = Enumerable.Range(0, n).Average(Function(i) Math.Sqrt((x(i) - mx) ^ 2 + (y(i) - my) ^ 2))
        Dim sse As Double = C4LM(Rf, p0, 2000, 0, Nothing, -1, 3, Nothing)
        p0(4) = Math.Abs(p0(4))
        cyl = New Double(,) {{p0(0), p0(1), p0(2), p0(3), p0(4)}}
        Return sse
    End Function

    ''' <summary>GM(1,1) grey model: the fitted sequence followed by the next forecast value.</summary>
    Public Function GrayForecast(ByVal data(,) As Double) As Double(,)
        Dim x0() As Double = C4Flat(data), n As Integer = x0.Length, res(0, n) As Double
        Dim x1(n - 1) As Double
        For i As Integer = 0 To n - 1
            x1(i) = If(i = 0, 0, x1(i - 1)) + x0(i)
        Next
        Dim G(Math.Max(n - 2, 0), 1), Y(Math.Max(n - 2, 0)) As Double
        For i As Integer = 1 To n - 1
            G(i - 1, 0) = -(x1(i) + x1(i - 1)) / 2 : G(i - 1, 1) = 1 : Y(i - 1) = x0(i)
        Next
        Dim ab() As Double = If(n >= 3, C4LinLS(G, Y), Nothing)
        For k As Integer = 0 To n
            If ab Is Nothing OrElse ab(0) = 0 Then
                res(0, k) = Double.NaN
            ElseIf k = 0 Then
                res(0, k) = x0(0)
            Else
                Dim c As Double = x0(0) - ab(1) / ab(0)
                res(0, k) = c * (Math.Exp(-ab(0) * k) - Math.Exp(-ab(0) * (k - 1)))
            End If
        Next
        Return res
    End Function
#End Region

#Region "群体智能拟合"
    ''' <summary>Real-coded genetic algorithm (tournament, blend crossover, shrinking Gaussian mutation, elitism) minimising cost in [lo, hi].</summary>
    Private Function C4GA(ByVal cost As Func(Of Double(), Double), ByRef p() As Double, ByVal lo() As Double, ByVal hi() As Double, ByVal NP As Integer,
                          ByVal loops As Integer, ByVal tol As Double, ByRef used As Integer) As Double
        Dim n As Integer = p.Length
        NP = Math.Max(NP, 4)
        Dim cst As Func(Of Double(), Double) = Function(q)
                                                  Dim s As Double = C4Try(Function() cost(q))
                                                  Return If(C4Bad(s), Double.MaxValue, s)
                                              End Function
        Dim pop(NP - 1)() As Double, fit(NP - 1) As Double
        For k As Integer = 0 To NP - 1
            pop(k) = New Double(n - 1) {}
            For j As Integer = 0 To n - 1
                pop(k)(j) = If(k = 0, Math.Min(hi(j), Math.Max(lo(j), p(j))), lo(j) + C4Rnd.NextDouble * (hi(j) - lo(j)))
            Next
            fit(k) = cst(pop(k))
        Next
        used = 0
        Dim best As Integer = Array.IndexOf(fit, fit.Min)
        For it As Integer = 1 To loops
            If fit(best) <= tol Then Exit For
            used = it
            Dim np_(NP - 1)() As Double, nf(NP - 1) As Double
            np_(0) = pop(best) : nf(0) = fit(best)
            Dim sig As Double = 0.1 * (1 - it / (loops + 1)) + 0.001
            For k As Integer = 1 To NP - 1
                Dim pa() As Double = pop(C4Tour(fit)), pb() As Double = pop(C4Tour(fit)), ch(n - 1) As Double
                For j As Integer = 0 To n - 1
                    Dim u As Double = C4Rnd.NextDouble * 1.5 - 0.25
                    ch(j) = pa(j) + u * (pb(j) - pa(j))
                    If C4Rnd.NextDouble < 0.2 Then ch(j) += C4Gauss() * sig * (hi(j) - lo(j))
                    ch(j) = Math.Min(hi(j), Math.Max(lo(j), ch(j)))
                Next
                np_(k) = ch : nf(k) = cst(ch)
            Next
            pop = np_ : fit = nf
            best = Array.IndexOf(fit, fit.Min)
        Next
        p = CType(pop(best).Clone, Double())
        Return fit(best)
    End Function

    Private Function C4Tour(ByVal fit() As Double) As Integer
        Dim a As Integer = C4Rnd.Next(fit.Length), b As Integer = C4Rnd.Next(fit.Length)
        Return If(fit(a) <= fit(b), a, b)
    End Function

    Private Function C4Gauss() As Double
        Return Math.Sqrt(-2 * Math.Log(1 - C4Rnd.NextDouble)) * Math.Cos(2 * Math.PI * C4Rnd.NextDouble)
    End Function

    ''' <summary>Particle swarm (inertia 0.9→0.4, c1 = c2 = 2) minimising cost in [lo, hi].</summary>
    Private Function C4PSO(ByVal cost As Func(Of Double(), Double), ByRef p() As Double, ByVal lo() As Double, ByVal hi() As Double, ByVal NB As Integer,
                           ByVal loops As Integer, ByVal tol As Double, ByRef used As Integer) As Double
        Dim n As Integer = p.Length
        NB = Math.Max(NB, 2)
        Dim cst As Func(Of Double(), Double) = Function(q)
                                                  Dim s As Double = cost(q)
                                                  Return If(C4Bad(s), Double.MaxValue, s)
                                              End Function
        Dim pos(NB - 1)(), vel(NB - 1)(), pb(NB - 1)() As Double, pf(NB - 1) As Double
        For k As Integer = 0 To NB - 1
            pos(k) = New Double(n - 1) {} : vel(k) = New Double(n - 1) {}
            For j As Integer = 0 To n - 1
                pos(k)(j) = If(k = 0, Math.Min(hi(j), Math.Max(lo(j), p(j))), lo(j) + C4Rnd.NextDouble * (hi(j) - lo(j)))
            Next
            pb(k) = CType(pos(k).Clone, Double()) : pf(k) = cst(pos(k))
        Next
        Dim g As Integer = Array.IndexOf(pf, pf.Min), gb() As Double = CType(pb(g).Clone, Double()), gf As Double = pf(g)
        used = 0
        For it As Integer = 1 To loops
            If gf <= tol Then Exit For
            used = it
            Dim w As Double = 0.9 - 0.5 * it / loops
            For k As Integer = 0 To NB - 1
                For j As Integer = 0 To n - 1
                    Dim vmax As Double = 0.2 * (hi(j) - lo(j))
                    vel(k)(j) = w * vel(k)(j) + 2 * C4Rnd.NextDouble * (pb(k)(j) - pos(k)(j)) + 2 * C4Rnd.NextDouble * (gb(j) - pos(k)(j))
                    vel(k)(j) = Math.Max(-vmax, Math.Min(vmax, vel(k)(j)))
                    pos(k)(j) = Math.Min(hi(j), Math.Max(lo(j), pos(k)(j) + vel(k)(j)))
                Next
                Dim f As Double = cst(pos(k))
                If f < pf(k) Then
                    pf(k) = f : pb(k) = CType(pos(k).Clone, Double())
                    If f < gf Then gf = f : gb = CType(pos(k).Clone, Double())
                End If
            Next
        Next
        p = gb
        Return gf
    End Function

    ''' <summary>
    ''' GA over the frequency w in [Min_w, Max_w] of y = K9 + Σ A0(k)·sin(kwx) + B0(k)·cos(kwx), the
    ''' coefficients by least squares. Outputs: err (SSE), loops used, w, K9, A0, B0.
    ''' </summary>
    Public Sub FourierFitGA(ByVal x() As Double, ByVal y(,) As Double, ByRef err As Double, ByRef loops As Integer, ByVal NP As Integer, ByRef w As Double,
                            ByVal Max_w As Double, ByVal Min_w As Double, ByRef K9 As Double, ByRef A0() As Double, ByRef B0() As Double)
        Dim yv() As Double = C4Flat(y), n As Integer = A0.Length, N_ As Integer = x.Length
        Dim design As Func(Of Double, Double(,)) = Function(wv)
                                                      Dim G(N_ - 1, 2 * n) As Double
                                                      For i As Integer = 0 To N_ - 1
                                                          G(i, 0) = 1
                                                          For k As Integer = 1 To n
                                                              G(i, 2 * k - 1) = Math.Sin(k * wv * x(i)) : G(i, 2 * k) = Math.Cos(k * wv * x(i))
                                                          Next
                                                      Next
                                                      Return G
                                                  End Function
        Dim c() As Double = Nothing, p() As Double = {w}, used As Integer
        err = C4GA(Function(q) C4Proj(design(q(0)), yv, c), p, New Double() {Min_w}, New Double() {Max_w}, NP, loops, err, used)
        w = p(0) : loops = used
        err = C4Proj(design(w), yv, c)
        If c Is Nothing Then Return
        K9 = c(0)
        For k As Integer = 1 To n
            A0(k - 1) = c(2 * k - 1) : B0(k - 1) = c(2 * k)
        Next
    End Sub

    ''' <summary>
    ''' GA fit of y = Σ exp(b_i·x + c_i) + d with b, c in their bounds and d by least squares (each
    ''' d_i = d/n). Outputs: loops used, err (SSE), fit (R²), b, c, d.
    ''' </summary>
    Public Sub ExpFitGA(ByVal x() As Double, ByVal y(,) As Double, ByRef loops As Integer, ByRef err As Double, ByVal NP As Integer, ByRef b() As Double, ByVal bMax() As Double, ByVal bMin() As Double,
                        ByRef c() As Double, ByVal cMax() As Double, ByVal cMin() As Double, ByRef fit As Double, ByRef d() As Double)
        Dim yv() As Double = C4Flat(y), n As Integer = b.Length, N_ As Integer = x.Length
        Dim sse As Func(Of Double(), Double) = Function(q)
                                                  Dim r(N_ - 1), mean As Double
                                                  For i As Integer = 0 To N_ - 1
                                                      r(i) = yv(i)
                                                      For j As Integer = 0 To n - 1
                                                          r(i) -= Math.Exp(q(j) * x(i) + q(n + j))
                                                      Next
                                                      mean += r(i) / N_
                                                  Next
                                                  Return r.Sum(Function(v) (v - mean) ^ 2)
                                              End Function
        Dim lo(2 * n - 1), hi(2 * n - 1), p(2 * n - 1) As Double
        For j As Integer = 0 To n - 1
            lo(j) = Math.Min(bMin(j), bMax(j)) : hi(j) = Math.Max(bMin(j), bMax(j)) : p(j) = b(j)
            lo(n + j) = Math.Min(cMin(j), cMax(j)) : hi(n + j) = Math.Max(cMin(j), cMax(j)) : p(n + j) = c(j)
        Next
        Dim used As Integer
        err = C4GA(sse, p, lo, hi, NP, loops, err, used)
        loops = used
        Dim D_ As Double = 0
        For i As Integer = 0 To N_ - 1
            Dim s As Double = yv(i)
            For j As Integer = 0 To n - 1
                s -= Math.Exp(p(j) * x(i) + p(n + j))
            Next
            D_ += s / N_
        Next
        For j As Integer = 0 To n - 1
            b(j) = p(j) : c(j) = p(n + j) : d(j) = D_ / n
        Next
        Dim ym As Double = yv.Average, sst As Double = yv.Sum(Function(v) (v - ym) ^ 2)
        fit = If(sst > 0, 1 - err / sst, Double.NaN)
    End Sub

    ''' <summary>
    ''' PSO fit of y = values + Σ b0_j·exp(-(x-b_j)²/(2e_j²)) + Σ e0_j/(1+((x-v_j)/h_j)²): positions and widths
    ''' searched in their bounds, heights and offset by least squares. Returns the SSE; LoopSum gets the loops used.
    ''' </summary>
    Public Function MultiPeakFit(ByVal X() As Double, ByVal Y(,) As Double, ByVal N As Integer, ByVal m As Integer, ByRef LoopSum As Integer, ByVal Error0 As Double, ByVal Nbird As Integer,
                                 ByRef b() As Double, ByVal c() As Double, ByVal d() As Double, ByRef e() As Double, ByVal f() As Double, ByVal g() As Double,
                                 ByRef v() As Double, ByVal emax() As Double, ByVal emin() As Double, ByRef h() As Double, ByVal gmax() As Double, ByVal gmin() As Double,
                                 ByRef b0() As Double, ByRef e0() As Double, ByRef values As Double) As Double
        Dim yv() As Double = C4Flat(Y), nn As Integer = X.Length, np As Integer = 2 * (N + m)
        Dim lo(np - 1), hi(np - 1), p(np - 1) As Double
        For j As Integer = 0 To N - 1
            p(2 * j) = b(j) : lo(2 * j) = d(j) : hi(2 * j) = c(j)
            p(2 * j + 1) = e(j) : lo(2 * j + 1) = g(j) : hi(2 * j + 1) = f(j)
        Next
        For j As Integer = 0 To m - 1
            Dim k As Integer = 2 * (N + j)
            p(k) = v(j) : lo(k) = emin(j) : hi(k) = emax(j)
            p(k + 1) = h(j) : lo(k + 1) = gmin(j) : hi(k + 1) = gmax(j)
        Next
        Dim design As Func(Of Double(), Double(,)) = Function(q)
                                                        Dim G_(nn - 1, N + m) As Double
                                                        For i As Integer = 0 To nn - 1
                                                            G_(i, 0) = 1
                                                            For j As Integer = 0 To N - 1
                                                                G_(i, 1 + j) = Math.Exp(-(X(i) - q(2 * j)) ^ 2 / (2 * q(2 * j + 1) ^ 2))
                                                            Next
                                                            For j As Integer = 0 To m - 1
                                                                G_(i, 1 + N + j) = 1 / (1 + ((X(i) - q(2 * (N + j))) / q(2 * (N + j) + 1)) ^ 2)
                                                            Next
                                                        Next
                                                        Return G_
                                                    End Function
        Dim coef() As Double = Nothing, used As Integer
        C4PSO(Function(q) C4Proj(design(q), yv, coef), p, lo, hi, Nbird, LoopSum, Error0, used)
        LoopSum = used
        Dim sse As Double = C4Proj(design(p), yv, coef)
        If coef Is Nothing Then Return Double.NaN
        values = coef(0)
        For j As Integer = 0 To N - 1
            b(j) = p(2 * j) : e(j) = p(2 * j + 1) : b0(j) = coef(1 + j)
        Next
        For j As Integer = 0 To m - 1
            v(j) = p(2 * (N + j)) : h(j) = p(2 * (N + j) + 1) : e0(j) = coef(1 + N + j)
        Next
        Return sse
    End Function

    ''' <summary>
    ''' GA fit of y = Y0 + A·(k/r)·t^(k-1)·exp(-t^k), t = (x-X0)/r (0 for t ≤ 0), with k ≤ maxk, r ≤ maxr,
    ''' X0 and Y0 in their bounds and A by least squares; [k, r, X0, Y0, A, SSE].
    ''' </summary>
    Public Function WeibullFit(ByVal x(,) As Double, ByVal y(,) As Double, ByVal maxk As Double, ByVal maxr As Double, ByVal MinX0 As Double, ByVal MaxX0 As Double,
                               ByVal MinY0 As Double, ByVal MaxY0 As Double, ByVal NG As Integer, ByVal LoopSum As Integer, ByVal AbsError As Double) As Double(,)
        Dim xv() As Double = C4Flat(x), yv() As Double = C4Flat(y), n As Integer = xv.Length
        Dim shape As Func(Of Double(), Double, Double) = Function(q, xx)
                                                            Dim t As Double = (xx - q(2)) / q(1)
                                                            If t <= 0 Then Return 0
                                                            Return q(0) / q(1) * t ^ (q(0) - 1) * Math.Exp(-t ^ q(0))
                                                        End Function
        Dim amp As Func(Of Double(), Double) = Function(q)
                                                  Dim sw, swy As Double
                                                  For i As Integer = 0 To n - 1
                                                      Dim w As Double = shape(q, xv(i))
                                                      sw += w * w : swy += w * (yv(i) - q(3))
                                                  Next
                                                  Return swy / sw
                                              End Function
        Dim sse As Func(Of Double(), Double) = Function(q)
                                                  Dim A As Double = amp(q), s As Double = 0
                                                  For i As Integer = 0 To n - 1
                                                      s += (yv(i) - q(3) - A * shape(q, xv(i))) ^ 2
                                                  Next
                                                  Return s
                                              End Function
        Dim lo() As Double = {Math.Min(0.01, maxk), Math.Min(0.001, maxr), MinX0, MinY0}, hi() As Double = {maxk, maxr, MaxX0, MaxY0}
        Dim p() As Double = {maxk / 2, maxr / 2, MinX0, MinY0}, used As Integer
        Dim s0 As Double = C4GA(sse, p, lo, hi, NG, LoopSum, AbsError, used)
        Return New Double(,) {{p(0), p(1), p(2), p(3), amp(p), s0}}
    End Function
#End Region

#Region "线性规划"
    ''' <summary>Two-phase simplex (Bland's rule) for max c·x, A·x = b, x ≥ 0; 0 solved, -1 infeasible, 1 unbounded. basis gets each row's basic column.</summary>
    Private Function C4Simplex(ByVal A(,) As Double, ByVal b() As Double, ByVal c() As Double, ByRef x() As Double, ByRef obj As Double, ByRef basisOut() As Integer) As Integer
        Dim m As Integer = b.Length, n As Integer = c.Length, W As Integer = n + m, eps As Double = 0.000000001
        Dim T(m, W) As Double
        Dim basis(m - 1) As Integer
        For i As Integer = 0 To m - 1
            Dim sg As Double = If(b(i) < 0, -1, 1)
            For j As Integer = 0 To n - 1
                T(i, j) = sg * A(i, j)
            Next
            T(i, n + i) = 1 : T(i, W) = sg * b(i) : basis(i) = n + i
        Next
        Dim cost(W - 1) As Double
        Dim run = Function(allowed As Integer) As Integer
                      For it As Integer = 1 To 50000
                          ' 目标行: z_j - c_j
                          Dim enter As Integer = -1
                          For j As Integer = 0 To allowed - 1
                              Dim z As Double = -cost(j)
                              For i As Integer = 0 To m - 1
                                  z += cost(basis(i)) * T(i, j)
                              Next
                              If z < -eps Then enter = j : Exit For
                          Next
                          If enter = -1 Then Return 0
                          Dim leave As Integer = -1, best As Double = Double.MaxValue
                          For i As Integer = 0 To m - 1
                              If T(i, enter) > eps Then
                                  Dim ratio As Double = T(i, W) / T(i, enter)
                                  If ratio < best - eps OrElse (Math.Abs(ratio - best) <= eps AndAlso basis(i) < basis(leave)) Then best = ratio : leave = i
                              End If
                          Next
                          If leave = -1 Then Return 1
                          C4Pivot(T, leave, enter) : basis(leave) = enter
                      Next
                      Return 0
                  End Function
        For i As Integer = 0 To m - 1
            cost(n + i) = -1
        Next
        run(W)
        Dim infeas As Double = 0
        For i As Integer = 0 To m - 1
            If basis(i) >= n Then infeas += T(i, W)
        Next
        If infeas > 0.000001 Then Return -1
        For i As Integer = 0 To m - 1
            If basis(i) >= n Then
                For j As Integer = 0 To n - 1
                    If Math.Abs(T(i, j)) > eps Then C4Pivot(T, i, j) : basis(i) = j : Exit For
                Next
            End If
        Next
        For j As Integer = 0 To W - 1
            cost(j) = If(j < n, c(j), 0)
        Next
        basisOut = basis
        If run(n) = 1 Then Return 1
        ReDim x(n - 1)
        obj = 0
        For i As Integer = 0 To m - 1
            If basis(i) < n Then x(basis(i)) = T(i, W)
        Next
        For j As Integer = 0 To n - 1
            obj += c(j) * x(j)
        Next
        Return 0
    End Function

    Private Sub C4Pivot(ByVal T(,) As Double, ByVal r As Integer, ByVal c As Integer)
        Dim m As Integer = T.GetLength(0) - 1, W As Integer = T.GetLength(1) - 1, pv As Double = T(r, c)
        For j As Integer = 0 To W
            T(r, j) /= pv
        Next
        For i As Integer = 0 To m - 1
            If i <> r AndAlso T(i, c) <> 0 Then
                Dim f As Double = T(i, c)
                For j As Integer = 0 To W
                    T(i, j) -= f * T(r, j)
                Next
            End If
        Next
    End Sub

    ''' <summary>Builds the equality system of the caller's tableau plus one row x_j + s = up_j for every bounded column and the extra (column, value, is-upper) bound rows.</summary>
    Private Function C4LPRun(ByVal cx() As Double, ByVal A(,) As Double, ByVal b() As Double, ByVal boolInf() As Boolean, ByVal up() As Double,
                             ByVal nRow As Integer, ByVal nCol As Integer, ByVal extra As List(Of Tuple(Of Integer, Double, Boolean)),
                             ByRef x() As Double, ByRef obj As Double, ByRef basis() As Integer) As Integer
        Dim bounds As New List(Of Tuple(Of Integer, Double, Boolean))
        For j As Integer = 0 To nCol
            If Not boolInf(j) Then bounds.Add(Tuple.Create(j, up(j), True))
        Next
        If extra IsNot Nothing Then bounds.AddRange(extra)
        Dim m As Integer = nRow + 1 + bounds.Count, n As Integer = nCol + 1 + bounds.Count
        Dim AA(m - 1, n - 1), bb(m - 1), cc(n - 1) As Double
        For i As Integer = 0 To nRow
            For j As Integer = 0 To nCol
                AA(i, j) = A(i, j)
            Next
            bb(i) = b(i)
        Next
        For j As Integer = 0 To nCol
            cc(j) = cx(j)
        Next
        For k As Integer = 0 To bounds.Count - 1
            Dim r As Integer = nRow + 1 + k
            AA(r, bounds(k).Item1) = 1 : AA(r, nCol + 1 + k) = If(bounds(k).Item3, 1, -1) : bb(r) = bounds(k).Item2
        Next
        Dim xs() As Double = Nothing
        Dim st As Integer = C4Simplex(AA, bb, cc, xs, obj, basis)
        If st = 0 Then
            ReDim x(nCol)
            Array.Copy(xs, x, nCol + 1)
        End If
        Return st
    End Function

    ''' <summary>Simplex for max c·x over the caller's equality tableau (columns with boolInf False capped at up_down); 0 solved, -1 infeasible, 1 unbounded.</summary>
    Public Function LinProgReg(ByVal c_x() As Double, ByVal A(,) As Double, ByVal b() As Double, ByRef x() As Double, ByVal boolInf() As Boolean, ByVal up_down() As Double,
                               ByRef index() As Integer, ByRef max0 As Double, ByVal nRow As Integer, ByVal nCol As Integer) As Integer
        Dim xs() As Double = Nothing, bs() As Integer = Nothing
        Dim st As Integer = C4LPRun(c_x, A, b, boolInf, up_down, nRow, nCol, Nothing, xs, max0, bs)
        If st <> 0 Then Return st
        Array.Copy(xs, x, Math.Min(x.Length, xs.Length))
        For i As Integer = 0 To Math.Min(nRow, index.Length - 1)
            index(i) = bs(i)
        Next
        Return 0
    End Function

    ''' <summary>Branch and bound over LinProgReg's problem for the columns flagged in isInt; only objectives ≥ max0 (in) count. 0, -1 none, 1 unbounded.</summary>
    Public Function LinProgRegInt(ByVal c_x() As Double, ByVal A(,) As Double, ByVal b() As Double, ByRef x() As Double, ByVal isInt() As Boolean, ByVal boolInf() As Boolean,
                                  ByVal up_down() As Double, ByRef index() As Integer, ByRef max0 As Double, ByVal nRow As Integer, ByVal nCol As Integer) As Integer
        Dim fmin As Double = max0, bestObj As Double = Double.NegativeInfinity, bestX() As Double = Nothing, bestB() As Integer = Nothing
        Dim stack As New Stack(Of List(Of Tuple(Of Integer, Double, Boolean)))
        stack.Push(New List(Of Tuple(Of Integer, Double, Boolean)))
        Dim nodes As Integer = 0, first As Boolean = True
        While stack.Count > 0 AndAlso nodes < 20000
            nodes += 1
            Dim ex = stack.Pop, xs() As Double = Nothing, obj As Double, bs() As Integer = Nothing
            Dim st As Integer = C4LPRun(c_x, A, b, boolInf, up_down, nRow, nCol, ex, xs, obj, bs)
            If first AndAlso st = 1 Then Return 1
            first = False
            If st <> 0 OrElse obj < fmin - 0.000001 OrElse obj <= bestObj + 0.000001 Then Continue While
            Dim br As Integer = -1
            For j As Integer = 0 To nCol
                If isInt(j) AndAlso Math.Abs(xs(j) - Math.Round(xs(j))) > 0.000001 Then br = j : Exit For
            Next
            If br = -1 Then
                bestObj = obj : bestX = xs : bestB = bs
            Else
                Dim lo As New List(Of Tuple(Of Integer, Double, Boolean))(ex), hi As New List(Of Tuple(Of Integer, Double, Boolean))(ex)
                lo.Add(Tuple.Create(br, Math.Floor(xs(br)), True))
                hi.Add(Tuple.Create(br, Math.Ceiling(xs(br)), False))
                stack.Push(lo) : stack.Push(hi)
            End If
        End While
        If bestX Is Nothing Then Return -1
        For j As Integer = 0 To Math.Min(x.Length, bestX.Length) - 1
            x(j) = If(isInt(j), Math.Round(bestX(j)), bestX(j))
        Next
        For i As Integer = 0 To Math.Min(nRow, index.Length - 1)
            index(i) = bestB(i)
        Next
        max0 = bestObj
        Return 0
    End Function

    ''' <summary>Simplex for max c·x with rows A·x ≤ b (= where isEq), x ≥ 0, adding its own slacks; True when solved.</summary>
    Public Function LinProgSK(ByVal c_x() As Double, ByVal A(,) As Double, ByVal b() As Double, ByVal isEq() As Boolean, ByRef x() As Double, ByRef max0 As Double) As Boolean
        Dim m As Integer = b.Length, n As Integer = c_x.Length, ns As Integer = isEq.Count(Function(q) Not q)
        Dim AA(m - 1, n + ns - 1), cc(n + ns - 1) As Double, s As Integer = n
        Array.Copy(c_x, cc, n)
        For i As Integer = 0 To m - 1
            For j As Integer = 0 To n - 1
                AA(i, j) = A(i, j)
            Next
            If Not isEq(i) Then AA(i, s) = 1 : s += 1
        Next
        Dim xs() As Double = Nothing, bs() As Integer = Nothing, obj As Double
        If C4Simplex(AA, b, cc, xs, obj, bs) <> 0 Then Return False
        For j As Integer = 0 To Math.Min(n, x.Length) - 1
            x(j) = xs(j)
        Next
        max0 = obj
        Return True
    End Function

    ''' <summary>Hungarian algorithm for the least-cost assignment; arry(0,i) = column (from 1) given to row i; returns the total cost.</summary>
    Public Function LinProgAssign(ByVal C(,) As Double, ByRef arry(,) As Double) As Double
        Dim n As Integer = C.GetLength(0)
        Dim u(n), v(n) As Double, p(n), way(n) As Integer
        For i As Integer = 1 To n
            p(0) = i
            Dim j0 As Integer = 0, minv(n) As Double, used(n) As Boolean
            For j As Integer = 0 To n
                minv(j) = Double.PositiveInfinity
            Next
            Do
                used(j0) = True
                Dim i0 As Integer = p(j0), delta As Double = Double.PositiveInfinity, j1 As Integer = 0
                For j As Integer = 1 To n
                    If Not used(j) Then
                        Dim cur As Double = C(i0 - 1, j - 1) - u(i0) - v(j)
                        If cur < minv(j) Then minv(j) = cur : way(j) = j0
                        If minv(j) < delta Then delta = minv(j) : j1 = j
                    End If
                Next
                For j As Integer = 0 To n
                    If used(j) Then
                        u(p(j)) += delta : v(j) -= delta
                    Else
                        minv(j) -= delta
                    End If
                Next
                j0 = j1
            Loop While p(j0) <> 0
            Do
                Dim j1 As Integer = way(j0)
                p(j0) = p(j1) : j0 = j1
            Loop While j0 <> 0
        Next
        ReDim arry(0, n - 1)
        Dim total As Double = 0
        For j As Integer = 1 To n
            arry(0, p(j) - 1) = j
            total += C(p(j) - 1, j - 1)
        Next
        Return total
    End Function
#End Region

End Class
