''' <summary>
''' Stores a sparse matrix as nodes that sit on two sorted, doubly linked lists at once: one per
''' row, ordered by column, and one per column, ordered by row. It also solves square linear systems
''' with it. GetValue must run first, because it fills A, Row, Col, m and n from value/row/column
''' triplets; the products and solvers then walk Row or Col through Mul and MulT. Most solvers
''' compute the residual B - A·X, iterate while a pass limit and a squared-residual tolerance allow,
''' and keep the iterate with the smallest squared residual seen so far. They report it through the
''' ByRef X, Error_, LoopSum and a found-pass index. SolveLineEquationLDL instead factors a
''' symmetric profile into packed storage, and SolveGauss solves the small dense systems the Krylov
''' solvers build.
''' </summary>
Public Class ClassSparse
    ''' <summary>
    ''' Holds the nodes in the order of the input triplets, indexed from 0 to the entry count minus
    ''' 1, as GetValue creates them.
    ''' </summary>
    Public A(0) As ClassSparseMatrix
    '稀疏矩阵的行数
    Public m As Integer
    '稀疏矩阵的列数
    Public n As Integer
    ''' <summary>
    ''' Row(r) heads row r's nodes, linked through Next_j/Previous_j in rising column order, and
    ''' Col(c) heads column c's nodes through Next_i/Previous_i in rising row order; Nothing marks
    ''' an empty row or column. GetValue stores in m and n the highest zero-based row and column
    ''' index, one less than the sizes, which is why every loop here runs 0 To m or 0 To n.
    ''' </summary>
    Public Row(0) As ClassSparseMatrix
    '矩阵的列指标
    Public Col(0) As ClassSparseMatrix


    '初始化稀疏矩阵
    Public Function GetValue(ByRef X(,) As Double) As Integer
        ' X is read as rows of (value, row, column), with one-based row and column numbers. A
        ' first pass validates indices and finds the extents; a second pass creates one node per
        ' triplet and splices it into its row list and its column list. Returns 1 on success and 0
        ' when X has no rows. Returns -1 when an index is below 1, before any field changes, and
        ' -2 on a repeated (row, column) pair; by then m, n and the lists already hold the nodes
        ' linked so far.
        Dim Max_m, Max_n As Integer '最大的行列数目
        Dim i, j, Row_i, Col_j As Integer
        Dim size As Integer          '数组的元素的个数
        Dim Old As ClassSparseMatrix
        Dim SparseMatrix As ClassSparseMatrix
        '计算有效的元素数目
        size = X.Length \ 3 - 1
        ' size assumes X has exactly three columns: a 4 x 3 array has Length 12, so size = 12 \ 3
        ' - 1 = 3, the last row index of X.
        j = 0
        Max_m = 0
        Max_n = 0
        For i = 0 To size
            Row_i = CInt(X(i, 1))
            Col_j = CInt(X(i, 2))
            ' A zero or negative index rejects the whole input during the first pass, so nothing
            ' has been allocated yet.
            If Row_i < 1 Or Col_j < 1 Then
                Return -1
            End If
            j = j + 1
            '-------------------------
            '计算矩阵的行数和列数
            If Row_i > Max_m Then
                Max_m = Row_i
            End If
            If Col_j > Max_n Then
                Max_n = Col_j
            End If
        Next
        '有值的元素数目小于1
        If j = 0 Then
            Return 0
        End If

        ' Extents become zero-based upper bounds: with a largest row number of 5, m = 4 and Row
        ' gets slots 0 to 4. j becomes the last index of A.
        j = j - 1
        m = Max_m - 1
        n = Max_n - 1
        ' ReDim without Preserve replaces the arrays, so a second call drops the lists of the
        ' first and rebuilds the matrix from scratch.
        ReDim A(j)
        ReDim Row(m)
        ReDim Col(n)


        j = 0
        For i = 0 To size
            Row_i = CInt(X(i, 1))
            Col_j = CInt(X(i, 2))
            '获取一个操作的矩阵
            SparseMatrix = New ClassSparseMatrix
            ' Zero values are stored like any other value; nothing here filters them out.
            SparseMatrix.Value = X(i, 0)
            SparseMatrix.i = Row_i - 1
            SparseMatrix.j = Col_j - 1

            '首先处理行指标

            Old = Row(SparseMatrix.i)
            ' Row insertion keeps columns strictly increasing. An empty row takes the node as
            ' head, and a head with a larger column gets the node prepended. Otherwise the list is
            ' walked, and an equal column anywhere is a duplicate.
            If Old Is Nothing Then
                Row(SparseMatrix.i) = SparseMatrix
            ElseIf Old.j > SparseMatrix.j Then
                SparseMatrix.Next_j = Old
                Old.Previous_j = SparseMatrix
                Row(SparseMatrix.i) = SparseMatrix
            Else
                'Old.j小于或等于当前的指标
                '如果Old.j等于当前的指标，说明存在重复的值，直接返回错误
                If Old.j = SparseMatrix.j Then
                    Return -2
                End If
' Walks forward from Old until the next node's column is not smaller. Example: for a row holding
' columns 1 and 4 and a new node in column 3, Old is column 1. The next node has 4, which is
' larger, so the new node is spliced between them with all four links set.
Next_Loop:
                Dim Next_Sparse As ClassSparseMatrix = Old.Next_j
                If Next_Sparse Is Nothing Then
                    Old.Next_j = SparseMatrix
                    SparseMatrix.Previous_j = Old
                Else
                    If Next_Sparse.j < SparseMatrix.j Then
                        Old = Next_Sparse
                        GoTo Next_Loop
                    End If
                    '存在重复的指标
                    If Next_Sparse.j = SparseMatrix.j Then
                        Return -2
                    End If

                    Old.Next_j = SparseMatrix
                    SparseMatrix.Previous_j = Old
                    SparseMatrix.Next_j = Next_Sparse
                    Next_Sparse.Previous_j = SparseMatrix

                End If

            End If
            '处理列指标
            Old = Col(SparseMatrix.j)
            ' Column insertion mirrors the row insertion above, with the row index i as the sort
            ' key and Next_i/Previous_i as the links.
            If Old Is Nothing Then
                Col(SparseMatrix.j) = SparseMatrix
            ElseIf Old.i > SparseMatrix.i Then
                SparseMatrix.Next_i = Old
                Old.Previous_i = SparseMatrix
                Col(SparseMatrix.j) = SparseMatrix
            Else
                If Old.i = SparseMatrix.i Then
                    Return -2
                End If
Next_Loop2:
                Dim Next_Sparse As ClassSparseMatrix = Old.Next_i
                If Next_Sparse Is Nothing Then
                    Old.Next_i = SparseMatrix
                    SparseMatrix.Previous_i = Old
                Else
                    If Next_Sparse.i < SparseMatrix.i Then
                        Old = Next_Sparse
                        GoTo Next_Loop2
                    End If

                    If Next_Sparse.i = SparseMatrix.i Then
                        Return -2
                    End If

                    Old.Next_i = SparseMatrix
                    SparseMatrix.Previous_i = Old
                    Next_Sparse.Previous_i = SparseMatrix
                    SparseMatrix.Next_i = Next_Sparse


                End If

            End If

            ' A follows input order, independent of the order inside the lists.
            A(j) = SparseMatrix
            j = j + 1

        Next
        Return 1
    End Function

    ''' <summary>
    ''' Computes Y = A·B by walking each row list. Y(i) sums Value times B at the node's column, and
    ''' an empty row gives 0. B needs indices up to n and Y up to m; Y is overwritten, not
    ''' accumulated into.
    ''' </summary>
    Public Sub Mul(ByRef B() As Double, ByRef Y() As Double)
        For i As Integer = 0 To m
            Dim sum As Double = 0
            Dim Old As ClassSparseMatrix = Row(i)
            Do While Not Old Is Nothing
                sum = sum + Old.Value * B(Old.j)
                Old = Old.Next_j
            Loop
            Y(i) = sum

        Next
    End Sub
    ''' <summary>
    ''' Computes Y = transpose(A)·B by walking the column lists, so no transposed copy is built. B
    ''' needs indices up to m and Y up to n.
    ''' </summary>
    Public Sub MulT(ByRef B() As Double, ByRef Y() As Double)
        For i As Integer = 0 To n
            Dim sum As Double = 0
            Dim Old As ClassSparseMatrix = Col(i)
            Do While Not Old Is Nothing
                sum = sum + Old.Value * B(Old.i)
                Old = Old.Next_i
            Loop
            Y(i) = sum

        Next
    End Sub
    ''' <summary>
    ''' The same transpose product as MulT, taking B as an (m+1) x 1 column and returning a new
    ''' (n+1) x 1 column.
    ''' </summary>
    Public Function MulT(ByRef B(,) As Double) As Double(,)
        Dim js As Integer
        Dim Old As ClassSparseMatrix
        Dim sum As Double
        Dim Y(n, 0) As Double
        For js = 0 To n
            sum = 0
            Old = Col(js)
            Do While Not Old Is Nothing
                sum = sum + Old.Value * B(Old.i, 0)
                Old = Old.Next_i
            Loop
            Y(js, 0) = sum

        Next
        Return Y
    End Function
    ''' <summary>
    ''' Walks rows, so entry js is row js of A dotted with the row vector B(0, ·); the result is A
    ''' times B written as a 1 x (m+1) row.
    ''' </summary>
    Public Function MulT2(ByRef B(,) As Double) As Double(,)
        Dim js As Integer
        Dim Old As ClassSparseMatrix
        Dim sum As Double
        Dim Y(0, m) As Double
        For js = 0 To m
            sum = 0
            Old = Row(js)
            Do While Not Old Is Nothing
                sum = sum + Old.Value * B(0, Old.j)
                Old = Old.Next_j
            Loop
            Y(0, js) = sum

        Next
        Return Y
    End Function

    ''' <summary>
    ''' Walks columns, so entry js is column js of A dotted with B(0, ·), which needs indices up to
    ''' m; the result is B times A as a 1 x (n+1) row.
    ''' </summary>
    Public Function Mul2(ByRef B(,) As Double) As Double(,)
        Dim js As Integer
        Dim Old As ClassSparseMatrix
        Dim sum As Double
        Dim Y(0, n) As Double
        For js = 0 To n
            sum = 0
            Old = Col(js)
            Do While Not Old Is Nothing
                sum = sum + Old.Value * B(0, Old.i)
                Old = Old.Next_i
            Loop
            Y(0, js) = sum

        Next
        Return Y
    End Function

    ''' <summary>
    ''' Conjugate gradients on the normal equations transpose(A)·A·x = transpose(A)·B. Each pass
    ''' uses z = transpose(A)·r, the direction BB = z + Alfa·BB and the step |z|²/|A·BB|². Error_ is
    ''' compared with a squared norm, so a residual norm of 1e-6 needs Error_ = 1e-12. On return,
    ''' Error_ is the best squared residual, LoopSum the passes run and Find_Index the best pass
    ''' (unchanged if none improved). The caller's X then refers to the array holding the best
    ''' iterate.
    ''' </summary>
    Public Function SolveLineEquation_CGNR(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Boolean
        '检测是否太平方矩阵，参数是否正确
        If m <> n Or B.Length <> m + 1 Or X.Length <> n + 1 Then
            Return False
        End If
        Dim Alfa, Furmel, Pai, pei1 As Double '步长,公式中的分子
        Dim Error_old As Double
        Dim is_, loop_index As Integer
        Dim temp As Double
        Dim r(n) As Double
        Dim Ar(n), BB(n) As Double '保存中间计算结果
        Dim BBk(n) As Double '保存中间计算结果
        Dim Xk(n) As Double '保存Xk
        Dim R2(n) As Double
        '求出r0
        Mul(X, Ar)
        Error_old = 0
        loop_index = 0
        For is_ = 0 To n
            temp = B(is_) - Ar(is_)
            r(is_) = temp
            ' R2 starts as a copy of the guess, so the guess comes back when no pass improves on
            ' it or the loop never runs.
            R2(is_) = X(is_)
            Error_old = Error_old + temp * temp
        Next
        ' When the guess already meets the tolerance, no pass runs and LoopSum comes back 0.
        If Error_old > Error_ Then

            ' Ar now holds transpose(A)·r0, and pei1 its squared length, the numerator of the
            ' first step.
            MulT(r, Ar)

            pei1 = 0
            '求出p1
            For is_ = 0 To n
                pei1 = pei1 + Ar(is_) * Ar(is_)
            Next
            Do While loop_index < LoopSum And Error_old > Error_
                ' From the second pass on, Alfa is reused as the direction coefficient: the new
                ' |transpose(A)·r|² divided by the previous one, which Furmel carries over from
                ' the end of the last pass. On the first pass Alfa is still 0 and BB is all zero,
                ' so BB becomes z itself.
                If loop_index > 0 Then
                    MulT(r, Ar)
                    pei1 = 0
                    For is_ = 0 To n
                        pei1 = pei1 + Ar(is_) * Ar(is_)
                    Next
                    Alfa = pei1 / Furmel   '求出新的步长
                End If
                '求出Bi
                For is_ = 0 To n
                    BB(is_) = Ar(is_) + Alfa * BB(is_)
                Next
                '求出Qi
                Mul(BB, BBk)
                Furmel = 0   '求出分母
                For is_ = 0 To n
                    Furmel = Furmel + BBk(is_) * BBk(is_)
                Next
                ' Step length = |z|² / |A·BB|², with BBk = A·BB computed just above.
                Alfa = pei1 / Furmel

                Pai = 0
                '求出Xk1
                For is_ = 0 To n
                    ' r is updated by recurrence rather than recomputed, so Pai is the recurred
                    ' residual, not a fresh measurement of B - A·X.
                    X(is_) = X(is_) + Alfa * BB(is_)
                    Xk(is_) = r(is_)
                    r(is_) = r(is_) - Alfa * BBk(is_)
                    Pai = Pai + r(is_) * r(is_)
                Next
                '比较残差，保存最好的结果
                If (Pai <= Error_old) Then
                    Error_old = Pai
                    Find_Index = loop_index
                    For is_ = 0 To n
                        R2(is_) = X(is_)
                    Next
                End If
                ' Furmel keeps this pass's |z|² as the divisor for the next pass's coefficient.
                Furmel = pei1
                loop_index = loop_index + 1
            Loop

        End If
        Error_ = Error_old
        LoopSum = loop_index
        ' Assigning to the ByRef array makes the caller's variable refer to R2; the values are not
        ' copied into the array that was passed in.
        X = R2
        Return True
    End Function
    ''' <summary>
    ''' Conjugate gradients in the form that works with transpose(A) on the residual directly. The
    ''' direction BB is built from transpose(A)·r, the step is |r|²/|BB|², and the coefficient is
    ''' the new |r|² over the previous one. The best-iterate bookkeeping and outputs match
    ''' SolveLineEquation_CGNR, including the final replacement of the caller's X by r2, but B only
    ''' needs at least n + 1 entries.
    ''' </summary>
    Public Function SolveLineEquation_CGNE(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Boolean
        '检测是否太平方矩阵，参数是否正确
        If m <> n Or B.Length <= m Or X.Length <> n + 1 Then
            Return False
        End If
        Dim r(n) As Double
        Dim BB(n) As Double
        Dim is_, loop_index As Integer
        Dim Error_old As Double
        Dim Ark(n), Pai1, Alfa, t2 As Double
        Dim r2(n) As Double
        '求出r0
        Mul(X, Ark)
        Error_old = 0
        loop_index = 0
        For is_ = 0 To n
            r(is_) = B(is_) - Ark(is_)
            Error_old = Error_old + r(is_) * r(is_)
            r2(is_) = X(is_)
        Next
        If Error_old > Error_ Then
            ' t2 carries |r|² into the step. Alfa starts at 0 and BB is all zero, so the first
            ' direction is just transpose(A)·r0.
            t2 = Error_old
            Alfa = 0
            Do While loop_index < LoopSum And Error_old > Error_
                MulT(r, Ark)

                ' Recomputes |r|², the value left in t2 by the last pass, and divides by Pai1,
                ' which holds the previous pass's |r|²; the result is the direction coefficient.
                If loop_index > 0 Then '求出Pai1,当1>0时才求得出来
                    t2 = 0
                    For is_ = 0 To n
                        t2 = t2 + r(is_) * r(is_)
                    Next
                    Alfa = t2 / Pai1
                End If

                Pai1 = 0
                For is_ = 0 To n
                    BB(is_) = Ark(is_) + Alfa * BB(is_)
                    Pai1 = Pai1 + BB(is_) * BB(is_)
                Next

                Alfa = t2 / Pai1   '求出新的步长
                ' Ark is reused to hold A·BB for the residual update, and Pai1 takes the old |r|²
                ' for the next coefficient.
                Mul(BB, Ark)
                Pai1 = t2
                t2 = 0
                '求出Xk+1，以及残差
                For is_ = 0 To n
                    X(is_) = X(is_) + Alfa * BB(is_)
                    r(is_) = r(is_) - Alfa * Ark(is_)
                    t2 = t2 + r(is_) * r(is_)
                Next
                '比较残差，保存最好的结果
                If (t2 <= Error_old) Then
                    Error_old = t2
                    Find_Index = loop_index
                    For is_ = 0 To n
                        r2(is_) = X(is_)
                    Next
                End If
                loop_index = loop_index + 1
            Loop

        End If
        Error_ = Error_old
        LoopSum = loop_index
        X = r2
        Return True

    End Function

    '双共轭梯度法 BICG
    Public Function SolveLineEquation_BICG(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Boolean
        ' First tests whether the stored pattern and values are symmetric. A symmetric matrix gets
        ' plain conjugate gradients; any other gets biconjugate gradients with a shadow residual
        ' rcp and shadow direction pcp driven by MulT. X is written in place only when a pass
        ' improves the squared residual, so without improvement the caller's guess stays as
        ' passed. error_old relies on a local Double starting at 0 before the initial residual is
        ' summed into it.
        Dim error_old As Double
        ' Returns False unless the matrix is square, X has n + 1 entries and B has at least n + 1.
        If m <> n Or X.Length <> n + 1 Or B.Length <= m Then
            Return False
        End If
        Dim alfa As Double
        Dim Ap() As Double
        Dim belta As Double
        Dim is_ As Integer
        Dim Error__ As Boolean
        Dim loop_index As Integer
        Dim Dd As ClassSparseMatrix
        Dim Dd1 As ClassSparseMatrix
        Dim ri() As Double = New Double(n) {}
        Dim rcp() As Double = New Double(n) {}
        Dim cica, cicago, sum As Double
        Dim pi() As Double = New Double(n) {}
        Dim pcp() As Double = New Double(n) {}
        Dim r2() As Double = New Double(n) {}
        Ap = New Double(n) {}
        Error__ = True

        '求判断矩阵的对称性
        For is_ = 0 To n
            Dd = Col(is_)
            Dd1 = Row(is_)

            ' A row and the column with the same index must be both empty or both nonempty; an
            ' empty pair is skipped.
            If Dd Is Nothing Then
                If Dd1 Is Nothing Then
                    Continue For
                Else
                    Error__ = False
                    Exit For
                End If
            Else
                If Dd1 Is Nothing Then
                    Error__ = False
                    Exit For
                End If
            End If
            '检查所有元素矩阵是否相等
            While Not Dd Is Nothing
                If Dd1 Is Nothing Then
                    Error__ = False
                    Exit For
                Else
                    If (Dd1.j = Dd.i) And (Dd1.Value = Dd.Value) Then

                    Else '求得矩阵不对称
                        Error__ = False
                        Exit For
                    End If
                End If

                Dd = Dd.Next_i
                Dd1 = Dd1.Next_j
            End While


        Next
        '求出r
        For is_ = 0 To n
            r2(is_) = X(is_)
        Next
        ' r2 is the working iterate, starting at the guess. ri and pi both start as r0 = B - A·x0.
        Mul(r2, ri)
        For is_ = 0 To n
            sum = B(is_) - ri(is_)
            pi(is_) = sum
            ri(is_) = sum

            error_old = error_old + sum * sum

        Next
        loop_index = 0
        ' cica holds r·r, which also equals r·rcp in the nonsymmetric branch because rcp starts
        ' equal to r; it is the numerator of each step.
        cica = error_old

        ' Symmetric branch: step alfa = cica / (p·A·p), residual by recurrence, then belta = new
        ' |r|² / old, and p = r + belta·p.
        If Error__ Then
            While error_old > Error_ And loop_index < LoopSum
                Mul(pi, pcp)


                alfa = 0
                For is_ = 0 To n
                    alfa = alfa + pcp(is_) * pi(is_)

                Next
                '求新的步长
                alfa = cica / alfa
                sum = 0
                For is_ = 0 To n
                    ri(is_) = ri(is_) - alfa * pcp(is_)
                    sum = sum + ri(is_) * ri(is_)

                Next
                belta = sum / cica
                cica = sum
                For is_ = 0 To n
                    r2(is_) = r2(is_) + alfa * pi(is_)
                    pi(is_) = ri(is_) + belta * pi(is_)

                Next
                '求出残差
                If sum <= error_old Then
                    error_old = sum
                    Find_Index = loop_index
                    For is_ = 0 To n
                        X(is_) = r2(is_)
                    Next
                End If


                loop_index = loop_index + 1


            End While


        Else
            ' The shadow vectors start equal to the residual and the direction, so the first step
            ' equals the symmetric branch's.
            For is_ = 0 To n
                rcp(is_) = ri(is_)
                pcp(is_) = pi(is_)
            Next
            While error_old > Error_ And loop_index < LoopSum

                Mul(pi, Ap)
                alfa = 0
                For is_ = 0 To n
                    alfa = alfa + Ap(is_) * pcp(is_)
                Next


                ' alfa = (r·rcp) / (pcp·A·p).
                alfa = cica / alfa

                For is_ = 0 To n
                    ri(is_) = ri(is_) - alfa * Ap(is_)


                Next

                ' Ap is reused to hold transpose(A)·pcp, which drives the shadow residual; then
                ' cicago = new r·rcp and belta = cicago / cica.
                MulT(pcp, Ap)
                cicago = 0
                sum = 0
                For is_ = 0 To n
                    rcp(is_) = rcp(is_) - alfa * Ap(is_)

                    cicago = cicago + ri(is_) * rcp(is_)

                Next
                belta = cicago / cica

                cica = cicago

                For is_ = 0 To n
                    r2(is_) = r2(is_) + alfa * pi(is_)
                    pi(is_) = ri(is_) + belta * pi(is_)
                    pcp(is_) = rcp(is_) + belta * pcp(is_)

                    sum = sum + ri(is_) * ri(is_)

                Next
                If sum <= error_old Then
                    error_old = sum
                    Find_Index = loop_index
                    For is_ = 0 To n
                        X(is_) = r2(is_)

                    Next
                End If
                loop_index = loop_index + 1
            End While



        End If


        ' Error_ returns the best squared residual seen, or the initial one when no pass ran or
        ' improved; LoopSum is the number of passes run.
        LoopSum = loop_index
        Error_ = error_old
        Return True
    End Function

    ''' <summary>
    ''' Stabilised biconjugate gradients. Qr is the fixed shadow vector r0, p1 the running residual,
    ''' Pai the direction, Ap = A·Pai, Pei the intermediate residual s, r2 = A·s, Fu the smoothing
    ''' factor and r1 the running iterate. The Do condition uses &lt;=, so up to LoopSum + 1 passes
    ''' can run. X receives r1 only when the squared residual improves or ties.
    ''' </summary>
    Public Function SolveLineEquation_BICGS(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Boolean
        If (m <> n) Or X.Length <> n + 1 Or B.Length <= n Then
            Return False
        End If

        Dim Alfa, Fu, FurMel, told As Double
        Dim Qr() As Double
        Dim Pai() As Double
        Dim r2() As Double
        Dim Ap() As Double
        Dim loop_index As Integer
        Dim Pei() As Double
        Dim p1() As Double
        Dim r1() As Double
        Dim Error_old As Double
        Dim is_ As Integer
        Dim temp As Double

        ReDim p1(n)
        ReDim Qr(n)
        ReDim Pai(n)
        ReDim r1(n)
        ReDim r2(n)
        ReDim Ap(n)
        ReDim Pei(n)

        ' 求出r0
        Mul(X, r2)
        Error_old = 0
        For is_ = 0 To n
            r1(is_) = X(is_)
            temp = B(is_) - r2(is_)
            Error_old = Error_old + temp * temp

            Qr(is_) = temp

            p1(is_) = temp
        Next
        loop_index = 0
        Alfa = 0
        Do While loop_index <= LoopSum And Error_old > Error_
            temp = 0
            For is_ = 0 To n
                temp = temp + Qr(is_) * p1(is_)
            Next
            ' From the second pass, Alfa serves as the direction coefficient temp/(Fu·FurMel),
            ' with temp = Qr·r now and FurMel = Qr·A·p from the last pass. Since the last step was
            ' told/FurMel, this equals (temp/told)·(last step/Fu). On the first pass Alfa is 0, so
            ' Pai becomes p1.
            If loop_index <> 0 Then
                Alfa = temp / (Fu * FurMel)
            End If
            told = temp
            For is_ = 0 To n
                Pai(is_) = p1(is_) + Alfa * (Pai(is_) - Fu * Ap(is_))
            Next
            Mul(Pai, Ap)
            FurMel = 0
            For is_ = 0 To n
                FurMel = FurMel + Ap(is_) * Qr(is_)
            Next
            ' Step = (Qr·r)/(Qr·A·p), then s = r - step·A·p.
            Alfa = told / FurMel
            For is_ = 0 To n
                Pei(is_) = p1(is_) - Alfa * Ap(is_)
            Next
            Mul(Pei, r2)
            Fu = 0
            temp = 0
            For is_ = 0 To n
                Fu = Fu + Pei(is_) * r2(is_)
                temp = temp + r2(is_) * r2(is_)
            Next
            ' Fu = (s·A s)/|A s|², the factor that minimises |s - Fu·A s|; that difference becomes
            ' the new residual.
            Fu = Fu / temp
            temp = 0
            For is_ = 0 To n
                p1(is_) = Pei(is_) - Fu * r2(is_)
                ' The iterate advances by step·p + Fu·s, and temp ends as |r|² of the recurred
                ' residual.
                r1(is_) = r1(is_) + (Alfa * Pai(is_) + Fu * Pei(is_))
                temp = temp + p1(is_) * p1(is_)
            Next
            If temp <= Error_old Then
                Error_old = temp
                Find_Index = loop_index
                For is_ = 0 To n
                    X(is_) = r1(is_)
                Next
            End If
            loop_index = loop_index + 1
        Loop

        LoopSum = loop_index
        Error_ = Error_old

        Return True

    End Function

    ''' <summary>
    ''' Conjugate gradients for symmetric matrices. Returns 0 for a non-square matrix or short X or
    ''' B, -1 when the symmetry walk finds any mismatch, and 1 otherwise. The walk pairs Col(i) with
    ''' Row(i) node by node and also requires both lists to end together. The iteration keeps r2 as
    ''' the iterate, Qr as the residual and P1 as the direction, and X gets r2 when |r|² improves or
    ''' ties.
    ''' </summary>
    Public Function SolveLineEquation_CG(ByRef B() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef X() As Double, ByRef Find_Index As Integer) As Integer
        If m <> n Or X.Length <> n + 1 Or B.Length <= m Then
            Return 0
        End If

        Dim t1(n) As Double
        Dim i_ As Integer
        Dim Old_Last As ClassSparseMatrix
        Dim Old As ClassSparseMatrix
        Dim is_ As Integer
        Dim T23 As Double
        Dim P1(n) As Double
        Dim Error_old As Double
        Dim Qr(n) As Double
        Dim r2(n) As Double
        Dim Alfa, Pei1, Pei0 As Double


        For is_ = 0 To n
            Old = Col(is_)
            Old_Last = Row(is_)
            If Old Is Nothing Then
                If Old_Last Is Nothing Then
                    Continue For
                Else
                    Return -1
                End If
            Else
                If Old_Last Is Nothing Then
                    Return -1
                End If
            End If
            '求解矩阵是否对称

            Do While Not Old Is Nothing
                If Old.i <> Old_Last.j Or Old.Value <> Old_Last.Value Then
                    Return -1
                End If
                Old = Old.Next_i
                Old_Last = Old_Last.Next_j
                If Old Is Nothing Then
                    If Not Old_Last Is Nothing Then
                        Return -1
                    End If
                ElseIf Old_Last Is Nothing Then
                    Return -1
                End If
            Loop

        Next

        Error_old = 0
        Mul(X, t1)
        For is_ = 0 To n
            r2(is_) = X(is_)
            T23 = B(is_) - t1(is_)
            Qr(is_) = T23

            Error_old = Error_old + T23 * T23

        Next
        i_ = 0
        ' Pei0 = 1 keeps the first coefficient finite: P1 starts all zero, so the first direction
        ' is Qr whatever Pei1/Pei0 is.
        Pei0 = 1 '初始pei值
        Pei1 = Error_old
        Do While i_ < LoopSum And Error_old > Error_
            i_ = i_ + 1
            Alfa = Pei1 / Pei0
            '求新的Pi
            For is_ = 0 To n
                P1(is_) = Qr(is_) + Alfa * P1(is_)

            Next
            Mul(P1, t1)

            Alfa = 0
            For is_ = 0 To n
                Alfa = Alfa + P1(is_) * t1(is_)
            Next
            ' Step = |r|² / (p·A·p), with t1 = A·p.
            Alfa = Pei1 / Alfa

            Pei0 = Pei1 '重新赋值
            Pei1 = 0
            For is_ = 0 To n

                r2(is_) = r2(is_) + Alfa * P1(is_)

                T23 = Qr(is_) - Alfa * t1(is_)
                Qr(is_) = T23
                Pei1 = Pei1 + T23 * T23

            Next

            If (Pei1 <= Error_old) Then
                Error_old = Pei1
                For is_ = 0 To n
                    X(is_) = r2(is_)
                Next
                ' i_ was already incremented at the top of the pass, so the found pass is reported
                ' zero-based as i_ - 1.
                Find_Index = i_ - 1
            End If


        Loop

        LoopSum = i_
        Error_ = Error_old

        Return 1
    End Function


    ''' <summary>
    ''' A times an (n+1) x 1 column B, returned as a new (m+1) x 1 column.
    ''' </summary>
    Public Function Mul(ByRef B(,) As Double) As Double(,)
        Dim m0 As ClassSparseMatrix
        Dim r(m, 0) As Double
        Dim is_ As Integer
        Dim sum As Double
        For is_ = 0 To m
            m0 = Row(is_)
            sum = 0
            Do While Not m0 Is Nothing
                sum = sum + m0.Value * B(m0.j, 0)
                m0 = m0.Next_j
            Loop
            r(is_, 0) = sum
        Next

        Return r
    End Function

    '求解线性方程的LDL分解法,
    '将对称的正定矩阵分解时，成为LDLt的形式，D为N*N的对角阵，L为N*N的下三角阵，LDLt分别为D，L的转置矩阵，即可解方程

    Public Function SolveLineEquationLDL(ByRef B() As Double, ByRef X() As Double, ByRef Error_ As Double) As Integer

        ' Factors A = L·D·transpose(L) in packed profile storage, reading only entries on or below
        ' the diagonal, then solves by forward and back substitution. Returns -2 for a non-square
        ' matrix or short B. Returns 0 when a row list is empty, when it ends while leading values
        ' at or below Error_ are being skipped, or when the first pivot is not above Error_.
        ' Returns 1 on success. B is overwritten with the intermediate solution, X must already
        ' hold n + 1 entries, and Error_ is only read as a magnitude threshold.
        If B.Length <> n + 1 Or m <> n Then
            Return -2
        End If

        ' Index_1 has n + 2 slots. During the scan it holds each row's first profile column. After
        ' packing, row i occupies st1(Index_1(i)) to st1(Index_1(i+1) - 1), and the last of those
        ' slots is the diagonal.
        Dim Index_1(n + 1) As Integer
        Dim i_ As Integer
        Dim _index_0 As Integer
        Dim dd As Integer

        Dim st As Integer
        Dim st_ As Integer
        Dim st1() As Double
        '获取右下角左子矩阵的带宽与非零元素的关系
        Dim Msg As Integer = n
        '通过右上角的值,且值必须有效
        st = n '带宽
        st_ = n
        ' Rows are scanned from the bottom and st_ is only ever lowered, so each row's profile
        ' starts at the smallest first significant column of itself and all rows below it. Leading
        ' entries with |value| <= Error_ are skipped, and an entry beyond the diagonal ends the
        ' search for that row.
        For i_ = n To 0 Step -1
            Dim Old As ClassSparseMatrix = Row(i_)
            If Old Is Nothing Then
                Return 0
            End If
            Do While Old.j < st_
                If Not (Math.Abs(Old.Value) <= Error_) Then
                    Exit Do
                End If
                Old = Old.Next_j
                If Old Is Nothing Then
                    Return 0
                End If
                If Old.j > i_ Then
                    Old = Nothing
                    Exit Do
                End If
            Loop
            If Not Old Is Nothing AndAlso Old.j < st_ Then
                st_ = Old.j
            End If

            Index_1(i_) = st_
            ' Msg starts at n and adds i - start per row, so ReDim st1(Msg) yields exactly the sum
            ' of (i - start + 1) slots. Example: n = 2 with starts 0, 0, 1 gives Msg = 2 + 0 + 1 +
            ' 1 = 4, which is 5 slots = 1 + 2 + 2.
            Msg = Msg + (i_ - st_) '获取内存分配的长度
        Next
        ReDim st1(Msg)
        '将Ai，Aj复制到Index数组中
        Msg = 0
        ' st carries each row's start while its slot is reused for an offset: each pass reads
        ' Index_1(i+1) before storing Msg there.
        st = Index_1(0)
        For i_ = 0 To n
            st_ = st

            '定位开始的地方
            Dim Row_new As ClassSparseMatrix = Row(i_)
            Do While Row_new.j < st_

                Row_new = Row_new.Next_j
            Loop
            ' Copies entries from the profile start through the diagonal to offset Msg + (j -
            ' start); columns without a node stay 0.
            Do While Row_new.j <= i_
                dd = Row_new.j - st_ + Msg
                st1(dd) = Row_new.Value
                Row_new = Row_new.Next_j
                If Row_new Is Nothing Then
                    Exit Do
                End If
            Loop
            Msg = Msg + (i_ - st_ + 1)
            st = Index_1(i_ + 1)
            Index_1(i_ + 1) = Msg
        Next
        ' Row 0 begins at offset 0; from here on, Index_1 is purely an offset table.
        Index_1(0) = 0
        ' st1(0) is row 0's first packed slot; a magnitude at or below Error_ stops the solve with
        ' 0.
        Dim Value As Double = st1(0)
        If (Math.Abs(Value) <= Error_) Then
            Return 0
        End If
        Dim sign_k As Integer
        Dim l, k, k1, n_a, p As Integer


        ' For each row i, k walks the row's off-diagonal columns and computes L(i,k) = (A(i,k) -
        ' sum of D(s)·L(i,s)·L(k,s)) / D(k), with s over the columns both rows store below k. A
        ' row's first column is recovered as i + 1 - (row length), and D(s) sits at Index_1(s+1) -
        ' 1. Results overwrite the A entries in place.
        For i_ = 1 To n
            '开始计算L[I,k],D[k]
            l = Index_1(i_ + 1)
            _index_0 = Index_1(i_)
            k = i_ + 1 - (l - _index_0)
            k1 = _index_0
            dd = k
            '求解L[I,k]
            While k < i_

                Value = st1(_index_0)
                p = Index_1(k)
                sign_k = k + 1 - (Index_1(k + 1) - p)

                ' Aligns the two profiles. If row i starts later than row k, row k's leading part
                ' is skipped; otherwise row i's is, so p and n_a point at the same column s.
                If dd > sign_k Then
                    p = p + (dd - sign_k)
                    sign_k = dd
                    n_a = k1
                Else
                    n_a = k1 + sign_k - dd
                End If

                While sign_k < k
                    Value = Value - st1(Index_1(sign_k + 1) - 1) * st1(n_a) * st1(p)
                    sign_k = sign_k + 1
                    n_a = n_a + 1
                    p = p + 1
                End While

                st1(_index_0) = Value / st1(Index_1(k + 1) - 1)
                k = k + 1
                _index_0 = _index_0 + 1
            End While
            '求解D[I]
            Value = st1(Index_1(i_ + 1) - 1)
            Do While dd < i_ '检测是否满足条件
                Dim T1 As Double = st1(k1)
                Value = Value - st1(Index_1(dd + 1) - 1) * T1 * T1


                dd = dd + 1
                k1 = k1 + 1
            Loop

            st1(Index_1(i_ + 1) - 1) = Value

        Next

        '求解Y，将B复制到Y，求解下三角
        For i_ = 0 To n
            Value = B(i_)
            k1 = Index_1(i_)
            dd = i_ + 1 - (Index_1(i_ + 1) - k1)

            While dd < i_
                Value = Value - st1(k1) * B(dd)

                dd = dd + 1
                k1 = k1 + 1
            End While
            B(i_) = Value
        Next

        ' Back substitution for D·transpose(L)·x = y. X(i) = y(i)/D(i), minus L(j,i)·X(j) over
        ' later rows j whose profile reaches column i; that L(j,i) is found at offset Index_1(j) +
        ' i - start(j).
        For i_ = n To 0 Step -1
            '求解y[I]
            Value = B(i_) / st1(Index_1(i_ + 1) - 1)
            For _index_0 = i_ + 1 To n
                k1 = Index_1(_index_0)
                k = _index_0 + 1 - (Index_1(_index_0 + 1) - k1)
                If k <= i_ Then
                    Value -= st1(k1 + i_ - k) * X(_index_0)
                End If
            Next
            X(i_) = Value
        Next

        Return 1
    End Function

    ''' <summary>
    ''' Biconjugate-gradient variant with a shadow vector Qcp fixed at r0. Each pass forms the
    ''' direction Pei and Tr = r - Alfa·A·Pei, then a new residual R minimised over the single
    ''' factor Sigma or over the pair Sigma and T. Returns -1 for a non-square matrix or short B,
    ''' otherwise 1. After the loop, Error_ is recomputed as the true |B - A·X|² of the returned X
    ''' rather than taken from the recurrence.
    ''' </summary>
    Public Function SolveLineEquation_GPBICG(ByRef B() As Double, ByRef X() As Double, ByRef Type_m As Integer, ByRef Type_l As Integer, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef Find_Index As Integer) As Integer
        If B.Length <> n + 1 Or m <> n Then
            Return -1
        End If

        Dim Alfa As Double
        Dim Q(), Qcp(), R(), Tr(), AP(), Aq(), r2() As Double
        Dim Belta, Error_old, sum, Pai1, T As Double
        Dim loop_index As Integer
        Dim Pei() As Double
        Dim is_ As Integer
        Dim T1() As Double
        Dim Sigma, co1, co2 As Double
        Dim y() As Double
        Dim a1, A2, A3 As Double
        Dim Q_1(), Tr2() As Double
        ReDim Pei(n), AP(n), Aq(n), r2(n), Qcp(n), R(n), Q(n), Tr(n), Tr2(n), T1(n), Q_1(n), y(n)
        '求出r0
        Mul(X, AP)
        Error_old = 0
        For is_ = 0 To n
            r2(is_) = X(is_)
            sum = B(is_) - AP(is_)
            R(is_) = sum
            Qcp(is_) = sum

            Error_old = Error_old + sum * sum
        Next

        loop_index = 0
        Pai1 = Error_old
        Do While loop_index < LoopSum And Error_old > Error_
            For is_ = 0 To n
                Pei(is_) = R(is_) + Belta * (Pei(is_) - Q_1(is_))
            Next
            Mul(Pei, AP)
            Alfa = 0
            For is_ = 0 To n
                Alfa = Alfa + Qcp(is_) * AP(is_)
            Next
            Alfa = Pai1 / Alfa
            For is_ = 0 To n
                Tr(is_) = R(is_) - Alfa * AP(is_)
                ' y uses T1, the previous pass's Tr (copied at the end of each pass), which starts
                ' all zero.
                y(is_) = T1(is_) - Tr(is_) - Alfa * Q(is_)
            Next
            Mul(Tr, Aq)
            co1 = 0
            co2 = 0
            For is_ = 0 To n
                co1 = co1 + Aq(is_) * Aq(is_)
                co2 = co2 + Aq(is_) * Tr(is_)
            Next
            ' Pass 0, and passes whose index mod (Type_l + Type_m) is below Type_m, use Sigma = (A
            ' t·t)/|A t|² with T left at 0; other passes solve a 2 x 2 system. Example: Type_m = 2
            ' and Type_l = 1 give one-factor passes 0, 1, 3, 4 and two-factor passes 2, 5. Or does
            ' not short-circuit, so the Mod runs on every pass and Type_l + Type_m must not be 0.
            If loop_index = 0 Or loop_index Mod (Type_l + Type_m) < Type_m Then
                Sigma = co2 / co1
                For is_ = 0 To n
                    Q_1(is_) = Sigma * AP(is_)
                    Tr2(is_) = Sigma * R(is_) - Alfa * Q_1(is_)
                    R(is_) = Tr(is_) - Sigma * Aq(is_)
                Next
            Else
                a1 = 0
                A2 = 0
                A3 = 0
                For is_ = 0 To n
                    a1 = a1 + y(is_) * Aq(is_)
                    A3 = A3 + y(is_) * y(is_)
                    A2 = A2 + y(is_) * Tr(is_)
                Next
                ' Cramer's rule on the normal equations [co1 a1; a1 A3]·[Sigma; T] = [co2; A2],
                ' where sum is the determinant.
                sum = co1 * A3 - a1 * a1
                T = (co1 * A2 - a1 * co2) / sum
                Sigma = (A3 * co2 - A2 * a1) / sum
                For is_ = 0 To n
                    Q_1(is_) = Sigma * AP(is_) + T * (T1(is_) - R(is_) + Belta * Q_1(is_))
                    Tr2(is_) = Sigma * R(is_) + T * Tr2(is_) - Alfa * Q_1(is_)
                    R(is_) = Tr(is_) - T * y(is_) - Sigma * Aq(is_)
                Next
            End If
            sum = 0
            For is_ = 0 To n
                sum = sum + R(is_) * Qcp(is_)
            Next
            ' Belta = (Alfa/Sigma)·(new R·Qcp)/(old R·Qcp); Pai1 keeps the new product for the
            ' next pass.
            Belta = Alfa * sum / (Sigma * Pai1)
            Pai1 = sum
            sum = 0
            For is_ = 0 To n
                r2(is_) = r2(is_) + (Alfa * Pei(is_) + Tr2(is_))
                Q(is_) = Aq(is_) + Belta * AP(is_)
                sum = sum + R(is_) * R(is_)
            Next


            If sum <= Error_old Then
                Error_old = sum
                For is_ = 0 To n
                    X(is_) = r2(is_)
                Next
                Find_Index = loop_index
                ' Exits as soon as an improving pass reaches the tolerance, before T1 and
                ' loop_index are advanced.
                If Error_old <= Error_ Then
                    Exit Do
                End If
            End If

            For is_ = 0 To n
                T1(is_) = Tr(is_)
            Next
            loop_index = loop_index + 1

        Loop
        ' r2 is reused as scratch to hold A·X.
        Mul(X, r2)
        Error_ = 0
        For is_ = 0 To n
            Dim ty As Double
            ty = B(is_) - r2(is_)
            Error_ = Error_ + ty * ty
        Next
        LoopSum = loop_index

        Return 1
    End Function
    '超松驰迭代法 除了第一层循环，其它的可以并行处理
    '对矩阵进行分解 A_L为A的下三角矩阵 A_D,A_U分别为对角线和上三角矩阵
    '使得W*(D-W*A_L)*Xk1=((1-w)*D+W*A_U)*X0+W*B
    '设定 C=(D-W*A_L),D=(1-W)*D+w*A_L,X_next=C-1*D*X_old+W*C-1*B
    Public Function SolveLineEquation_NESOR(ByRef B() As Double, ByRef X() As Double, ByRef w As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef Find_Index As Integer) As Integer
        ' Each pass handles one equation k, cycling through 0..n. It projects the iterate onto the
        ' hyperplane row_k·x = B(k), with the move scaled by w. Al is rebuilt as dense row k by
        ' scanning each column list for the node with i = k. After the move, the true |B - A·x|²
        ' is measured, and X receives the iterate when it improves or ties.
        Dim sold(n) As Double '上次值
        Dim Al(n) As Double '当前的L矩阵的中一行
        Dim Anand As Double '当前的分解出来的系数
        Dim i, k, t As Integer
        Dim Index As Integer ' 迭代次数
        Dim Old As ClassSparseMatrix
        Dim Error_old, fm As Double
        Dim T4 As Double
        ' Returns -1 for a non-square matrix or short B; X must already hold n + 1 entries.
        If m <> n Or m + 1 <> B.Length Then
            Return -1
        End If

        Index = 0
        ' Error_old starts huge, so the first pass's residual is recorded even if it is worse than
        ' the guess's.
        Error_old = 1.0E+200
        '初始化Sold
        For i = 0 To n
            sold(i) = X(i)
        Next
        k = 0
        '寻找分子，分母
        Do While Index < LoopSum And Error_old > Error_
            For t = 0 To n
                Old = Col(t)
                T4 = 0
                Do While Not Old Is Nothing
                    ' Column lists are sorted by row, so the walk stops at the first node with i
                    ' >= k; T4 stays 0 when A(k,t) is not stored.
                    If Old.i >= k Then
                        If Old.i = k Then
                            T4 = Old.Value
                        End If
                        Exit Do
                    End If
                    Old = Old.Next_i

                Loop
                Al(t) = T4
            Next

            T4 = 0
            fm = 0
            '求解分子，分母
            For i = 0 To n
                T4 = T4 + Al(i) * sold(i)
                fm = fm + Al(i) * Al(i)

            Next
            ' Example with w = 1: row k = (2, 0), B(k) = 4 and x = (1, 1) give T4 = 2, fm = 4 and
            ' Anand = 0.5. x becomes (2, 1), which satisfies row k exactly.
            Anand = w * (B(k) - T4) / fm
            '求解U
            For i = 0 To n
                sold(i) = sold(i) + Anand * Al(i)

            Next
            Mul(sold, Al)
            fm = 0
            For i = 0 To n
                T4 = B(i) - Al(i)
                fm = fm + T4 * T4
            Next
            If Error_old >= fm Then
                Error_old = fm
                Find_Index = Index
                For i = 0 To n
                    X(i) = sold(i)
                Next
            End If
            ' k wraps to 0 after n, so a full sweep takes n + 1 passes, and LoopSum counts
            ' single-equation passes.
            k = k + 1
            If k > n Then
                k = 0
            End If
            Index = Index + 1
        Loop
        LoopSum = Index
        Error_ = Error_old

        Return 1
    End Function

    '超松驰迭代法 除了第一层循环，其它的可以并行处理
    '对矩阵进行分解 A_L为A的下三角矩阵 A_D,A_U分别为对角线和上三角矩阵
    '使得W*(D-W*A_L)*Xk1=((1-w)*D+W*A_U)*X0+W*B
    '设定 C=(D-W*A_L),D=(1-W)*D+w*A_L,X_next=C-1*D*X_old+W*C-1*B
    Public Function SolveLineEquation_NRSOR(ByRef B() As Double, ByRef X() As Double, ByRef w As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef Find_Index As Integer) As Integer
        ' Coordinate relaxation on the residual. Each pass picks unknown k cyclically, takes dense
        ' column k of A and moves x(k) by w·(col·r)/|col|². For w = 1 that gives the smallest |r|
        ' reachable by changing x(k) alone. The residual r is then recomputed with Mul rather than
        ' updated, and X keeps the best iterate.
        Dim sold(n) As Double '上次值
        Dim Al(n) As Double '当前U矩阵中的一行
        Dim r(n) As Double '残差
        Dim Anand As Double '当前的系数
        Dim i, k, t As Integer
        Dim Index As Integer ' 迭代次数
        Dim Old As ClassSparseMatrix
        Dim dz, fm As Double
        Dim Error_old As Double
        If m <> n Or m + 1 <> B.Length Then
            Return -1
        End If

        Index = 0
        Error_old = 0
        '误差
        Mul(X, Al)
        For i = 0 To n
            sold(i) = X(i)
            r(i) = B(i) - Al(i)
            Error_old = Error_old + r(i) * r(i)
        Next
        k = 0

        Do While Index < LoopSum And Error_old > Error_
            '求分子，分母
            For t = 0 To n
                ' Row lists are sorted by column, so each walk stops at the first node with j >=
                ' k; Al(t) becomes A(t,k), or 0 when not stored.
                Old = Row(t)
                dz = 0
                Do While Not Old Is Nothing
                    If Old.j >= k Then
                        If Old.j = k Then
                            dz = Old.Value
                        End If
                        Exit Do
                    End If
                    Old = Old.Next_j
                Loop
                Al(t) = dz
            Next
            dz = 0
            fm = 0
            '求出分子，分母
            For i = 0 To n
                dz = dz + Al(i) * r(i)
                fm = fm + Al(i) * Al(i)
            Next
            Anand = w * dz / fm

            sold(k) = sold(k) + Anand
            '求解新的误差


            Mul(sold, Al)
            fm = 0
            For i = 0 To n
                r(i) = B(i) - Al(i)
                fm = fm + r(i) * r(i)
            Next

            If Error_old >= fm Then
                Error_old = fm
                Find_Index = Index
                For i = 0 To n
                    X(i) = sold(i)
                Next
            End If
            k = k + 1

            If k > n Then
                k = 0
            End If
            Index = Index + 1

        Loop
        ' Error_ is recomputed as |B - A·X|² for the X being returned.
        Mul(X, Al)
        Error_old = 0
        For i = 0 To n
            Anand = B(i) - Al(i)
            Error_old = Error_old + Anand * Anand
        Next

        LoopSum = Index
        Error_ = Error_old
        Return 1
    End Function

    ''' <summary>
    ''' Each pass is a half step. Even passes compute the step Alfa and the second search vector,
    ''' and odd passes refresh the search vectors from a new inner product with the shadow. The
    ''' quasi-residual norm Erro shrinks by C2 each half step. The best X is chosen from the true |B
    ''' - A·Qr|², measured every pass at the cost of an extra Mul. Returns -1 for a non-square
    ''' matrix or short B, otherwise 1.
    ''' </summary>
    Public Function SolveLineEquation_TFQMR(ByRef B() As Double, ByRef X() As Double, ByRef Error_ As Double, ByRef LoopSum As Integer, ByRef Find_Index As Integer) As Integer
        If m <> n Or B.Length <> n + 1 Then
            Return -1
        End If

        Dim Error_old, T2, T4 As Double
        Dim t5, t6, t7 As Double
        Dim is_ As Integer
        Dim loop_index As Integer = 0
        Dim Alfa, C2, T3, Pai, T8 As Double

        ' MkK is the fixed shadow r0, Mk2 the running vector w, Temp_r the current search vector
        ' y, U_1 the next one, W_1 the vector v, Ark = A·y, EL the update direction and Qr the
        ' iterate. t5 and t6 carry values from one half step to the next.
        Dim MkK(n), Ark(n), br(n), Mk2(n) As Double
        Dim W_1(n), Qr(n), EL(n) As Double
        Dim U_1(n), Temp_r(n), Erro As Double
        Error_old = 0
        Mul(X, Ark)
        For is_ = 0 To n
            t7 = B(is_) - Ark(is_)

            Error_old = Error_old + t7 * t7
            Temp_r(is_) = t7
            MkK(is_) = t7
            Mk2(is_) = t7
            Qr(is_) = X(is_)
        Next

        If (Error_old > Error_) Then
            Mul(Temp_r, Ark)
            For is_ = 0 To n
                W_1(is_) = Ark(is_)
            Next

            loop_index = 0
            t5 = 0
            t6 = 0
            Erro = Math.Sqrt(Error_old)
            T4 = Error_old

            Do While (loop_index < LoopSum And Error_ < Error_old)
                If loop_index Mod 2 = 0 Then
                    t7 = 0
                    For is_ = 0 To n
                        t7 = t7 + W_1(is_) * MkK(is_)
                    Next

                    ' Step = T4 / (v·r0), where T4 holds the last shadow product (|r0|² at first);
                    ' U_1 = y - step·v is the search vector for the odd pass.
                    T2 = T4 / t7 '第一次循环与第二步循环，求出alfa
                    Alfa = T2
                    For is_ = 0 To n
                        U_1(is_) = Temp_r(is_) - T2 * W_1(is_)
                    Next
                End If

                ' EL = y + (t5²·t6/T2)·EL, where t5² = |w|²/(Erro² + |w|²) from the previous half
                ' step and t6 is the previous step. On the first pass t5 is 0, so EL starts as y.
                t7 = t5 * t5 * t6 / T2

                For is_ = 0 To n
                    EL(is_) = Temp_r(is_) + EL(is_) * t7
                Next

                T3 = 0
                For is_ = 0 To n
                    t7 = Mk2(is_) - T2 * Ark(is_)
                    T3 = T3 + t7 * t7

                Next
                ' Pai = |w_new|, C2 = Erro/sqrt(Erro² + Pai²), and the new Erro = C2·Pai. Example:
                ' Erro = 3 and Pai = 4 give t7 = 5, C2 = 0.6, Erro = 2.4 and T8 = 0.36·step.
                Pai = Math.Sqrt(T3) '求出Pai的值
                t7 = Math.Sqrt(Math.Pow(Erro, 2) + T3)
                C2 = Erro / t7
                Erro = C2 * Pai
                T8 = C2 * C2 * T2
                t5 = -Pai / t7
                For is_ = 0 To n
                    ' Qr advances by T8·EL, and Mk2 is updated with the same expression that T3
                    ' was just measured from.
                    Qr(is_) = Qr(is_) + T8 * EL(is_)
                    Mk2(is_) = Mk2(is_) - T2 * Ark(is_)
                Next

                ' The true residual of Qr, measured every half step, decides which iterate is
                ' copied to X.
                Mul(Qr, br)
                T3 = 0
                For is_ = 0 To n
                    t7 = B(is_) - br(is_)
                    T3 = T3 + t7 * t7

                Next
                If T3 <= Error_old Then
                    Error_old = T3
                    Find_Index = loop_index
                    For is_ = 0 To n
                        X(is_) = Qr(is_)
                    Next
                    If Error_old <= Error_ Then
                        Exit Do
                    End If
                End If
                ' Odd pass: the new product T3 = w·r0, the ratio t7 = T3 / previous product, the
                ' next y = w + t7·(previous y), and v = A·y_new + t7·(A·y_old + t7·v), after which
                ' Ark holds A·y_new. Even passes only set Ark = A·U_1.
                If loop_index Mod 2 = 1 Then
                    T3 = 0
                    For is_ = 0 To n
                        T3 = T3 + Mk2(is_) * MkK(is_)
                    Next
                    t7 = T4

                    T4 = T3
                    t7 = T4 / t7
                    For is_ = 0 To n
                        U_1(is_) = Mk2(is_) + t7 * Temp_r(is_)
                    Next

                    Mul(U_1, br)
                    For is_ = 0 To n
                        W_1(is_) = br(is_) + t7 * (Ark(is_) + t7 * W_1(is_))
                    Next

                    For is_ = 0 To n
                        Ark(is_) = br(is_)


                    Next
                Else
                    Mul(U_1, Ark)

                End If
                For is_ = 0 To n
                    Temp_r(is_) = U_1(is_)
                Next

                ' t6 saves this step for the next coefficient, and T2 = Alfa keeps the step
                ' through the odd pass.
                t6 = T2

                T2 = Alfa

                loop_index = loop_index + 1
            Loop

        End If

        LoopSum = loop_index
        Error_ = Error_old

        Return 1
    End Function

    ''' <summary>
    ''' Pai is the fixed shadow r0, R0 the residual, W2 and Ara the two search vectors, DKr the
    ''' direction and Qr the iterate. Each pass recomputes the residual as B - A·Qr rather than by
    ''' recurrence, and its product with Pai feeds the next coefficient. LoopSum is a Double here.
    ''' The Do tests only the pass limit; the tolerance is checked when a pass improves the best
    ''' squared residual.
    ''' </summary>
    Public Function SolveLineEquation_CGS(ByRef B() As Double, ByRef X() As Double, ByRef LoopSum As Double, ByRef Error_ As Double, ByRef FindIndex As Integer) As Integer

        If m <> n Or m + 1 <> B.Length Then
            Return -1
        End If

        Dim Alfa, T2, T3 As Double


        Dim Qr(n), Error_old, R0(n), W2(n), Pai(n), DKr(n), Pai1 As Double
        Dim Ari(n), Ara(n) As Double
        Dim is_, loop_index As Integer
        Mul(X, Ari)
        Error_old = 0
        For is_ = 0 To n
            Qr(is_) = X(is_)
            T2 = B(is_) - Ari(is_)
            Pai(is_) = T2

            R0(is_) = T2
            DKr(is_) = T2
            W2(is_) = T2
            Error_old = Error_old + T2 * T2
        Next
        If Error_old > Error_ Then
            Pai1 = Error_old

            loop_index = 0

            Do While loop_index < LoopSum
                Mul(DKr, Ari)

                Alfa = 0



                For is_ = 0 To n
                    Alfa = Alfa + Ari(is_) * Pai(is_)
                Next
                ' Step = Pai1 / (Pai·A·DKr), with Pai1 = Pai·r carried from the last pass (|r0|²
                ' at first).
                Alfa = Pai1 / Alfa

                For is_ = 0 To n
                    Ara(is_) = W2(is_) - Alfa * Ari(is_)
                    ' Ara = W2 - step·A·DKr, and the iterate moves by step·(W2 + Ara).
                    Qr(is_) = Qr(is_) + Alfa * (W2(is_) + Ara(is_))
                Next


                Mul(Qr, Ari)
                Alfa = 0
                T3 = 0
                For is_ = 0 To n
                    T2 = B(is_) - Ari(is_)
                    R0(is_) = T2

                    Alfa = Alfa + T2 * Pai(is_)
                    T3 = T3 + T2 * T2

                Next
                If T3 <= Error_old Then
                    Error_old = T3
                    For is_ = 0 To n
                        X(is_) = Qr(is_)
                    Next
                    FindIndex = loop_index
                    If Error_old <= Error_ Then
                        Exit Do
                    End If
                End If

                ' Coefficient = new Pai·r over the old one; then W2 = r + coef·Ara and DKr = W2 +
                ' coef·(Ara + coef·DKr).
                T2 = Alfa / Pai1
                Pai1 = Alfa
                For is_ = 0 To n
                    W2(is_) = R0(is_) + T2 * Ara(is_)
                    DKr(is_) = W2(is_) + T2 * (Ara(is_) + T2 * DKr(is_))

                Next


                loop_index = loop_index + 1
            Loop
        End If
        ' If the guess met the tolerance, loop_index was never assigned and LoopSum comes back 0.
        LoopSum = loop_index
        Error_ = Error_old

        Return 1
    End Function

    Public Function SolveLineEquation_BICGS2(ByRef B() As Double, ByRef X() As Double, ByRef LoopSum As Double, ByRef Error_ As Double, ByRef FindIndex As Integer) As Integer

        ' Each pass runs two biconjugate steps followed by a two-factor minimisation. ri_2 is the
        ' residual, r0 the fixed shadow, Pai and Pci the direction vectors, Rci, Ari_1 and Ari
        ' their products with A, and rk_1 the running iterate. ki carries the previous shadow
        ' product and Ri the step. Returns -1 for a non-square matrix or short B and 0 otherwise;
        ' X receives rk_1 when the squared residual improves or ties.
        Dim Error_old, Ri_1, Ri, k_o, ki, k_right As Double
        Dim loop_index As Integer
        Dim ri_2(n), r0(n), Pai(n), Pci(n), Ari(n), Rci(n), Ari_1(n), rk_1(n) As Double
        Dim is_ As Integer
        Dim T2, T4, T5, T6, T7, T8, T10 As Double

        If m <> n Or m + 1 <> B.Length Then
            Return -1
        End If

        ' ki = 1 and T8 = 1 seed the sign flip ki = -T8·ki. Ri and Error_old rely on local Doubles
        ' starting at 0, so the first coefficient Ri_1 is 0 and Pai starts as r.
        ki = 1
        T8 = 1
        '求出r0
        Mul(X, Ari)
        For is_ = 0 To n

            rk_1(is_) = X(is_)

            T2 = B(is_) - Ari(is_)
            r0(is_) = T2

            ri_2(is_) = T2
            Error_old = Error_old + T2 * T2
        Next

        loop_index = 0

        T10 = Error_old

        Do While Error_old > Error_ And loop_index < LoopSum
            ki = -T8 * ki
            k_o = T10
            ' Coefficient = step · (new shadow product)/(previous one); T10 holds r·r0 from the
            ' end of the last pass, or |r0|² on the first.
            Ri_1 = Ri * k_o / ki
            ki = k_o
            For is_ = 0 To n
                Pai(is_) = ri_2(is_) - Ri_1 * Pai(is_)
            Next
            Mul(Pai, Pci)
            k_right = 0
            For is_ = 0 To n
                k_right = k_right + r0(is_) * Pci(is_)
            Next
            Ri = ki / k_right
            For is_ = 0 To n
                ri_2(is_) = ri_2(is_) - Ri * Pci(is_)
            Next
            Mul(ri_2, Rci)
            For is_ = 0 To n
                rk_1(is_) = rk_1(is_) + Ri * Pai(is_)
            Next
            k_o = 0
            For is_ = 0 To n
                k_o = k_o + r0(is_) * Rci(is_)
            Next
            Ri_1 = Ri * k_o / ki
            ki = k_o
            For is_ = 0 To n
                Pci(is_) = Rci(is_) - Ri_1 * Pci(is_)
            Next
            Mul(Pci, Ari_1)
            k_right = 0
            For is_ = 0 To n
                k_right = k_right + r0(is_) * Ari_1(is_)
            Next
            Ri = ki / k_right
            For is_ = 0 To n
                Pai(is_) = ri_2(is_) - Ri_1 * Pai(is_)
                ri_2(is_) = ri_2(is_) - Ri * Pci(is_)
                Rci(is_) = Rci(is_) - Ri * Ari_1(is_)
            Next
            Mul(Rci, Ari)
            T7 = 0
            T4 = 0
            T5 = 0
            T6 = 0
            T8 = 0
            For is_ = 0 To n
                ' Gram entries of the residual ri_2 against Rci and Ari: T4 = |Rci|², T5 =
                ' Rci·Ari, T6 = |Ari|², T7 = ri_2·Rci and T8 = ri_2·Ari. The following statements
                ' eliminate these to get the two factors T7 and T8.
                T7 = T7 + ri_2(is_) * Rci(is_)
                T4 = T4 + Rci(is_) * Rci(is_)
                T5 = T5 + Rci(is_) * Ari(is_)
                T6 = T6 + Ari(is_) * Ari(is_)
                T8 = T8 + ri_2(is_) * Ari(is_)
            Next
            T6 = T6 - T5 * T5 / T4
            T8 = (T8 - T5 * T7 / T4) / T6
            T7 = (T7 - T6 * T8) / T4
            For is_ = 0 To n
                rk_1(is_) = rk_1(is_) + T7 * ri_2(is_) + T8 * Rci(is_) + Ri * Pai(is_)
                Pai(is_) = Pai(is_) - T7 * Pci(is_) - T8 * Ari_1(is_)
            Next
            ' The residual is recomputed from the new iterate, and T10 = r·r0 is kept for the next
            ' pass.
            Mul(rk_1, Ari)
            T10 = 0
            k_o = 0
            For is_ = 0 To n
                T2 = B(is_) - Ari(is_)
                ri_2(is_) = T2
                T10 = T10 + T2 * r0(is_)
                k_o = k_o + T2 * T2
            Next
            If k_o <= Error_old Then
                Error_old = k_o
                FindIndex = loop_index
                For is_ = 0 To n
                    X(is_) = rk_1(is_)
                Next
            End If

            loop_index = loop_index + 1
        Loop

        LoopSum = loop_index
        Error_ = Error_old
        Return 0
    End Function


    ''' <summary>
    ''' Relaxed row sweeps with a split diagonal. Each row's divisor bn is at least, in magnitude,
    ''' the larger of its off-diagonal absolute sum and |B(i)|. The remainder cn = diagonal - bn
    ''' moves to the right side, so bn + cn equals the stored diagonal (0 for an empty row). The
    ''' update is x(i) = (1-w)·x(i) + w·(B(i) - cn(i)·x(i) - off-diagonal terms)/bn(i), in place, so
    ''' later rows see new values.
    ''' </summary>
    Public Function SolveLineEquation_SOR(ByRef B() As Double, ByRef X() As Double, ByRef w As Double, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef Findi As Integer) As Integer
        If m <> n Or B.Length <> m + 1 Then
            Return -1
        End If
        Dim t0, sum1, sum2, LoopU, Pai As Double
        Dim an(), bn(), cn(), anand() As Double
        Dim i, k As Integer
        Dim Old As ClassSparseMatrix

        ReDim anand(n)
        ReDim an(n)
        ReDim cn(n)
        ReDim bn(n)
        For i = 0 To n
            '求出L,U,D
            Old = Row(i)
            If Old Is Nothing Then
                '置空为1
                sum1 = Math.Abs(B(i))
                If sum1 >= 1 Then
                    cn(i) = sum1
                    bn(i) = -sum1

                Else
                    cn(i) = 1
                    bn(i) = -1
                End If
                Continue For
            End If
            sum1 = 0
            t0 = 0
            Do While Not Old Is Nothing
                If Old.j = i Then
                    t0 = Old.Value
                Else
                    sum1 = sum1 + Math.Abs(Old.Value)

                End If

                Old = Old.Next_j
            Loop
            sum2 = Math.Abs(B(i))


            If sum2 > sum1 Then
                sum1 = sum2
            End If

            ' Example: diagonal 1, off-diagonals 3 and -2, and B(i) = 4 give sum1 = max(5, 4) = 5
            ' > 1, so bn = 5 and cn = 1 - 5 = -4. The fixed point 5x = B + 4x - off still means
            ' 1·x + off = B.
            If Math.Abs(t0) < sum1 Then
                If t0 < 0 Then
                    sum1 = -sum1
                End If
                bn(i) = sum1
                cn(i) = t0 - sum1

            Else
                ' Dominant diagonal: bn is the diagonal itself, and cn keeps the 0 from ReDim.
                bn(i) = t0
            End If
        Next
        LoopU = 1 - w

        k = 0
        Pai = 0

        Mul(X, an)
        For i = 0 To n
            anand(i) = X(i)
            sum2 = B(i) - an(i)
            Pai = Pai + sum2 * sum2
        Next


        Do While k < LoopSum And Pai > Error_
            For i = 0 To n
                Old = Row(i)
                sum1 = B(i) - anand(i) * cn(i)

                Do While Not Old Is Nothing
                    If Old.j <> i Then
                        sum1 = sum1 - Old.Value * anand(Old.j)
                    End If

                    Old = Old.Next_j
                Loop

                anand(i) = LoopU * anand(i) + w * sum1 / bn(i)

            Next
            sum1 = 0
            Mul(anand, an)
            For i = 0 To n
                sum2 = B(i) - an(i)

                sum1 = sum1 + sum2 * sum2
            Next
            ' Pai starts as the guess's squared residual, so X changes only when a sweep does at
            ' least as well.
            If sum1 <= Pai Then
                Pai = sum1
                Findi = k
                For i = 0 To n
                    X(i) = anand(i)

                Next

            End If

            k = k + 1

        Loop


        LoopSum = k
        Error_ = Pai
        Return 1
    End Function

    ''' <summary>
    ''' Each pass measures r = B - A·x and copies x into X when |r|² improves or ties. It then steps
    ''' x by s·r, with s = |transpose(A)·r| / |A·transpose(A)·r|. Error_O starts huge, so pass 0
    ''' records the starting guess and sets Findi to 0. The loop exits as soon as a recorded
    ''' residual meets Error_.
    ''' </summary>
    Public Function SolveLineEquation_RNSD(ByRef B() As Double, ByRef X() As Double, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef Findi As Integer) As Integer
        If m <> n Or B.Length <> m + 1 Then
            Return -1
        End If

        Dim Newi(n) As Double
        Dim Anand() As Double

        Dim i As Integer
        Dim Loop_ As Integer
        Dim I_next, Pai As Double
        Dim Zc0() As Double
        Dim CiC(n) As Double
        Dim Pai1, Error_O As Double
        ReDim Anand(n)
        ReDim Zc0(n)

        '初始化
        For i = 0 To n
            Newi(i) = X(i)
        Next
        Error_O = 1.0E+200
        Loop_ = 0
        Do While Loop_ < LoopSum And Error_O > Error_
            Mul(Newi, Anand)
            Pai1 = 0
            For i = 0 To n


                I_next = B(i) - Anand(i)
                Zc0(i) = I_next

                Pai1 = Pai1 + I_next * I_next

            Next
            If Error_O >= Pai1 Then
                Error_O = Pai1
                Findi = Loop_
                For i = 0 To n
                    X(i) = Newi(i)
                Next
                If Error_O <= Error_ Then
                    Exit Do
                End If
            End If
            MulT(Zc0, CiC)
            Mul(CiC, Anand)
            Pai1 = 0
            Pai = 0
            For i = 0 To n
                Pai1 = Pai1 + CiC(i) * CiC(i)
                Pai = Pai + Anand(i) * Anand(i)
            Next
            Pai1 = Math.Sqrt(Pai1 / Pai)
            For i = 0 To n
                Newi(i) = Newi(i) + Pai1 * Zc0(i)

            Next

            Loop_ = Loop_ + 1
        Loop
        Error_ = Error_O
        LoopSum = Loop_
        Return 1

    End Function


    ''' <summary>
    ''' Restarted Arnoldi solve. Each outer pass measures the residual of Ar, keeps the best in X,
    ''' and builds an orthonormal basis Vma of up to m0 + 1 columns with the Hessenberg entries in
    ''' Ht. It then solves the square system Ht·y = |r|·e1 with SolveGauss and adds Vma·y to Ar. The
    ''' Do checks only the pass limit; the tolerance is checked when a pass improves, and Error_
    ''' returns the best squared residual.
    ''' </summary>
    Public Function SolveLineEquation_FOM(ByRef B() As Double, ByRef X() As Double, ByRef m0 As Integer, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef FindIndex As Integer) As Integer

        Dim Vma(n, m0) As Double
        Dim Ri(n) As Double
        Dim Ht(m0, m0) As Double
        Dim Beta(m0) As Double
        Dim Xa(m0) As Double
        Dim Ar(n) As Double
        Dim i_, j_, B1, i_next, j_sum As Integer
        Dim Alfa, T1 As Double
        Dim Qr(), T3 As Double
        If m <> n Or m + 1 <> B.Length Then
            Return -1
        End If
        ReDim Qr(n)
        For i_ = 0 To n
            Ar(i_) = X(i_)
        Next
        Alfa = 1.0E+200
        j_sum = 0
        Do While j_sum < LoopSum
            Mul(Ar, Qr)
            T1 = 0
            For i_ = 0 To n
                T3 = B(i_) - Qr(i_)
                Ri(i_) = T3
                T1 = T1 + T3 * T3
            Next

            If T1 <= Alfa Then
                FindIndex = j_sum

                Alfa = T1
                For i_ = 0 To n
                    X(i_) = Ar(i_)
                Next
                If Alfa <= Error_ Then
                    Exit Do
                End If
            End If
            T1 = Math.Sqrt(T1)
            For i_ = 0 To n
                Ri(i_) = Ri(i_) / T1
                Vma(i_, 0) = Ri(i_)
            Next

            Beta(0) = T1

            ' Arnoldi step: Qr = A·v_j, then each earlier basis vector's component is removed
            ' right after it is measured, and that component is recorded in Ht(i_next, j_).
            For j_ = 0 To m0
                Mul(Ri, Qr)
                For i_next = 0 To j_
                    T1 = 0
                    For B1 = 0 To n
                        T1 = T1 + Qr(B1) * Vma(B1, i_next)

                    Next

                    Ht(i_next, j_) = T1

                    For B1 = 0 To n
                        Qr(B1) = Qr(B1) - T1 * Vma(B1, i_next)
                    Next
                Next
                ' At j_ = m0 the basis is full, and the loop exits before writing a subdiagonal,
                ' so Ht stays (m0+1) x (m0+1).
                If j_ = m0 Then
                    Exit For
                End If
                T1 = 0
                For i_ = 0 To n
                    T1 = T1 + Qr(i_) * Qr(i_)

                Next

                ' When the new vector's squared length is at most 1e-16, j_ stays as the last
                ' built column, and the solve uses a smaller (j_ + 1) system.
                If T1 <= 1.0E-16 Then
                    Exit For

                End If

                T1 = Math.Sqrt(T1)

                i_next = j_ + 1

                Ht(i_next, j_) = T1

                For i_ = 0 To n
                    Ri(i_) = Qr(i_) / T1
                    Vma(i_, i_next) = Ri(i_)
                Next
            Next
            ' The right side becomes |r|·e1. SolveGauss overwrites Beta, which is why Beta(0) is
            ' reset at the top of each pass.
            For i_next = 1 To j_
                Beta(i_next) = 0
            Next
            ' Solves the leading (j_+1) x (j_+1) block for Xa, modifying Ht and Beta in place.
            SolveGauss(Ht, Beta, Xa, j_)
            '求出Ma
            For i_ = 0 To n
                T3 = Ar(i_)
                For B1 = 0 To j_
                    T3 = T3 + Vma(i_, B1) * Xa(B1)
                Next
                Ar(i_) = T3
            Next
            j_sum = j_sum + 1
        Loop

        Error_ = Alfa
        LoopSum = j_sum
        Return 1

    End Function

    ''' <summary>
    ''' The same restarted Arnoldi loop as SolveLineEquation_FOM, but Ht keeps one extra row for the
    ''' subdiagonal. y comes from the least-squares problem min |beta·e1 - Ht·y|, solved through its
    ''' normal equations transpose(Ht)·Ht·y = transpose(Ht)·beta·e1, which are built in Ht2 and
    ''' passed to SolveGauss.
    ''' </summary>
    Public Function SolveLineEquation_GMRES(ByRef B() As Double, ByRef X() As Double, ByRef m0 As Integer, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef FindIndex As Integer) As Integer

        Dim Vma(n, m0) As Double
        Dim Ri(n) As Double
        Dim Ht(m0 + 1, m0), Ht2(m0, m0) As Double
        Dim Beta(m0) As Double
        Dim Xa(m0) As Double
        Dim Ar(n) As Double
        Dim i_, j_, k_, B1, j_next, i_sum, i_next As Integer
        Dim Alfa, T1 As Double
        Dim Qr(), T3 As Double

        If m <> n Or m + 1 <> B.Length Then
            Return -1
        End If
        ReDim Qr(n)

        For i_ = 0 To n
            Ar(i_) = X(i_)

        Next
        Alfa = 1.0E+200

        i_sum = 0
        Do While i_sum < LoopSum

            Mul(Ar, Qr)
            T3 = 0
            For i_ = 0 To n
                T1 = B(i_) - Qr(i_)
                Ri(i_) = T1
                T3 = T3 + T1 * T1

            Next

            '求出Ak
            If T3 <= Alfa Then
                FindIndex = i_sum
                Alfa = T3
                For i_ = 0 To n
                    X(i_) = Ar(i_)
                Next
                If Alfa <= Error_ Then
                    Exit Do
                End If
            End If
            T3 = Math.Sqrt(T3)
            For i_ = 0 To n
                Ri(i_) = Ri(i_) / T3
                Vma(i_, 0) = Ri(i_)
            Next
            Beta(0) = T3


            For j_ = 0 To m0
                Mul(Ri, Qr)
                For j_next = 0 To j_
                    T1 = 0
                    For B1 = 0 To n
                        T1 = T1 + Qr(B1) * Vma(B1, j_next)

                    Next
                    Ht(j_next, j_) = T1

                    For B1 = 0 To n
                        Qr(B1) = Qr(B1) - T1 * Vma(B1, j_next)
                    Next
                Next

                T1 = 0
                For B1 = 0 To n
                    T1 = T1 + Qr(B1) * Qr(B1)
                Next
                T1 = Math.Sqrt(T1)


                j_next = j_ + 1
                Ht(j_next, j_) = T1
                ' The basis stops on breakdown (norm at most 1e-16) or when m0 + 1 columns exist;
                ' j_ then indexes the last column built.
                If T1 <= 1.0E-16 Or j_ = m0 Then
                    For i_next = 1 To m0
                        Ht(j_next, i_next) = 0

                    Next

                    Exit For
                End If

                For i_next = 0 To n
                    Ri(i_next) = Qr(i_next) / T1

                    Vma(i_next, j_next) = Ri(i_next)
                Next

            Next

            '求出Ht2
            T1 = Beta(0)
            ' Ht2(k, i) is the sum over rows 0..j_+1 of Ht(row, k)·Ht(row, i), and Beta(k) = Ht(0,
            ' k)·|r| because the right side is |r|·e1.
            For k_ = 0 To j_
                For i_next = 0 To j_
                    T3 = 0
                    For B1 = 0 To j_ + 1

                        T3 = T3 + Ht(B1, k_) * Ht(B1, i_next)

                    Next
                    Ht2(k_, i_next) = T3
                Next
                Beta(k_) = Ht(0, k_) * T1
            Next

            SolveGauss(Ht2, Beta, Xa, j_)

            For i_ = 0 To n
                T1 = Ar(i_)
                For B1 = 0 To j_
                    T1 = T1 + Vma(i_, B1) * Xa(B1)
                Next
                Ar(i_) = T1

            Next
            i_sum = i_sum + 1
        Loop

        Error_ = Alfa
        LoopSum = i_sum
        Return 1
    End Function

    ''' <summary>
    ''' Residual minimisation with up to m0 + 1 stored directions: Vmp holds the directions p, Vma
    ''' their images A·p, and Pai the squared lengths |A·p|². Each inner step takes the step
    ''' (r·A·p)/|A·p|², updates Hm and Ri, then builds the next direction from r minus multiples of
    ''' stored directions, chosen from A·r. After m0 + 1 inner steps, the newest direction
    ''' overwrites slot 0 and the next round refills slots upward. loop_index counts rounds, not
    ''' inner steps.
    ''' </summary>
    Public Function SolveLineEquation_GCR(ByRef B() As Double, ByRef X() As Double, ByRef m0 As Integer, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef Findi As Integer) As Integer

        Dim Ri(n), T2(n), Pai(m0), Alfa, T1 As Double
        Dim Vma(n, m0), Vmp(n, m0), Cai(m0), ARI(n), Hm(n), Hmp(n) As Double
        Dim i_, j_, loop_index, i_next, j_next As Integer
        Dim T3 As Double
        Dim Error_old As Double
        If m <> n Or B.Length <> m + 1 Then
            Return -1
        End If
        Mul(X, ARI)


        For i_ = 0 To n
            Hm(i_) = X(i_)

            T3 = B(i_) - ARI(i_)
            Ri(i_) = T3


            T2(i_) = T3

            Vmp(i_, 0) = T3
            Error_old = Error_old + T3 * T3

        Next

        loop_index = 0
        ' When the guess already meets the tolerance, no round runs, X is unchanged and LoopSum is
        ' 0.
        If Error_old > Error_ Then
            loop_index = 0

            Mul(T2, ARI)

            T1 = 0
            For i_ = 0 To n
                T1 = T1 + ARI(i_) * ARI(i_)
                Vma(i_, 0) = ARI(i_)
            Next
            Pai(0) = T1
            Do While loop_index < LoopSum

                For j_ = 0 To m0
                    T1 = 0
                    For i_ = 0 To n
                        T1 = T1 + Ri(i_) * ARI(i_)
                    Next
                    ' ARI holds A·p for slot j_: it is set before the loop for slot 0 and at the
                    ' end of each inner step for the next slot.
                    Alfa = T1 / Pai(j_)
                    T1 = 0
                    For i_ = 0 To n
                        Hm(i_) = Hm(i_) + Alfa * T2(i_)

                        Ri(i_) = Ri(i_) - Alfa * ARI(i_)
                        T1 = T1 + Ri(i_) * Ri(i_)

                    Next
                    If T1 <= Error_old Then
                        Error_old = T1
                        ' Findi records the outer round, so several inner steps can report the
                        ' same value.
                        Findi = loop_index
                        For i_ = 0 To n
                            X(i_) = Hm(i_)
                        Next
                        ' Exit Do inside the For leaves the outer Do too, skipping that round's
                        ' loop_index increment.
                        If Error_old <= Error_ Then
                            Exit Do
                        End If
                    End If
                    Mul(Ri, Hmp)
                    For i_next = 0 To j_
                        T1 = 0
                        For i_ = 0 To n
                            T1 = T1 + Hmp(i_) * Vma(i_, i_next)

                        Next
                        Cai(i_next) = T1 / Pai(i_next)
                    Next
                    For i_next = 0 To n
                        T1 = Ri(i_next)
                        For j_next = 0 To j_
                            T1 = T1 - Cai(j_next) * Vmp(i_next, j_next)
                        Next
                        T2(i_next) = T1

                    Next
                    Mul(T2, ARI)
                    T1 = 0
                    For i_ = 0 To n
                        T1 = T1 + ARI(i_) * ARI(i_)
                    Next
                    j_next = j_ + 1

                    If j_next <= m0 Then
                        For i_ = 0 To n
                            Vma(i_, j_next) = ARI(i_)
                            Vmp(i_, j_next) = T2(i_)
                        Next

                        Pai(j_next) = T1
                    Else
                        For i_ = 0 To n
                            Vma(i_, 0) = ARI(i_)
                            Vmp(i_, 0) = T2(i_)
                        Next

                        Pai(0) = T1
                    End If

                Next
                loop_index = loop_index + 1

            Loop
        End If


        LoopSum = loop_index
        Error_ = Error_old
        Return 1
    End Function

    ''' <summary>
    ''' Biconjugate gradients with shadow residual CIc and shadow direction pe_, both starting as
    ''' r0; the shadow side uses MulT. pre_old is the running iterate. X receives it when |r|²
    ''' improves or ties, and the loop ends once that best value meets Error_.
    ''' </summary>
    Public Function SolveLineEquation_BCG(ByRef B() As Double, ByRef X() As Double, ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef Findi As Integer) As Integer


        Dim Error_old, temp, temp1, Co4 As Double
        Dim ARI(n), Ri(n), CIc(n), Pi(n), pe_(n), pre_old(n) As Double

        Dim j_, k As Integer
        If m <> n Or B.Length <> m + 1 Then
            Return -1
        End If
        '求解r0与ri0
        Mul(X, ARI)

        For j_ = 0 To n
            temp = B(j_) - ARI(j_)

            pre_old(j_) = X(j_)

            Ri(j_) = temp
            CIc(j_) = temp
            Pi(j_) = temp
            pe_(j_) = temp
            Error_old = Error_old + temp * temp


        Next
        If (Error_old > Error_) Then

            k = 0
            Co4 = Error_old
            Do While k < LoopSum
                '求解Ap,APc
                Mul(Pi, ARI)

                temp1 = 0
                For j_ = 0 To n
                    temp1 = temp1 + ARI(j_) * pe_(j_)

                Next

                ' The step is Co4, the shadow product CIc·Ri, divided by pe_·A·Pi.
                temp = Co4 / temp1  '求出alfa

                temp1 = 0


                For j_ = 0 To n
                    '更新xk和rk，rkc
                    pre_old(j_) = pre_old(j_) + temp * Pi(j_)
                    Ri(j_) = Ri(j_) - temp * ARI(j_)
                    temp1 = temp1 + Ri(j_) * Ri(j_)
                Next

                If temp1 <= Error_old Then
                    Error_old = temp1
                    '保存x
                    Findi = k
                    For j_ = 0 To n
                        X(j_) = pre_old(j_)
                    Next
                    If Error_old <= Error_ Then
                        Exit Do
                    End If
                End If
                MulT(pe_, ARI)
                temp1 = 0
                For j_ = 0 To n
                    CIc(j_) = CIc(j_) - temp * ARI(j_)
                    temp1 = temp1 + CIc(j_) * Ri(j_)
                Next
                ' The coefficient is the new CIc·Ri over the old one, and Co4 keeps the new one.
                temp = temp1 / Co4
                Co4 = temp1
                For j_ = 0 To n
                    Pi(j_) = Ri(j_) + temp * Pi(j_)
                    pe_(j_) = CIc(j_) + temp * pe_(j_)
                Next

                k = k + 1
            Loop


        End If
        LoopSum = k
        Error_ = Error_old

        Return 1
    End Function

    ''' <summary>
    ''' Solves the leading (M0+1) x (M0+1) system H·y = B by elimination with pivoting, overwriting
    ''' H and B. At step i the largest magnitude is sought first down column i, then along row i
    ''' with the same running maximum, so a column swap wins when row i holds a strictly larger
    ''' value. Column swaps are tracked in p and undone at the end, and row swaps move B too. A zero
    ''' pivot skips elimination for that step, and back substitution sets that unknown to 0.
    ''' </summary>
    Public Sub SolveGauss(ByRef H(,) As Double, ByRef B() As Double, ByRef y() As Double, ByRef M0 As Integer)

        Dim i, j, k, Col_Max, Row_Max As Integer
        Dim Tmp, Dmax As Double
        Dim p(M0) As Integer
        '设置一个顺序指针

        For i = 0 To M0
            p(i) = i
        Next

        For i = 0 To M0

            '第i列的最大绝对值
            Dmax = Math.Abs(H(i, i))
            Row_Max = i

            Col_Max = i
            For j = i + 1 To M0

                Tmp = Math.Abs(H(j, i))


                If Tmp > Dmax Then
                    Dmax = Tmp

                    Row_Max = j
                End If
            Next
            For j = i + 1 To M0
                Tmp = Math.Abs(H(i, j))
                If Tmp > Dmax Then
                    Dmax = Tmp
                    Col_Max = j
                End If

            Next
            If Col_Max > i Then
                j = p(Col_Max)
                p(Col_Max) = p(i)
                p(i) = j
                For j = 0 To M0
                    Dmax = H(j, Col_Max)
                    H(j, Col_Max) = H(j, i)
                    H(j, i) = Dmax
                Next
            ElseIf Row_Max > i Then
                Dmax = B(i)
                B(i) = B(Row_Max)
                B(Row_Max) = Dmax
                ' Row swaps start at column i because entries left of the diagonal in these rows
                ' are not read again.
                For j = i To M0
                    Dmax = H(i, j)
                    H(i, j) = H(Row_Max, j)
                    H(Row_Max, j) = Dmax
                Next
            End If
            '结束换行
            Dmax = H(i, i)


            If Dmax = 0 Then
                Continue For
            End If
            For j = i + 1 To M0

                Tmp = H(j, i) / Dmax


                For k = i + 1 To M0

                    H(j, k) = H(j, k) - H(i, k) * Tmp
                Next

                B(j) = B(j) - B(i) * Tmp


            Next
        Next

        For i = M0 To 0 Step -1

            Dmax = H(i, i)
            If Dmax = 0 Then

                B(i) = 0
                Continue For
            End If
            Tmp = B(i)
            For j = i + 1 To M0
                Tmp = Tmp - H(i, j) * B(j)
            Next

            B(i) = Tmp / Dmax

        Next
        ' Example: with M0 = 1 and columns 0 and 1 swapped, p = (1, 0), so the first solved value
        ' belongs to unknown 1: y(1) = B(0).
        For i = 0 To M0
            y(p(i)) = B(i)
        Next

    End Sub

    ''' <summary>
    ''' Power iteration for the eigenvalue of largest magnitude. The estimate is the Rayleigh
    ''' quotient q · A q with q of unit length, so its sign is kept. LoopSum in is the last pass
    ''' index, allowing up to LoopSum + 1 products; out it is the pass at convergence, or LoopSum +
    ''' 1 when the For ran out. Error_ in is the relative-change tolerance, out the last relative
    ''' change. Returns False for a non-square matrix.
    ''' </summary>
    Public Function GetMaxEigtorEigValue(ByRef LoopSum As Integer, ByRef Error_ As Double, ByRef EigTor(,) As Double, ByRef EigValue As Double) As Boolean
        If m <> n Then
            Return False
        End If

        Dim t As Double
        Dim Q0() As Double
        Dim Q1() As Double
        Dim i As Integer
        Dim k As Integer
        Dim index_k As Integer
        Dim l_final As Double = 1.0E+200
        Dim l_old As Double = l_final
        Dim l As Double

        ReDim Q0(m)
        ReDim Q1(m)
        EigValue = l_old
        l_final = 1.0E+200
        ' Every entry of the start vector is 1/sqrt(m+1), so the vector already has unit length.
        t = 1 / Math.Sqrt(m + 1)

        For i = 0 To m
            Q0(i) = t
        Next

        For index_k = 0 To LoopSum

            Mul(Q0, Q1)
            l = 0
            t = 0
            For k = 0 To m
                l = l + Q1(k) * Q0(k)
                t = t + Q1(k) * Q1(k)

            Next
            t = Math.Sqrt(t)
            ' Q0 is renormalised every pass so the values neither grow nor shrink without bound; l
            ' was taken from the unit Q0 before this step.
            For k = 0 To m
                Q0(k) = Q1(k) / t
            Next
            ' On the first pass l_old is 1e200, so the relative change is huge unless l is of
            ' comparable size, and a second product normally follows.
            l_final = Math.Abs((l - l_old) / l)
            l_old = l

            If l_final <= Error_ Then
                Exit For
            End If
        Next

        ' EigTor is reallocated as an (m+1) x 1 column, replacing whatever array the caller
        ' passed.
        ReDim EigTor(m, 0)
        For i = 0 To m
            EigTor(i, 0) = Q0(i)
        Next
        LoopSum = index_k
        EigValue = l_old
        Error_ = l_final
        Return True
    End Function
End Class
