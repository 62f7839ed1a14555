' Works with polynomials for a matrix console: it turns symbolic polynomial strings into one-row
' coefficient matrices, highest power first, and back again. It also builds Hurwitz, Lehmer and
' Givens matrices, finds roots through a companion matrix, evaluates, adds, subtracts and combines
' polynomials, deletes variables, and handles the text box's context menu. State is shared through
' Math1, whose Matrix entries keep a row count m and data read with GetK and written with SetK,
' and through SymsMath, whose row 0 holds names and row 1 expressions. Inputs are looked up with
' GetMathIndex or GetSymIndex, where -1 means not found. Results go to the slot that MathIndex or
' SymIndex returns and are echoed with 显示矩阵 or DispSyms.
Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Parses an assignment of the form name="expression". For a="x^2+1", the quote sits at index
    ''' 2, Mid(code, 1, 2) gives "a=", and dropping the "=" leaves "a". Because the text ends with a
    ''' quote, Mid(code, 4, 5) gives "x^2+1", which is stored in row 1 of SymsMath under that name.
    ''' </summary>
    Private Sub 创建符号变量(ByVal code As String, ByRef e As KeyEventArgs)
        code = code.Replace(" ", "")
        Dim fg As Integer = code.IndexOf("""")
        ' Only runs when a quote exists and is not the last character, so some text always follows
        ' it.
        If fg > -1 And fg < code.Length - 1 Then
            Dim name1 As String = Mid(code, 1, fg).Replace(" ", "").ToLower
            If name1.EndsWith("=") Then
                name1 = Mid(name1, 1, fg - 1)
            End If
            ' A bare "expression" with no name is stored as ans.
            If name1 = "" Then name1 = "ans"
            If NameIsApply(name1) Then
                ' Drops the closing quote when it is present. An unterminated string keeps
                ' everything after the opening quote.
                If code.EndsWith("""") Then
                    code = Mid(code, fg + 2, code.Length - fg - 2)
                Else
                    code = Mid(code, fg + 2, code.Length - fg - 1)
                End If
                If code.Trim = "" Then Exit Sub
                If name1.EndsWith("=") Then name1 = Mid(name1, 1, name1.Length - 1)
                If name1 = "" Then name1 = "ans"
                fg = SymIndex(name1)
                code = code.Replace(" ", "")
                SymsMath(1, fg) = code
                ' With IsDispConstant set, the new value is echoed. Otherwise, when there is a key
                ' event and IsRunMulComment is off, the key press is suppressed and the caret
                ' moves to a fresh line at the end of the box.
                If IsDispConstant Then
                    DispSyms(fg)
                Else
                    If Not e Is Nothing AndAlso Not IsRunMulComment Then
                        e.SuppressKeyPress = True
                        RichTextBox_math1.AppendText(vbCrLf)
                        RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                    End If
                End If
            ElseIf Not IsDispConstant Then
                If Not e Is Nothing AndAlso Not IsRunMulComment Then
                    e.SuppressKeyPress = True
                    RichTextBox_math1.AppendText(vbCrLf)
                    RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                End If
                Exit Sub
            End If
        End If
    End Sub

    Private Sub Hurwitz(ByVal x As String, ByVal y As String, ByVal name_ As String)
        Dim index1, k3, k2 As Integer
        Dim k(0, 0), ret(,) As Double
        ' The polynomial may be a one-row matrix variable or a symbolic variable parsed with y as
        ' its variable name.
        index1 = GetMathIndex(x)
        If index1 > -1 Then
            If Math1(index1).m > 1 Then
                DispContant("创建Hurwitz矩阵时,多项式系数矩阵必须是行数为1的矩阵")
                Exit Sub
            End If
            Math1(index1).GetK(k)
        Else
            index1 = GetSymIndex(x)
            If index1 = -1 Then
                DispContant("无法识别的句柄:" + x)
                Exit Sub
            End If
            If Not PolyGetMatrixFromSym(SymsMath(1, index1), y, k) Then
                DispContant("非多项式句柄:" + x)
                Exit Sub
            End If
        End If
        If k.Length < 2 Then
            DispContant("用本函数创建矩阵时,多项式系数不能少于2个.")
            Exit Sub
        End If
        ' With kn coefficients, ret gets kn+1 rows (0..kn) and kn columns (0..k0), and m is later
        ' set to kn+1.
        Dim kn, kc, i, k0 As Integer
        k0 = k.Length - 1
        kn = k.Length
        k3 = kn
        k2 = k0
        ReDim ret(kn, k0)
        ' Fills columns right to left. Each column writes coefficients from index k2 to the end,
        ' upward from row k3. After each column k2 drops by 2, and once it goes negative the start
        ' row k3 drops by the same amount. For [a0,a1,a2], the rows come out as [a1,0,0],
        ' [a0,a2,0], [0,a1,0] and [0,a0,a2].
        For i = k0 To 0 Step -1
            kc = k3
            For index1 = k2 To k0
                If kc < 0 Then
                    Exit For
                End If
                ret(kc, i) = k(0, index1)
                kc -= 1
            Next
            k2 -= 2
            If k2 < 0 Then
                k3 += k2
                k2 = 0
            End If
        Next
        index1 = Me.MathIndex(name_)
        Math1(index1).m = kn + 1
        Math1(index1).SetK(ret)
        Me.显示矩阵(ret, Math1(index1).m, index1)
    End Sub

    ''' <summary>
    ''' Builds an n×n symmetric matrix with 1 on the diagonal and (i+1)/(j+1) above it for i&lt;j.
    ''' For n=3 the upper entries are 1/2, 1/3 and 2/3.
    ''' </summary>
    Private Sub Lehmer(ByVal n As Integer, ByRef k(,) As Double)
        Dim i2, i1 As Integer
        n -= 1
        ReDim k(n, n)
        For i2 = 0 To n
            k(i2, i2) = 1
            i1 = i2
            Do While i1 < n
                i1 += 1
                k(i2, i1) += (i2 + 1) / (i1 + 1)
                k(i1, i2) = k(i2, i1)
            Loop
        Next
    End Sub

    ''' <summary>
    ''' Sums each row of an m-row matrix into an m×1 column; the column count comes from k.Length \
    ''' m. A 2×3 input gives a 2×1 result.
    ''' </summary>
    Private Sub ColSum(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        Dim i1, i2, i3 As Integer
        i3 = k.Length \ m - 1
        m -= 1
        ReDim ret(m, 0)
        For i1 = 0 To m
            For i2 = 0 To i3
                ret(i1, 0) += k(i1, i2)
            Next
        Next
    End Sub

    Private Sub Givens(ByVal xf As String, ByVal yf As String, ByVal name_ As String)
        Dim nb, b, n, s1, s3 As Integer
        Dim x(,) As Double
        Dim A(,) As Double
        Dim v(,) As Double
        Dim vt(,) As Double
        Dim vs(,) As Double
        Dim ret(,) As Double
        Dim isB As Boolean
        ReDim x(0, 0), A(0, 0), ret(0, 0), v(0, 0)
        ' Each argument is a matrix variable or a number. A numeric string assigned to a Double
        ' converts implicitly, and a non-numeric one throws and is reported.
        nb = GetMathIndex(xf)
        If nb = -1 Then
            Try
                x(0, 0) = xf
                n = 1
            Catch ex As Exception
                DispContant("非矩阵变量或者非数字变量:" + xf)
                Exit Sub
            End Try
        Else
            Math1(nb).GetK(x)
            n = Math1(nb).m
        End If
        b = GetMathIndex(yf)
        If b = -1 Then
            Try
                A(0, 0) = yf
                s1 = 1
            Catch ex As Exception
                DispContant("非矩阵变量或者非数字变量:" + yf)
                Exit Sub
            End Try
        Else
            Math1(b).GetK(A)
            s1 = Math1(b).m
        End If
        ' Both operands must have the same number of rows.
        If n <> s1 Then
            DispContant("矩阵维数不对应,行数必须一致")
            Exit Sub
        End If
        ' s3 is the last column index of x, and n becomes the last row index.
        s3 = x.Length \ n - 1
        n -= 1
        ReDim vt(n, s3)
        ' isB stays True only if every element of x is zero. vt keeps the absolute values of x for
        ' later use.
        isB = True
        For nb = 0 To n
            For b = 0 To s3
                vt(nb, b) = Math.Abs(x(nb, b))
                If isB AndAlso vt(nb, b) > 0 Then
                    isB = False
                End If
            Next
        Next
        ' An all-zero x gives the fixed 2×2 matrix [[0,1],[-1,0]].
        If isB Then
            ReDim v(1, 1)
            v(0, 1) = 1
            v(1, 0) = -1
            n = 2
        Else
            Dim s As Double = 0
            ' From here on, s1 is the column count of A.
            s1 = A.Length \ s1
            ' A single row scales by the Euclidean norm of x and A together. For x=3 and A=4, s=5,
            ' so A becomes 0.8 and vs becomes 0.6.
            If n = 0 Then
                For nb = 0 To s3
                    s += x(0, nb) * x(0, nb)
                Next
                For nb = 0 To A.Length - 1
                    s += A(0, nb) * A(0, nb)
                Next
                s = Math.Sqrt(s)
            Else
                ' With several rows, x and A are placed side by side, and the scale s is the
                ' largest value in the first column of what Math_Matrix_Svd returns. A result
                ' below 1 means the call failed.
                ReDim v(n, x.Length + A.Length - 1)
                For nb = 0 To n
                    For b = 0 To s3
                        v(nb, b) = x(nb, b)
                    Next
                    For b = s3 + 1 To s3 + s1
                        v(nb, b) = A(nb, b - s3 - 1)
                    Next
                Next
                If Run_Function.Math_Matrix_Svd(v, n + 1, ret) < 1 Then
                    DispContant("函数运行失败.")
                    Exit Sub
                End If
                nb = ret.Length
                s = ret(0, 0)
                Do While nb > 1
                    nb -= 1
                    If ret(nb, 0) > s Then
                        s = ret(nb, 0)
                    End If
                Loop
            End If
            ' A and |x| are both divided by s; vs keeps the scaled absolute values.
            For nb = 0 To n
                For b = 0 To s1 - 1
                    A(nb, b) /= s
                Next
            Next
            ReDim vs(n, s3)
            For nb = 0 To n
                For b = 0 To s3
                    vs(nb, b) = vt(nb, b) / s
                Next
            Next
            ' x is multiplied by the result of Math_Matrix_Pinv on |x|, then by the scaled A, and
            ' the product is left in x.
            Run_Function.Math_Matrix_Pinv(vt, ret)
            Run_Function.Math_Matrix_Mul(x, ret, s3 + 1, vt)
            Run_Function.Math_Matrix_Mul(vt, A, n + 1, x)
            ' The top block rows hold [vs | x]; the block below holds [-x | vs].
            ReDim v(n + n + 1, s3 + s1)
            For nb = 0 To n
                For b = 0 To s3
                    v(nb, b) = vs(nb, b)
                Next
                For b = s3 + 1 To s3 + s1
                    v(nb, b) = x(nb, b - s3 - 1)
                Next
            Next
            ' n turns from the last row index into the row count of one block, so the lower block
            ' starts at row n.
            n += 1
            For nb = n To n + n - 1
                For b = 0 To s1 - 1
                    v(nb, b) = -x(nb - n, b)
                Next
                For b = s1 To s1 + s3
                    v(nb, b) = vs(nb - n, b - s1)
                Next
            Next
            ' The stored matrix has twice the input's row count.
            n *= 2
        End If
        ' The result always goes to a matrix variable, including the fixed matrix from the
        ' all-zero case.
        nb = Me.MathIndex(name_)
        Math1(nb).m = n
        Math1(nb).SetK(v)
        Me.显示矩阵(v, n, nb)
    End Sub

    Private Sub Polyeig(ByVal f As String, ByVal x As String, ByVal name_ As String)
        Dim n1 As Integer = GetMathIndex(f)
        Dim k(0, 0), ret2(,) As Double
        Dim ret As String
        n1 = Me.GetMathIndex(f)
        ' A symbolic input is parsed with x as its variable; a parse failure has already been
        ' reported, so the method exits without another message.
        If n1 = -1 Then
            n1 = Me.GetSymIndex(f)
            If n1 = -1 Then
                DispContant("无法识别的变量:" + f)
                Exit Sub
            End If
            f = SymsMath(1, n1)
            If Not PolyGetMatrixFromSym(f, x, k) Then Exit Sub
        Else
            If Math1(n1).m > 1 Then
                DispContant("多项式系数矩阵必须是行数为1的矩阵")
                Exit Sub
            End If
            Math1(n1).GetK(k)
            ' Leading zero coefficients of a matrix input are shifted out so that k(0,0) is the
            ' true leading coefficient used for normalising.
            n1 = 0
            Do While n1 < k.Length
                If k(0, n1) <> 0 Then
                    Exit Do
                End If
                n1 += 1
            Loop
            If n1 > 0 Then
                ' A single remaining coefficient, or none, is a constant. It is cut to one zero
                ' element and rejected below for having too few coefficients.
                If n1 >= k.Length - 1 Then
                    ReDim k(0, 0)
                Else
                    Dim i1 As Integer = 0
                    Do While n1 < k.Length
                        k(0, i1) = k(0, n1)
                        n1 += 1
                        i1 += 1
                    Loop
                    i1 -= 1
                    ReDim Preserve k(0, i1)
                End If
            End If
        End If
        ReDim ret2(0, 1)
        ' A constant has no roots and is rejected.
        If k.Length = 1 Then
            DispContant("多项式系数个数必须大于1才有意义")
            Exit Sub
        ElseIf k.Length = 2 Then
            ' Linear case: for 2x+4 this gives 2, which the negation below turns into the root -2.
            ret2(0, 0) = k(0, 1) / k(0, 0)
        Else
            ' Divides every coefficient by the leading one so the polynomial is monic; k(0,0)
            ' itself is left as is.
            n1 = k.Length
            Do While n1 > 1
                n1 -= 1
                k(0, n1) /= k(0, 0)
            Loop
            ' The companion matrix is degree × degree, with 1 on the subdiagonal and a first row
            ' of alternating +k1, -k2, +k3 and so on. For x^2-3x+2 this gives [[-3,-2],[1,0]],
            ' whose eigenvalues -1 and -2 become the roots 1 and 2 once negated.
            n1 = k.Length - 2
            Dim m(,) As Double
            Dim b As Boolean
            ReDim m(n1, n1)
            b = True
            n1 = 1
            Do While n1 < k.Length
                If n1 < k.Length - 1 Then
                    m(n1, n1 - 1) = 1
                End If
                If b Then
                    m(0, n1 - 1) = k(0, n1)
                    b = False
                Else
                    b = True
                    m(0, n1 - 1) = -k(0, n1)
                End If
                n1 += 1
            Loop
            n1 = k.Length - 1
            ' The results are read as rows of [real, imaginary].
            If Not Run_Function.Math_Matrix_EigenValue(m, n1, 400, 7, ret2, True) Then
                DispContant("求解失败")
                Exit Sub
            End If
        End If
        ' Walks the roots from last to first and prepends each line, so x(1) ends up on top.
        n1 = CInt(ret2.Length / 2)
        ret = ""
        Do While n1 > 0
            x = "x(" + n1.ToString + ")="
            n1 -= 1
            ' Both parts are negated to turn the eigenvalues into roots.
            ret2(n1, 0) = -ret2(n1, 0)
            ret2(n1, 1) = -ret2(n1, 1)
            If ret2(n1, 0) = 0 Then
                If ret2(n1, 1) = 0 Then
                    x += "0"
                Else
                    x += ret2(n1, 1).ToString + "i"
                End If
            Else
                x += ret2(n1, 0).ToString
                If ret2(n1, 1) <> 0 Then
                    x += "+" + ret2(n1, 1).ToString + "i"
                End If
            End If
            ret = x & vbCrLf & ret
        Loop
        ' Removes the trailing line break and turns "+-" into "-" for negative imaginary parts.
        ret = Mid(ret, 1, ret.Length - 2).Replace("+-", "-")
        ' The root list is stored as a text symbolic variable.
        n1 = Me.SymIndex(name_)
        Me.SymsMath(1, n1) = ret
        Me.DispSyms(n1)
    End Sub

    ''' <summary>
    ''' Converts a polynomial string into a one-row coefficient array, highest power first. Any
    ''' other variable name is first renamed to x on word boundaries. Returns False after reporting
    ''' an error when the string is not a plain polynomial.
    ''' </summary>
    Private Function PolyGetMatrixFromSym(ByVal f As String, ByVal x As String, ByRef k(,) As Double) As Boolean
        Dim p As String()
        Dim n1 As Integer
        Dim b As Boolean
        Dim kp(,) As Double
        If x <> "x" Then f = RegReplace(f, "\b" & x & "\b", "x")
        ' Rejects any parentheses, and a dot directly after ^digits, so exponents must be whole
        ' numbers.
        Dim r As New Regex("(?<=\^\d+)[\.]|[\()]")
        f = Run_Function.Simplef(f)
        If f = "" Or r.IsMatch(f) Then
            DispContant("不符合规定的多项式")
            Return False
        End If
        ' Normalises terms so each has an explicit coefficient and all are joined by "+". For
        ' example, "3*x^2-x+5" becomes "3x^2+-1x+5".
        f = f.Replace("*", "")
        f = f.Replace("+x", "+1x")
        f = f.Replace("-x", "-1x")
        If f.StartsWith("x") Then f = "1" + f
        f = f.Replace("-", "+-")
        If f.StartsWith("+") Then f = Mid(f, 2, f.Length - 1)
        p = f.Split("+"c)
        n1 = p.Length - 1
        ReDim kp(n1, 1)
        Try
            Dim p1 As Double
            Dim p2, p3 As Integer
            p1 = 0
            ' Each term yields a coefficient (the text before x) and an exponent (the digits after
            ' x^, 1 for a bare x, 0 for a constant). p1 tracks the highest exponent. Text that
            ' will not convert to a number throws and lands in the Catch block.
            Do While n1 >= 0
                p2 = p(n1).IndexOf("x")
                If p2 = -1 Then
                    kp(n1, 0) = p(n1)
                Else
                    kp(n1, 0) = Mid(p(n1), 1, p2)
                    p(n1) = Mid(p(n1), p2 + 1, p(n1).Length - p2)
                    If p(n1).StartsWith("x^") Then
                        kp(n1, 1) = Mid(p(n1), 3, p(n1).Length - 2)
                    Else
                        kp(n1, 1) = 1
                    End If
                End If
                If kp(n1, 1) > p1 Then p1 = kp(n1, 1)
                n1 -= 1
            Loop
            ' The term with exponent e goes to index p1-e, and equal powers add up. "3x^2+-1x+5"
            ' gives [3,-1,5].
            p2 = CInt(p1)
            ReDim k(0, p2)
            p3 = p2
            n1 = p.Length
            Do While n1 > 0
                n1 -= 1
                p2 = p3 - CInt(kp(n1, 1))
                k(0, p2) += kp(n1, 0)
            Loop
            b = True
        Catch ex As Exception
            DispContant("不符合规定的多项式")
            b = False
        End Try
        Return b
    End Function

    ''' <summary>
    ''' Returns False when f is not a symbolic variable or cannot be parsed. Otherwise the
    ''' coefficients are stored as a one-row matrix variable.
    ''' </summary>
    Private Function PolySymToMatrix(ByVal f As String, ByVal x As String, ByVal name_ As String) As Boolean
        Dim ri As Integer = GetSymIndex(f)
        If ri = -1 Then Return False
        f = SymsMath(1, ri).Replace(" ", "")
        Dim k(0, 0) As Double
        If PolyGetMatrixFromSym(f, x, k) Then
            ri = MathIndex(name_)
            Math1(ri).m = 1
            Math1(ri).SetK(k)
            Me.显示矩阵(k, 1, ri)
            Return True
        End If
        Return False
    End Function

    Private Sub PolySturm_(ByVal f As String, ByVal x As String, ByVal value_ As String, ByVal name_ As String)
        Dim ri As Integer = GetMathIndex(f)
        Dim k(0, 0) As Double
        Dim k1 As Double
        ' The evaluation point must convert to a Double.
        Try
            k1 = value_
        Catch ex As Exception
            DispContant("错误的数据" + value_)
            Exit Sub
        End Try
        If ri = -1 Then
            ri = GetSymIndex(f)
            If ri = -1 Then
                DispContant("无法识别的变量名称:" + f)
                Exit Sub
            End If
            If Not PolyGetMatrixFromSym(SymsMath(1, ri), x, k) Then
                DispContant("此符号句柄不是正规的符号多项式" + f)
                Exit Sub
            End If
        Else
            If Math1(ri).m <> 1 Then
                DispContant("多项式系数矩阵必须是行数为1的矩阵")
                Exit Sub
            End If
            Math1(ri).GetK(k)
        End If
        ' PolySturm's result is stored as a 1×1 matrix; a negative value is treated as failure.
        k1 = PolySturm(k, 1, f, k1)
        If k1 < 0 Then
            DispContant("求解失败")
            Exit Sub
        End If
        ri = MathIndex(name_)
        ReDim k(0, 0)
        k(0, 0) = k1
        Math1(ri).m = 1
        Math1(ri).SetK(k)
        Me.显示矩阵(k, 1, ri)
    End Sub

    Private Sub PolyCreate(ByVal type_ As String, ByVal n_ As String, ByVal name_ As String)
        Dim ri As Integer = GetMathIndex(type_)
        'type用空格分割开参数field
        If ri = -1 Then
            '输入为多项式次数以及类型
            Try
                ' n_ must convert to an Integer and is passed to GetPoly along with the type text;
                ' a conversion failure is caught and reported.
                ri = n_
                type_ = Run_Function.GetPoly(ri, 1, type_, 0, False)
                If type_ = "" Then
                    DispContant("参数有误")
                    Exit Sub
                End If
                ri = SymIndex(name_)
                SymsMath(1, ri) = type_
                DispSyms(ri)
            Catch ex As Exception
                DispContant("参数有误")
            End Try
        Else
            '输入单个矩阵,里面是矩阵中的每一个向量的每一个元素的值
            Dim k(,) As Double
            ReDim k(0, 0)
            Math1(ri).GetK(k)
            ' A matrix argument is turned straight into a polynomial string.
            PolyCreate2(k, Math1(ri).m, name_)
        End If
    End Sub

    ''' <summary>
    ''' Treats every element in row order as one flat coefficient list, with exponents counting down
    ''' from k.Length-1 and zeros skipped. [2,0,-1,1] becomes "+2*x^3-1*x^1+1*x^0", which the
    ''' clean-up steps reduce to "2*x^3-x+1".
    ''' </summary>
    Private Sub PolyCreate2(ByVal k(,) As Double, ByVal m As Integer, ByVal name_ As String)
        Dim m1, m2, m3, m4 As Integer
        m2 = k.Length \ m
        m4 = k.Length - 1
        Dim ret As String = ""
        m -= 1
        m2 -= 1
        For m1 = 0 To m
            For m3 = 0 To m2
                If k(m1, m3) > 0 Then
                    ret += "+" + k(m1, m3).ToString + "*x^" + m4.ToString
                ElseIf k(m1, m3) < 0 Then
                    ret += k(m1, m3).ToString + "*x^" + m4.ToString
                End If
                m4 -= 1
            Next
        Next
        ' An all-zero matrix produces the polynomial "0".
        If ret = "" Then ret = "0"
        ret = ret.Replace("*x^0", "")
        ret = ret.Replace("x^1+", "x+")
        ret = ret.Replace("x^1-", "x-")
        ret = ret.Replace("+1*x", "+x")
        ret = ret.Replace("-1*x", "-x")
        If ret.StartsWith("+") Then
            ret = Mid(ret, 2, ret.Length - 1)
        End If
        m4 = SymIndex(name_)
        SymsMath(1, m4) = ret
        DispSyms(m4)
    End Sub

    ''' <summary>
    ''' Aligns both arrays at their right ends, so constants line up with constants, in a result as
    ''' long as the longer input. [1,2,3] plus [4,5] gives [1,6,8]; subtraction gives [1,-2,-2].
    ''' Returns the element count.
    ''' </summary>
    Private Function PolyAddandSub(ByVal k1(,) As Double, ByVal k2(,) As Double, _
                                 ByRef ret(,) As Double, ByVal IsAdd As Boolean) As Integer
        Dim m1, m3 As Integer
        m1 = k1.Length
        If m1 < k2.Length Then m1 = k2.Length
        m1 -= 1
        ReDim ret(0, m1)
        m1 = k1.Length
        m3 = ret.Length
        Do While m1 > 0
            m1 -= 1
            m3 -= 1
            ret(0, m3) += k1(0, m1)
        Loop
        m1 = k2.Length
        m3 = ret.Length
        If IsAdd Then
            Do While m1 > 0
                m1 -= 1
                m3 -= 1
                ret(0, m3) += k2(0, m1)
            Loop
        Else
            Do While m1 > 0
                m1 -= 1
                m3 -= 1
                ret(0, m3) -= k2(0, m1)
            Loop
        End If
        Return ret.Length
    End Function

    Private Sub PolyValue(ByVal ks As String, ByVal values As String, ByVal x As String, ByVal name_ As String)
        Dim index1, m, k, m1 As Integer
        Dim k1(0, 0) As Double
        Dim v(,) As Double
        index1 = GetMathIndex(ks)
        If index1 = -1 Then
            index1 = GetSymIndex(ks)
            If index1 = -1 Then
                DispContant("无法识别的句柄:" + ks)
                Exit Sub
            End If
            If Not PolyGetMatrixFromSym(SymsMath(1, index1), x, k1) Then
                DispContant("错误的符号多项式:" + ks)
                Exit Sub
            End If
        Else
            If Math1(index1).m > 1 Then
                DispContant("多项式系数矩阵必须是行数为1的矩阵")
                Exit Sub
            End If
            Math1(index1).GetK(k1)
        End If
        ' The points are a single number, or every element of a matrix variable.
        ReDim v(0, 0)
        m = 0
        index1 = GetMathIndex(values)
        If index1 = -1 Then
            '输入的数字
            Try
                v(0, 0) = values
            Catch ex As Exception
                DispContant("无法识别的矩阵或数字变量:" + values)
                Exit Sub
            End Try
            m1 = 0
        Else
            '输入的是矩阵
            m = Math1(index1).m
            Math1(index1).GetK(v)
            m1 = v.Length \ m - 1
            m -= 1
        End If
        Dim i, j As Integer
        Dim rd As Double
        ' Horner's rule evaluates each element in place, so the result has the input's shape. For
        ' [1,-3,2] at 4: 1 → 1·4-3=1 → 1·4+2=6.
        For i = 0 To m
            For j = 0 To m1
                rd = k1(0, 0)
                For k = 1 To k1.Length - 1
                    rd = rd * v(i, j) + k1(0, k)
                Next
                v(i, j) = rd
            Next
        Next
        m += 1
        index1 = Me.MathIndex(name_)
        Math1(index1).m = m
        Math1(index1).SetK(v)
        Me.显示矩阵(v, m, index1)
    End Sub

    ''' <summary>
    ''' Both operands must be symbolic variables and are parsed with x as the variable; otherwise
    ''' the method exits silently. Type_ 1 adds and 2 subtracts, 3 to 5 use the Run_Function
    ''' multiply, divide and mod routines, and any other value goes to Math_Matrix_PolyGCF. The
    ''' returned count is passed to PolyShow.
    ''' </summary>
    Private Sub PolyRun(ByVal f1 As String, ByVal f2 As String, ByVal Type_ As UInt32, ByVal Name_ As String)
        Dim a, i As Integer
        Dim k1(0, 0), k2(0, 0) As Double
        a = GetSymIndex(f1)
        If a = -1 Then Exit Sub
        f1 = SymsMath(1, a)
        i = GetSymIndex(f2)
        If i = -1 Then Exit Sub
        f2 = SymsMath(1, i)
        If PolyGetMatrixFromSym(f1, "x", k1) AndAlso PolyGetMatrixFromSym(f2, "x", k2) Then
            Dim ret(0, 0) As Double
            If Type_ = 1 Then        '加
                a = PolyAddandSub(k1, k2, ret, True)
            ElseIf Type_ = 2 Then
                a = PolyAddandSub(k1, k2, ret, False)
            ElseIf Type_ = 3 Then
                a = Run_Function.Math_Matrix_PolyMul(k1, k2, ret)
            ElseIf Type_ = 4 Then
                a = Run_Function.Math_Matrix_PolyDiv(k1, k2, Nothing, ret, 10)
            ElseIf Type_ = 5 Then
                a = Run_Function.Math_Matrix_PolyMod(k1, k2, ret, 10)
            Else
                a = Run_Function.Math_Matrix_PolyGCF(k1, k1.Length, k2, k2.Length, ret, 10)
            End If
            f2 = PolyShow(ret, a)
            a = SymIndex(Name_)
            SymsMath(1, a) = f2
            DispSyms(a)
        End If
    End Sub

    ''' <summary>
    ''' Symbolic variables are searched before matrices. "all" resets both tables, leaving only ans
    ''' as a 1×1 zero matrix.
    ''' </summary>
    Private Sub die(ByVal name_ As String)
        If name_ = "all" Then
            ReDim SymsMath(1, 0)
            ReDim Math1(0)
            Math1(0) = New Matrix
            Math1(0).Name = "ans"
            Math1(0).m = 1
            Dim k(0, 0) As Double
            Math1(0).SetK(k)
            DispContant("变量清除完毕")
        Else
            Dim i, j As Integer
            i = GetSymIndex(name_)
            If i = -1 Then
                i = GetMathIndex(name_)
                If i = -1 Then
                    DispContant("无法识别的变量名称:" + name_)
                    Exit Sub
                End If
                Dim k(0, 0) As Double
                ' Slot 0 of Math1 is never removed, only reset to a 1×1 zero matrix.
                If i = 0 Then
                    Math1(0).m = 1
                    Math1(0).SetK(k)
                Else
                    ' Deletes by moving the last entry into the freed slot and shrinking the array
                    ' by one, so the order of the remaining variables changes.
                    j = Math1.Length - 1
                    If i < j Then
                        Math1(i).m = Math1(j).m
                        Math1(i).Name = Math1(j).Name
                        Math1(j).GetK(k)
                        Math1(i).SetK(k)
                    End If
                    j -= 1
                    ReDim Preserve Math1(j)
                End If
            Else
                ' SymsMath has two rows, so half its length is the number of variables; it uses
                ' the same move-last-then-shrink deletion.
                j = SymsMath.Length \ 2 - 1
                If i < j Then
                    SymsMath(0, i) = SymsMath(0, j)
                    SymsMath(1, i) = SymsMath(1, j)
                End If
                j -= 1
                ReDim Preserve SymsMath(1, j)
            End If
            DispContant(name_ + ":变量已经清除")
        End If
    End Sub

    ''' <summary>
    ''' Context-menu handlers for RichTextBox_math1. Paste sends the clipboard text through
    ''' Paste_Rich with True instead of calling the control's own Paste.
    ''' </summary>
    Private Sub 粘贴ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 粘贴ToolStripMenuItem10.Click
        Paste_Rich(RichTextBox_math1, Clipboard.GetText, True)
    End Sub

    Private Sub 复制ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 复制ToolStripMenuItem10.Click
        RichTextBox_math1.Copy()
    End Sub

    Private Sub 剪切ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 剪切ToolStripMenuItem10.Click
        RichTextBox_math1.Cut()
    End Sub

    Private Sub 清空ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 清空ToolStripMenuItem10.Click
        RichTextBox_math1.Clear()
    End Sub

    Private Sub 全选ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 全选ToolStripMenuItem10.Click
        RichTextBox_math1.SelectAll()
    End Sub

End Class
