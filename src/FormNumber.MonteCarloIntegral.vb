' Each routine parses its textual arguments (symbol names, matrix variables or literals), checks
' shapes, builds a matrix, stores it in the Math1 entry found by MathIndex(Names(0)) and passes it
' to 显示矩阵. IntergalMultiple2 and SolveAnn do not compute in process. They write their inputs to a
' temp file, fill placeholders in a .sym template from the application directory, run the result
' through RunCode, and parse the comma- and semicolon-separated text file whose path RunCode
' returns. RandInt builds a spread-out random row with the recursive helper RandInt_Call and then
' shuffles it. InterpolationExpand refines a matrix by inserting averaged midpoints. Argument
' errors are reported through DispContant and end the routine early.
Option Explicit On

Imports System.IO
Imports System.Text
Imports System.Math

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Private Sub IntergalMultiple2(ByVal a() As String)
        Dim i, n, m As Integer
        Dim ff_file As String = ApplicationDirectoryName & "IntergalMultiple2.sym"
        If Not My.Computer.FileSystem.FileExists(ff_file) Then
            DispContant("文件丢失:" & ff_file)
            Exit Sub
        End If

        Dim fff, fff_file As String
        Dim ff_string As String

        Dim k1, k2 As Integer
        Dim w1(,), w2(,) As Double

        Dim k, r, j, kk, kj As Integer
        kk = a.Length
        ' The length must be 5 plus a multiple of 3. For example, 8 arguments give (8-5) Mod 3 = 0
        ' and r = 1, meaning two variables, with r as the last variable index. The GoTo jumps into
        ' the If block only to reuse its message.
        If kk < 5 Then GoTo error2
        k = (kk - 5) Mod 3
        If k <> 0 Then
error2:
            DispContant("IntergalMultiple2函数接收的参数个数有误")
            Exit Sub

        End If

        r = (kk - 5) \ 3
        kk = kk - 1

        k1 = 1
        k2 = 1
        k = 3
        ' Only bound positions are visited: k starts at the first lower bound (3) and advances by
        ' 1 and then by 2, skipping each variable name. The first matrix found sets k1 (rows) and
        ' k2 (element count), and later matrices must be 1×1 or match that shape.
        Do While k < kk
            i = GetMathIndex(a(k))
            If i <> -1 Then
                If k1 = 1 And k2 = 1 Then
                    k1 = Math1(i).m
                    k2 = Math1(i).K1.Length
                Else
                    If (Math1(i).m <> 1 Or Math1(i).K1.Length <> 1) And (Math1(i).m <> k1 Or Math1(i).K1.Length <> k2) Then
                        DispContant("第" & (k + 1).ToString & "矩阵变量维数不对应")
                        Exit Sub
                    End If
                End If
            End If
            k = k + 1
            i = GetMathIndex(a(k))
            If i <> -1 Then
                If k1 = 1 And k2 = 1 Then
                    k1 = Math1(i).m
                    k2 = Math1(i).K1.Length
                Else
                    If (Math1(i).m <> 1 Or Math1(i).K1.Length <> 1) And (Math1(i).m <> k1 Or Math1(i).K1.Length <> k2) Then
                        DispContant("第" & (k + 1).ToString & "矩阵变量维数不对应")
                        Exit Sub
                    End If
                End If
            End If
            k = k + 2
        Loop

        n = k2 * k1 - 1
        m = n

        ' From here on, k1 and k2 are the last row and column indexes of the result. For example,
        ' a 2×3 bound gives k1 = 1 and k2 = 2, and scalar-only bounds give 0 and 0.
        k2 = k2 \ k1
        k2 = k2 - 1
        k1 = k1 - 1


        ReDim w1(r, n)
        ReDim w2(r, n)
        Dim ks(r) As String
        Dim ss As String
        Dim t As Double
        Dim nb, kf As Integer

        ' A stored symbol name is replaced by its expression text.
        k = GetSymIndex(a(0))
        If k <> -1 Then
            fff = SymsMath(1, k)
        Else
            fff = a(0)
        End If

        ' A failed conversion leaves nb at 0, so both an unparsable count and a non-positive count
        ' fall back to 1000.
        a(1) = GetSymMatrix(a(1))
        Try
            nb = a(1)
        Catch ex As Exception
            Exit Try
        End Try

        If nb < 1 Then
            nb = 1000
        End If


        k = 2
        j = 0

        ' Each pass consumes one triple: ks(j) gets the variable name, and row j of w1 and w2 gets
        ' the lower and upper bounds. A scalar bound is copied into every slot 0..m, while a
        ' matrix bound is flattened row by row starting at slot 0.
        Do While k <= kk
            kf = GetSymIndex(a(k))
            If kf <> -1 Then
                ks(j) = SymsMath(1, kf)
            Else
                ks(j) = a(k)
            End If

            k = k + 1

            i = GetMathIndex(a(k))
            If i = -1 Then
                Try
                    t = a(k)
                Catch ex As Exception
                    ' Messages report 1-based argument positions.
                    DispContant("第" & (k + 1).ToString & "参数有误")
                    Exit Sub
                End Try
                For n = 0 To m
                    w1(j, n) = t
                Next
            Else
                If Math1(i).K1.Length = 1 Then
                    t = Math1(i).K1(0, 0)

                    For n = 0 To m
                        w1(j, n) = t
                    Next
                Else
                    n = 0
                    For kf = 0 To k1
                        For kj = 0 To k2
                            w1(j, n) = Math1(i).K1(kf, kj)
                            n = n + 1
                        Next
                    Next
                End If

            End If
            k = k + 1
            i = GetMathIndex(a(k))
            If i = -1 Then
                Try
                    t = a(k)
                Catch ex As Exception
                    DispContant("第" & (k + 1).ToString & "参数有误")
                    Exit Sub
                End Try
                For n = 0 To m
                    w2(j, n) = t
                Next
            Else
                If Math1(i).K1.Length = 1 Then
                    t = Math1(i).K1(0, 0)
                    For n = 0 To m
                        w2(j, n) = t
                    Next
                Else
                    n = 0
                    For kf = 0 To k1
                        For kj = 0 To k2
                            w2(j, n) = Math1(i).K1(kf, kj)
                            n = n + 1
                        Next
                    Next
                End If

            End If
            k = k + 1
            j = j + 1
        Loop

        fff_file = Run_Function.GetTempFilePath()
        ss = ""

        Dim a_return As String()

        ' The loop above leaves j one past the last variable.
        j = j - 1
        For k = 0 To j
            ' Whole-word names become "#(k)" first, and "#" becomes "x" only afterwards, so a
            ' variable literally named x cannot match an x(0) inserted by an earlier replacement.
            ' With variables u and v, "u*v" becomes "x(0)*x(1)".
            fff = RegReplace(fff, "\b" & ks(k) & "\b", "#(" & k.ToString & ")")
        Next
        fff = fff.Replace("#", "x")
        fff = Run_Function.GetShortFunctionExpress(fff)

        kk = 0

        ' For each variable the data file holds the lower values with trailing commas, then "|",
        ' then the upper values, then ";". The buffer is appended to the temp file every 257
        ' values so the string stays short.
        For k = 0 To j
            For n = 0 To m
                ss = ss & w1(k, n).ToString & ","
                kk = kk + 1
                If kk > 256 Then
                    kk = 0
                    File.AppendAllText(fff_file, ss, Encoding.UTF8)
                    ss = ""
                End If
            Next
            ss = ss & "|"
            For n = 0 To m
                ss = ss & w2(k, n).ToString & ","
                kk = kk + 1
                If kk > 256 Then
                    kk = 0
                    File.AppendAllText(fff_file, ss, Encoding.UTF8)
                    ss = ""
                End If
            Next
            ss = ss & ";"
        Next
        File.AppendAllText(fff_file, ss, Encoding.UTF8)

        ' The template placeholders receive the rewritten expression, the count and the data file
        ' path.
        ff_string = My.Computer.FileSystem.ReadAllText(ff_file, Encoding.UTF8)
        ff_string = RegReplace(ff_string, "@f", fff)
        ff_string = RegReplace(ff_string, "@NB", nb.ToString)
        ff_string = RegReplace(ff_string, "@PH", fff_file)

        Dim errstr As String

        ' RunCode returns the path of its output file, or "" on failure.
        errstr = RunCode(ff_string, False)

        If errstr = "" Then
            DispContant("计算出错,请检查表达式是否有误")

        Else
            ss = My.Computer.FileSystem.ReadAllText(errstr, Encoding.UTF8)

            ' The comma-separated output is read row by row into a (k1+1)×(k2+1) matrix stored
            ' under Names(0). The output file is deleted afterwards.
            a_return = ss.Split(",")
            m = MathIndex(Names(0))


            ReDim Math1(m).K1(k1, k2)
            Math1(m).m = k1 + 1
            n = 0

            For k = 0 To k1
                For j = 0 To k2
                    Math1(m).K1(k, j) = CType(a_return(n), Double)
                    n = n + 1
                Next
            Next
            显示矩阵(Math1(m).K1, k1 + 1, m)
            My.Computer.FileSystem.DeleteFile(errstr)
        End If


    End Sub

    ''' <summary>
    ''' This recursive helper for RandInt places one value at the middle of the range a..a+c. It
    ''' then splits the remaining count between the part below the middle and the part above,
    ''' recursing on each, so leftover values spread across the range instead of clustering. n1 is
    ''' the number of values still to place minus one. ik1 and ik2 are ByRef counters shared by
    ''' every level, and each value goes at random into k1 or k2.
    ''' </summary>
    Private Sub RandInt_Call(ByRef k1() As Double, ByRef k2() As Double, ByRef ik1 As Integer, ByRef ik2 As Integer, ByRef r As Random, ByRef c As Integer, ByRef a As Integer, ByRef n1 As Integer)
        Dim i, t As Integer
        Dim a0, b0 As Double
        a0 = c \ 2

        ' When the half-width exceeds 20, the midpoint is moved by up to 5 either way half the
        ' time, so the value is not always the exact centre.
        If a0 > 20 Then
            If r.NextDouble < 0.5 Then
                a0 = a0 + (r.NextDouble - 0.5) * 10

            End If
        End If
        If r.NextDouble > 0.5 Then
            k1(ik1) = a0 + a
            ik1 = ik1 + 1
        Else
            k2(ik2) = a0 + a
            ik2 = ik2 + 1
        End If
        ' For example, with n1 = 2 (three values) t is 0 and n1 becomes 1. The left call gets t =
        ' 0 and places one value, n1 drops to 0, and the right call places the last value.
        t = n1 / 2 - 1
        n1 = n1 - 1

        If n1 < 0 Then Exit Sub

        ' The left half spans a..a+b0 and receives t+1 values, and those are taken out of n1
        ' before the upper half a+a0+1..a+c gets the rest.
        If t >= 0 Then
            If t >= n1 Then t = n1
            b0 = a0 - 1
            If b0 < 0 Then b0 = 0
            n1 = n1 - t - 1
            RandInt_Call(k1, k2, ik1, ik2, r, b0, a, t)

        End If
        If n1 >= 0 Then
            b0 = a0 + 1
            If b0 > c Then b0 = c
            RandInt_Call(k1, k2, ik1, ik2, r, c - b0, a + b0, n1)
        End If
    End Sub

    ''' <summary>
    ''' Fills a 1×n row for Names(0) with values between a and b. An empty or unparsable seed uses
    ''' TickCount, and an unparsable loop count uses 10.
    ''' </summary>
    Private Sub RandInt(ByVal n0 As String, ByVal a0 As String, ByVal b0 As String, ByVal loopn As String, ByVal sed As String)
        Dim a, b, c, d0, k1, n1, k, k0, kk, n, nn, loopc As Integer
        Dim w(,) As Double
        Dim ww1() As Double
        Dim ww2() As Double
        Dim r As Random
        Dim SeedValue As Integer
        If sed = "" Then
            SeedValue = Environment.TickCount
            GoTo MakeRandom
        End If
        sed = GetSymMatrix(sed)
        Try
            SeedValue = sed
        Catch
            SeedValue = Environment.TickCount
        End Try
MakeRandom:
        r = New Random(SeedValue)

        n0 = GetSymMatrix(n0)
        a0 = GetSymMatrix(a0)
        b0 = GetSymMatrix(b0)
        loopn = GetSymMatrix(loopn)
        Try
            n = n0
            If n < 1 Then
                DispContant("第1个参数不能小于1")
                Exit Sub
            End If

        Catch
            DispContant("第1个参数有误")
            Exit Sub
        End Try
        Try
            a = a0
        Catch
            DispContant("第2个参数有误")
            Exit Sub
        End Try
        Try
            b = b0
        Catch
            DispContant("第3个参数有误")
            Exit Sub
        End Try
        Try
            loopc = loopn
        Catch
            loopc = 10
        End Try
        ' From here on, n is the last index of the row.
        n = n - 1
        ReDim w(0, n)
        ReDim ww1(n)
        ReDim ww2(n)
        ' Bounds given in reverse order are swapped.
        If b < a Then
            c = b
            b = a
            a = c
        End If
        nn = 0
        n1 = 0
        c = b - a
        kk = n
        ' While at least c+1 values remain, each pass emits every offset 0..c exactly once,
        ' starting at a random offset and wrapping from c back to 0, which covers the range
        ' evenly. Example: a = 1, b = 3, n = 7 gives c = 2, and two passes emit 1..3 twice (kk
        ' goes 6 → 3 → 0). RandInt_Call then places the seventh value, 2.
        Do While kk >= c

            d0 = r.NextDouble * c
            For k = 0 To c
                If d0 > c Then d0 = 0
                If r.NextDouble > 0.5 Then
                    ww1(nn) = d0 + a
                    nn = nn + 1
                Else
                    ww2(n1) = d0 + a
                    n1 = n1 + 1
                End If

                d0 = d0 + 1
            Next
            kk = kk - (c + 1)
        Loop
        If kk >= 0 Then

            RandInt_Call(ww1, ww2, nn, n1, r, c, a, kk)
        End If


        ' In each shuffle round, ww1 reversed and ww2 are concatenated into w, and w is split
        ' again at random between the two lists. nn and n1 become last indexes for the copy and
        ' are rebuilt as counts during the split.
        For k0 = 1 To loopc

            k = 0

            nn = nn - 1
            n1 = n1 - 1

            For kk = nn To 0 Step -1
                w(0, k) = ww1(kk)
                k = k + 1
            Next
            For kk = 0 To n1
                w(0, k) = ww2(kk)
                k = k + 1
            Next


            nn = 0
            n1 = 0
            For k1 = 0 To n
                If r.NextDouble > 0.5 Then
                    ww1(nn) = w(0, k1)
                    nn = nn + 1
                Else
                    ww2(n1) = w(0, k1)
                    n1 = n1 + 1
                End If

            Next

        Next

        ' The final order is ww1 forward followed by ww2; with a loop count of 0 this is the
        ' placement order.
        K = 0
        nn = nn - 1
        n1 = n1 - 1
        For kk = 0 To nn
            w(0, K) = ww1(kk)
            K = K + 1
        Next
        For kk = 0 To n1
            w(0, K) = ww2(kk)
            K = K + 1
        Next

        K = MathIndex(Names(0))
        Math1(K).m = 1
        Math1(K).K1 = w
        显示矩阵(w, 1, K)
    End Sub

    ''' <summary>
    ''' Refines the matrix named by x0 by inserting a midpoint between each pair of neighbours,
    ''' keeping the original values at even indexes. A length-n vector becomes 2n-1 long and an m×n
    ''' matrix becomes (2m-1)×(2n-1). For example, row [1, 3, 5] becomes [1, 2, 3, 4, 5], while a
    ''' 1×1 matrix is copied unchanged.
    ''' </summary>
    Private Sub InterpolationExpand(ByVal x0 As String)
        Dim r As Integer = GetMathIndex(x0)
        If r = -1 Then
            DispContant("参数必须为矩阵变量")
            Exit Sub
        End If
        Dim m0, n0, mm, nn, k, c As Integer
        Dim x As Matrix = Math1(r)

        m0 = x.m
        ' n0 is the column count.
        n0 = x.K1.Length \ x.m
        Dim w(0, 0) As Double

        If m0 = 1 Then
            If n0 = 1 Then
                w(0, 0) = x.K1(0, 0)
            Else
                mm = n0 + n0 - 2
                n0 = n0 - 1
                ReDim w(0, mm)
                w(0, 0) = x.K1(0, 0)
                c = 0
                For k = 1 To n0
                    c = c + 1
                    w(0, c) = (x.K1(0, k - 1) + x.K1(0, k)) / 2
                    c = c + 1
                    w(0, c) = x.K1(0, k)
                Next
            End If
            m0 = 1
        ElseIf n0 = 1 Then

            nn = m0 + m0 - 2
            m0 = m0 - 1

            ReDim w(nn, 0)

            w(0, 0) = x.K1(0, 0)

            c = 0
            For r = 1 To m0
                c = c + 1
                w(c, 0) = (x.K1(r - 1, 0) + x.K1(r, 0)) / 2
                c = c + 1
                w(c, 0) = x.K1(r, 0)
            Next

            m0 = nn + 1
        Else
            ' For the general case, column 0 and row 0 are filled first, as in the vector cases.
            nn = m0 + m0 - 2
            mm = n0 + n0 - 2
            n0 = n0 - 1
            m0 = m0 - 1

            ReDim w(nn, mm)
            w(0, 0) = x.K1(0, 0)
            c = 0
            For r = 1 To m0
                c = c + 1
                w(c, 0) = (x.K1(r - 1, 0) + x.K1(r, 0)) / 2
                c = c + 1
                w(c, 0) = x.K1(r, 0)
            Next

            k = 0
            For r = 1 To n0
                k = k + 1
                w(0, k) = (x.K1(0, r - 1) + x.K1(0, r)) / 2
                k = k + 1
                w(0, k) = x.K1(0, r)
            Next
            c = 0
            ' Each pair of original rows r-1 and r produces two output rows. The odd output row
            ' holds cell centres (the mean of four corners) and vertical midpoints at original
            ' columns. The even output row holds horizontal midpoints and row r's original values.
            For r = 1 To m0
                c = c + 1
                k = 0
                For mm = 1 To n0
                    k = k + 1
                    w(c, k) = (x.K1(r - 1, mm - 1) + x.K1(r - 1, mm) + x.K1(r, mm - 1) + x.K1(r, mm)) / 4
                    k = k + 1

                    w(c, k) = (x.K1(r - 1, mm) + x.K1(r, mm)) / 2
                Next
                c = c + 1
                k = 0
                For mm = 1 To n0
                    k = k + 1
                    w(c, k) = (x.K1(r, mm - 1) + x.K1(r, mm)) / 2
                    k = k + 1
                    w(c, k) = x.K1(r, mm)
                Next
            Next
            m0 = nn + 1

        End If

        mm = MathIndex(Names(0))

        Math1(mm).m = m0
        Math1(mm).K1 = w

        显示矩阵(w, m0, mm)

    End Sub

    ''' <summary>
    ''' Arguments are ary(0), the input data (a matrix variable or a number), followed by one pair
    ''' per layer: an activation expression and a weight matrix. A blank activation uses
    ''' 1/(1+exp(x)), and a symbol name is replaced by its text. The argument count must be odd and
    ''' at least 3.
    ''' </summary>
    Private Sub SolveAnn(ByRef ary() As String)
        '用神经网络进行数据拟合
        Dim k1, m, k, kk, n, j, ik As Integer
        Dim ff_file As String = ApplicationDirectoryName & "SolveNN.sym"
        If Not My.Computer.FileSystem.FileExists(ff_file) Then
            DispContant("文件丢失:" & ff_file)
            Exit Sub
        End If

        kk = ary.Length

        If kk < 3 Or kk Mod 2 = 0 Then
            DispContant("SolveNN函数接收的参数个数必须为不小于3的奇数")
            Exit Sub

        End If

        ' k1 is the last layer index; for example, 5 arguments give two layers and k1 = 1.
        k1 = (kk - 1) \ 2 - 1
        Dim k2() As String, k3 As Matrix, w3() As Matrix

        ReDim w3(k1)
        ReDim k2(k1)

        k = GetMathIndex(ary(0))
        If k <> -1 Then
            k3 = Math1(k)
        Else
            k3 = New Matrix
            Try
                k3.K1(0, 0) = CType(ary(0), Double)
                k3.m = 1
            Catch ex As Exception
                DispContant("第1个参数有误")
                Exit Sub
            End Try
        End If

        m = 0
        For kk = 0 To k1
            m = m + 1
            If ary(m) = "" Then
                k2(kk) = "1/(1+exp(x))"
            Else

                k = GetSymIndex(ary(m))
                If k = -1 Then
                    k2(kk) = ary(m)
                Else
                    k2(kk) = SymsMath(1, k)
                End If
            End If
            m = m + 1
            k = GetMathIndex(ary(m))
            If k = -1 Then

                ' A scalar weight only fits when the previous stage (the input or the previous
                ' weights) has a single column.
                If kk = 0 Then
                    If k3.K1.Length <> k3.m Then
                        DispContant("第3个参数与第1个参数不对应")
                        Exit Sub
                    End If
                Else
                    If w3(kk - 1).K1.Length <> w3(kk - 1).m Then
                        m = (kk + 1) * 2 + 1
                        DispContant("第" & (m - 2).ToString & "个参数与第" & m.ToString & "个参数不对应")
                        Exit Sub
                    End If
                End If
                w3(kk) = New Matrix
                w3(kk).m = 1
                Try
                    w3(kk).K1(0, 0) = CType(ary(m), Double)
                Catch ex As Exception
                    m = (kk + 1) * 2 + 1
                    DispContant("第" & m.ToString & "参数有误")
                    Exit Sub
                End Try

            Else
                w3(kk) = Math1(k)
                ' A layer's weight row count must equal the previous stage's column count. For
                ' example, a 10×3 input needs 3-row first weights, and 3×4 weights need the next
                ' weights to have 4 rows. Messages give 1-based positions, with the weights of
                ' layer kk at (kk+1)*2+1.
                If kk = 0 Then
                    If w3(kk).m * k3.m <> k3.K1.Length Then
                        DispContant("第3个参数与第1个参数不对应")
                        Exit Sub
                    End If
                Else
                    If w3(kk).m * w3(kk - 1).m <> w3(kk - 1).K1.Length Then
                        m = (kk + 1) * 2 + 1
                        DispContant("第" & (m - 2).ToString & "个参数与第" & m.ToString & "个参数不对应")
                        Exit Sub
                    End If
                End If
            End If
        Next

        Dim fff_file, data_file, str_sign, StatementStr As String

        Dim errstr As String
        data_file = Run_Function.GetTempFilePath()
        errstr = ""
        ' Input rows are written to the data file as "v,v,...,;", and the buffer is flushed every
        ' 513 values.
        n = k3.K1.Length \ k3.m - 1
        m = k3.m - 1
        kk = 0
        For k = 0 To m
            For j = 0 To n
                errstr = errstr & k3.K1(k, j).ToString & ","
                kk = kk + 1
                If kk > 512 Then
                    kk = 0
                    File.AppendAllText(data_file, errstr, Encoding.UTF8)
                    errstr = ""
                End If
            Next
            errstr = errstr & ";"
        Next
        File.AppendAllText(data_file, errstr, Encoding.UTF8)
        errstr = ""
        fff_file = ""
        str_sign = ""
        StatementStr = ""
        ' For each layer k this builds template source: a function Fun k returning the activation
        ' (@C) and a weight array literal w k with a line continuation after every 11 values (@A).
        ' It also builds an output array y(k+1) sized by the weight column count (@B), and a loop
        ' setting y(k+1)(j) = Fun k(sum over i of w k(i,j)*y k(i)) (@F).
        For k = 0 To k1

            StatementStr = StatementStr & "Public Function Fun" & k.ToString & "(Byval x As Double)As Double" & vbCrLf
            StatementStr = StatementStr & "Return " & k2(k) & vbCrLf
            StatementStr = StatementStr & "End Function" & vbCrLf
            fff_file = fff_file & "Dim w" & k.ToString & "(,)As Double={ _" & vbCrLf
            m = w3(k).m - 1
            n = w3(k).K1.Length \ w3(k).m - 1
            kk = 0
            For j = 0 To m
                fff_file = fff_file & "{"
                For ik = 0 To n - 1
                    fff_file = fff_file & w3(k).K1(j, ik).ToString & ","
                    kk = kk + 1
                    If kk > 10 Then
                        fff_file = fff_file & " _" & vbCrLf
                        kk = 0
                    End If
                Next
                ' The last value of each row is written without a comma, then the row's brace is
                ' closed.
                fff_file = fff_file & w3(k).K1(j, n).ToString & "}"
                If j < m Then
                    fff_file = fff_file & ","
                End If

            Next
            fff_file = fff_file & "}" & vbCrLf


            str_sign = str_sign & "Dim y" & (k + 1).ToString & "(" & (w3(k).K1.Length \ w3(k).m - 1).ToString & ")As Double" & vbCrLf
            errstr = errstr & "For j=0 to " & (w3(k).K1.Length \ w3(k).m - 1).ToString & vbCrLf
            errstr = errstr & "temp=0" & vbCrLf
            errstr = errstr & "For i=0 to " & (w3(k).m - 1).ToString & vbCrLf
            errstr = errstr & "temp+=w" & k.ToString & "(i,j)*y" & k.ToString & "(i)" & vbCrLf
            errstr = errstr & "Next" & vbCrLf
            errstr = errstr & "y" & (k + 1).ToString & "(j)=Fun" & k.ToString & "(temp)" & vbCrLf

            errstr = errstr & "Next" & vbCrLf
        Next
        ff_file = My.Computer.FileSystem.ReadAllText(ff_file, Encoding.UTF8)
        ff_file = RegReplace(ff_file, "@A", fff_file)
        ff_file = RegReplace(ff_file, "@B", str_sign)
        ff_file = RegReplace(ff_file, "@C", StatementStr)
        ' @D is the layer count, and @E is the last index of the final layer's output.
        ff_file = RegReplace(ff_file, "@D", (k1 + 1).ToString)
        ff_file = RegReplace(ff_file, "@E", (w3(k1).K1.Length \ w3(k1).m - 1).ToString)
        ff_file = RegReplace(ff_file, "@F", errstr)
        ff_file = RegReplace(ff_file, "@P", data_file)

        ' RunCode returns the result file path, or "" on failure.
        fff_file = RunCode(ff_file, False)
        If fff_file = "" Then
            DispContant("请检查函数表达式是否有误")
            Exit Sub
        End If

        errstr = My.Computer.FileSystem.ReadAllText(fff_file, Encoding.UTF8)
        My.Computer.FileSystem.DeleteFile(fff_file)
        My.Computer.FileSystem.DeleteFile(data_file)

        Dim SS() As String = errstr.Split(";")
        Dim w1() As String = SS(0).Split(",")

        ' Rows end with ";" and values end with ",", so each split leaves one empty trailing
        ' element, and subtracting 2 turns the lengths into last indexes. The column count is
        ' taken from the first row.
        m = SS.Length - 2
        k1 = w1.Length - 2

        kk = MathIndex(Names(0))

        ReDim Math1(kk).K1(m, k1)
        For j = 0 To m
            w1 = SS(j).Split(",")
            For ik = 0 To k1
                Math1(kk).K1(j, ik) = CType(w1(ik), Double)
            Next
        Next


        m = m + 1
        Math1(kk).m = m

        显示矩阵(Math1(kk).K1, m, kk)

    End Sub

End Class
