' Adds numeric helpers to the form: sorting a matrix by one row or column, tidying decimals that
' end in long 0 or 9 runs, covariance and variance, Hilbert, Pascal and Toeplitz matrices, a
' sample surface, and axis-label formatting. Polynomial fitting, numerical derivatives and root
' searches put the user's expression text into generated VB source, or into template files read
' from ApplicationDirectoryName, and pass it to RunCode. They then parse the string that comes
' back. Inputs are resolved through GetSymIndex, GetMathIndex and GetSymMatrix. Results go into
' the shared SymsMath or Math1 tables and are shown with DispSyms or 显示矩阵, and problems are
' reported through DispContant.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites script code so that each case-insensitive call to min( or max( goes to an appended
    ''' helper named sk_min or sk_max, which compares two Doubles. The rewrite is skipped when the
    ''' code declares its own Sub or Function of that name, because that declaration would then
    ''' clash or be renamed.
    ''' </summary>
    Private Function RunCode_Call(ByVal code As String) As String

        Dim QReg As New System.Text.RegularExpressions.Regex("(?i)\bmin\(")
        If QReg.IsMatch(code) Then
            QReg = New System.Text.RegularExpressions.Regex("(?i)sub +min\(|function min\(")
            If QReg.IsMatch(code) = False Then
                ' Only calls are renamed here; the helper source is appended after the user's
                ' code, so it sits outside any function the user wrote.
                code = RegReplace(code, "(?i)\bmin\(", "sk_min(")
                code &= vbNewLine & "Private Function sk_min(ByVal a As Double, ByVal b As Double) As Double"
                code &= vbNewLine & "If a < b Then"
                code &= vbNewLine & "Return a"
                code &= vbNewLine & "Else"
                code &= vbNewLine & "Return b"
                code &= vbNewLine & "End If"
                code &= vbNewLine & "End Function"
            End If
        End If
        QReg = New System.Text.RegularExpressions.Regex("(?i)\bmax\(")
        If QReg.IsMatch(code) Then
            QReg = New System.Text.RegularExpressions.Regex("(?i)sub +max\(|function max\(")
            If QReg.IsMatch(code) = False Then
                code = RegReplace(code, "(?i)\bmax\(", "sk_max(")
                code &= vbNewLine & "Private Function sk_max(ByVal a As Double, ByVal b As Double) As Double"
                code &= vbNewLine & "If a > b Then"
                code &= vbNewLine & "Return a"
                code &= vbNewLine & "Else"
                code &= vbNewLine & "Return b"
                code &= vbNewLine & "End If"
                code &= vbNewLine & "End Function"
            End If
        End If

        Return code
    End Function
    ''' <summary>
    ''' Reads the stored digit text from the file named by Filename plus ".s" and saves it as symbol
    ''' name_, cut to a requested length when n is not empty.
    ''' </summary>
    Private Sub GetPiOrE(ByVal n As String, ByVal Filename As String, ByVal name_ As String)
        Dim sn As Integer
        Dim T As String
        Dim filename1 As String
        T = Application.ExecutablePath
        sn = InStrRev(T, "\")
        filename1 = ApplicationDirectoryName & Filename & ".s"
        If My.Computer.FileSystem.FileExists(filename1) = False Then
            DispContant(Filename & "文件数据丢失")
            Exit Sub
        End If
        T = My.Computer.FileSystem.ReadAllText(filename1)
        If n <> "" Then
            n = GetSymMatrix(n)
            Try
                ' Assigning the string to an Integer throws on non-numeric text, and the Catch
                ' turns that into an error message.
                sn = n
            Catch ex As Exception
                DispContant("错误的数字变量")
                Exit Sub
            End Try
            ' The kept length is sn+2 characters; for example, n = 5 keeps the first 7 characters.
            ' It must fit inside the file text, and sn must be at least 1.
            If sn + 2 > T.Length Or sn < 1 Then
                DispContant("超出范围的的数字变量:" & n)
                Exit Sub
            End If
            T = Mid(T, 1, sn + 2)
        End If

        sn = SymIndex(name_)
        SymsMath(1, sn) = T

        DispSyms(sn)
    End Sub
    ''' <summary>
    ''' Copies k, which has m rows, into ret with its rows reordered by the values in the 1-based
    ''' column n1, and returns False when n1 is out of range. When Is降序 is True, rows come out in
    ''' ascending key order; otherwise they come out in reverse.
    ''' </summary>
    Private Function SortCol(ByVal k(,) As Double, ByVal m As Integer, ByVal n1 As Integer, ByVal Is降序 As Boolean, ByRef ret(,) As Double) As Boolean
        Dim j As Integer
        Dim ind() As Integer
        Dim n As Integer
        Dim i As Integer
        Dim last As Integer
        Dim s As Double

        ' The column count comes from the total element count divided by the row count.
        n = k.Length \ m
        ReDim ind(m)
        If n1 < 1 Or n1 > n Then
            Return False
        End If
        m -= 1
        n -= 1
        n1 -= 1

        ReDim ret(m, n)

        s = k(0, n1)
        ind(0) = 0
        last = 0

        ' Insertion sort on row indices, where ind(0..last) stays ordered by key. The strict <
        ' keeps equal keys in their original order. Example: keys 3,1,2 give ind = 1,2,0.
        For j = 1 To m
            s = k(j, n1)
            i = last
            Do While (s < k(ind(i), n1))
                ind(i + 1) = ind(i)
                i -= 1
                ' The loop exits before i reaches -1, so ind(-1) is never read when the new key is
                ' the smallest so far.
                If i < 0 Then
                    Exit Do
                End If
            Loop
            ind(i + 1) = j
            last += 1
        Next
        If Is降序 Then
            For j = 0 To m
                For i = 0 To n
                    ret(j, i) = k(ind(j), i)
                Next
            Next
        Else
            For j = 0 To m
                For i = 0 To n
                    ret(m - j, i) = k(ind(j), i)
                Next
            Next
        End If

        Return True
    End Function
    ''' <summary>
    ''' The same sort turned sideways: the columns of k are reordered by the values in the 1-based
    ''' row n1. That is why n1 is checked against the row count m here.
    ''' </summary>
    Private Function SortRow(ByVal k(,) As Double, ByVal m As Integer, ByVal n1 As Integer, ByVal Is降序 As Boolean, ByRef ret(,) As Double) As Boolean
        Dim j As Integer
        Dim ind() As Integer
        Dim n As Integer
        Dim i As Integer
        Dim last As Integer
        Dim s As Double

        n = k.Length \ m
        If n1 < 1 Or n1 > m Then
            Return False
        End If
        m -= 1
        n -= 1
        n1 -= 1

        ReDim ind(n)
        ReDim ret(m, n)

        s = k(n1, 0)
        ind(0) = 0
        last = 0

        For j = 1 To n
            s = k(n1, j)
            i = last
            Do While (s < k(n1, ind(i)))
                ind(i + 1) = ind(i)
                i -= 1
                If i < 0 Then
                    Exit Do
                End If
            Loop
            ind(i + 1) = j
            last += 1
        Next
        ' True writes the columns in ascending order of the key row; False writes them mirrored,
        ' from column n down.
        If Is降序 Then
            For j = 0 To m
                For i = 0 To n

                    ret(j, i) = k(j, ind(i))
                Next
            Next
        Else
            For j = 0 To m
                For i = 0 To n
                    ret(j, n - i) = k(j, ind(i))
                Next
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' Copies arry into ret and tidies each value through its string form. The fraction is cut at
    ''' the first run of five zeros, or rounded up one unit in the last kept digit at the first run
    ''' of five nines, and any exponent suffix is kept.
    ''' </summary>
    Private Sub Int2(ByVal arry(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        Dim r As Integer
        Dim k As Integer
        Dim n As Integer
        Dim pos As Integer
        Dim st1 As String
        Dim st2 As String
        Dim s As String

        n = arry.Length \ m - 1
        m -= 1
        ReDim ret(m, n)

        For r = 0 To m
            For k = 0 To n
                st1 = arry(r, k).ToString
                pos = st1.IndexOf(".")
                ' Only values whose text contains "." after at least one character are changed;
                ' whole numbers are copied as they are.
                If pos > 0 Then
                    st2 = Mid(st1, 1, pos) & "."
                    st1 = Mid(st1, pos + 2, st1.Length - pos - 1)
                    pos = st1.IndexOf("00000")
                    If pos = -1 Then
                        ' Nines case: 1.2399999 gives st2 = "1.239". Adding the sign times 0.001
                        ' then gives 1.24; the string-plus-number + adds numerically here.
                        pos = st1.IndexOf("99999")

                        If pos = -1 Then
                            ret(r, k) = arry(r, k)
                        Else
                            s = Mid(st1, 1, pos + 1)
                            st2 = st2 + s
                            st2 = (st2 + Math.Sign(arry(r, k)) * ("0." & StrDup(pos, "0") & "1")).ToString
                            pos = st1.IndexOf("E")
                            If pos > 0 Then
                                st1 = Mid(st1, pos + 1, st1.Length - pos)
                                st2 = st2 + st1
                            End If
                            ret(r, k) = st2
                        End If
                    ElseIf pos = 0 Then
                        ' The zeros start right after the point, so the value becomes the integer
                        ' part with ".0", for example 3.0000001 becomes 3.0.
                        st2 = st2 + "0"
                        pos = st1.IndexOf("E")
                        If pos > 0 Then
                            st2 = st2 + Mid(st1, pos + 1, st1.Length - pos)
                        End If
                        ret(r, k) = st2
                    Else
                        ' The fraction is cut before the zeros, so 1.23000001 becomes 1.23; the
                        ' Double conversion happens when st2 is assigned into ret.
                        s = Mid(st1, 1, pos)
                        st2 = st2 + s
                        pos = st1.IndexOf("E")
                        If pos > 0 Then
                            st2 = st2 + Mid(st1, pos + 1, st1.Length - pos)
                        End If
                        ret(r, k) = st2
                    End If
                Else
                    ret(r, k) = arry(r, k)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Fits expression f in variable x over [a, b] with degree n_, and stores the (n_+1)
    ''' coefficients as a one-row matrix named name_. The generated source is run through RunCode to
    ''' get the projection of f onto each polynomial from GetPoly; the LegendrePoly arrays then
    ''' merge these into temp2.
    ''' </summary>
    Private Sub Fit(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b As String, ByVal n_ As String, ByVal name_ As String)
        Dim T As String
        Dim V As Integer
        Dim ar() As String
        Dim n As Integer
        Dim sn As Integer
        V = GetSymIndex(f)
        If V > -1 Then
            f = SymsMath(1, V)
        End If
        a = GetSymMatrix(a)
        b = GetSymMatrix(b)
        n_ = GetSymMatrix(n_)
        ' V records which argument is being converted, so the Catch can name the argument that
        ' failed to convert.
        Try
            V = 0
            sn = a
            V = 1
            sn = b
            V = 3
            sn = n_
            If sn < 1 Then
                DispContant("逼近多项式系数必须大于0")
                Exit Sub
            End If
        Catch ex As Exception
            If V = 0 Then
                f = a
            ElseIf V = 1 Then
                f = b
            Else
                f = n_
            End If
            DispContant("错误的数字参数:" & f)
            Exit Sub
        End Try

        ' Replaces x in f so that x from -1 to 1 covers a to b. For example, with a = 0 and b = 2,
        ' x = -1 gives 0 and x = 1 gives 2. The Replace call handles a negative a.
        T = "(((" & b & "-" & a & ")*x+" & b & "+" & a & ")/2)"
        T = T.Replace("+-", "-")
        f = RegReplace(f, "\b" & x & "\b", T)

        ReDim ar(sn)

        For V = sn To 1 Step -1
            ' ar(V) holds source text for the degree-V polynomial multiplied into f, and ar(0) =
            ' "1" handles the constant term.
            ar(V) = Run_Function.GetPoly(V, 1, "2", 0, False)
        Next
        ar(0) = "1"
        T = "public function Main() as string"
        T &= vbNewLine & "dim x as double"
        T &= vbNewLine & "dim tempf_ as double"
        T &= vbNewLine & "dim tempf2_ as double"
        T &= vbNewLine & "dim atemp_(" & sn.ToString & ") as double"
        T &= vbNewLine & "dim a_(" & sn.ToString & ") as double"

        ' f is evaluated at four fixed points, symmetric about 0, each with a paired weight. The
        ' weights add up to 2, the length of [-1, 1], so the running sums approximate integrals
        ' over that range.
        T &= vbNewLine & "x=-0.861136311594054"
        T &= vbNewLine & "tempf_=" & f
        For V = 0 To sn
            T &= vbNewLine & "tempf2_=" & ar(V)
            T &= vbNewLine & "tempf2_*=tempf_"
            T &= vbNewLine & "a_(" & V.ToString & ")=tempf2_*0.347854845137452"
        Next

        T &= vbNewLine & "x=0.861136311594054"
        T &= vbNewLine & "tempf_=" & f
        For V = 0 To sn
            T &= vbNewLine & "tempf2_=" & ar(V)
            T &= vbNewLine & "tempf2_*=tempf_"
            T &= vbNewLine & "a_(" & V.ToString & ")+=tempf2_*0.347854845137452"
        Next

        T &= vbNewLine & "x=-0.339981043584857"
        T &= vbNewLine & "tempf_=" & f
        For V = 0 To sn
            T &= vbNewLine & "tempf2_=" & ar(V)
            T &= vbNewLine & "tempf2_*=tempf_"
            T &= vbNewLine & "a_(" & V.ToString & ")+=tempf2_*0.652145154862546"
        Next

        T &= vbNewLine & "x=0.339981043584857"
        T &= vbNewLine & "tempf_=" & f
        For V = 0 To sn
            T &= vbNewLine & "tempf2_=" & ar(V)
            T &= vbNewLine & "tempf2_*=tempf_"
            T &= vbNewLine & "a_(" & V.ToString & ")+=tempf2_*0.652145154862546"
            ' After the last point, each sum is scaled by V+0.5, so degree 0 is halved and degree
            ' 1 is multiplied by 1.5.
            T &= vbNewLine & "a_(" & V.ToString & ")*=" & (V + 0.5).ToString
        Next

        T &= vbNewLine & "dim ret_ as string"
        For V = 0 To sn
            T &= vbNewLine & "ret_+=a_(" & V.ToString & ").tostring+"","""
        Next
        T &= vbNewLine & "return ret_"
        T &= vbNewLine & "end function"

        T = RunCode(T, False)
        If T = "" Then
            DispContant("输入的表达式有误")
            Exit Sub
        End If
        ' Each value is followed by a comma, so the trailing comma is removed before the Split.
        T = Mid(T, 1, T.Length - 1)
        Dim f1() As Double
        Dim temp1() As Double
        Dim temp2() As Double
        ar = T.Split(",")
        ReDim f1(sn)
        ReDim temp1(0)
        ReDim temp2(sn)
        f1(0) = ar(0)
        temp2(0) = f1(0)
        ' temp2 starts at f1(0), because the degree-0 polynomial is 1. Each higher term adds the
        ' LegendrePoly(V) coefficient array scaled by f1(V).
        For V = 1 To sn
            f1(V) = ar(V)

            ReDim temp1(V)
            temp1 = Run_Function.LegendrePoly(V)
            For n = 0 To temp1.Length - 1
                temp2(n) += temp1(n) * f1(V)
            Next
        Next

        V = MathIndex(name_)
        Math1(V).m = 1
        If sn >= 0 Then
            ReDim Math1(V).K1(0, sn)
            Do While sn >= 0
                Math1(V).K1(0, sn) = temp2(sn)
                sn -= 1
            Loop
        End If
        显示矩阵(Math1(V).K1, 1, V)
    End Sub
    ''' <summary>
    ''' Covariance of two same-shaped matrices with m rows: the mean product of deviations over all
    ''' elements. For example, x = y = 1,2,3 gives the sum of products 2, divided by 3.
    ''' </summary>
    Private Function Cov(ByVal x(,) As Double, ByVal y(,) As Double, ByVal m As Integer) As Double

        Dim r As Integer
        Dim k As Integer
        Dim n As Integer
        Dim sumx As Double
        Dim sumy As Double
        Dim zw(,) As Double
        n = x.Length \ m - 1
        m -= 1
        sumx = 0
        sumy = 0
        ReDim zw(m, n)

        For r = 0 To m
            For k = 0 To n
                sumx += x(r, k)
                sumy += y(r, k)
            Next
        Next
        sumx /= x.Length
        sumy /= x.Length

        For r = 0 To m
            For k = 0 To n
                zw(r, k) = (x(r, k) - sumx) * (y(r, k) - sumy)
            Next
        Next
        sumx = 0
        For r = 0 To m
            For k = 0 To n
                sumx += zw(r, k)
            Next
        Next
        ' The divisor is N-1 for more than five elements and N otherwise; the same rule is used in
        ' Variance.
        If x.Length > 5 Then
            m = x.Length - 1
        Else
            m = x.Length
        End If
        Return sumx / m
    End Function
    ''' <summary>
    ''' Fills the SolveRootSearchx.sym template with the inputs, runs it, and writes the first and,
    ''' if present, second comma-separated result into the matrices listed in Names.
    ''' </summary>
    Private Sub Searchx(ByVal f As String, ByVal a As String, ByVal b As String, ByVal n As String, ByVal Er As String, ByVal x As String)
        Dim T As String
        T = ApplicationDirectoryName & "SolveRootSearchx.sym"
        Dim V As Integer
        Dim ar() As String

        If My.Computer.FileSystem.FileExists(T) = False Then
            DispContant("文件丢失")
            Exit Sub
        End If
        V = GetSymIndex(f)
        If V <> -1 Then
            f = SymsMath(1, V)
        End If
        V = GetSymIndex(x)
        If V <> -1 Then
            x = SymsMath(1, V)
        End If
        a = GetSymMatrix(a)
        b = GetSymMatrix(b)
        n = GetSymMatrix(n)
        Er = GetSymMatrix(Er)

        f = Run_Function.GetShortFunctionExpress(f)
        T = My.Computer.FileSystem.ReadAllText(T, System.Text.Encoding.UTF8)
        ' Each @name placeholder is replaced case-insensitively with the resolved argument text.
        T = RegReplace(T, "(?i)@n", n)

        T = RegReplace(T, "(?i)@x", x)
        T = RegReplace(T, "(?i)@a", a)
        T = RegReplace(T, "(?i)@b", b)
        T = RegReplace(T, "(?i)@Er", Er)
        ' f is substituted last, so text inside the user expression is never scanned for the other
        ' placeholders.
        T = RegReplace(T, "(?i)@f", f)

        T = RunCode(T, False)
        If T = "" Then
            DispContant("计算出错,请检查输入参数是否有误")
            Exit Sub
        End If
        ar = T.Split(",")

        V = MathIndex(Names(0))
        Math1(V).m = 1
        Math1(V).K1(0, 0) = ar(0)

        显示矩阵(Math1(V).K1, 1, V)

        ' A second result is stored only when Names holds more than one name.
        If Names.Length > 1 Then
            V = MathIndex(Names(1))
            Math1(V).m = 1
            Math1(V).K1(0, 0) = ar(1)
            显示矩阵(Math1(V).K1, 1, V)
        End If
    End Sub
    ''' <summary>
    ''' Fills the SolveRootDichotomy.sym template with the function, variable, interval, tolerance
    ''' and loop count, runs it, and shows its text output with DispError.
    ''' </summary>
    Private Sub Dichotomy(ByVal f As String, ByVal x As String, ByVal starts As String, ByVal ends As String, ByVal erro_ As String, _
                          ByVal Loopn As String, ByVal name_ As String)
        Dim T As String
        T = ApplicationDirectoryName & "SolveRootDichotomy.sym"

        Dim V As Integer

        If My.Computer.FileSystem.FileExists(T) = False Then
            DispContant("文件丢失:" & T)
            Exit Sub
        End If
        V = GetSymIndex(f)
        If V > -1 Then
            f = SymsMath(1, V)
        End If
        starts = GetSymMatrix(starts)
        ends = GetSymMatrix(ends)
        erro_ = GetSymMatrix(erro_)
        Loopn = GetSymMatrix(Loopn)
        f = Run_Function.GetShortFunctionExpress(f)

        T = My.Computer.FileSystem.ReadAllText(T, System.Text.Encoding.UTF8)
        T = RegReplace(T, "(?i)@x", x)

        T = RegReplace(T, "(?i)@Loopn", Loopn)
        T = RegReplace(T, "(?i)@starts", starts)
        T = RegReplace(T, "(?i)@ends", ends)
        T = RegReplace(T, "(?i)@erro_", erro_)
        ' As in Searchx, f goes in last, so placeholders are not matched inside the expression.
        T = RegReplace(T, "(?i)@f", f)

        T = RunCode(T, False)
        If T = "" Then
            DispContant("函数执行出错")
            Exit Sub
        End If
        DispError(T)
    End Sub
    ''' <summary>
    ''' Builds the n×n matrix with k(i,j) = 1/(i+j+1) for 0-based indices, filling the upper
    ''' triangle and mirroring it into the lower one.
    ''' </summary>
    Private Sub Hilbert(ByVal n As Integer, ByRef k(,) As Double)
        n -= 1
        ReDim k(n, n)
        Dim i As Integer
        For i = 0 To n
            ' The diagonal denominator is 2i+1, and each step right adds 1. For n = 3: the rows
            ' are 1, 1/2, 1/3; 1/2, 1/3, 1/4; 1/3, 1/4, 1/5.
            Dim t As Double = i * 2 + 1
            k(i, i) = 1 / t
            Dim j As Integer
            j = i
            Do While (j < n)
                j += 1
                t += 1
                k(i, j) = 1 / t
                k(j, i) = k(i, j)
            Loop
        Next
    End Sub
    ''' <summary>
    ''' Builds the n×n matrix whose first row and first column are 1 and whose other entries are the
    ''' sum of the left and upper neighbours. For n = 3, the rows are 1,1,1; 1,2,3; 1,3,6.
    ''' </summary>
    Private Sub Pascal(ByVal n As Integer, ByRef k(,) As Double)
        n -= 1
        ReDim k(n, n)
        Dim r As Integer
        Dim c As Integer
        For c = 0 To n
            k(0, c) = 1
            k(c, 0) = 1
        Next
        For r = 1 To n
            For c = 1 To n
                k(r, c) = k(r, c - 1) + k(r - 1, c)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Formats a value as a short axis label of about four significant characters, with the sign
    ''' added back at the end. Exactly 0 returns "0".
    ''' </summary>
    Public Function GetPlotXY(ByVal f As Double) As String
        Dim a As String
        Dim s As String
        Dim i As Double
        Dim j As Integer
        If f < 0 Then
            s = "-"
            i = Math.Abs(f)
        Else
            i = f
            s = ""
        End If
        ' From 1 up to 1000, the text is cut to four characters and a trailing point is dropped;
        ' for example, 123.456 becomes "123".
        If i >= 1 Then
            If i < 1000 Then
                a = i.ToString
                If a.Length > 4 Then
                    a = Mid(a, 1, 4)
                    If a.EndsWith(".") Then
                        a = Mid(a, 1, 3)
                    End If
                End If
            Else
10:
                ' Assigning Log10 to an Integer rounds to the nearest integer rather than the
                ' floor. So 1500 gives "1.5E3", but 5000 gives j = 4 and "0.5E4".
                j = Math.Log10(i)
                a = (i / (10 ^ j)).ToString
                If a.Length > 4 And a.IndexOf(".") <> -1 Then
                    a = Mid(a, 1, 4)
                End If
                a = a & "E" & j.ToString
            End If
        ElseIf i > 0.01 Then
            ' Above 0.01 and below 1, the text is only cut, so 0.12345 becomes "0.12".
            a = i.ToString
            If a.Length > 4 Then
                a = Mid(a, 1, 4)
            End If
        ElseIf i = 0 Then
            Return "0"
        Else
            ' Values from 0.01 down to zero use the same mantissa-and-exponent path as large
            ' values.
            GoTo 10
        End If
        Return s & a
    End Function
    ''' <summary>
    ''' Builds and runs source that estimates df/dx at x0 with step h. It returns the number as
    ''' text, or an empty string when h is 0.
    ''' </summary>
    Private Function Diff_Call(ByVal f As String, ByVal x As String, ByVal x0 As String, _
                               ByVal h As String, ByVal Type_ As String) As String
        Dim n As Integer
        Dim T As String
        If x <> "x" Then
            ' The variable is renamed to x, because the generated function declares only x.
            f = RegReplace(f, "\b" & x & "\b", "x")
        End If
        n = f.Length
        T = f
        f = ""
        ' Long expressions are split into 80-character pieces joined with " _" line continuations
        ' in the generated source.
        Do While n > 80
            n -= 80
            f += Mid(T, 1, 80) & " _" & vbNewLine
            T = Mid(T, 81, n)
        Loop
        h = GetSymMatrix(h)

        f &= T
        T = "Public Function Main() As String"
        T &= vbNewLine & "dim x as double"

        T &= vbNewLine & "dim h as double=" & h
        T &= vbNewLine & "dim f(3) as double"
        T &= vbNewLine & "If h=0 then"
        T &= vbNewLine & "Return """""
        T &= vbNewLine & "End If"

        ' Any Type_ other than "0" uses the centred four-point formula. For f = x^2 at x0 = 1 with
        ' h = 1: (1 - 0 + 32 - 9)/12 = 2.
        If Type_ <> "0" Then
            T &= vbNewLine & "x=" & x0 & "-h-h"
            T &= vbNewLine & "f(0)=" & f
            T &= vbNewLine & "x=" & x0 & "-h"
            T &= vbNewLine & "f(1)=" & f
            T &= vbNewLine & "x=" & x0 & "+h"
            T &= vbNewLine & "f(2)=" & f
            T &= vbNewLine & "x=" & x0 & "+h+h"
            T &= vbNewLine & "f(3)=" & f
            T &= vbNewLine & "f(0)=f(0)-8*f(1)+8*f(2)-f(3)"
            T &= vbNewLine & "f(0)=f(0)/(12*h)"
        Else
            T &= vbNewLine & "x=" & x0
            T &= vbNewLine & "f(0)=" & f

            T &= vbNewLine & "x=" & x0 & "+h"
            T &= vbNewLine & "f(1)=" & f

            T &= vbNewLine & "x=" & x0 & "+h+h"
            T &= vbNewLine & "f(2)=" & f

            T &= vbNewLine & "x=" & x0 & "+h+h+h"
            T &= vbNewLine & "f(3)=" & f


            ' Type "0" uses a one-sided formula on x0, x0+h, x0+2h and x0+3h, where f(3)+f(3) is
            ' 2·f(3). For f = x^2 at 0 with h = 1: (0 + 18 - 36 + 18)/6 = 0.
            T &= vbNewLine & "f(0)=-11*f(0)+18*f(1)-9*f(2)+f(3)+f(3)"
            T &= vbNewLine & "f(0)=f(0)/(6*h)"
        End If
        T &= vbNewLine & "Return f(0).ToString"
        T &= vbNewLine & "End Function"

        Return RunCode(T, False)
    End Function
    ''' <summary>
    ''' Flattens matrices x and y row by row and builds a matrix whose first column is x's values
    ''' and whose first row is y's values after y's first element. Every other entry equals its
    ''' upper-left neighbour. For example, x = 1,2,3 and y = 1,4,5 give the rows 1,4,5; 2,1,4;
    ''' 3,2,1.
    ''' </summary>
    Private Sub Toeplitz(ByVal x As String, ByVal y As String, ByVal name_ As String)
        Dim x1(,) As Double
        Dim V As Integer
        Dim m As Integer
        Dim n1 As Integer
        Dim n2 As Integer
        Dim k As Integer
        ReDim x1(0, 0)
        V = GetMathIndex(x)
        If V = -1 Then
            DispContant("非矩阵变量:" & x)
            Exit Sub
        End If
        Math1(V).GetK(x1)
        Dim z1(x1.Length - 1) As Double
        n1 = x1.Length / Math1(V).m - 1
        m = Math1(V).m - 1
        k = 0
        For V = 0 To m
            For n2 = 0 To n1
                z1(k) = x1(V, n2)
                k += 1
            Next
        Next
        n2 = GetMathIndex(y)
        If n2 = -1 Then
            DispContant("非矩阵变量:" & y)
            Exit Sub
        End If
        Math1(n2).GetK(x1)
        Dim z2(x1.Length - 1) As Double
        n1 = x1.Length / Math1(n2).m - 1
        m = Math1(n2).m - 1
        k = 0
        For V = 0 To m
            For n2 = 0 To n1
                z2(k) = x1(V, n2)
                k += 1
            Next
        Next

        m = z1.Length - 1
        n1 = z2.Length - 1
        ' The result has one row per element of x and one column per element of y.
        ReDim x1(m, n1)
        For V = 0 To m
            x1(V, 0) = z1(V)
        Next
        V = 0
        Do While V < n1
            V += 1
            x1(0, V) = z2(V)
        Loop
        V = 0
        ' Row 0 and column 0 are filled first, because every inner entry copies the already-set
        ' entry diagonally above and to the left.
        Do While V < m
            V += 1
            n2 = 0
            Do While n2 < n1
                n2 += 1
                x1(V, n2) = x1(V - 1, n2 - 1)
            Loop
        Loop
        V = MathIndex(name_)
        Math1(V).m = m + 1
        Math1(V).SetK(x1)
        显示矩阵(x1, Math1(V).m, V)
    End Sub
    ''' <summary>
    ''' Evaluates a fixed three-term exponential surface element by element over same-shaped x and y
    ''' grids with m rows. At x = y = 0, the result is (3 - 1/3)·e^-1 ≈ 0.981.
    ''' </summary>
    Private Function Peaks(ByVal x(,) As Double, ByVal y(,) As Double, ByVal m As Integer) As Double(,)
        Dim ret(,) As Double
        Dim r As Integer
        Dim k As Integer
        Dim n As Integer
        n = x.Length \ m - 1
        m -= 1

        ReDim ret(m, n)
        For r = 0 To m
            For k = 0 To n
                ' In VB, ^ binds tighter than unary minus, so -(x)^2 is -(x²) and the exponentials
                ' decay.
                ret(r, k) = 3 * (1 - x(r, k)) ^ 2 * Math.Exp(-(x(r, k)) ^ 2 - (y(r, k) + 1) ^ 2)
                ret(r, k) = ret(r, k) - 10 * (x(r, k) / 5 - x(r, k) ^ 3 - y(r, k) ^ 5) * Math.Exp(-x(r, k) ^ 2 - y(r, k) ^ 2)
                ret(r, k) = ret(r, k) - Math.Exp(-(x(r, k) + 1) ^ 2 - y(r, k) ^ 2) / 3
            Next
        Next

        Return ret
    End Function
    ''' <summary>
    ''' With b_m = 0, this returns the sample variance of all elements of a, which has a_m rows.
    ''' Otherwise b gives a weight for each element, and the result is Σa²b - (Σab)². When the
    ''' weights add up to 1, that equals the weighted variance: a = 1,3 with b = 0.5,0.5 gives 5 - 4
    ''' = 1.
    ''' </summary>
    Private Function Variance(ByVal a(,) As Double, ByVal a_m As Double, ByVal b(,) As Double, ByVal b_m As Integer) As Double
        Dim i As Integer
        Dim k As Integer
        Dim ret As Double
        Dim s As Double
        Dim sum As Double
        Dim a2 As Double
        ret = 0
        sum = 0
        s = 0
        If b_m = 0 Then
            b_m = a.Length \ a_m - 1
            a_m -= 1
            For i = 0 To a_m
                For k = 0 To b_m
                    s += a(i, k)
                Next
            Next
            s /= a.Length
            For i = 0 To a_m
                For k = 0 To b_m
                    ret += (s - a(i, k)) * (s - a(i, k))
                Next
            Next
            ' The divisor follows the same N-1 or N rule as Cov.
            If a.Length > 5 Then
                a_m = a.Length - 1
            Else
                a_m = a.Length
            End If
            ret = ret / a_m
        Else
            ' b_m is reused as the last column index, so a nonzero b_m only selects the weighted
            ' branch and is not used as a size.
            b_m = a.Length \ a_m - 1
            a_m -= 1
            For i = 0 To a_m
                For k = 0 To b_m
                    a2 = a(i, k) * b(i, k)
                    ret += a(i, k) * a2
                    sum += a2
                Next
            Next
            ret = ret - sum * sum
        End If

        Return ret
    End Function
End Class
