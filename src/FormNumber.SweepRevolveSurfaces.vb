' Implements the evaluator's matrix commands on the form: element-wise arithmetic, rounding,
' bitwise logic, sweep and revolution surfaces, plus mouse handling that lets the two rich text
' boxes drag and resize the whole form. Each command resolves an argument by name through
' GetMathIndex, which yields -1 when the name is not a stored matrix; the text is then parsed as a
' number instead. A stored matrix in Math1 is a row count m plus a 2-D array K1, so its column
' count is derived as K1.Length \ m. Finished results are written back to the slot returned by
' MathIndex for a target name and shown with 显示矩阵; the surface commands use fixed names such as
' move_x and rota_x. Bad input is reported through DispContant and the command ends without
' storing anything.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    '矩阵处理
    '计算矩阵加减乘除

    '-----计算函数类
    '定义为点
    '按住鼠标或在移动
    ''' <summary>
    ''' The screen position where the last resize step was applied.
    ''' </summary>
    Public Sub Matrix_AddSubMulDiv(ByVal var1 As String, ByVal var2 As String, ByRef Name_ As String, ByRef Type_ As Integer)

        ' K1 starts as 1x1 so the scalar-with-scalar case can write K1(0, 0) directly; the matrix
        ' branches ReDim it to the matrix's shape.
        Dim i As Integer, j As Integer, K1(0, 0) As Double
        Dim m As Integer, n As Integer
        Dim p00 As Matrix = Nothing, p01 As Matrix = Nothing, Data1 As Double, Data2 As Double
        ' Type_ selects the operation: 1 adds, 2 subtracts, 3 multiplies, and any other value
        ' divides.
        i = GetMathIndex(var1)
        '查找第1个变量
        If i <> -1 Then
            p00 = Math1(i)
            ' A 1x1 matrix is demoted to a plain number and p00 is cleared, so the branch choice
            ' below treats it exactly like a literal operand.
            If p00.K1.Length = 1 Then
                Data1 = p00.K1(0, 0)
                p00 = Nothing
            End If
        Else
            Try
                Data1 = CDbl(var1)
            Catch ex As Exception
                DispContant("无法识别的变量:" & var1)
                Exit Sub
            End Try

        End If
        i = GetMathIndex(var2)
        '查找第2个变量
        If i <> -1 Then
            p01 = Math1(i)
            If p01.K1.Length = 1 Then
                Data2 = p01.K1(0, 0)
                p01 = Nothing
            End If
        Else
            Try
                Data2 = CDbl(var2)
            Catch ex As Exception
                DispContant("无法识别的变量:" & var2)
                Exit Sub
            End Try
        End If
        ' The four cases are decided only by which of p00 and p01 are still set after the scalar
        ' demotion above.
        If p00 Is Nothing Then
            '第1个为数据
            If p01 Is Nothing Then
                '两个为数据
                If Type_ = 1 Then
                    K1(0, 0) = Data1 + Data2
                ElseIf Type_ = 2 Then
                    K1(0, 0) = Data1 - Data2
                ElseIf Type_ = 3 Then
                    K1(0, 0) = Data1 * Data2
                Else
                    ' Division is in Double, so a zero divisor gives Infinity or NaN rather than
                    ' an exception.
                    K1(0, 0) = Data1 / Data2
                End If
            Else
                '第1个为数据
                '第2个为矩阵
                m = p01.m - 1
                ' Column index limit from the flattened length, e.g. a 3-row matrix with 12
                ' elements gives n = 12 \ 3 - 1 = 3, so j runs over 4 columns.
                n = p01.K1.Length \ p01.m - 1
                ReDim K1(m, n)
                If Type_ = 1 Then
                    For i = 0 To m
                        For j = 0 To n
                            K1(i, j) = Data1 + p01.K1(i, j)
                        Next
                    Next
                ElseIf Type_ = 2 Then
                    For i = 0 To m
                        For j = 0 To n
                            ' Order is kept, so a scalar minus a matrix subtracts each element
                            ' from the scalar rather than the reverse.
                            K1(i, j) = Data1 - p01.K1(i, j)
                        Next
                    Next
                ElseIf Type_ = 3 Then
                    For i = 0 To m
                        For j = 0 To n
                            K1(i, j) = Data1 * p01.K1(i, j)
                        Next
                    Next
                Else
                    For i = 0 To m
                        For j = 0 To n
                            K1(i, j) = Data1 / p01.K1(i, j)
                        Next
                    Next
                End If
            End If
        Else
            If p01 Is Nothing Then
                '第1个为矩阵
                '第2个为数值
                m = p00.m - 1
                ' Same shape derivation as the other branch, now from the first operand, with the
                ' scalar applied on the right of each element.
                n = p00.K1.Length \ p00.m - 1
                ReDim K1(m, n)
                If Type_ = 1 Then
                    For i = 0 To m
                        For j = 0 To n
                            K1(i, j) = p00.K1(i, j) + Data2
                        Next
                    Next
                ElseIf Type_ = 2 Then
                    For i = 0 To m
                        For j = 0 To n
                            K1(i, j) = p00.K1(i, j) - Data2
                        Next
                    Next
                ElseIf Type_ = 3 Then
                    For i = 0 To m
                        For j = 0 To n
                            K1(i, j) = p00.K1(i, j) * Data2
                        Next
                    Next
                Else
                    For i = 0 To m
                        For j = 0 To n
                            K1(i, j) = p00.K1(i, j) / Data2
                        Next
                    Next
                End If
            Else

            End If
        End If


    End Sub

    '取小数
    Public Sub Round(ByRef ver As String, ByVal n As String, ByRef Name_ As String)
        Dim K1(0, 0) As Double, m As Integer, n1 As Integer, i As Integer, j As Integer, p As Matrix = Nothing, n2 As Integer
        ' The digit count is resolved through GetSymMatrix before conversion, so it may be given
        ' by a symbol rather than a literal.
        n = GetSymMatrix(n)
        Try
            n2 = CInt(n)
            ' A digit count below 1 falls back to 6, and larger counts are clamped to 15.
            If n2 < 1 Then
                ' The clamp keeps the count inside the 0 to 15 range that Math.Round(Double,
                ' Int32) accepts, where values outside it would throw.
                n2 = 6
            ElseIf n2 > 15 Then
                n2 = 15
            End If
        Catch ex As Exception
            DispContant("第2个参数无法识别")
            Exit Sub
        End Try
        i = GetMathIndex(ver)
        '查找第1个变量
        If i = -1 Then
            '如果就是一个数据
            Try
                ' For a literal, m stays 0, so the stored result below is a 1x1 matrix.
                K1(0, 0) = Math.Round(CDbl(ver), n2)
            Catch ex As Exception
                DispContant("第1个参数无法识别")
                Exit Sub
            End Try
        Else
            p = Math1(i)
            m = p.m - 1
            ' Rounding is applied element by element into a new array of the same shape; the
            ' source matrix is left untouched.
            n1 = p.K1.Length \ p.m - 1
            ReDim K1(m, n1)
            For i = 0 To m
                For j = 0 To n1
                    K1(i, j) = Math.Round(p.K1(i, j), n2)
                Next
            Next
        End If
        ' The result slot is looked up only after all parsing succeeded, so a failed command never
        ' touches the target.
        i = MathIndex(Name_)
        Math1(i).m = m + 1
        Math1(i).K1 = K1
        显示矩阵(K1, m + 1, i)

    End Sub

    ''' <summary>
    ''' Type_ 0 is Xor, 1 is And, 2 is Or, and any other value is Not; the second operand is skipped
    ''' only when Type_ is 4.
    ''' </summary>
    Private Sub BitRun(ByRef a As String, ByRef b As String, ByRef Type_ As Integer, ByRef name_ As String)
        '按位逻辑运算
        Dim m1 As Integer, m2 As Integer, m As Integer, n As Integer
        Dim k1(0, 0) As Double, K2 As Double, K3 As Double
        '0 异或 1 与  2 或 3 非
        '查找第1个变量
        m1 = GetMathIndex(a)
        '查找第2个变量
        m2 = GetMathIndex(b)
        '对常量的处理
        If m1 = -1 Then
            '第1个变量是常量
            Try
                K2 = CDbl(a)
            Catch ex As Exception
                DispContant("参数无法识别:" & a)
                Exit Sub
            End Try
        End If
        ' Only a non-matrix second operand is parsed; when both are matrices their shapes must
        ' match in row count and total length before any element work.
        If Type_ <> 4 And m2 = -1 Then
            '第2个变量是常量
            Try
                K3 = CDbl(b)
            Catch ex As Exception
                DispContant("参数无法识别:" & b)
                Exit Sub
            End Try
        ElseIf m1 <> -1 Then
            If Not (Math1(m1).m = Math1(m2).m) Or Not (Math1(m1).K1.Length = Math1(m2).K1.Length) Then
                DispContant("两个变量的维数不一致")
                Exit Sub
            End If
        End If
        If m1 <> -1 Then
            '第1个为矩阵
1:          m = Math1(m1).m
            ' Label 1 is re-entered from the both-swapped path below, so m and n are recomputed
            ' from whichever index ends up in m1.
            n = Math1(m1).K1.Length \ m - 1
            m = m - 1
            If m2 = -1 Then
                '第2个为一个数据
                If Type_ = 0 Then
                    '异或
                    k1 = Run_Function.Xor_Bit(Math1(m1).K1, m, n, K3)
                ElseIf Type_ = 1 Then
                    '与
                    k1 = Run_Function.And_Bit(Math1(m1).K1, m, n, K3)
                ElseIf Type_ = 2 Then
                    k1 = Run_Function.Or_Bit(Math1(m1).K1, m, n, K3)
                Else
                    '非
                    k1 = Run_Function.Not_Bit(Math1(m1).K1, m, n)
                End If
            Else
                '第2个为矩阵
                If Type_ = 0 Then
                    '异或
                    k1 = Run_Function.Xor_Bit(Math1(m1).K1, m, n, Math1(m2).K1)
                ElseIf Type_ = 1 Then
                    '与
                    k1 = Run_Function.And_Bit(Math1(m1).K1, m, n, Math1(m2).K1)
                Else
                    k1 = Run_Function.Or_Bit(Math1(m1).K1, m, n, Math1(m2).K1)
                End If
            End If

        Else
            ' When only the second operand is a matrix, the indices are swapped and the first
            ' constant moves into K3, so the matrix-with-scalar code serves both orders; this
            ' relies on Xor, And and Or being commutative.
            If m2 <> -1 Then
                m = m2
                m2 = m1
                m1 = m
                K3 = K2
                GoTo 1
            End If
            '两个均为常量
            If Type_ = 0 Then
                '异或
                k1(0, 0) = CLng(K2) Xor CLng(K3)
            ElseIf Type_ = 1 Then
                '与
                k1(0, 0) = CLng(K2) And CLng(K3)
            ElseIf Type_ = 2 Then
                k1(0, 0) = CLng(K2) Or CLng(K3)
            Else
                '非
                k1(0, 0) = Not CLng(K2)
            End If
        End If
2:      m1 = MathIndex(name_)
        ' In the both-constant case m is still 0, so the result is stored as a 1x1 matrix.
        Math1(m1).m = m + 1
        Math1(m1).K1 = k1
        '显示矩阵
        显示矩阵(k1, m + 1, m1)

    End Sub

    ''' <summary>
    ''' Builds a sweep surface: the generatrix curve (arguments 4 to 6) is copied to every point of
    ''' the directrix (arguments 1 to 3), shifted so its chosen reference point lands on that
    ''' directrix point.
    ''' </summary>
    Private Sub SureFaceMove(ByVal Directrix_X As String, ByVal Directrix_Y As String, ByVal Directrix_Z As String,
                          ByVal Generatrix_X As String, ByVal Generatrix_Y As String, ByVal Generatrix_Z As String, ByVal m00 As String, ByVal n00 As String)
        '参数检查
        Dim m1 As Integer = GetMathIndex(Directrix_X)
        If m1 = -1 Then
            DispContant("第1个参数必须是矩阵变量")
            Exit Sub
        End If
        Dim m3 As Integer = GetMathIndex(Directrix_Y)
        If m3 = -1 Then
            DispContant("第2个参数必须是矩阵变量")
            Exit Sub
        End If
        Dim m4 As Integer = GetMathIndex(Directrix_Z)
        If m4 = -1 Then
            DispContant("第3个参数必须是矩阵变量")
            Exit Sub
        End If
        Dim m5 As Integer = GetMathIndex(Generatrix_X)
        If m5 = -1 Then
            DispContant("第4个参数必须是矩阵变量")
            Exit Sub
        End If
        Dim m6 As Integer = GetMathIndex(Generatrix_Y)
        If m6 = -1 Then
            DispContant("第5个参数必须是矩阵变量")
            Exit Sub
        End If
        Dim m7 As Integer = GetMathIndex(Generatrix_Z)
        If m7 = -1 Then
            DispContant("第6个参数必须是矩阵变量")
            Exit Sub
        End If

        ' Each triple must share one shape so that the same (row, column) index picks matching x,
        ' y and z coordinates.
        If Not (Math1(m1).m = Math1(m3).m) Or Not (Math1(m1).K1.Length = Math1(m3).K1.Length) Then
            DispContant("第1、2参数矩阵变量维数不一致")
            Exit Sub
        End If
        If Not (Math1(m1).m = Math1(m4).m) Or Not (Math1(m1).K1.Length = Math1(m4).K1.Length) Then
            DispContant("第1、3参数矩阵变量维数不一致")
            Exit Sub
        End If
        If Not (Math1(m5).m = Math1(m6).m) Or Not (Math1(m5).K1.Length = Math1(m6).K1.Length) Then
            DispContant("第4、5参数矩阵变量维数不一致")
            Exit Sub
        End If
        If Not (Math1(m5).m = Math1(m7).m) Or Not (Math1(m5).K1.Length = Math1(m7).K1.Length) Then
            DispContant("第4、6参数矩阵变量维数不一致")
            Exit Sub
        End If
        Dim N1 As Integer, N2 As Integer, N3 As Integer, M As Integer, N As Integer, N4 As Integer, N5 As Integer, N6 As Integer, N7 As Integer, N8 As Integer, N9 As Integer
        Try
            N6 = CInt(m00)
        Catch ex As Exception
            DispContant("第7个数据参数有误")
            Exit Sub
        End Try
        Try
            N7 = CInt(n00)
        Catch ex As Exception
            DispContant("第8个数据参数有误")
            Exit Sub
        End Try
        ' With n00 = -1, m00 is a 1-based position counted row by row; otherwise m00 and n00 are a
        ' 1-based row and column.
        If N7 = -1 Then
            '直接序号模式
            If N6 > Math1(m5).K1.Length Or N6 < 1 Then
                DispContant("第7个数据参数索引超出范围")
                Exit Sub
            End If
            ' Converts the linear position to a row and column, e.g. a 3x4 generatrix (12
            ' elements) and N6 = 5 give M = 1 and N7 = 5 - 4 = 1, ending at row 1 column 0; N6 = 8
            ' gives N7 = 0, which maps to the last column of row M - 1, that is row 1 column 3.
            M = N6 * Math1(m5).m \ Math1(m5).K1.Length
            N7 = N6 - Math1(m5).K1.Length * M \ Math1(m5).m
            If N7 = 0 Then
                N6 = M - 1
                N7 = Math1(m5).K1.Length \ Math1(m5).m - 1
            Else
                N6 = M
                N7 = N7 - 1
            End If
        Else
            If N7 < 1 Or N7 > Math1(m5).K1.Length \ Math1(m5).m Then
                DispContant("第8个数据参数索引超出范围")
                Exit Sub
            End If
            If N6 > Math1(m5).m Or N6 < 1 Then
                DispContant("第7个数据参数索引超出范围")
                Exit Sub
            End If
            ' Rejects a row and column pair whose row-major position would fall past the end of
            ' the generatrix data.
            If (N6 - 1) * Math1(m5).K1.Length \ Math1(m5).m + N7 > Math1(m5).K1.Length Then
                DispContant("第8个数据参数索引超出范围")
                Exit Sub
            End If
            N6 = N6 - 1
            N7 = N7 - 1
        End If

        ' Output rows are one per generatrix point and columns one per directrix point, so a 3x4
        ' generatrix swept along 5 directrix points gives 12x5 results.
        N2 = Math1(m5).K1.Length - 1
        N1 = Math1(m1).K1.Length - 1
        M = Math1(m5).m - 1
        N = Math1(m5).K1.Length \ Math1(m5).m - 1
        Dim k(N2, N1), k1(N2, N1), k2(N2, N1), p1 As Double, p2 As Double, p3 As Double
        N5 = 0
        For N4 = 0 To Math1(m1).m - 1
            For N1 = 0 To Math1(m1).K1.Length \ Math1(m1).m - 1
                ' Offset that carries the generatrix reference point onto the current directrix
                ' point; adding it to every generatrix point translates the whole curve.
                p1 = Math1(m1).K1(N4, N1) - Math1(m5).K1(N6, N7)
                p2 = Math1(m3).K1(N4, N1) - Math1(m6).K1(N6, N7)
                p3 = Math1(m4).K1(N4, N1) - Math1(m7).K1(N6, N7)
                N3 = 0
                For N8 = 0 To M
                    For N9 = 0 To N
                        k(N3, N5) = Math1(m5).K1(N8, N9) + p1
                        k1(N3, N5) = Math1(m6).K1(N8, N9) + p2
                        k2(N3, N5) = Math1(m7).K1(N8, N9) + p3
                        N3 += 1
                    Next
                Next
                ' N5 counts directrix points in row-major order and selects the output column; N3
                ' counts generatrix points and selects the output row.
                N5 += 1
            Next
        Next
        ' N2 becomes the output row count needed by the stored matrices and the display calls.
        N2 += 1
        N4 = MathIndex("move_x")
        Math1(N4).m = N2
        Math1(N4).K1 = k
        显示矩阵(k, N2, N4)
        N4 = MathIndex("move_y")
        Math1(N4).m = N2
        Math1(N4).K1 = k1
        显示矩阵(k1, N2, N4)
        N4 = MathIndex("move_z")
        Math1(N4).m = N2
        Math1(N4).K1 = k2
        显示矩阵(k2, N2, N4)
    End Sub
    ''' <summary>
    ''' Builds a surface of revolution: each curve point is turned about an axis in Num equal steps,
    ''' with row 0 keeping the original curve and rows 1 to Num holding the rotated copies.
    ''' </summary>
    Private Sub SurfRota(ByVal Curve_X As String, ByVal Curve_Y As String, ByVal Curve_Z As String,
                         ByVal Rota As Double, ByVal Line_Point As String, ByVal nc As String)
        Dim m1 As Integer, m2 As Integer, m3 As Integer, Num As Integer
        Dim sita As Double, fa As Double, psi As Double, sita2 As Double
        Dim fa2() As Double, psi2() As Double
        Dim k As Integer, k1 As Integer, k2 As Integer, k3 As Integer, k4 As Integer, K5 As Integer, k6 As Integer, k7 As Integer


        Dim L(1, 2) As Double
        Dim R(,) As Double, R2(,) As Double, R3(,) As Double
        Dim K11, K22, K33 As Double
        Dim newx(0, 0) As Double, newy(0, 0) As Double, newz(0, 0) As Double
        '参数检查
        '第1个参数必须是矩阵变量
        m1 = GetMathIndex(Curve_X)
        If m1 = -1 Then
            DispContant("第1个参数必须是矩阵变量")
            Exit Sub
        End If
        m2 = GetMathIndex(Curve_Y)
        If m2 = -1 Then
            DispContant("第2个参数必须是矩阵变量")
            Exit Sub
        End If
        m3 = GetMathIndex(Curve_Z)
        If m3 = -1 Then
            DispContant("第3个参数必须是矩阵变量")
            Exit Sub
        End If
        '第1、2个参数必须大小一致
        K5 = Math1(m1).m
        If Not (K5 = Math1(m2).m) Or Not (Math1(m1).K1.Length = Math1(m2).K1.Length) Then
            DispContant("第1、2个矩阵变量参数维数不一致")
            Exit Sub
        End If
        '第1、3个参数必须大小一致
        If Not (K5 = Math1(m3).m) Or Not (Math1(m1).K1.Length = Math1(m3).K1.Length) Then
            DispContant("第1、3个矩阵变量参数维数不一致")
            Exit Sub
        End If
        '第4个旋转角度参数有误
        Try
            sita2 = Rota
        Catch ex As Exception
            DispContant("第4个旋转角度参数有误")
            Exit Sub
        End Try


        ' With no axis argument, L describes the x axis through the origin: point (0, 0, 0) and
        ' direction (1, 0, 0).
        If Line_Point = "" Then
            sita = 0
            fa = 0
            psi = 0
            L(1, 0) = 1

        Else
            '第5个参数必须代表一个面点(如果不空的话)
            k4 = GetMathIndex(Line_Point)
            If k4 = -1 Then
                ' Jumps into the shape check's error line so a missing name and a wrong shape
                ' share one message.
                GoTo 10
            End If
            If Not (Math1(k4).m = 2) Or Not (Math1(k4).K1.Length = 6) Then
10:             DispContant("第5个参数必须是一个2*3的矩阵变量")
                Exit Sub
            End If
            For k1 = 0 To 1
                For k2 = 0 To 2
                    L(k1, k2) = Math1(k4).K1(k1, k2)
                Next
            Next
            ' Row 1 of L becomes the axis direction, second point minus first, so the two points
            ' must differ.
            For k1 = 0 To 2
                L(1, k1) -= L(0, k1)
            Next
            If Math.Abs(L(1, 0)) + Math.Abs(L(1, 1)) + Math.Abs(L(1, 2)) = 0 Then
                DispContant("第4个参数代表的轴不能是一个点")
                Exit Sub
            End If
        End If
        '第6个参数有误!
        Try
            Num = CInt(nc)
            If Num <= 0 Then
                Num = 8
            End If
        Catch ex As Exception
            DispContant("第6个参数有误")
            Exit Sub
        End Try
        '先把所有旋转的角度值算出来
        ReDim fa2(Num - 1), psi2(Num - 1)
        ' The total angle is split evenly and accumulated, e.g. Rota 360 with Num 8 gives steps of
        ' 45 ending at 360; Sin and Cos for each step are cached for reuse on every point.
        K11 = sita2 / Num
        sita2 = 0
        For k1 = 0 To Num - 1
            sita2 += K11
            fa2(k1) = Run_Function.Sin(sita2)
            psi2(k1) = Run_Function.Cos(sita2)
        Next
        k6 = Num
        k7 = Math1(m1).K1.Length - 1

        ' Result rows 0 to Num, columns one per curve point in row-major order.
        ReDim R(k6, k7), R2(k6, k7), R3(k6, k7)
        k4 = Math1(m1).K1.Length \ K5 - 1
        K5 -= 1


        Math1(m1).GetK(newx)
        Math1(m2).GetK(newy)
        Math1(m3).GetK(newz)
        '先移动
        For k1 = 0 To K5
            For k2 = 0 To k4
                newx(k1, k2) -= L(0, 0)
                newy(k1, k2) -= L(0, 1)
                newz(k1, k2) -= L(0, 2)
            Next
        Next
        '转动
        sita = Math.Atan2(L(1, 1), L(1, 0))
        psi = Math.Atan2(L(1, 2), L(1, 0))
        Run_Function.CoordinateTransformation(newx, newy, newz, sita, 0, psi)
        k = 0
        '每个网格转动
        For k1 = 0 To K5
            For k2 = 0 To k4
                R(0, k) = newx(k1, k2)
                R2(0, k) = newy(k1, k2)
                R3(0, k) = newz(k1, k2)
                ' Radius of the point about the x axis in the transformed frame; y and z are split
                ' into radius times unit components.
                K11 = Math.Sqrt(newy(k1, k2) ^ 2 + newz(k1, k2) ^ 2)
                For k3 = 1 To k6
                    R(k3, k) = newx(k1, k2)
                Next
                ' A point with zero radius lies on the axis, so its y and z stay at the arrays'
                ' default of zero, which already matches its position.
                If K11 <> 0 Then
                    K33 = newz(k1, k2) / K11
                    K22 = newy(k1, k2) / K11

                    For k3 = 1 To k6
                        ' Plane rotation by the step angle: with c = cos and s = sin, new y = y*c
                        ' - z*s and new z = z*c + y*s.
                        R2(k3, k) = K11 * (K22 * psi2(k3 - 1) - K33 * fa2(k3 - 1))
                        R3(k3, k) = K11 * (K33 * psi2(k3 - 1) + K22 * fa2(k3 - 1))
                    Next
                End If
                k += 1
            Next
        Next

        sita = -sita : psi = -psi
        Run_Function.CoordinateTransformation(R, R2, R3, sita, 0, psi)
        ' Shifts every result point back by the axis point removed before the rotation.
        For k1 = 0 To k6
            For k2 = 0 To k7
                R(k1, k2) += L(0, 0)
                R2(k1, k2) += L(0, 1)
                R3(k1, k2) += L(0, 2)
            Next
        Next
        ' k6 becomes the row count Num + 1 stored with each result matrix.
        k6 += 1
        k1 = MathIndex("rota_x")
        Math1(k1).K1 = R
        Math1(k1).m = k6
        显示矩阵(R, k6, k1)
        k1 = MathIndex("rota_y")
        Math1(k1).K1 = R2
        Math1(k1).m = k6
        显示矩阵(R2, k6, k1)
        k1 = MathIndex("rota_z")
        Math1(k1).K1 = R3
        Math1(k1).m = k6
        显示矩阵(R3, k6, k1)
    End Sub


    ''' <summary>
    ''' Leaving either text box drops any move or resize cursor back to the default.
    ''' </summary>
    Private Sub RichTextBox_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox_math1.MouseLeave, RichTextBox_express.MouseLeave
        '鼠标移出控件
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub RichTextBox_MouseMove(ByVal sender As Object, ByVal e As System.EventArgs) Handles RichTextBox_math1.MouseMove, RichTextBox_express.MouseMove
        '鼠标移动
        Dim K1, K2 As Integer
        If MouseLeftDown And CtrlDown Then
            ' Ctrl with left drag moves the form by the cursor's travel since mouse down, measured
            ' from the form position saved then.
            Me.Left = MeLocation.X + Cursor.Position.X - MouseLocation.X
            Me.Top = MeLocation.Y + Cursor.Position.Y - MouseLocation.Y
        ElseIf Cursors.SizeWE = Me.Cursor Then
            K1 = Cursor.Position.X - CursorPoint.X
            K1 += Me.Width
            ' Resizing applies only while the new width stays above 384; CursorPoint is not
            ' advanced otherwise, so the drag distance keeps accumulating until it exceeds the
            ' limit.
            If K1 > 384 Then
                Me.Width = K1
                CursorPoint.X = Cursor.Position.X
            End If
        ElseIf Cursors.SizeNS = Me.Cursor Then
            K2 = Cursor.Position.Y - CursorPoint.Y
            K2 = K2 + Me.Height
            If K2 > 384 Then
                Me.Height = K2
                CursorPoint.Y = Cursor.Position.Y
            End If

        Else
            ' Within 7 pixels of the control's right or bottom edge the cursor switches to
            ' SizeAll, saving the previous cursor to restore once the pointer moves away.
            If sender.PointToClient(Cursor.Position).X + 7 > sender.Width Then
                If Me.Cursor <> Cursors.SizeAll Then
                    OldCursor = Me.Cursor
                    Me.Cursor = Cursors.SizeAll
                End If
            ElseIf sender.PointToClient(Cursor.Position).y + 7 > sender.Height Then
                If Me.Cursor <> Cursors.SizeAll Then
                    OldCursor = Me.Cursor
                    Me.Cursor = Cursors.SizeAll
                End If
            ElseIf (Me.Cursor = Cursors.SizeAll) Or (Me.Cursor = Cursors.SizeWE) Or (Me.Cursor = Cursors.SizeNS) Then
                Me.Cursor = OldCursor
            End If
        End If
    End Sub
    Private Sub RichTextBox_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox_math1.MouseDown, RichTextBox_express.MouseDown
        '鼠标按下
        If Me.Cursor = Cursors.SizeAll Then
            ' A press while SizeAll is showing picks the resize direction: right edge gives width
            ' resizing, otherwise height, recording the start position for the delta in MouseMove.
            If sender.PointToClient(Cursor.Position).X + 7 > sender.Width Then
                CursorPoint.X = Cursor.Position.X
                Me.Cursor = Cursors.SizeWE
            Else
                CursorPoint.Y = Cursor.Position.Y
                Me.Cursor = Cursors.SizeNS
            End If
        End If
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            MouseLeftDown = True
            MouseLocation = Cursor.Position
            MeLocation.X = Me.Left
            MeLocation.Y = Me.Top
            ' With Ctrl held, the current cursor is saved in MoveCursor so MouseUp can restore it
            ' after the move.
            If CtrlDown Then
                MoveCursor = Me.Cursor
                Me.Cursor = Cursors.SizeAll
            End If
        Else
            ' Any other button ends a move in progress and restores the saved cursor.
            If CtrlDown And MouseLeftDown Then
                Me.Cursor = MoveCursor
            End If
            MouseLeftDown = False
        End If

    End Sub
    Private Sub RichTextBox_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBox_math1.MouseUp, RichTextBox_express.MouseUp
        ' Ending a resize returns to SizeAll, so a further press at the edge can start another
        ' resize.
        If MouseLeftDown And CtrlDown Then
            Me.Cursor = MoveCursor
        ElseIf (Me.Cursor = Cursors.SizeNS) Or (Me.Cursor = Cursors.SizeWE) Then
            Me.Cursor = Cursors.SizeAll
        End If
        MouseLeftDown = False
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        '脚本说明
        If FormProgram.Visible = True Then
            FormProgram.TopMost = Me.TopMost
            FormProgram.TopLevel = True
            If FormProgram.WindowState = FormWindowState.Minimized Then
                FormProgram.WindowState = FormWindowState.Normal
            End If
        End If
        FormProgram.Show()
    End Sub

End Class
