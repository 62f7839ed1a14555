' Runs the numeric commands for special integrals, Beta, Gamma, interpolation, big-number
' functions and matrix indexing, plus switching a MATLAB link. Each matrix routine resolves its
' string arguments either to a named matrix in the shared Math1 table through GetMathIndex (-1
' means not found) or to a literal parsed with CDbl. It widens a scalar to the other argument's
' shape, applies a Run_Function routine element by element, then stores the result in the slot
' returned by MathIndex and shows it with 显示矩阵. Math1(i).m holds the row count, and the column
' count is derived as element count \ m. Big-number results are strings written to SymsMath(1, …)
' and shown with DispSyms. Errors go to DispContant and exit before anything is stored.
Imports System.Text
Imports System.Security
Imports System.Drawing.Drawing2D

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '本软件所在的目录

    Private Sub SinIntOrCosInt(ByVal a As String, ByVal b As String, ByVal name_ As String, ByVal IsType As Integer)
        '计算正弦、余弦和指数函数积分
        Dim IndexMath As Integer, I1 As Integer, J1 As Integer, K1 As Integer, L1 As Integer, a1#
        ' A2 and A3 start as 1x1 arrays, so a literal can be written to element (0,0) without a
        ' ReDim.
        Dim IndexMath2 As Integer, A2(,) As Double = New Double(0, 0) {}, A3(,) As Double = New Double(0, 0) {}, B3(,) As Double
        IndexMath = GetMathIndex(a)
        IndexMath2 = GetMathIndex(b)
        ' When a is not a matrix name it must parse as a number, and it is treated as one row.
        If IndexMath = -1 Then
            Try
                A2(0, 0) = CDbl(a)
            Catch oo As Exception
                DispContant("第1个参数有误")
                Exit Sub
            End Try
            J1 = 1
        Else
            J1 = Math1(IndexMath).m
            A2 = Math1(IndexMath).K1
        End If
        ' When b names a matrix and a holds one value (a literal or a 1x1 matrix), that value is
        ' copied into every cell of b's shape.
        If IndexMath2 <> -1 Then
            A3 = Math1(IndexMath2).K1
            If A2.Length = 1 Then
                a1 = A2(0, 0)
                J1 = Math1(IndexMath2).m
                ' K1 becomes the last column index. For example, if b is 2x3 then Length 6 \ m 2 -
                ' 1 = 2, J1 becomes 1, and A2 is resized to (1,2).
                K1 = A3.Length \ J1 - 1
                J1 = J1 - 1
                ReDim A2(J1, K1)
                For I1 = 0 To J1
                    For L1 = 0 To K1
                        A2(I1, L1) = a1
                    Next
                Next
            Else
                ' Both matrices need the same row count and element count. Or evaluates both
                ' sides.
                If J1 <> Math1(IndexMath2).m Or A3.Length <> A2.Length Then
                    DispContant("第1、2个参数维数不对应")
                    Exit Sub
                End If
                K1 = A2.Length \ J1 - 1
                J1 = J1 - 1
            End If
        Else
            ' When b is not a matrix, A3 takes a's shape and is filled with b's value, or with 0
            ' when b is Nothing.
            K1 = A2.Length \ J1 - 1
            J1 = J1 - 1
            ReDim A3(J1, K1)
            If b Is Nothing Then
                a1 = 0
            Else
                Try
                    a1 = CDbl(b)
                Catch oo As Exception
                    DispContant("第2个参数有误")
                    Exit Sub
                End Try
            End If
            For I1 = 0 To J1
                For L1 = 0 To K1
                    A3(I1, L1) = a1
                Next
            Next
        End If
        ReDim B3(J1, K1)
        ' IsType picks SinInt (1), CosInt (2) or ExpInt (3), each applied to the pair A2(i,j),
        ' A3(i,j).
        If IsType = 1 Then
            For I1 = 0 To J1
                For L1 = 0 To K1
                    B3(I1, L1) = Run_Function.SinInt(A2(I1, L1), A3(I1, L1))
                Next
            Next
        ElseIf IsType = 2 Then
            For I1 = 0 To J1
                For L1 = 0 To K1
                    B3(I1, L1) = Run_Function.CosInt(A2(I1, L1), A3(I1, L1))
                Next
            Next
        ElseIf IsType = 3 Then
            For I1 = 0 To J1
                For L1 = 0 To K1
                    B3(I1, L1) = Run_Function.ExpInt(A2(I1, L1), A3(I1, L1))
                Next
            Next
        End If
        I1 = MathIndex(name_)
        ' J1 is turned back from the last row index into a row count before it is stored as m.
        J1 = J1 + 1
        Math1(I1).m = J1
        Math1(I1).K1 = B3
        显示矩阵(B3, J1, I1)
    End Sub

    Private Sub Beta(ByVal x_ As String, ByVal y_ As String, ByVal name_ As String)
        ' x1 and x2 hold each argument flattened row by row, and m2 and m1 hold the row counts,
        ' which default to 1 for a literal.
        Dim a1(,) As Double = New Double(0, 0) {}, x1() As Double = New Double(0) {}, x(,) As Double, x2() As Double = New Double(0) {}, m2 As Integer = 1, m1 As Integer = 1, Index2 As Integer, OK1 As Boolean, N1 As Integer
        Dim I1 As Integer, J1 As Integer, IsType1 As Integer, IndexMath1 As Integer
        J1 = GetMathIndex(x_)
        If J1 <> -1 Then
            ' The loop below reads a1 row by row, so element (r,c) lands at x1(r*cols+c).
            Math1(J1).GetK(a1)
            m2 = Math1(J1).m
            I1 = a1.Length - 1
            ReDim x1(I1)
            I1 = 0
            For Index2 = 0 To m2 - 1
                For IndexMath1 = 0 To a1.Length \ m2 - 1
                    x1(I1) = a1(Index2, IndexMath1)
                    I1 = I1 + 1
                Next
            Next
        Else
            Try
                x1(0) = CDbl(x_)
            Catch oo As Exception
                DispContant("错误的参数:" & x_)
                Exit Sub
            End Try
            m2 = 1
        End If
        IsType1 = GetMathIndex(y_)
        If IsType1 <> -1 Then
            Math1(IsType1).GetK(a1)
            m1 = Math1(IsType1).m
            I1 = a1.Length - 1
            ReDim x2(I1)
            I1 = 0
            For Index2 = 0 To m1 - 1
                For IndexMath1 = 0 To a1.Length \ m1 - 1
                    x2(I1) = a1(Index2, IndexMath1)
                    I1 = I1 + 1
                Next
            Next
        Else
            Try
                x2(0) = CDbl(y_)
            Catch oo As Exception
                DispContant("错误的参数:" & y_)
                Exit Sub
            End Try
            m1 = 1
        End If
        ' A literal x_ paired with a matrix y_ is grown to y's length by ReDim Preserve, which
        ' keeps x1(0) to copy into every cell. m2 takes y's row count.
        If J1 = -1 Then
            If IsType1 <> -1 Then
                I1 = x2.Length - 1
                ReDim Preserve x1(I1)
                m2 = m1
                For J1 = 0 To I1
                    x1(J1) = x1(0)
                Next
            End If
        Else
            ' A literal y_ paired with a matrix x_ is grown to x's length in the same way.
            If IsType1 = -1 Then
                I1 = x1.Length - 1
                ReDim Preserve x2(I1)
                For J1 = 0 To I1
                    x2(J1) = x2(0)
                Next
            Else
                ' Two matrices must agree in element count and row count.
                If x1.Length <> x2.Length Or m2 <> m1 Then
                    DispContant("矩阵" & x_ & "与矩阵" & y_ & "维数不一致")
                    Exit Sub
                End If
            End If
        End If
        ' The row count m2 comes from x_, or from y_ when x_ is a scalar.
        m1 = x1.Length \ m2 - 1
        ' m2 and m1 are now the last row and column indexes. For a 2x3 input: m1 = 6 \ 2 - 1 = 2,
        ' m2 = 1.
        m2 = m2 - 1
        I1 = 0
        ReDim a1(m2, m1)
        For J1 = 0 To m2
            For IsType1 = 0 To m1
                ' I1 walks the flattened arrays in the same row-major order used to build them. An
                ' OK1 of False stops the whole command, and no partial result is stored.
                a1(J1, IsType1) = Run_Function.Beta(x1(I1), x2(I1), OK1)
                If OK1 = False Then
                    DispContant("执行到数据" & x1(I1).ToString & "与" & x2(I1).ToString & "出错")
                    Exit Sub
                End If
                I1 = I1 + 1
            Next
        Next
        ' The result goes to the slot named name_, with its row count restored.
        J1 = MathIndex(name_)
        m2 = m2 + 1
        Math1(J1).m = m2
        Math1(J1).SetK(a1)
        显示矩阵(a1, m2, J1)
    End Sub

    Private Sub Gamma(ByVal f As String, ByVal name_ As String)
        Dim IndexMath As Integer, OK1 As Boolean, IsType As Integer
        Dim A2(,) As Double = New Double(0, 0) {}, A4 As Integer, A3 As Integer
        IndexMath = GetMathIndex(f)
        ' A matrix argument gives A3 as the last row index and A4 as the last column index. A
        ' literal becomes a single cell (0,0).
        If IndexMath <> -1 Then
            Math1(IndexMath).GetK(A2)
            A3 = Math1(IndexMath).m
            A4 = A2.Length \ A3 - 1
            A3 = A3 - 1
        Else
            Try
                A2(0, 0) = CDbl(f)
                A3 = 0
                A4 = 0
            Catch oo As Exception
                DispContant("错误的变量:" & f)
                Exit Sub
            End Try
        End If
        For IndexMath = 0 To A3
            For IsType = 0 To A4
                ' Each Gamma value is written back into A2 over its input. A failure on any
                ' element aborts the command without storing.
                A2(IndexMath, IsType) = Run_Function.Gamma(A2(IndexMath, IsType), OK1)
                If OK1 = False Then
                    DispContant("错误的变量:" & f)
                    Exit Sub
                End If
            Next
        Next
        IndexMath = MathIndex(name_)
        ' The stored m is the row count, so A3 + 1.
        Math1(IndexMath).m = A3 + 1
        Math1(IndexMath).SetK(A2)
        显示矩阵(A2, A3 + 1, IndexMath)
    End Sub

    Private Sub MatlabONorOFF(ByVal comment As String)
        Dim IndexMath As Integer, Index2 As Integer, Index3 As Integer, Index4 As Integer, IsType1 As Integer
        Dim A2(,) As Double
        ' comment is both the command argument and, afterwards, the message shown by DispContant.
        If comment = "on" Then
            If Matlab Is Nothing Then
                Matlab = CreateObject("Matlab.Application")  '创建Matlab自动化服务器
                If Matlab Is Nothing Then
                    comment = "启动失败:Matlab请仔细检查你电脑上是否已经安装Matlab或者安装的Matlab是否已经在系统注册."
                Else
                    Matlab.MinimizeCommandWindow()  '最小化Matlab命令窗口
                    Matlab.Visible = False '使Matlab窗口不可见
                    ' Builds one script of "format long;" followed by one assignment per matrix.
                    ' For a 2x2 matrix A with 1,2,3,4 the assignment is "A=[1 2 ;3 4 ];". Matrices
                    ' are visited from the last slot to the first.
                    comment = "format long;"
                    IndexMath = Math1.Length
                    ReDim A2(0, 0)
                    While IndexMath > 0
                        IndexMath = IndexMath - 1
                        comment = comment & vbCrLf & Math1(IndexMath).Name & "=["
                        IsType1 = Math1(IndexMath).m
                        Math1(IndexMath).GetK(A2)
                        ' Index3 is the last column index, from element count \ row count.
                        Index3 = A2.Length \ IsType1 - 1
                        IsType1 = IsType1 - 1
                        For Index4 = 0 To IsType1
                            For Index2 = 0 To Index3
                                comment = comment & A2(Index4, Index2).ToString & " "
                            Next
                            ' The row separator ";" goes only between rows, not after the last
                            ' one.
                            If Index4 < IsType1 Then comment = comment & ";"
                        Next
                        comment = comment & "];"
                    End While
                    ' All assignments go in a single Execute call, so the MATLAB workspace
                    ' receives every current matrix at once.
                    Matlab.Execute(comment)
                    comment = "Matlab已经开启"
                End If
            Else
                comment = "Matlab已经开启"
            End If
        ElseIf comment = "off" Then
            ' Quitting and clearing the reference makes the next "on" start a new server and send
            ' the matrices again.
            If Matlab IsNot Nothing Then
                Matlab.Quit()
                Matlab = Nothing
            End If
            comment = "Matlab调用已经关闭"
        Else
            comment = "Matlab命令只接受参数为:on或者off的参数"
        End If
        DispContant(comment)
    End Sub

    ''' <summary>
    ''' x and y must be named matrices of the same shape, and z may be a matrix or a literal. Type1
    ''' picks the method: 1 Lagrange, 2 piecewise, 3 Bezier, 4 Hermite, 5 code generation.
    ''' </summary>
    Private Sub LagrangeInterp(ByVal x As String, ByVal y As String, ByVal z As String, ByVal n0 As String, ByRef Type1 As Integer, ByRef name_ As String)
        Dim Index1 As Integer, A1(,) As Double, Index2 As Integer, A2(,) As Double = New Double(0, 0) {}, Index3 As Integer, A3(,) As Double = New Double(0, 0) {}, Index4 As Integer, A4(,) As Double = New Double(0, 0) {}
        Index1 = GetMathIndex(x)
        If Index1 = -1 Then
            DispContant("无法识别的矩阵变量:" & x)
            Exit Sub
        End If
        Math1(Index1).GetK(A2)
        Index2 = Math1(Index1).m
        Index1 = GetMathIndex(y)
        If Index1 = -1 Then
            DispContant("无法识别的矩阵变量:" & y)
            Exit Sub
        End If
        Math1(Index1).GetK(A3)
        Index3 = Math1(Index1).m

        Index1 = GetMathIndex(z)
        If Index1 = -1 Then
            Try
                A4(0, 0) = CDbl(z)
                Index4 = 1
            Catch oo As Exception
                DispContant("非矩阵和非数字变量:" & z)
                Exit Sub
            End Try
        Else
            Math1(Index1).GetK(A4)
            Index4 = Math1(Index1).m
        End If
        Dim xx_ As Integer
        ' xx_ takes the integer from n0 and is passed to the piecewise and code-generation
        ' routines.
        Try
            xx_ = CInt(n0)
            If CDbl(n0) < 1 Then n0 = 2
        Catch oo As Exception
            n0 = 2
        End Try
        ' The row counts and element counts of x and y must match before any method runs.
        If Index2 <> Index3 Or A2.Length <> A3.Length Then
            DispContant("前2个矩阵参数的维数不一致")
            Exit Sub
        End If
        ReDim A1(0, 0)
        If Type1 = 1 Then '本函数用于拉格朗日插值
            ' The routine returns the result's row count in Index4, and 0 signals failure. The
            ' Bezier branch follows the same convention.
            Index4 = Run_Function.Math_Matrix_LagrangeInterplation(A2, A3, Index2, Index3, A4, Index4, A1)
            If Index4 = 0 Then
                DispContant("插值失败<请仔细检查矩阵维数是否对应和矩阵数据必须不小于2个")
                Exit Sub
            End If
        ElseIf Type1 = 2 Then
            Index4 = Run_Function.Math_Matrix_PiecewiseInterpolation(A2, A3, Index2, A4, Index4, A1, 0.0000000001, xx_)
        ElseIf Type1 = 3 Then
            Index4 = Run_Function.Math_Matrix_BezierInterpolation(A2, A3, Index2, A4, Index4, A1, 0.0000000001)
            If Index4 = 0 Then
                DispContant("插值失败<请仔细检查你提供的插值数据是否有意义>")
                Exit Sub
            End If
        ElseIf Type1 = 4 Then
            ' Hermite returns the matrix itself, with Nothing as failure. Index4 keeps z's row
            ' count, which is later stored as the result's row count.
            A1 = Run_Function.Math_Matrix_HermiteInterpolation(A2, A3, Index2, A4, Index4)
            If A1 Is Nothing Then
                DispContant("插值失败<请仔细检查你提供的插值数据是否有意义>")
                Exit Sub
            End If
        ElseIf Type1 = 5 Then
            '插值函数[外推]生成代码
            Dim A0_ As String = Run_Function.Math_Matrix_InterpolationFunctionCode(A2, A3, Index2, 0.0000000001, xx_)
            ' Type 5 writes generated source text to a user-chosen file, named by default after
            ' the current year, month and day. It records the path in SymsMath and returns without
            ' storing a matrix.
            Dim S1 As New SaveFileDialog()
            S1.Filter = "*.vb|*.vb|*.txt|*.txt"
            S1.FileName = Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString
            If S1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
            Index1 = SymIndex(name_)
            SymsMath(1, Index1) = S1.FileName
            My.Computer.FileSystem.WriteAllText(S1.FileName, A0_, False)
            DispSyms(Index1)
            Exit Sub
        End If
        ' Types 1–4 fall through to here and store A1 with Index4 rows under name_.
        Index1 = MathIndex(name_)
        Math1(Index1).m = Index4
        Math1(Index1).SetK(A1)
        显示矩阵(A1, Index4, Index1)
    End Sub

    ''' <summary>
    ''' comment1 and comment2 are numbers held as strings. np is an integer argument and IsTyp a
    ''' dispatch code.
    ''' </summary>
    Private Sub BigNumberFunction(ByVal comment1 As String, ByVal comment2 As String, ByVal np As String, ByVal IsTyp As Integer, ByVal name_ As String)
        Dim Index As Integer
        ' GetSymMatrix resolves symbol references in both operands before use.
        comment1 = GetSymMatrix(comment1) '分离符号矩阵
        comment2 = GetSymMatrix(comment2)
        ' np may name a matrix, whose element (0,0) is truncated to an integer, or be an integer
        ' literal. An empty np defaults to 100 only for IsTyp 21.
        Index = GetMathIndex(np)
        If Index > -1 Then
            Dim A1(0, 0) As Double
            Math1(Index).GetK(A1)
            Index = CInt(A1(0, 0))
        Else
            Try
                Index = CInt(np)
            Catch oo As Exception
                If IsTyp = 21 And np = "" Then
                    Index = 100
                Else
                    DispContant("错误的数据:" & np)
                    Exit Sub
                End If
            End Try
        End If
        ' Codes below 9 go straight to BigNumberRun as its operation code. Codes 9–14 are shifted
        ' to 1–6 for Cov_2_10_16, for example 10 → 2. Any code matched by no branch reaches the
        ' final Else shifted by 15, for example 16 → 1.
        If IsTyp < 9 Then
            comment1 = Run_Function.BigNumberRun(comment1, comment2, Index, IsTyp)
        ElseIf IsTyp < 15 Then
            IsTyp = IsTyp - 8 '标志2进制转换为10进制
            comment1 = Run_Function.Cov_2_10_16(comment1, Index, IsTyp)
        ElseIf IsTyp = 20 Then
            '求大数的精确整数平方根BigNumberSquareRoot
            comment1 = NumberRoot(comment1)
        ElseIf IsTyp = 21 Then
            comment1 = BgRand(Index)
        ElseIf IsTyp = 30 Then
            comment1 = Run_Function.BigNumberArctan(comment1)
        ElseIf IsTyp = 31 Then
            comment1 = Run_Function.BigNumberArccot(comment1)
        ElseIf IsTyp = 32 Then
            comment1 = Run_Function.BigNumberArcsin(comment1)
        ElseIf IsTyp = 33 Then
            comment1 = Run_Function.BigNumberArccos(comment1)
        ElseIf IsTyp = 40 Then
            comment1 = Run_Function.BigNumberLog(comment1)
        ElseIf IsTyp = 41 Then
            ' IsTyp 41 combines the BigNumberLog result with MyLog10 through BigNumberRun
            ' operation 4 at 300. MyLog10 is read from MyLog10.sym in the application directory
            ' only while the cached value is empty.
            comment1 = Run_Function.BigNumberLog(comment1)
            If comment1 <> "" Then
                If Run_Function.MyLog10 = "" Then
                    Dim LogFile As String = Me.ApplicationDirectoryName & "MyLog10.sym"
                    If My.Computer.FileSystem.FileExists(LogFile) Then
                        Run_Function.MyLog10 = My.Computer.FileSystem.ReadAllText(LogFile, Encoding.Default)
                        comment1 = Run_Function.BigNumberRun(comment1, Run_Function.MyLog10, 300, 4)
                    Else
                        DispContant("MyLog10.sym文件丢失")
                        comment1 = ""
                    End If
                Else
                    comment1 = Run_Function.BigNumberRun(comment1, Run_Function.MyLog10, 300, 4)
                End If
            End If
        ElseIf IsTyp = 34 Then
            '大数连乘BigNumberContinueMul
            Dim Index1 As Long
            Try
                ' The second operand must parse as a Long, and np must not be negative.
                Index1 = CLng(comment2)
            Catch oo As Exception
                DispContant("第二个参数必须是一个整数，而[" + comment2 + "]数据有误")
                Exit Sub
            End Try
            If Index < 0 Then
                DispContant("第三个参数必须是一个不小于0整数，而[" + np + "]数据有误")
                Exit Sub
            End If
            comment1 = Run_Function.BigNumberContinueMul(comment1, Index1, Index)
        ElseIf IsTyp = 50 Then
            Dim Index1 As Long, Index2 As Long
            Try
                ' Both operands must be positive Longs. The smaller one is passed first, so 5 and
                ' 3 call Factorials_(3, 5).
                Index1 = CLng(comment1)
                If Index1 <= 0 Then
                    DispContant("第一个参数不能小于0:" & comment1)
                    Exit Sub
                End If
            Catch oo As Exception
                DispContant("第一个参数不能识别:" & comment1)
                Exit Sub
            End Try
            Try
                Index2 = CLng(comment2)
                If Index2 <= 0 Then
                    DispContant("第二个参数不能小于0:" & comment2)
                    Exit Sub
                End If
            Catch oo As Exception
                DispContant("第二个参数不能识别:" & comment2)
                Exit Sub
            End Try
            If Index1 < Index2 Then
                comment1 = Run_Function.Factorials_(Index1, Index2)
            Else
                comment1 = Run_Function.Factorials_(Index2, Index1)
            End If
        ElseIf IsTyp = 60 Then
            ' Codes 60–63 pass 1, 2, 4 and 8 to BigNumberHyperbolic, and codes 70–73 pass the same
            ' values negated.
            comment1 = Run_Function.BigNumberHyperbolic(comment1, 1)
        ElseIf IsTyp = 61 Then
            comment1 = Run_Function.BigNumberHyperbolic(comment1, 2)
        ElseIf IsTyp = 62 Then
            comment1 = Run_Function.BigNumberHyperbolic(comment1, 4)
        ElseIf IsTyp = 63 Then
            comment1 = Run_Function.BigNumberHyperbolic(comment1, 8)
        ElseIf IsTyp = 70 Then
            comment1 = Run_Function.BigNumberHyperbolic(comment1, -1)
        ElseIf IsTyp = 71 Then
            comment1 = Run_Function.BigNumberHyperbolic(comment1, -2)
        ElseIf IsTyp = 72 Then
            comment1 = Run_Function.BigNumberHyperbolic(comment1, -4)
        ElseIf IsTyp = 73 Then
            comment1 = Run_Function.BigNumberHyperbolic(comment1, -8)
        ElseIf IsTyp = 100 Then '大数指数函数运算BigNumberExp
            comment1 = Run_Function.BigNumberExp(comment1)
        ElseIf IsTyp = 101 Then
            comment1 = Run_Function.FactorialSpeed_(comment1, comment2)
        ElseIf IsTyp = 102 Then '求大数Gamma函数BigNumberGamma
            comment1 = Run_Function.BigNumberGamma(comment1)
        ElseIf IsTyp = 103 Then
            comment1 = Run_Function.BigNumberGetPi(Index)
        ElseIf IsTyp = 104 Then
            comment1 = Run_Function.BigNumberGetE(Index)
        ElseIf IsTyp = 520 Then
            comment1 = Run_Function.BigNumberToFraction(comment1)
        Else
            IsTyp = IsTyp - 15
            comment1 = Run_Function.BigNumberTriCal(comment1, IsTyp).ToString '大数三角函数统一运算
        End If
        ' An empty string is the failure signal from every routine above. Success is stored under
        ' Names(0) rather than name_.
        If comment1 = "" Then
            DispContant("数据有误.")
        Else
            Index = SymIndex(Names(0))
            SymsMath(1, Index) = comment1
            DispSyms(Index)
        End If
    End Sub


    ''' <summary>
    ''' Returns False only when comment is not a matrix name, so the caller can treat the text
    ''' another way. Every other outcome, including reported errors, returns True.
    ''' </summary>
    Private Function GetArryData(ByVal comment As String, ByVal data As String, ByVal name_ As String) As Boolean
        '对矩阵comment的所有数据取出,然后转换为矩阵name_的数据
        Dim I1 As Integer, Datas() As String, A1(,) As Double, I2 As Integer, J1 As Integer, I3 As Integer, I4 As Integer
        I1 = GetMathIndex(comment)
        If I1 = -1 Then Return False
        ' data is a 1-based index spec. "" copies the whole matrix, ",j" takes column j, "i" takes
        ' the i-th element counted row by row, "i," takes row i, and "i,j" takes one element.
        Datas = data.Split(CChar(","))
        ' More than one comma is rejected.
        If Datas.Length > 2 Then
            DispContant("矩阵变量:" & comment & "是二维变量.")
            Return True
        End If
        ReDim A1(0, 0)
        Math1(I1).GetK(A1)
        I2 = Math1(I1).m
        If Datas(0) = "" Then
            If Datas.Length = 1 Then '只返回列数据
                I1 = MathIndex(name_)
                Math1(I1).K1 = A1
                ' The whole matrix is copied, with m set to its row count.
                Math1(I1).m = A1.GetLength(0) '行数即为列数据
                显示矩阵(A1, A1.GetLength(0), I1)
                Return True
            Else
                Datas(1) = GetSymMatrix(Datas(1))
                '返回列整体数据
                Try
                    J1 = CInt(Datas(1))
                Catch oo As Exception
                    DispContant("错误的数字索引:" + Datas(1))
                    Return True
                End Try
                ' The column count is element count \ row count, and j must lie in 1 through that
                ' count.
                If J1 < 1 Or J1 > A1.Length \ A1.GetLength(0) Then
                    DispContant("列索引超出范围")
                    Return True
                End If
                I2 = A1.GetLength(0) '行数
                I4 = MathIndex(name_)
                Math1(I4).m = I2
                ' The target is resized to a rows×1 column vector before the column is copied.
                ReDim Math1(I4).K1(I2 - 1, 0)
                J1 = J1 - 1
                For I1 = 0 To I2 - 1
                    Math1(I4).K1(I1, 0) = A1(I1, J1)
                Next
                显示矩阵(Math1(I4).K1, I2, I4)
                Return True
            End If
        End If
        Datas(0) = GetSymMatrix(Datas(0))
        Try
            I1 = CInt(Datas(0))
        Catch oo As Exception
            DispContant("错误的数字索引:" + Datas(0))
            Return True
        End Try
        If Datas.Length = 1 Then '对于矩阵中的数据
            ' A linear index must lie in 1 through the element count.
            If I1 < 1 Or I1 > A1.Length Then
                DispContant("索引范围有误")
                Return True
            End If
            I2 = A1.GetLength(0) '行数
            I3 = A1.Length \ I2
            ' The / operator gives a Double that is rounded on assignment to an Integer, and the
            ' next line corrects a round-up. With 3 columns and index 5, 5/3 rounds to 2, 6 > 5
            ' gives row 1, and column is 5 Mod 3 - 1 = 1, so the element is (1,1).
            J1 = I1 / I3
            If J1 * I3 > I1 Then J1 = J1 - 1
            ' An exact multiple is the last element of a row. Index 6 with 3 columns gives row 1,
            ' column 2.
            If J1 * I3 = I1 Then
                J1 = J1 - 1
                I1 = I3 - 1
            Else
                I1 = (I1 Mod I3) - 1
            End If
            ' Single-element results are written into cell (0,0) of the Names(0) slot with m = 1.
            I4 = MathIndex(Names(0))
            Math1(I4).m = 1
            Math1(I4).K1(0, 0) = A1(J1, I1)
            显示矩阵(Math1(I4).K1, 1, I4)
            Return True
        ElseIf Datas(1) = "" Then '带有行整体数据
            I2 = A1.GetLength(0) '行数
            I3 = A1.Length \ I2
            If I1 < 1 Or I1 > I2 Then
                DispContant("索引有误")
                Return True
            End If
            I4 = MathIndex(Names(0))
            I3 = I3 - 1
            Math1(I4).m = 1
            ReDim Math1(I4).K1(0, I3)
            I1 = I1 - 1
            For J1 = 0 To I3
                Math1(I4).K1(0, J1) = A1(I1, J1)
            Next
            显示矩阵(Math1(I4).K1, 1, I4)
            Return True
        End If
        I2 = A1.GetLength(0) '行数
        I3 = A1.Length \ I2
        '确定行
        If I1 <= 0 Or I1 > I2 Then
            DispContant("索引有误")
            Return True
        End If
        Datas(1) = GetSymMatrix(Datas(1))
        Try
            J1 = CInt(Datas(1))
            If J1 <= 0 Or J1 > I3 Then
                DispContant("索引有误")
                Return True
            End If
        Catch oo As Exception
            DispContant("索引有误")
            Return True
        End Try
        I4 = MathIndex(Names(0))
        Math1(I4).m = 1
        Math1(I4).K1(0, 0) = A1(I1 - 1, J1 - 1)
        显示矩阵(Math1(I4).K1, 1, I4)
        Return True
    End Function

End Class
