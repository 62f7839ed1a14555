' Parses one call-style command such as "x=det(a)" or "[q,r]=qr(a)" into output names, a lowercase
' function name and comma-separated arguments, then runs the matching matrix routine. Branches are
' chosen first by argument count (one, two or three), then by whether each argument names a stored
' matrix in Math1 or converts to a number. Most branches leave the result in re and fall to the
' shared tail, which stores re under the first output name and displays it. Decompositions with
' several outputs store and display each one themselves and leave early. Unmatched calls set h to
' -10 and go to plotting or to 命令2补充, while nested calls go to 执行命令3.
Option Strict Off
Option Explicit On

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' st is the raw command text and e is the key event, which may be Nothing; e is only passed on
    ''' to the other handlers or used to suppress the key press after a plot. Option Strict Off lets
    ''' the numeric branches assign argument strings straight to Double and Integer variables, so a
    ''' non-numeric argument raises a conversion exception at run time. The Try blocks below catch
    ''' that exception to fall back to another reading of the arguments.
    ''' </summary>
    Private Sub 执行命令2(ByVal st As String, ByRef e As System.Windows.Forms.KeyEventArgs)
        ' Everything after this line compares c against lowercase literals, so the function name
        ' the user types is matched without regard to case.
        st = StrConvSK(st).ToLower
        ' m carries the row count of the result, l and l2 are Math1 indexes of the arguments, and
        ' h is reused both as a loop counter and as the -10 marker meaning no branch handled the
        ' call. h starts at 0, so a branch that skips the marker reaches the storing tail.
        Dim j As Integer, k As Integer = 0, A(,) As Double, B(,) As Double, y As Double, z As Double, m As Integer = 0, g As Integer = 0, h As Integer = 0, l As Integer = 0, l2 As Integer, ans As String = "ans", c As String = ""
        ' re starts as a 1x1 array so scalar branches can write re(0, 0) without resizing it
        ' first.
        Dim re(,) As Double = New Double(0, 0) {}, r1 As Integer, r2 As Integer, an As Double
        ' A and B also start as 1x1 arrays, because several numeric-argument branches write A(0,
        ' 0) or B(0, 0) directly instead of loading a stored matrix.
        ReDim A(0, 0), B(0, 0)

        Dim s() As String = Nothing


        ' InStr is one-based and returns 0 when there is no "(", so text that is not a call leaves
        ' here with no message.
        k = InStr(st, "(")
        If k = 0 Then Exit Sub
        ' c keeps everything before the first "(", including any "name=" prefix, which is split
        ' off further down.
        c = Mid(st, 1, k - 1).Trim
        ' Takes the text between the first "(" and the final character, assuming the command ends
        ' with ")". For "x=det(a)", k is 6 and Mid(st, 7, 8 - 6 - 1) gives "a".
        st = Mid(st, k + 1, st.Length - k - 1).Trim

        ' An argument text that still holds a "(", as in "det(inv(a))", is sent whole to 执行命令3
        ' unless it also contains a quote. Quoted text is left for 命令2补充 so that parentheses
        ' inside strings do not count as nesting.
        If st.IndexOf("(") > -1 And st.IndexOf("""") = -1 Then
            执行命令3(c & "(" & st & ")", e)
            Exit Sub
        End If

        ' IndexOf is zero-based, so k is the position of "=" inside c. A value of 0 means c starts
        ' with "=", and that case is not treated as an assignment.
        k = c.IndexOf("=")
        If k > 0 Then
            ' Mid is one-based, so taking k characters yields exactly the text before "=": for
            ' "x=det", k is 1 and ans becomes "x".
            ans = Mid(c, 1, k).Trim
            ' An "=" with nothing after it leaves no function name, so the command is dropped.
            If k = c.Length - 1 Then Exit Sub
            ' Starts one character past the "=" (one-based position k + 2): for "x=det", Mid(c, 3,
            ' 3) gives "det".
            c = Mid(c, k + 2, c.Length - k - 1).Trim
            ' A bracketed target list such as "[q,r]" loses its brackets so it can be split into
            ' names. An empty "[]" falls back to the default name "ans".
            If ans.StartsWith("[") And ans.EndsWith("]") Then
                If ans.Length = 2 Then
                    ans = "ans"
                Else
                    ans = Mid(ans, 2, ans.Length - 2)
                End If
            End If
        End If

        ' Names is form-level state rather than a local. The multi-output branches read Names(1)
        ' to Names(3) to find where their extra results go.
        Names = ans.Split(New Char() {","c})
        j = Names.Length
        ' Every output name must pass NameIsApply, checked from last to first; one rejected name
        ' ends the command without storing anything.
        Do While j > 0
            j = j - 1
            If NameIsApply(Names(j)) = False Then Exit Sub
        Loop

        ' The first output name is the main result target used by the shared tail and by every
        ' multi-output branch.
        ans = Names(0)

        ' Spaces are removed so that "a, b" splits into "a" and "b". After this, st is also the
        ' exact argument text passed to the plotting and 命令2补充 fallbacks.
        st = st.Replace(" ", "")
        ' Arguments holding a quote are never split on commas here; 命令2补充 handles them whole.
        If st.IndexOf("""") <> -1 Then
            命令2补充(c, st, ans, e)
        Else
            s = st.Split(New Char() {","c})
            g = s.Length

            ' User-defined functions get the first chance at the call. A True return means the
            ' call was handled, so none of the built-in dispatch below runs.
            If RunDefineFunctions(ans, c, s) = True Then Exit Sub

            If g = 1 Then
                ' GetMathIndex returns -1 when the text is not a stored matrix name; that case
                ' goes to the numeric-argument branch further down.
                l = GetMathIndex(s(0))
                If l > -1 Then
                    ' A receives the stored matrix and m becomes its column count, since
                    ' Math1(l).m holds the row count. For a 3x4 matrix, A.Length is 12 and m is 12
                    ' \ 3 = 4.
                    Math1(l).GetK(A)
                    m = A.Length \ Math1(l).m
                    ' The square test compares the column count with the stored row count.
                    If c = "det" Then
                        If m <> Math1(l).m Then DispContant("只有方阵才能求行列式。") : Exit Sub
                        re(0, 0) = Run_Function.Math_Matrix_Det(A, m)
                        ' Scalar branches set m to 1, but the shared tail recomputes m from
                        ' re.GetLength(0). The value assigned in a branch matters only where that
                        ' branch uses it before leaving.
                        m = 1
                    ElseIf c = "pgarea" Then
                        ' Polygon area needs a matrix with exactly 2 rows; the message tells the
                        ' user when that is not so.
                        If Math1(l).m = 2 Then
                            re(0, 0) = Run_Function.POlyArea(A)
                            m = 1
                        Else
                            DispContant("PgArea函数接收的参数必须是行数为2的矩阵。")
                            Exit Sub
                        End If
                    ElseIf c = "std" Then
                        ' The "+ 0" passes an expression rather than the field. If STD takes that
                        ' parameter ByRef, it can only change a temporary copy and not the stored
                        ' row count.
                        re(0, 0) = STD(A, Math1(l).m + 0)
                        m = 1
                    ElseIf c = "adj" Then
                        ' The adjugate needs a square matrix of order 2 or more, so a single row,
                        ' a single column or any non-square shape is rejected.
                        If m = 1 Or Math1(l).m = 1 Or m <> Math1(l).m Then DispContant("只有阶数不小于2的方阵才有伴随矩阵。") : Exit Sub
                        If Run_Function.Math_Matrix_Adj(A, m, re) = False Then DispContant("运算出错,请检查矩阵是否有误。") : Exit Sub
                    ElseIf c = "cond" Then
                        re(0, 0) = Run_Function.Math_Matrix_Cond(A, Math1(l).m)
                        ' A condition number of exactly 0 is treated as failure by the called
                        ' routine; the same rule applies to the spectral-norm version below.
                        If re(0, 0) = 0 Then DispContant("函数执行出错.") : Exit Sub
                        m = 1
                    ElseIf c = "cond2" Then
                        re(0, 0) = Run_Function.Math_Matrix_Spectral_norm_Cond(A, Math1(l).m)
                        If re(0, 0) = 0 Then DispContant("函数执行出错.") : Exit Sub
                        m = 1
                    ElseIf c = "colsum" Then
                        ' ColSum receives the row count and fills re itself.
                        m = Math1(l).m
                        ColSum(A, m, re)
                    ElseIf c = "colmul" Then
                        re = ColMul(A, m)
                        m = 1
                    ElseIf c = "det2" Then
                        If m <> Math1(l).m Then DispContant("只有方阵才能求行列式。") : Exit Sub
                        re(0, 0) = Run_Function.Math_Matrix_Det2(A, m)
                        m = 1
                    ElseIf c = "diag" Then
                        ' The single-argument diag passes 1 and 1 as its two size arguments; the
                        ' three-argument form further down passes values the user supplies
                        ' instead.
                        m = Diag(A, Math1(l).m, 1, 1, re)
                    ElseIf c = "expm" Then
                        m = Math1(l).m
                        ' Here m is the row count, so m * m equals A.Length only for a square
                        ' matrix.
                        If m * m <> A.Length Then DispContant("只有方阵才能求其指数.") : Exit Sub
                        Run_Function.Expm(A, m, re)
                    ElseIf c = "lngamma" Then
                        m = Math1(l).m
                        gammaln(A, re, m)
                    ElseIf c = "zeros" Then
                        m = Math1(l).m
                        ' zeros applied to a matrix copies it and clamps every negative entry to
                        ' 0, walking rows j and columns re.Length \ m. For [[-1, 2], [3, -4]] the
                        ' result is [[0, 2], [3, 0]].
                        Math1(l).GetK(re)
                        For j = 0 To m - 1
                            For h = 0 To re.Length \ m - 1
                                If re(j, h) < 0 Then re(j, h) = 0
                            Next
                        Next
                    ElseIf c = "standardone" Then
                        ' The four standard* functions share Standardization and differ only in
                        ' the mode number: 4, 2, 3 and 1 for standardone, standardscore,
                        ' standarddeviation and standardnorm.
                        re = Run_Function.Standardization(A, 4)
                        m = Math1(l).m
                    ElseIf c = "standardscore" Then
                        re = Run_Function.Standardization(A, 2)
                        m = Math1(l).m
                    ElseIf c = "standarddeviation" Then
                        re = Run_Function.Standardization(A, 3)
                        m = Math1(l).m
                    ElseIf c = "standardnorm" Then
                        re = Run_Function.Standardization(A, 1)
                        m = Math1(l).m
                    ElseIf c = "eulersum" Then
                        re(0, 0) = EulerSum(A, Math1(l).m)
                        m = 1
                    ElseIf c = "eulersum2" Then
                        re(0, 0) = EulerSum2(A, Math1(l).m)
                        m = 1
                    ElseIf c = "fzis" Then
                        ' Mode 1 of FuzzyMatrix gets Nothing for the output array, and the command
                        ' then leaves, so nothing is stored under the output name here.
                        FuzzyMatrix(A, Math1(l).m, Nothing, 0, Nothing, 1)
                        Exit Sub
                    ElseIf c = "fzresid" Then
                        m = Math1(l).m
                        ' Mode 0 returns a result in re; a False return ends the command with no
                        ' message at this level.
                        If FuzzyMatrix(A, m, Nothing, 0, re, 0) = False Then Exit Sub
                    ElseIf c = "fzpro" Then
                        ' Mode -1 receives re but the command leaves straight afterwards, so re is
                        ' not stored by this method.
                        FuzzyMatrix(A, Math1(l).m, Nothing, 0, re, -1)
                        Exit Sub
                    ElseIf c = "hamilton" Then
                        If Hamiltonian(A, m, re) <> 0 Then DispContant("执行Hamilton变换的矩阵必须是2n*2n的对称阵") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "hess" Then
                        If m * m <> A.Length Then DispContant("本函数只支持方阵的Hessenberg变换。") : Exit Sub
                        ' Math_Matrix_Hessenberg receives the column count m, which equals the row
                        ' count after the square check.
                        Run_Function.Math_Matrix_Hessenberg(A, m, re)
                    ElseIf c = "get" Then
                        ' GetMatrix with 0 and 0 as its range arguments; its return value becomes
                        ' m. The three-argument form passes user-chosen values.
                        m = GetMatrix(A, Math1(l).m, 0, 0, re)
                    ElseIf c = "hankel" Then
                        ' m is set to the element count here, but the shared tail replaces it with
                        ' re's row count.
                        m = A.Length
                        Hankel(A, Math1(l).m, re)
                    ElseIf c = "rank" Then
                        ' Rank takes -1 as its second argument when none is given; the
                        ' two-argument form passes the user's value instead.
                        re(0, 0) = Run_Function.Math_Matrix_Rank(A, -1)
                        m = 1
                    ElseIf c = "int" Then
                        ' Int1 reports an out-of-range value by leaving re as Nothing, which is
                        ' checked before anything is stored.
                        Int1(A, Math1(l).m, re)
                        If re Is Nothing Then DispContant("数据超出范围,无法整数化") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "int2" Then
                        Int2(A, Math1(l).m, re)
                        m = Math1(l).m
                    ElseIf c = "llt" Then
                        m = Math1(l).m
                        ' The Cholesky branch checks squareness with the row count and gives up
                        ' when Math_Matrix_LLt reports that the matrix is not positive definite.
                        If A.Length <> m * m Then DispContant("只有方阵才能进行乔累斯基分解.") : Exit Sub
                        If Run_Function.Math_Matrix_LLt(A, re, False) = False Then DispContant("乔累斯基分解失败,因为本矩阵不正定.") : Exit Sub
                    ElseIf c = "lup" Or c = "lup2" Then
                        m = Math1(l).m
                        If m * m <> A.Length Then DispContant("只有方阵才能进行列主元三角分解分解.") : Exit Sub
                        ' VB array bounds are upper indexes, so m is lowered to declare n x n
                        ' arrays. For a 3x3 input, m becomes 2 and each array is declared (2, 2),
                        ' giving 3x3. The routine also receives this upper bound.
                        m = m - 1
                        Dim st2_ln(m, m) As Double, st2_lp(m, m) As Double, st2_li(m, m) As Double
                        If c = "lup" Then
                            ' On failure control jumps to ss, the message that is shared only by
                            ' the two lup variants.
                            If Run_Function.Math_Matrix_LUP(A, st2_li, st2_lp, st2_ln, m, False) = False Then GoTo ss
                        Else
                            If Run_Function.Math_Matrix_LUP(A, st2_li, st2_lp, st2_ln, m, True) = False Then GoTo ss
                        End If
                        ' m is restored to the real order before it is written as the stored row
                        ' count of each output.
                        m = m + 1
                        ' Outputs are assigned by position: the first name gets st2_li, the second
                        ' st2_ln and the third st2_lp. Extra names are ignored and missing ones
                        ' simply receive nothing.
                        j = MathIndex(ans)
                        Math1(j).m = m
                        Math1(j).SetK(st2_li)
                        显示矩阵(st2_li, m, j)

                        If Names.Length > 1 Then
                            j = MathIndex(Names(1))
                            Math1(j).m = m
                            Math1(j).SetK(st2_ln)
                            显示矩阵(st2_ln, m, j)
                        End If

                        If Names.Length > 2 Then
                            j = MathIndex(Names(2))
                            Math1(j).m = m
                            Math1(j).SetK(st2_lp)
                            显示矩阵(st2_lp, m, j)
                        End If

                        ' Each output was stored and displayed above, so the command leaves here
                        ' instead of reaching the shared tail.
                        Exit Sub
' Reached only through GoTo when either lup call returns False.
ss:
                        DispContant("执行命令的时候出错,请确认你的矩阵非奇异.")
                        Exit Sub
                    ElseIf c = "lupq" Or c = "lupq2" Then
                        m = Math1(l).m
                        If m * m <> A.Length Then DispContant("只有方阵才能进行全选主元三角分解分解.") : Exit Sub
                        m = m - 1
                        Dim st2_lq(m, m) As Double, tq(m, m) As Double, pq(m, m) As Double, rq(m, m) As Double
                        If c = "lupq" Then
                            If Run_Function.Math_Matrix_LUPQ(A, pq, rq, tq, st2_lq, m, False) = False Then GoTo ssq
                        Else
                            If Run_Function.Math_Matrix_LUPQ(A, pq, rq, tq, st2_lq, m, True) = False Then GoTo ssq
                        End If
                        m = m + 1
                        j = MathIndex(ans)
                        Math1(j).m = m
                        Math1(j).SetK(pq)
                        显示矩阵(pq, m, j)

                        ' With a single output name only pq is kept, and the other three factors
                        ' are discarded.
                        If Names.Length <= 1 Then Exit Sub

                        j = MathIndex(Names(1))
                        Math1(j).m = m
                        Math1(j).SetK(rq)
                        显示矩阵(rq, m, j)
                        If Names.Length > 2 Then
                            j = MathIndex(Names(2))
                            Math1(j).m = m
                            Math1(j).SetK(st2_lq)
                            显示矩阵(st2_lq, m, j)
                            If Names.Length > 3 Then
                                j = MathIndex(Names(3))
                                Math1(j).m = m
                                Math1(j).SetK(tq)
                                显示矩阵(tq, m, j)
                            End If
                        End If
                        Exit Sub
' Reached only through GoTo when either lupq call fails.
ssq:
                        DispContant("执行命令的时候出错,请确认你的矩阵非奇异.")
                        Exit Sub
                    ElseIf c = "maxpeakvalue" Then
                        m = Math1(l).m
                        ' Math_Matrix_PeakValue serves both peak functions; True asks for maxima
                        ' and False for minima.
                        re = Run_Function.Math_Matrix_PeakValue(A, m, True)
                        m = 1
                    ElseIf c = "minpeakvalue" Then
                        m = Math1(l).m
                        re = Run_Function.Math_Matrix_PeakValue(A, m, False)
                        m = 1
                    ElseIf c = "mechi2" Then
                        ' The formula below uses indexes 0 to 2 on both axes, so both the row
                        ' count and the element count must be those of a 3x3 matrix.
                        If Math1(l).m <> 3 Or A.Length <> 9 Then DispContant("MechI2求解的是力学里关于应力(应变)矩阵的第二不变量,所以矩阵必须是3×3的矩阵.") : Exit Sub
                        ' Computes the sum of the three principal 2x2 minors: a00*a11 - a01*a10,
                        ' a00*a22 - a02*a20 and a11*a22 - a12*a21. For the identity matrix the sum
                        ' is 1 + 1 + 1 = 3.
                        re(0, 0) = A(0, 0) * (A(2, 2) + A(1, 1)) - A(0, 2) * A(2, 0) - A(0, 1) * A(1, 0) - A(2, 1) * A(1, 2) + A(2, 2) * A(1, 1)
                        m = 1
                    ElseIf c = "mulsum" Then
                        ' The single-argument mulsum passes the full element count as its third
                        ' argument; the two-argument form passes a user value.
                        re(0, 0) = Run_Function.Math_MulSum(A, Math1(l).m, A.Length)
                        m = 1
                    ElseIf c = "null" Then
                        m = Math1(l).m
                        ' B becomes an all-zero column with one entry per row of A, so Gauss
                        ' elimination solves A x = 0. A Nothing result means no null space could
                        ' be found.
                        ReDim B(m - 1, 0)
                        re = Run_Function.Math_Matrix_Div_Gauss(A, B, False)
                        If re Is Nothing Then DispContant("求解零空间失败") : Exit Sub

                        ' m is set to the column count here, but the tail replaces it with re's
                        ' row count.
                        m = A.Length / m
                    ElseIf c = "orth" Then
                        ' Math_Matrix_Orth returns a count; anything below 1 is treated as
                        ' failure.
                        m = Run_Function.Math_Matrix_Orth(A, Math1(l).m, re)
                        If m < 1 Then DispContant("求正交基失败.") : Exit Sub
                    ElseIf c = "quadratic" Then
                        m = Math1(l).m

                        If Quadratic(A, m, re) = False Then Exit Sub
                    ElseIf c = "datadup" Then 'DataDup
                        ' RemoveDuplication fills re; the m of 2 set here is replaced by re's row
                        ' count in the tail.
                        RemoveDuplication(A, Math1(l).m, re)
                        m = 2
                    ElseIf c = "sqrtm" Then
                        m = Math1(l).m
                        ' m ^ 2 is a Double power, compared with A.Length for the same square test
                        ' used elsewhere.
                        If m ^ 2 <> A.Length Then DispContant("开方矩阵必须是方阵!") : Exit Sub
                        ' Math_Matrix_Sqrt signals that no square root exists by returning -1.
                        If Run_Function.Math_Matrix_Sqrt(A, m, re) = -1 Then DispContant("此方阵不存在平方根!") : Exit Sub
                    ElseIf c = "sudoku" Then
                        ' Sudoku9 returns 0 to 3 as error codes, each with its own message. Any
                        ' value of 4 or more means solved, and the board is stored as 9 rows.
                        m = Run_Function.Sudoku9(A, Math1(l).m, re)
                        If m = 0 Then
                            DispContant("9宫格数独求解必须是9*9的方阵.")
                        ElseIf m = 1 Then
                            DispContant("数据里有非0-9范围内的数据.")
                        ElseIf m = 2 Then
                            DispContant("不合格的9宫格数独格式.")
                        ElseIf m = 3 Then
                            DispContant("程序执行出错.")
                        End If
                        If m < 4 Then Exit Sub
                        m = 9
                    ElseIf c = "sum" Then
                        ' sun is given 1 as its third argument; the two-argument form passes a
                        ' user value in that position.
                        re(0, 0) = sun(A, Math1(l).m, 1)
                        m = 1
                    ElseIf c = "svd" Then
                        ' SVD gets no output array and the command leaves right after, so nothing
                        ' is stored under the output name.
                        SVD(A, Math1(l).m)
                        Exit Sub
                    ElseIf c = "svd2" Then
                        ' Math_Matrix_Svd returns -1 for failure and 0 when there are no singular
                        ' values; other values are kept in m until the tail recomputes it.
                        m = Run_Function.Math_Matrix_Svd(A, Math1(l).m, re)
                        If m = -1 Then DispContant("求奇异值失败。") : Exit Sub
                        If m = 0 Then DispContant("此矩阵不存在奇异值。") : Exit Sub
                    ElseIf c = "eig" Then
                        If Run_Function.Math_Matrix_EigenValue(A, m, 400, 7, re, False) = False Then DispContant("目前此函数只支持求方阵的特征值。") : Exit Sub
                    ElseIf c = "eigs" Then
                        ' eigs passes 7 as its third argument and Nothing for the second output;
                        ' the two-argument eigs uses the user's value instead of 7.
                        If Run_Function.Math_Matrix_EigSym(A, m, 7, re, Nothing) = False Then DispContant("此函数只支持求对称矩阵的特征值。") : Exit Sub
                    ElseIf c = "eigs2" Then
                        ' The routine fills both B and re. B is stored under the second output
                        ' name here, and re goes through the shared tail to the first name.
                        If Run_Function.Math_Matrix_EigSym(A, m, 7, B, re) = False Then DispContant("此函数只支持求对称矩阵的特征值。") : Exit Sub
                        If Names.Length > 1 Then
                            j = MathIndex(Names(1))
                            Math1(j).m = m
                            Math1(j).SetK(B)
                            显示矩阵(B, m, j)
                        End If
                    ElseIf c = "eye" Then
                        m = Math1(l).m
                        Eye2(A, re, m)
                    ElseIf c = "jordan" Then
                        ' Jordan returns 0 or a negative value on failure. Only 0 writes a
                        ' message, directly into RichTextBox_math1; a negative value leaves
                        ' silently.
                        m = Jordan(A, Math1(l).m, re)
                        If m < 1 Then
                            If m = 0 Then
                                RichTextBox_math1.Text = "矩阵约当标准化出错,请仔细检查矩阵是否有误!"
                            End If
                            Exit Sub
                        End If
                        m = Math1(l).m
                    ElseIf c = "pinv" Then
                        ' Math_Matrix_Pinv returns a count that becomes m until the tail
                        ' recomputes it.
                        m = Run_Function.Math_Matrix_Pinv(A, re)
                    ElseIf c = "pinv2" Then
                        ' The single-argument pinv2 passes 0 as its second argument; the
                        ' two-argument form passes the user's value.
                        m = Run_Function.Math_Matrix_Pinv2(A, 0, Math1(l).m, re)
                    ElseIf c = "rpd" Then
                        ' Right polar decomposition: after the square check, Math_Matrix_RU fills
                        ' B and re. B goes to the first name and re to the second when given, then
                        ' the command leaves.
                        m = Math1(l).m
                        If m * m <> A.Length Then DispContant("只有可逆的方阵才能进行右极分解") : Exit Sub
                        If Run_Function.Math_Matrix_RU(A, m, B, re) = False Then DispContant("右极分解失败") : Exit Sub
                        j = MathIndex(ans)
                        Math1(j).m = m
                        Math1(j).SetK(B)
                        显示矩阵(B, m, j)
                        If Names.Length > 1 Then
                            h = MathIndex(Names(1))
                            Math1(h).m = m
                            Math1(h).SetK(re)
                            显示矩阵(re, m, h)
                        End If
                        Exit Sub
                    ElseIf c = "lpd" Then
                        ' Left polar decomposition follows the same storage order as rpd, using
                        ' Math_Matrix_VR.
                        m = Math1(l).m
                        If m * m <> A.Length Then DispContant("只有可逆的方阵才能进行左极分解") : Exit Sub
                        If Run_Function.Math_Matrix_VR(A, m, B, re) = False Then DispContant("左极分解失败") : Exit Sub
                        j = MathIndex(ans)
                        Math1(j).m = m
                        Math1(j).SetK(B)
                        显示矩阵(B, m, j)
                        If Names.Length > 1 Then
                            h = MathIndex(Names(1))
                            Math1(h).m = m
                            Math1(h).SetK(re)
                            显示矩阵(re, m, h)
                        End If
                        Exit Sub
                    ElseIf c = "gs" Then
                        ' Math_Matrix_SG returns a count m. The first output's row count is
                        ' B.Length / m, while the second output uses m itself as its row count. If
                        ' B has 12 elements and m is 3, the first output has 4 rows.
                        m = Run_Function.Math_Matrix_SG(A, B, re)
                        j = MathIndex(ans)
                        Math1(j).m = B.Length / m
                        Math1(j).SetK(B)
                        显示矩阵(B, Math1(j).m, j)

                        If Names.Length > 1 Then
                            h = MathIndex(Names(1))
                            Math1(h).m = m
                            Math1(h).SetK(re)
                            显示矩阵(re, m, h)
                        End If
                        Exit Sub
                    ElseIf c = "inv2" Then
                        If m <> Math1(l).m Then DispContant("只有方阵才能求逆。") : Exit Sub

                        ' re is sized m x m before the call because Math_Matrix_Inv_QR fills the
                        ' array it is given.
                        ReDim re(m - 1, m - 1)

                        If Run_Function.Math_Matrix_Inv_QR(A, re) = False Then DispContant("求逆失败。注意：奇异矩阵不能求逆。") : Exit Sub
                    ElseIf c = "inv" Or c = "inv4" Then
                        If m <> Math1(l).m Then DispContant("只有方阵才能求逆。") : Exit Sub

                        ReDim re(m - 1, m - 1)

                        If c = "inv" Then
                            If Run_Function.Math_Matrix_Inv2(A, re, m) = False Then DispContant("求逆失败。注意：奇异矩阵不能求逆。") : Exit Sub
                        Else
                            Run_Function.Math_MatrixInv(A, re, m - 1)
                        End If
                    ElseIf c = "polyfactors" Then
                        ' The single-argument polyfactors passes the element count; the
                        ' two-argument polyfactors goes through PolyType2 instead.
                        Run_Function.Math_Matrix_PolyFactor2(A, A.Length, re)
                    ElseIf c = "vander" Then 'Vandermonde
                        ' A Vandermonde matrix needs at least two values, so shorter input is
                        ' rejected with a message.
                        If A.Length < 2 Then DispContant("构建范德蒙(Vandermonde)矩阵时,其矩阵里的元素不能少于2个") : Exit Sub
                        m = A.Length
                        Vandermonde(A, Math1(l).m, re)
                    ElseIf c = "transpose" Then
                        Run_Function.Math_Matrix_T(A, m, re)
                    ElseIf c = "matrixproperty" Then
                        ' re becomes a 1x3 row of 0/1 flags. Column 2 reflects Spd, and the result
                        ' of Math_Matrix_SPD sets columns 0 and 1 when it is 1, or only column 0
                        ' when it is 0. Any other return leaves both columns 0.
                        ReDim re(0, 2)
                        If Spd(A, Math1(l).m) = True Then re(0, 2) = 1
                        m = Run_Function.Math_Matrix_SPD(A)
                        If m = 1 Then
                            ' For example, Spd True and Math_Matrix_SPD returning 1 give [1, 1,
                            ' 1], while Spd False and a return of 0 give [1, 0, 0].
                            re(0, 0) = 1
                            re(0, 1) = 1
                        ElseIf m = 0 Then
                            re(0, 0) = 1
                        End If
                        m = 1
                    ElseIf c = "scatter" Then
                        m = Run_Function.Math_Matrix_Scatter(A, Math1(l).m, re)
                    ElseIf c = "stm" Then
                        ' Math_Matrix_SymTridMatrix returns False for input it cannot handle,
                        ' reported as a non-symmetric matrix.
                        If Run_Function.Math_Matrix_SymTridMatrix(A, m, False, re) = False Then DispContant("本函数只针对称矩阵") : Exit Sub
                    ElseIf c = "norm" Then
                        ' The single-argument norm uses order 2; the two-argument form takes the
                        ' order from the user.
                        re(0, 0) = norm(A, Math1(l).m, 2)
                        m = 1
                    ElseIf c = "schmidt" Then
                        If Run_Function.Math_Matrix_Schmidt(A, re) = False Then DispContant("运算出错。。请检查是否是方阵。") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "disp" Then
                        ' disp of one matrix copies it into re, so the tail stores the same values
                        ' under the output name and shows them.
                        Math1(l).GetK(re)
                        m = Math1(l).m
                    ElseIf c = "lu" Then
                        ' lu and lu2 differ only in the routine called; both continue at s1, which
                        ' stores B under the first name and re under the second.
                        If m <> Math1(l).m Then DispContant("只有方阵才能LU分解。") : Exit Sub
                        If Run_Function.Math_Matrix_LU(A, m, B, re) = False Then DispContant("LU分解失败。请检查其行列式是否为0。") : Exit Sub
' Shared storage step, also reached through GoTo from lu2.
s1:
                        m = Math1(l).m
                        j = MathIndex(ans)
                        Math1(j).m = m
                        Math1(j).SetK(B)
                        显示矩阵(B, m, j)
                        If Names.Length > 1 Then
                            h = MathIndex(Names(1))
                            Math1(h).m = m
                            Math1(h).SetK(re)
                            显示矩阵(re, m, h)
                        End If
                        Exit Sub
                    ElseIf c = "lu2" Then
                        If m <> Math1(l).m Then DispContant("只有方阵才能LU分解。") : Exit Sub
                        If Run_Function.Math_Matrix_LU2(A, m, B, re) = False Then DispContant("LU分解失败。请检查其行列式是否为0。") : Exit Sub
                        GoTo s1
                    ElseIf c = "qr" Then
                        ' On success B goes to the first name and re to the second, both with the
                        ' input's row count.
                        If Run_Function.Math_Matrix_QR(A, B, re) = False Then DispContant("QR分解失败。注意本函数只有正定矩阵才能QR分解。请尝试函数 qr2") : Exit Sub
                        m = Math1(l).m

                        j = MathIndex(ans)
                        Math1(j).m = m
                        Math1(j).SetK(B)
                        显示矩阵(B, m, j)
                        If Names.Length > 1 Then
                            h = MathIndex(Names(1))
                            Math1(h).m = m
                            Math1(h).SetK(re)
                            显示矩阵(re, m, h)
                        End If
                        Exit Sub
                    ElseIf c = "qr2" Then
                        ' Math_Matrix_QR22 returns m and r1 through its arguments. r1 is then
                        ' turned into re.Length / r1 and used as the second output's row count. If
                        ' re has 9 elements and r1 comes back as 3, the second output gets 3 rows.
                        If Run_Function.Math_Matrix_QR22(A, B, re, m, r1) = False Then DispContant("QR分解失败。") : Exit Sub
                        r1 = re.Length / r1

                        j = MathIndex(ans)
                        Math1(j).m = m
                        Math1(j).SetK(B)
                        显示矩阵(B, m, j)
                        If Names.Length > 1 Then
                            h = MathIndex(Names(1))
                            Math1(h).m = r1
                            Math1(h).SetK(re)
                            显示矩阵(re, r1, h)
                        End If
                        Exit Sub
                    ElseIf c = "trace" Then
                        ' Trace needs a square matrix; m is the column count, so m * m = A.Length
                        ' holds only when rows equal columns.
                        If m * m <> A.Length Then DispContant("只有方阵才能求迹.") : Exit Sub
                        re(0, 0) = Run_Function.Math_Matrix_Trace(A, m)
                        m = 1
                    ElseIf c = "var" Then
                        ' The one-matrix Variance passes Nothing and 0; the two-matrix form passes
                        ' B and 1.
                        re(0, 0) = Variance(A, Math1(l).m, Nothing, 0)
                        m = 1
                    ElseIf c = "isprime" Then 'IsPrime
                        ' IsPrimeNumber returns a new array, whose row count becomes m.
                        re = IsPrimeNumber(A)
                        m = re.GetLength(0)
                    Else
                        ' -10 marks that no one-matrix function matched, so the tail hands the
                        ' call to plotting or 命令2补充.
                        h = -10
                    End If
                Else
                    Try
                        ' Under Option Strict Off this converts the argument text to Double and
                        ' throws for text that is not numeric. The Catch below then treats the
                        ' call as disp(all) or as unmatched.
                        Dim ch As Double = s(0)
                        ' isprime of a plain number puts it in A and jumps straight to s3. h is
                        ' still 0 at that point, so the tail stores the result.
                        If c = "isprime" Then 'IsPrime
                            A(0, 0) = s(0)
                            re = IsPrimeNumber(A)
                            m = 1
                            GoTo s3
                        End If
                        ' Assigning a Double to an Integer rounds to the nearest integer, with
                        ' halves going to the even one: 3.5 becomes 4 and 2.5 becomes 2. Every
                        ' size argument below uses this rounded h.
                        h = ch
                        If c = "zeros" Then
                            ' Zeros returns the Math1 index of the matrix it builds, or -1 for bad
                            ' sizes. Its contents are copied into re so the tail stores them under
                            ' the output name.
                            l = Zeros(h, h, ans, -1)
                            If l = -1 Then DispContant("构建0矩阵时维数不正确。") : Exit Sub
                            Math1(l).GetK(re)
                            m = Math1(l).m
                        ElseIf c = "round" Then
                            re(0, 0) = Math.Round(ch)
                            m = 1
                        ElseIf c = "std" Then
                            ' The standard deviation of a single number is taken as 0.
                            re(0, 0) = 0
                            m = 1
                        ElseIf c = "eye" Then
                            l = eye(h, h, ans, -1)
                            If l = -1 Then DispContant("构建单位矩阵时维数不正确。") : Exit Sub
                            Math1(l).GetK(re)
                            m = Math1(l).m
                        ElseIf c = "lngamma" Then
                            m = 1
                            A(0, 0) = ch
                            ' A holds the single number so that gammaln can run on the same 1x1
                            ' path as the matrix case.
                            gammaln(A, re, 1)
                        ElseIf c = "hadamard" Then
                            If h < 1 Then DispContant("构建Hadamard矩阵时阶数不能小于1") : Exit Sub
                            ' Hadamard returns 0 for orders it cannot build; the message lists the
                            ' supported orders.
                            If Hadamard(h, re) = 0 Then DispContant("本函数只支持构建的阶数n满足n或n/12或n/20是2的幂级数时的矩阵.") : Exit Sub
                            m = h
                        ElseIf c = "lehmer" Then
                            If h < 1 Then DispContant("构建矩阵的阶数不能小于1") : Exit Sub
                            Lehmer(h, re)
                            m = h
                        ElseIf c = "ones" Then
                            ' ones is built by eyes and follows the same index protocol as zeros
                            ' and eye above.
                            l = eyes(h, h, ans, -1)
                            If l = -1 Then DispContant("构建单位矩阵时维数不正确。") : Exit Sub
                            Math1(l).GetK(re)
                            m = Math1(l).m
                        ElseIf c = "rand" Then
                            ' The text is compared with 0 under Option Strict Off, so an argument
                            ' such as "0" is refused. A non-zero value builds the matrix with 4
                            ' and 4 as its two size arguments.
                            If s(0) = 0 Then DispContant("第一个参数不能设置为0。") : Exit Sub
                            m = RandMatrix(ch, 4, 4, re)
                        ElseIf c = "hilbert" Then
                            If h < 0 Then DispContant("n次Hilbert方阵的n不能小于1") : Exit Sub
                            Hilbert(h, re)
                            m = h
                        ElseIf c = "pascal" Then
                            If h < 0 Then DispContant("n阶Pascal方阵的n不能小于1") : Exit Sub
                            m = h
                            Pascal(h, re)
                        ElseIf c = "magic" Then
                            ' Magic with a single argument uses 1 as the second value, which the
                            ' two-argument form describes as the smallest number in the square.
                            If h < 3 Then DispContant("n阶magic方阵的n不能小于3") : Exit Sub
                            m = h
                            Magic(h, 1, re)
                        ElseIf c = "continuefraction" Then
                            ' The single-argument continued fraction uses 10 as its third
                            ' argument; the two-argument form takes it from the user.
                            Run_Function.ContinueFraction(ch, re, 10)
                            m = 1
                        Else
                            h = -10
                        End If
                    Catch ex As Exception
                        ' Reached when the single argument is neither a matrix name nor a number.
                        ' Only disp(all) is handled here, by showing every variable; every other
                        ' case becomes unmatched.
                        If c = "disp" Then
                            If s(0) = "all" Then
                                显示全部变量ToolStripMenuItem_Click(Nothing, Nothing)
                            Else
                                DispContant("错误的参数")
                            End If
                            Exit Sub
                        End If
                        h = -10
                    End Try
                End If
            ElseIf g = 2 Then
                ' With two arguments both are looked up as matrix names first; later branches
                ' cover a matrix with a number, and two non-matrices.
                l = GetMathIndex(s(0))
                l2 = GetMathIndex(s(1))
                If l <> -1 And l2 <> -1 Then
                    Math1(l).GetK(A)
                    Math1(l2).GetK(B)
                    If c = "mul" Then
                        ' Math_Matrix_Mul gets B's row count so it can check that it matches A's
                        ' column count. The stored result keeps A's row count.
                        If Run_Function.Math_Matrix_Mul(A, B, Math1(l2).m, re) = False Then DispContant("矩阵相乘时左矩阵的列数必须与右矩阵的行数相同") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "bandwidth" Then
                        m = Math1(l).m
                        ' The band solver is called with a fixed value of 10 as its fourth
                        ' argument.
                        If Run_Function.Math_Matrix_BandWidthSolve(A, B, m, 10, re) = False Then DispContant("计算出错。请仔细检查矩阵。是否维数一致或者第一个参数的矩阵是否非奇异") : Exit Sub
                    ElseIf c = "cauchy" Then
                        ' Cauchy returns 0 when an element would need a division by zero;
                        ' otherwise its return value becomes m.
                        m = Cauchy(A, B, Math1(l).m, Math1(l2).m, re)
                        If m = 0 Then DispContant("数据出现除0的情况") : Exit Sub
                    ElseIf c = "solveequationcramer" Then
                        If Run_Function.Math_Matrix_Cramer(A, B, Math1(l).m, re) = False Then DispContant("计算出错。请仔细检查矩阵。是否是行列式非0的方阵。可以尝试SolveEquationLSM函数") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "solveequationcramer2" Then
                        If Run_Function.Math_Matrix_Cramer2(A, B, Math1(l).m, re) = False Then DispContant("计算出错。请仔细检查矩阵。是否是行列式非0的方阵。可以尝试SolveEquationLSM函数") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "solveequationcholesky" Then
                        ' Math_Matrix_Cholesky uses its return value as a status: -1 means not
                        ' symmetric, 0 means mismatched sizes, -3 means not positive definite and
                        ' -2 means any other failure. The Cholesky2 branch below reads the same
                        ' codes.
                        m = Run_Function.Math_Matrix_Cholesky(A, B, re)
                        If m = -1 Then DispContant("非对称矩阵不能用乔累斯基方法进行运算。可以尝试SolveEquationLSM函数") : Exit Sub
                        If m = 0 Then DispContant("矩阵维数不相符") : Exit Sub
                        If m = -3 Then DispContant("对称矩阵不正定。不能使用乔累斯基方法进行运算。可以尝试SolveEquationLSM函数") : Exit Sub
                        If m = -2 Then DispContant("运算出错。可以尝试SolveEquationLSM函数") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "solveequationcholesky2" Then
                        m = Run_Function.Math_Matrix_Cholesky2(A, B, re, False)
                        If m = -1 Then DispContant("非对称矩阵不能用乔累斯基方法进行运算.可以尝试SolveEquationLSM函数") : Exit Sub
                        If m = 0 Then DispContant("矩阵维数不相符") : Exit Sub
                        If m = -3 Then DispContant("对称矩阵不正定。不能使用乔累斯基方法进行运算。可以尝试SolveEquationLSM函数") : Exit Sub
                        If m = -2 Then DispContant("运算出错。可以尝试SolveEquationLSM函数") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "div" Then
                        ' div and div2 call the same routine and differ only in the last Boolean
                        ' argument; a return of 0 means the two shapes do not fit.
                        m = Run_Function.Math_Matrix_Div(A, B, Math1(l).m, Math1(l2).m, re, True)
                        If m = 0 Then DispContant("2矩阵维数不一致。") : Exit Sub
                    ElseIf c = "div0" Then
                        ' div0 passes the stored K1 arrays directly instead of the copies in A and
                        ' B. A Nothing result means the solve failed.
                        re = Run_Function.Math_Matrix_Div_Gauss(Math1(l).K1, Math1(l2).K1, False)
                        If re Is Nothing Then DispContant("求解失败，请仔细检查矩阵是否有误") : Exit Sub
                        m = re.GetLength(0)
                    ElseIf c = "div2" Then
                        m = Run_Function.Math_Matrix_Div(A, B, Math1(l).m, Math1(l2).m, re, False)
                        If m = 0 Then DispContant("2矩阵维数不一致。") : Exit Sub
                    ElseIf c = "fzunion" Then
                        ' The two-matrix fuzzy operations share FuzzyMatrix with different mode
                        ' numbers: 3 for union, 2 for intersection, 4 for product and 6 for solve.
                        ' A False return leaves with no message here.
                        m = Math1(l).m
                        If FuzzyMatrix(A, m, B, Math1(l2).m, re, 3) = False Then Exit Sub
                    ElseIf c = "fzinter" Then
                        m = Math1(l).m
                        If FuzzyMatrix(A, m, B, Math1(l2).m, re, 2) = False Then Exit Sub
                    ElseIf c = "fzmul" Then
                        m = Math1(l).m
                        If FuzzyMatrix(A, m, B, Math1(l2).m, re, 4) = False Then Exit Sub
                    ElseIf c = "fzsolve" Then
                        If FuzzyMatrix(A, Math1(l).m, B, Math1(l2).m, re, 6) = False Then Exit Sub
                        ' After fzsolve, m becomes A's column count until the tail recomputes it.
                        m = A.Length / Math1(l).m

                    ElseIf c = "solveequationgauss" Then
                        ' Gauss solving requires the same number of rows in both matrices.
                        If Math1(l).m <> Math1(l2).m Then DispContant("2矩阵行数不一致") : Exit Sub
                        re = Run_Function.Math_Matrix_Div_Gauss(A, B, False)
                        If re Is Nothing Then DispContant("求解失败，请仔细检查矩阵是否有误") : Exit Sub
                        m = re.GetLength(0)
                    ElseIf c = "kron" Then
                        ' Math_Matrix_Kronecker returns the row count of the product, which the
                        ' tail then recomputes from re.
                        m = Run_Function.Math_Matrix_Kronecker(A, B, Math1(l).m, Math1(l2).m, re)
                    ElseIf c = "linefit" Then

                        ' The fit returns y and z, stored as the 1x2 row [y, z] under the first
                        ' name. With a second name, the residual sum over all elements of (B - y -
                        ' A*z)^2 is stored too. For A = [1, 2], B = [3, 5], y = 1 and z = 2, both
                        ' residuals are 0, so the sum is 0.
                        If Run_Function.Math_Matrix_LineFit(A, B, Math1(l).m, y, z) = True Then
                            j = MathIndex(ans)
                            Math1(j).m = 1
                            Math1(j).K1 = New Double(0, 1) {}
                            Math1(j).K1(0, 1) = z
                            Math1(j).K1(0, 0) = y
                            显示矩阵(Math1(j).K1, 1, j)
                            If Names.Length > 1 Then
                                ' r2 and m are turned into the upper row and column indexes of A
                                ' so that the loops cover every element.
                                r2 = A.GetLength(0)
                                an = 0
                                m = A.Length \ r2 - 1
                                r2 = r2 - 1
                                For j = 0 To r2
                                    For h = 0 To m
                                        an = an + (B(j, h) - y - A(j, h) * z) ^ 2
                                    Next
                                Next
                                ' The second name's existing K1 array is reused: only element (0,
                                ' 0) receives the residual sum, and the row count is set to 1.
                                j = MathIndex(Names(1))
                                Math1(j).m = 1
                                Math1(j).K1(0, 0) = an
                                显示矩阵(Math1(j).K1, 1, j)
                            End If
                        Else
                            DispContant("数据有误。")
                        End If
                        Exit Sub
                    ElseIf c = "solveequationlevtoeplitz" Then
                        m = Math1(l).m
                        ' B.Length equal to B's row count means B has exactly one column.
                        If B.Length <> Math1(l2).m Then DispContant("第二个参数必须是只有1列的矩阵变量") : Exit Sub
                        If LevinsonToeplitz(A, B, m, re) = False Then Exit Sub
                        ' m becomes the element count of the solution until the tail recomputes
                        ' it.
                        m = re.Length
                    ElseIf c = "norm" Then
                        ' norm2 writes the difference norm straight into re(0, 0) and returns
                        ' False when the two shapes differ.
                        If norm2(A, B, re(0, 0)) = False Then DispContant("求2矩阵误差时，维数不一致。") : Exit Sub
                        m = 1
                    ElseIf c = "peaks" Then
                        ' peaks needs both matrices to have the same element count and the same
                        ' row count.
                        If A.Length <> B.Length Or Math1(l).m <> Math1(l2).m Then DispContant("2矩阵维数不一致。") : Exit Sub
                        m = Math1(l).m
                        re = Peaks(A, B, m)
                    ElseIf c = "polyadd" Then
                        ' All polynomial operations go through PolyType2 with a mode number: 6
                        ' add, 2 div, 4 factors, 3 mul, 1 mod and 5 sub. polyadd and polysub
                        ' continue only when it returns exactly 1; the others stop only on 0.
                        m = PolyType2(A, B, Math1(l).m, Math1(l2).m, Math1(l).Name, Math1(l2).Name, 6, re)
                        If m <> 1 Then Exit Sub
                    ElseIf c = "polydiv" Then
                        m = PolyType2(A, B, Math1(l).m, Math1(l2).m, Math1(l).Name, Math1(l2).Name, 2, re)
                        If m = 0 Then Exit Sub
                    ElseIf c = "polyfactors" Then
                        m = PolyType2(A, B, Math1(l).m, Math1(l2).m, Math1(l).Name, Math1(l2).Name, 4, re)
                        If m = 0 Then Exit Sub
                    ElseIf c = "polymul" Then
                        m = PolyType2(A, B, Math1(l).m, Math1(l2).m, Math1(l).Name, Math1(l2).Name, 3, re)
                        If m = 0 Then Exit Sub
                    ElseIf c = "polymod" Then
                        m = PolyType2(A, B, Math1(l).m, Math1(l2).m, Math1(l).Name, Math1(l2).Name, 1, re)
                        If m = 0 Then Exit Sub
                    ElseIf c = "polysub" Then
                        m = PolyType2(A, B, Math1(l).m, Math1(l2).m, Math1(l).Name, Math1(l2).Name, 5, re)
                        If m <> 1 Then Exit Sub
                    ElseIf c = "solveequationlsm" Then
                        m = Math1(l).m
                        ' After the least-squares solve, m becomes A's column count.
                        If Run_Function.Math_Matrix_Cramer22(A, B, m, re) = False Then DispContant("求解失败，请仔细检查矩阵是否有误") : Exit Sub
                        m = A.Length / m
                    ElseIf c = "solveequationlsm2" Then 'SolveEquationLSM2
                        If Math1(l).m <> Math1(l2).m Then DispContant("此两个参数必须是行数一致的矩阵变量.") : Exit Sub
                        m = Math1(l).m
                        ' For a non-square A this solves the normal equations A^T A x = A^T B with
                        ' SVD. For a 4x2 A, the transpose is 2x4, A^T A is 2x2 and A^T B has 2
                        ' rows.
                        If m * m <> Math1(l).K1.Length Then
                            Dim st1(,) As Double = New Double(0, 0) {}, stb(,) As Double = New Double(0, 0) {}
                            ' The second argument is A's column count, computed as A.Length
                            ' divided by the row count.
                            Run_Function.Math_Matrix_T(A, A.Length \ A.GetLength(0), re)
                            Run_Function.Math_Matrix_Mul(re, A, A.GetLength(0), st1)
                            Run_Function.Math_Matrix_Mul(re, B, A.GetLength(0), stb)
                            re = Run_Function.Math_Matrix_SolveSVD(st1, stb, st1.GetLength(0))
                        Else
                            re = Run_Function.Math_Matrix_SolveSVD(A, B, m)
                        End If
                        If re Is Nothing Then DispContant("求解失败，请尝试用SolveEquationLSM或SolveEquationGauss函数进行求解.") : Exit Sub
                    ElseIf c = "sub" Then
                        m = Math1(l).m
                        ' SubMatrix returns False when the two shapes differ.
                        If SubMatrix(A, B, re, m) = False Then DispContant("维数不一致") : Exit Sub
                    ElseIf c = "solvesparse3diagonal" Then
                        ' The right-hand side must be a single column: its element count must
                        ' equal its row count.
                        If B.Length <> Math1(l2).m Then DispContant("第二个矩阵参数必须是m*1的矩阵") : Exit Sub
                        If Run_Function.Math_Matrix_Sparse_3DiagSolve(A, B, Math1(l).m, re) = False Then DispContant("求解失败.请仔细检查第一个参数矩阵是否是m*3且第一行第一个参数与最后一行最后一个个参数必须为0,且m必须≥3且2个矩阵的行数必须一致.如果均没有问题,则运算过程遇到除0的问题,请仔细检查此稀疏矩阵的奇异性.") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "var" Then
                        If A.Length <> B.Length Or Math1(l).m <> Math1(l2).m Then DispContant("维数不一致") : Exit Sub
                        re(0, 0) = Variance(A, Math1(l).m, B, 1)
                        m = 1
                    Else
                        h = -10
                    End If
                ElseIf l <> -1 Then
                    Math1(l).GetK(A)
                    Dim ch As Double
                    Try
                        ch = s(1)
                    Catch ex As Exception
                        GoTo s2
                    End Try
                    If c = "mul" Then
                        m = Math1(l).m
                        Math1(l).GetK(re)
                        ' Multiplying by a number scales every element of a copy. h starts at the
                        ' column count and counts down, and j runs over the rows.
                        h = re.Length \ m
                        Do While h > 0
                            h = h - 1
                            For j = 0 To m - 1
                                re(j, h) = re(j, h) * ch
                            Next
                        Loop
                    ElseIf c = "deletecol" Then
                        ' DeleteMatrix chooses the column or row form by its Boolean argument and
                        ' sets m itself; a False return ends the command with no message here.
                        If DeleteMatrix(A, Math1(l).m, ch, True, re, m) = False Then Exit Sub
                    ElseIf c = "deleterow" Then
                        If DeleteMatrix(A, Math1(l).m, ch, False, re, m) = False Then Exit Sub
                    ElseIf c = "fzcut" Then
                        ' The cut level travels in B(0, 0), and mode 5 tells FuzzyMatrix to apply
                        ' it to A.
                        B(0, 0) = ch
                        m = Math1(l).m
                        If FuzzyMatrix(A, m, B, 0, re, 5) = False Then Exit Sub

                    ElseIf c = "sortcol" Then
                        m = Math1(l).m
                        ' The sort functions pass True for the plain names and False for the names
                        ' ending in 2. ch picks what to sort on, and a False return means it was
                        ' out of range.
                        If SortCol(A, m, ch, True, re) = False Then DispContant("第二个参数设置有误") : Exit Sub
                    ElseIf c = "sortcol2" Then
                        m = Math1(l).m
                        If SortCol(A, m, ch, False, re) = False Then DispContant("第二个参数设置有误") : Exit Sub
                    ElseIf c = "sortrow" Then
                        m = Math1(l).m
                        If SortRow(A, m, ch, True, re) = False Then DispContant("第二个参数设置有误") : Exit Sub
                    ElseIf c = "sortrow2" Then
                        m = Math1(l).m
                        If SortRow(A, m, ch, False, re) = False Then DispContant("第二个参数设置有误") : Exit Sub
                    ElseIf c = "mulsum" Then
                        ' The count is rounded with CInt before the call, and a result of 0 is
                        ' reported as a bad second argument.
                        re(0, 0) = Run_Function.Math_MulSum(A, Math1(l).m, CInt(ch))
                        If re(0, 0) = 0 Then DispContant("第二个参数设置有误") : Exit Sub
                        m = 1
                    ElseIf c = "Build" Then
                        m = Build(A, Math1(l).m, ch, ch, re)
                        If m = 0 Then DispContant("使用bulid构建矩阵时,矩阵维数必须大于0") : Exit Sub
                    ElseIf c = "eigs" Then
                        m = Math1(l).m
                        ' Here ch replaces the fixed 7 used by the single-argument eigs.
                        If Run_Function.Math_Matrix_EigSym(A, m, ch, re, Nothing) = False Then DispContant("本函数只支持方阵求特征值") : Exit Sub
                    ElseIf c = "eigs2" Then
                        m = Math1(l).m
                        ' As in the single-argument eigs2, B is stored under the second name and
                        ' re goes through the tail to the first.
                        If Run_Function.Math_Matrix_EigSym(A, m, ch, B, re) = False Then DispContant("此函数只支持求对称矩阵的特征值。") : Exit Sub
                        If Names.Length > 1 Then
                            j = MathIndex(Names(1))
                            Math1(j).m = m
                            Math1(j).SetK(B)
                            显示矩阵(B, m, j)
                        End If
                    ElseIf c = "eigtor" Then
                        m = Math1(l).m
                        If m * m <> A.Length Then DispContant("非方阵不能求特征向量") : Exit Sub
                        ' ch is the candidate eigenvalue; a False return means it is not an
                        ' eigenvalue of this matrix.
                        If Run_Function.Math_Matrix_EigTor(A, m, ch, re) = False Then DispContant("你给的值不是此矩阵的特征值") : Exit Sub
                    ElseIf c = "rank" Then
                        re(0, 0) = Run_Function.Math_Matrix_Rank(A, ch)
                        m = 1
                    ElseIf c = "disp" Then
                        ' ch is rounded into m and passed as both size arguments of disp2; the
                        ' three-argument disp allows two different sizes.
                        m = ch
                        If m < 1 Then DispContant("矩阵维数设置错误") : Exit Sub
                        disp2(A, Math1(l).m, m, m, True, re)
                    ElseIf c = "disp2" Then
                        m = ch
                        If m < 1 Then DispContant("矩阵维数设置错误") : Exit Sub
                        disp2(A, Math1(l).m, m, m, False, re)
                    ElseIf c = "sum" Then
                        re(0, 0) = sun(A, Math1(l).m, ch)
                        m = 1
                    ElseIf c = "pinv2" Then
                        ' The two-argument pinv2 passes the user's value where the single-argument
                        ' form passes 0.
                        m = Run_Function.Math_Matrix_Pinv2(A, ch, Math1(l).m, re)
                    ElseIf c = "pow" Then
                        If Pow1(A, Math1(l).m, ch, re) = False Then DispContant("运算出错。") : Exit Sub
                        m = Math1(l).m
                    ElseIf c = "norm" Then
                        ' The norm order is rounded to an Integer and must be at least 1.
                        m = ch
                        If m < 1 Then DispContant("矩阵n范数,其n不得小数1。") : Exit Sub
                        re(0, 0) = norm(A, Math1(l).m, m)
                        m = 1
                    ElseIf c = "zeros" Then
                        m = Math1(l).m
                        ' Zeros1 receives the matrix, its row count and the number, and fills re.
                        Zeros1(A, m, ch, re)
                    Else
                        h = -10
                    End If
                Else
                    ' Neither argument names a matrix. h records whether the first converts to a
                    ' number (1) or not (0) before the second is tried.
                    Try
                        j = s(0)
                        h = 1
                    Catch ex As Exception
                        h = 0
                    End Try

                    If h = 1 Then
                        Try
                            ' The second argument is also rounded into an Integer here. A
                            ' conversion failure lands in the Catch and marks the call unmatched.
                            h = s(1)
                            If c = "zeros" Then
                                ' The two numbers are the dimensions, and m becomes the first one.
                                ' A return of -1 from Zeros means a size was not positive.
                                l = Zeros(j, h, ans, -1)
                                If l = -1 Then DispContant("创建0矩阵的数据必须大于0") : Exit Sub
                                Math1(l).GetK(re)
                                m = j
                            ElseIf c = "eye" Then
                                l = eye(j, h, ans, -1)
                                If l = -1 Then DispContant("创建单位矩阵的数据必须大于0") : Exit Sub
                                Math1(l).GetK(re)
                                m = j
                            ElseIf c = "magic" Then
                                ' For magic, the first number is the order and the second is the
                                ' smallest entry.
                                If j < 3 Then DispContant("n阶幻方的阶数不能小于3") : Exit Sub
                                If h < 1 Then DispContant("n阶幻方的最小数字不能小于1") : Exit Sub

                                Magic(j, h, re)
                                m = j
                            ElseIf c = "ones" Then
                                l = eyes(j, h, ans, -1)
                                If l = -1 Then DispContant("创建单位矩阵的数据必须大于0") : Exit Sub
                                Math1(l).GetK(re)
                                m = j
                            ElseIf c = "peaks" Then
                                ' peaks of two plain numbers puts them into the 1x1 A and B and
                                ' runs the same routine as the matrix form.
                                A(0, 0) = s(0)
                                B(0, 0) = s(1)
                                re = Peaks(A, B, 1)
                                m = 1
                            ElseIf c = "rand" Then
                                ' RandMatrix receives the second number twice, once for each size
                                ' argument; a return of 0 means bad parameters.
                                m = RandMatrix(CDbl(s(0)), CDbl(s(1)), CDbl(s(1)), re)
                                If m = 0 Then DispContant("参数设置有误") : Exit Sub
                            ElseIf c = "tri" Then
                                ' The second number is the order of the square triangular matrix
                                ' and must be at least 2. tri and tri2 differ only in the Boolean
                                ' passed to RandTriangular.
                                m = s(1)
                                If m < 2 Then DispContant("第二个参数(方阵维数)不能小于2") : Exit Sub
                                RandTriangular(m, CDbl(s(0)), True, re)
                            ElseIf c = "tri2" Then
                                m = s(1)
                                If m < 2 Then DispContant("第二个参数(方阵维数)不能小于2") : Exit Sub
                                RandTriangular(m, CDbl(s(0)), False, re)
                            ElseIf c = "continuefraction" Then
                                ' The second number is rounded with CInt and becomes the third
                                ' argument of ContinueFraction, which the single-argument form
                                ' fixes at 10.
                                Run_Function.ContinueFraction(CDbl(s(0)), re, CInt(s(1)))
                                m = 1
                            Else
                                h = -10
                            End If
                        Catch ex As Exception
                            h = -10
                        End Try
                    Else
                        Try
                            ' The first argument was not numeric, so only the form disp(all, n) is
                            ' recognised: a numeric second argument passed to disp1.
                            j = s(1)
                            h = 1
                        Catch ex As Exception
                            h = 0
                        End Try
                        If h = 1 Then
                            If c = "disp" And s(0) = "all" Then
                                disp1(j)
                                Exit Sub
                            Else
                                h = -10
                            End If
                        Else
                            h = -10
                        End If
                    End If
                End If
            ElseIf g = 3 Then
                ' For three arguments each name is searched for by hand. ba holds the Math1 index
                ' of each argument, or -1 when none matches, and only the first argument's matrix
                ' is loaded into A here.
                Dim ba(2) As Integer, u As Integer = Math1.Length
                j = 0

                Do While j < u
                    If Math1(j).Name = s(0) Then
                        Math1(j).GetK(A)
                        ba(0) = j
                        Exit Do
                    End If
                    j = j + 1
                Loop

                ' The loop ran to the end without a match, so this argument is not a matrix.
                If j = u Then ba(0) = -1

                j = 0
                Do While j < u
                    If Math1(j).Name = s(1) Then
                        ba(1) = j
                        Exit Do
                    End If
                    j = j + 1
                Loop
                If j = u Then ba(1) = -1

                j = 0
                Do While j < u
                    If Math1(j).Name = s(2) Then
                        ba(2) = j
                        Exit Do
                    End If
                    j = j + 1
                Loop
                If j = u Then ba(2) = -1

                ' bb(0) serves as a success flag for the conversions, while bb(1) and bb(2) hold
                ' the two numbers.
                Dim bb(2) As Double

                ' A matrix followed by two numbers. GetSymMatrix turns each text into a value, and
                ' any exception clears the flag, which marks the call unmatched.
                If ba(0) <> -1 And ba(1) = -1 And ba(2) = -1 Then
                    Try
                        bb(1) = GetSymMatrix(s(1))
                        bb(0) = 1
                    Catch ex As Exception
                        bb(0) = 0
                    End Try
                    If bb(0) = 1 Then
                        Try
                            bb(2) = GetSymMatrix(s(2))
                        Catch ex As Exception
                            bb(0) = 0
                        End Try
                        If bb(0) = 1 Then
                            If c = "disp" Then
                                ' Negative sizes are refused; the values are rounded with CInt
                                ' before disp2 uses them.
                                If bb(1) < 0 Or bb(2) < 0 Then DispContant("矩阵维数设置出错") : Exit Sub
                                disp2(A, Math1(ba(0)).m, CInt(bb(1)), CInt(bb(2)), True, re)
                                m = bb(1)
                            ElseIf c = "disp2" Then
                                If bb(1) < 0 Or bb(2) < 0 Then DispContant("矩阵维数设置出错") : Exit Sub
                                disp2(A, Math1(ba(0)).m, CInt(bb(1)), CInt(bb(2)), False, re)
                                m = bb(1)
                            ElseIf c = "diag" Then
                                ' Diag and GetMatrix here receive the user's two values where
                                ' their single-argument forms pass fixed ones; a return of 0 means
                                ' bad sizes.
                                m = Diag(A, Math1(ba(0)).m, CInt(bb(1)), CInt(bb(2)), re)
                                If m = 0 Then DispContant("设置的维数不正确") : Exit Sub
                            ElseIf c = "eig" Then
                                ' These two values take the places of the 400 and 7 used by the
                                ' single-argument eig.
                                If Run_Function.Math_Matrix_EigenValue(A, Math1(ba(0)).m, CInt(bb(1)), CInt(bb(2)), re, False) = False Then DispContant("计算失败") : Exit Sub
                            ElseIf c = "Build" Then
                                m = Build(A, Math1(ba(0)).m, CInt(bb(1)), CInt(bb(2)), re)
                                If m = 0 Then DispContant("使用bulid构建矩阵时,其维数不能小于1.") : Exit Sub
                            ElseIf c = "get" Then
                                m = GetMatrix(A, Math1(ba(0)).m, CInt(bb(1)), CInt(bb(2)), re)
                                If m = 0 Then DispContant("矩阵设置的维数不正确") : Exit Sub
                            Else
                                h = -10
                            End If
                        Else
                            h = -10
                        End If
                    Else
                        h = -10
                    End If
                ElseIf ba(0) = -1 And ba(1) = -1 And ba(2) = -1 Then
                    Try
                        bb(0) = s(0)
                        bb(1) = s(1)
                        bb(2) = s(2)
                        If c = "rand" Then
                            ' RandMatrix takes the first number and the two rounded sizes; on a 0
                            ' return the message depends on whether the first number was 0.
                            m = RandMatrix(bb(0), CInt(bb(1)), CInt(bb(2)), re)
                            If m = 0 Then
                                If bb(0) = 0 Then
                                    DispContant("本函数的第一个参数不能为0")
                                    Exit Sub
                                Else
                                    DispContant("矩阵设置的维数不正确")
                                    Exit Sub
                                End If
                            End If
                        ElseIf c = "bandsym" Then
                            ' The first number is rounded into m, the order passed to
                            ' BandSymMatrix.
                            m = bb(0)
                            If BandSymMatrix(m, CInt(bb(1)), bb(2), re) = False Then DispContant("参数设置有误,请查看帮助help。") : Exit Sub
                        ElseIf c = "linspace" Then
                            ' linspace(a, b, n) gives n evenly spaced values from a to b in steps
                            ' of (b - a) / (n - 1). For (0, 1, 5) the step is 0.25 and the row is
                            ' 0, 0.25, 0.5, 0.75, 1. With n = 1 the step divides by zero, but the
                            ' loop never runs and re holds only a.
                            j = CInt(bb(2))
                            If j <= 0 Then DispContant("第三个参数将自动转化为整数型，但是转换的结果不能小于0。因为不能进行非正整数等分，请重新设置参数。") : Exit Sub
                            j = j - 1
                            bb(1) -= bb(0)
                            bb(1) /= j

                            ' re becomes a single row with j + 1 columns, and each value is the
                            ' previous one plus the step.
                            ReDim re(0, j)
                            re(0, 0) = bb(0)
                            For l = 1 To j
                                re(0, l) = re(0, l - 1) + bb(1)
                            Next
                            m = 1
                        Else
                            h = -10
                        End If
                    Catch ex As Exception
                        h = -10
                    End Try
                ElseIf ba(0) <> -1 And ba(1) <> -1 And ba(2) = -1 Then
                    ' Two matrices and a number: the conversion sets the flag, but the call is
                    ' always marked unmatched and goes to the fallback.
                    Try
                        bb(2) = s(2)
                        bb(0) = 1
                    Catch ex As Exception
                        bb(0) = 0
                    End Try
                    h = -10
                ElseIf ba(0) <> -1 And ba(1) <> -1 And ba(2) <> -1 Then
                    ' Three matrices are supported only by polyeigs; its return value is the
                    ' result's row count, and 0 means bad dimensions.
                    Dim st2(,) As Double = New Double(0, 0) {}
                    Math1(ba(0)).GetK(A)
                    Math1(ba(1)).GetK(B)
                    Math1(ba(2)).GetK(st2)
                    If c = "polyeigs" Then
                        m = Polyeigs2(A, B, st2, Math1(ba(0)).m, Math1(ba(1)).m, Math1(ba(2)).m, re)
                        If m = 0 Then DispContant("矩阵维数不对.f=polyeigs(A,B,x),其表示f=Ax-B,其中一般用于Ax=B求解得到x时进行验证.x必须是m*1或m*2的矩阵,每一行代表一个x值,第1列为实根部分,第2列为虚根部分.") : Exit Sub
                    Else
                        h = -10
                    End If
                Else
                    h = -10
                End If
            Else
                ' Calls with four or more arguments have no built-in handler and go straight to
                ' the fallback.
                h = -10
            End If
' Reached after every branch that does not leave early, and directly by GoTo from the numeric
' isprime.
s3:
            ' The -10 marker means no branch handled the call.
            If h = -10 Then
                If ans = "" Then ans = "ans"
                ' The plot commands try plotNumber first and call PlotSym only when it returns
                ' False. When a key event exists and IsRunMulComment is False, the key press is
                ' suppressed, a new line is added and the caret moves to the end.
                If c = "fplot" Or c = "subplot" Or c = "plotpolar" Then
                    If plotNumber(st, c) = False Then PlotSym(st, c)
                    If e IsNot Nothing Then
                        If IsRunMulComment = False Then
                            e.SuppressKeyPress = True
                            RichTextBox_math1.AppendText(vbNewLine)
                            RichTextBox_math1.SelectionStart = RichTextBox_math1.TextLength
                        End If
                    End If
                    Exit Sub
                End If
' Fallback for unmatched calls, also reached by GoTo when a matrix-plus-number call gets
' non-numeric text; 命令2补充 receives the function name and the full argument text.
s2:             命令2补充(c, st, ans, e)
                Exit Sub
            End If

            If ans = "" Then ans = "ans"
            ' m is recomputed from the result's first dimension here, which overrides every m
            ' assigned inside the branches.
            m = re.GetLength(0)
            j = MathIndex(ans)
            ' K1 is set to the re array itself, and the stored row count is written next to it
            ' before the result is displayed.
            Math1(j).K1 = re
            Math1(j).m = m
            显示矩阵(re, m, j)
        End If

    End Sub

End Class
