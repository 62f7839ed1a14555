' Command handlers for sparse matrices, numeric derivatives, PCA, polygon tests, byte files and
' row or column slicing, working on the matrix variables held in Math1. A typical handler resolves
' its string arguments to Math1 slots with GetMathIndex, where -1 means not found, and reports bad
' input through DispContant. It then computes a result, stores it in the slot returned by
' MathIndex for the target name, setting m to the row count and K1 to the array, and passes it to
' 显示矩阵. Sparse data is a three-column table of rows (value, row, column) with 1-based indices. The
' derivative handlers fill a .sym template from the application directory, pass input values
' through a temporary file and read results from the file path that RunCode returns.
Option Strict Off
Option Explicit On
Imports System.Text
Imports System.IO.Ports
Imports System.Security.Cryptography
Imports System.IO
Imports System.Math
Imports System.Net.Mail
Imports System.Linq.Expressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' With Type_ 0, returns the transposed triplet table; with Type_ 1, expands the triplets into
    ''' a dense matrix. Any other Type_ returns without output or message.
    ''' </summary>
    Public Sub SparseT(ByRef A As String, ByRef Name_ As String, ByRef Type_ As Short)
        Dim A1, Index, i, j As Integer
        Dim AK1(,) As Double, AK2(,) As Double
        Dim M1 As Matrix
        A1 = GetMathIndex(A)
        If A1 = -1 Then
            DispContant("参数必须是矩阵变量")
            Exit Sub
        End If
        ' A triplet table must have exactly three entries per row, so the K1 length must equal
        ' three times m.
        If Math1(A1).m * 3 <> Math1(A1).K1.Length Then
            DispContant("参数必须是列数为3的矩阵变量")
            Exit Sub
        End If
        ' Transposing only swaps the row and column columns of each triplet, so (5,2,3) becomes
        ' (5,3,2); values and row order are unchanged.
        If Type_ = 0 Then
            M1 = Math1(A1)
            Index = M1.m - 1
            ReDim AK1(Index, 2)
            While Index >= 0
                AK1(Index, 0) = M1.K1(Index, 0)
                AK1(Index, 1) = M1.K1(Index, 2)
                AK1(Index, 2) = M1.K1(Index, 1)
                Index -= 1
            End While
            Index = MathIndex(Name_)
            Math1(Index).m = AK1.Length \ 3
            Math1(Index).K1 = AK1
            显示矩阵(AK1, Math1(Index).m, Index)
        ElseIf Type_ = 1 Then
            ' Two passes: the first finds the largest row and column index to size the dense
            ' array, the second writes the values.
            M1 = Math1(A1)
            Index = M1.m - 1
            Dim i1, j1 As Integer
            ' The maxima start at 1, so the dense result always has at least one row and one
            ' column.
            i1 = 1
            j1 = 1
            i = Index
            While Index >= 0
                ' Indices below 1 are rejected, and the message gives the 1-based position of the
                ' offending triplet.
                If M1.K1(Index, 1) < 1 Or M1.K1(Index, 2) < 1 Then
                    DispContant("第" & (Index + 1).ToString() & "个元素索引值小于1")
                    Exit Sub
                End If
                If M1.K1(Index, 1) > i1 Then i1 = CInt(M1.K1(Index, 1))
                If M1.K1(Index, 2) > j1 Then j1 = CInt(M1.K1(Index, 2))
                Index -= 1
            End While
            ' The maxima are 1-based sizes, so one is subtracted to get ReDim upper bounds.
            ' Triplets (5,2,3) and (7,1,1) give a 2x3 array with AK1(1,2)=5 and AK1(0,0)=7; every
            ' other cell stays 0.
            i1 -= 1
            j1 -= 1
            ReDim AK1(i1, j1)
            ' The triplets are walked from last to first, so when two triplets share a position,
            ' the one nearer the top of the table is written last and its value is kept.
            While i >= 0
                AK1(CInt(M1.K1(i, 1) - 1), CInt(M1.K1(i, 2)) - 1) = M1.K1(i, 0)
                i -= 1
            End While
            ' m is restored to the 1-based largest row index, which is the dense row count.
            i1 += 1
            Index = MathIndex(Name_)
            Math1(Index).m = i1
            Math1(Index).K1 = AK1
            显示矩阵(AK1, i1, Index)
        End If
    End Sub

    ''' <summary>
    ''' Multiplies a sparse triplet matrix A by a dense B. Type_ 0 and 1 take a single-column B and
    ''' use Mul or MulT; Type_ 2 and 3 take a single-row B and use Mul2 or MulT2.
    ''' </summary>
    Public Sub SparseMul(ByRef A As String, ByRef B As String, ByRef Name_ As String, ByRef Type_ As Short)
        Dim A1, B1, Index As Integer
        Dim M1 As Matrix
        A1 = GetMathIndex(A)
        If A1 = -1 Then
            DispContant("第1个参数必须是矩阵变量")
            Exit Sub
        End If
        If Math1(A1).m * 3 <> Math1(A1).K1.Length Then
            DispContant("第1个参数必须是列数为3的矩阵变量")
            Exit Sub
        End If
        Dim SM1 As ClassSparse = New ClassSparse
        Dim AK(,) As Double = New Double(0, 0) {}
        B1 = GetMathIndex(B)
        If B1 = -1 Then
            DispContant("第2个参数必须是矩阵变量")
            Exit Sub
        End If
        ' GetValue loads the triplet array into the ClassSparse instance, and only a return value
        ' of 1 is accepted before SM1's sizes are used below.
        If SM1.GetValue(Math1(A1).K1) <> 1 Then
            DispContant("第1个参数存储稀疏矩阵变量格式错误")
            Exit Sub
        End If
        If Type_ < 2 Then
            ' A single-column B has as many K1 elements as it has rows, so its m equals its K1
            ' length.
            If Math1(B1).m <> Math1(B1).K1.Length Then
                DispContant("第2个参数必须是列数为1的矩阵变量")
                Exit Sub
            End If
            If Type_ = 0 Then
                ' B is rejected whenever SM1.n is not strictly less than B's row count.
                If SM1.n >= Math1(B1).m Then
                    DispContant("第2个参数的行数不能小于第1个参数的列数")
                    Exit Sub
                End If
                AK = SM1.Mul(Math1(B1).K1)
            Else
                ' The transposed product compares SM1.m against B's row count instead.
                If SM1.m >= Math1(B1).m Then
                    DispContant("第2个参数的列数不能小于第1个参数的列数")
                    Exit Sub
                End If
                AK = SM1.MulT(Math1(B1).K1)
            End If
        Else
            ' The row-vector forms need B to have exactly one row, and their size checks compare
            ' against B's element count.
            If Math1(B1).m <> 1 Then
                DispContant("第2个参数必须是行数为1的矩阵变量")
                Exit Sub
            End If
            If Type_ = 2 Then
                If SM1.m >= Math1(B1).K1.Length Then
                    DispContant("第2个参数的列数不能小于第1个参数的行数")
                    Exit Sub
                End If
                AK = SM1.Mul2(Math1(B1).K1)
            Else
                If SM1.n >= Math1(B1).K1.Length Then
                    DispContant("第2个参数的列数不能小于第1个参数的列数")
                    Exit Sub
                End If
                AK = SM1.MulT2(Math1(B1).K1)
            End If
        End If

        ' The stored row count comes from the first dimension of whatever array the chosen
        ' multiply returned.
        Index = MathIndex(Name_)
        Math1(Index).m = AK.GetLength(0)
        Math1(Index).K1 = AK
        显示矩阵(AK, Math1(Index).m, Index)
    End Sub

    ''' <summary>
    ''' Builds a triplet table from a dense matrix, keeping only entries whose absolute value is
    ''' strictly greater than the threshold given in B.
    ''' </summary>
    Public Sub SparseCreate(ByRef A As String, ByRef B As String, ByRef Name_ As String)
        Dim M1 As Matrix
        Dim A1 As Integer
        Dim AK1(,) As Double = New Double(0, 0) {}
        Dim AK As Double
        A1 = GetMathIndex(A)
        If A1 = -1 Then
            DispContant("参数必须为矩阵变量")
            Exit Sub
        End If
        ' If B does not convert to a number, the threshold falls back to 0, so only nonzero
        ' entries are kept.
        B = GetSymMatrix(B)
        Try
            AK = CDbl(B)
        Catch ex As Exception
            AK = 0
        End Try
        M1 = Math1(A1)
        Dim i, j, m, n As Integer
        m = M1.m - 1
        n = M1.K1.Length \ M1.m - 1
        ' Index starts at -1, so after counting it is the last row index needed by ReDim. If
        ' nothing passes the threshold, the method stops before allocating.
        Dim Index As Integer = -1
        For i = 0 To m
            For j = 0 To n
                If Math.Abs(M1.K1(i, j)) > AK Then
                    Index += 1
                End If
            Next
        Next
        If Index = -1 Then
            DispContant("所有数据均为0")
            Exit Sub
        End If
        ' The second pass repeats the same test in row-major order and writes 1-based indices:
        ' [[0,3],[4,0]] with threshold 0 gives (3,1,2) and (4,2,1).
        ReDim AK1(Index, 2)
        Index = 0
        For i = 0 To m
            For j = 0 To n
                If Math.Abs(M1.K1(i, j)) > AK Then
                    AK1(Index, 0) = M1.K1(i, j)
                    AK1(Index, 1) = i + 1
                    AK1(Index, 2) = j + 1
                    Index += 1
                End If
            Next
        Next
        A1 = MathIndex(Name_)
        M1 = Math1(A1)
        ' Each triplet occupies three elements, so the triplet count is the total length divided
        ' by 3.
        M1.m = AK1.Length \ 3
        M1.K1 = AK1
        显示矩阵(AK1, M1.m, A1)
    End Sub

    ''' <summary>
    ''' Re-emits a triplet table in the order given by SM1's row lists after GetValue has loaded it.
    ''' </summary>
    Public Sub SparseSort(ByRef A As String, ByRef Name_ As String)
        Dim A1, Index As Integer
        Dim M1 As Matrix
        A1 = GetMathIndex(A)
        If A1 = -1 Then
            DispContant("参数必须是列数为3的矩阵变量")
            Exit Sub
        End If
        M1 = Math1(A1)
        Index = M1.m
        ' Index+Index+Index is the same three-columns-per-row check used by the other sparse
        ' handlers.
        If Index + Index + Index <> M1.K1.Length Then
            DispContant("参数必须是列数为3的矩阵变量")
            Exit Sub
        End If
        Dim SM1 As ClassSparse = New ClassSparse
        If SM1.GetValue(M1.K1) <> 1 Then
            DispContant("参数存储稀疏矩阵变量格式错误")
            Exit Sub
        End If
        Index -= 1
        ' The output array has as many rows as the input table.
        Dim AK(Index, 2) As Double
        Index = 0
        Dim Cow As ClassSparseMatrix
        ' For each row list from 0 to SM1.m, nodes are followed through Next_j, and Value is
        ' written together with the i and j fields plus one.
        For A1 = 0 To SM1.m
            Cow = SM1.Row(A1)
            While Cow IsNot Nothing
                AK(Index, 0) = Cow.Value
                AK(Index, 1) = Cow.i + 1
                AK(Index, 2) = Cow.j + 1
                Index += 1
                Cow = Cow.Next_j
            End While
        Next
        A1 = MathIndex(Name_)
        ' m is set to the number of nodes actually written, not to the allocated size.
        Math1(A1).m = Index
        Math1(A1).K1 = AK
        显示矩阵(AK, Index, A1)
    End Sub

    ''' <summary>
    ''' Works on a polygon given as a two-column matrix of at least three vertices. Type_ 0 stores
    ''' the 1x1 result of Math_Matrix_PolyIsOK; Type_ 1 stores the result of testing a two-column
    ''' point set.
    ''' </summary>
    Public Sub PolyPoint(ByRef PointPoly As String, ByRef PointS As String, ByRef Type_ As Short, ByRef Name_ As String)
        Dim A, B, Len_1, i, j, M1, J1 As Integer
        Dim AK1, AK2(,) As Double
        A = GetMathIndex(PointPoly)
        If A = -1 Then
GoExit:
            DispContant("参数:" & PointPoly & "必须为列为2且行数不能小于3的矩阵变量")
            Exit Sub
        End If
        ' A matrix passes only if m is at least 3 and K1 holds exactly two elements per row;
        ' otherwise control jumps to the same message as an unknown name.
        If Math1(A).m < 3 Or Math1(A).m + Math1(A).m <> Math1(A).K1.Length Then GoTo GoExit

        Dim AK(,) As Double = New Double(0, 0) {}
        If Type_ = 0 Then
            AK(0, 0) = Run_Function.Math_Matrix_PolyIsOK(Math1(A).K1)
        ElseIf Type_ = 1 Then
            B = GetMathIndex(PointS)
            If B = -1 Then
GoExit1:
                DispContant("参数:" & PointS & "必须为列为2的矩阵变量")
                Exit Sub
            End If
            If Math1(B).m + Math1(B).m <> Math1(B).K1.Length Then GoTo GoExit1
            AK = Run_Function.Math_Matrix_PointIsInPoly(Math1(A).K1, Math1(B).K1)
            ' A Nothing result means Math_Matrix_PointIsInPoly could not use the vertices as a
            ' polygon.
            If AK Is Nothing Then
                DispContant("输入的第1个参数无法构成多边形")
                Exit Sub
            End If
        End If
        Len_1 = MathIndex(Name_)
        ' m is set to AK's total element count, so a 1x1 result gets m = 1.
        A = AK.Length
        Math1(Len_1).m = A
        Math1(Len_1).K1 = AK
        显示矩阵(AK, A, Len_1)
    End Sub

    ''' <summary>
    ''' Computes first-order derivative values of f0 at x0 by running DiffFirstOrder.sym with the
    ''' step, tolerance and iteration count filled in. One or two result matrices are written under
    ''' the names in Names.
    ''' </summary>
    Public Sub DiffFirstOrder(ByVal f0 As String, ByVal x0 As String, ByVal h0 As String, ByVal error0 As String, ByVal m0 As String, ByRef name_ As String)
        Dim i, j, B, k, m, Len_ As Integer
        Dim L1 As System.Exception
        Dim PhFile, FunStr, InputFile As String
        Dim KH, Error1, KX As Double
        Dim Row, Cow As Integer
        Dim M1 As Matrix
        Dim L2() As String
        Dim L3() As String
        PhFile = ApplicationDirectoryName & "DiffFirstOrder.sym"
        If My.Computer.FileSystem.FileExists(PhFile) = False Then
            DispContant("文件丢失:" & PhFile)
            Exit Sub
        End If
        '给出表达式
        FunStr = SymFunction(f0, Nothing, "x")
        '判断第3、4、5个参数是否为表达式
        h0 = GetSymMatrix(h0)
        error0 = GetSymMatrix(error0)
        m0 = GetSymMatrix(m0)
        '赋值m
        Try
            ' m, the tolerance and the step are all taken as absolute values. A value that cannot
            ' be converted stops the command with a message naming that argument.
            m = Abs(CInt(m0))
        Catch ex As Exception
            DispContant("第5个参数有误")
            Exit Sub
        End Try
        '赋值Error
        Try
            Error1 = Abs(CDbl(error0))
        Catch ex As Exception
            DispContant("第4个参数有误")
            Exit Sub
        End Try
        '赋值h
        Try
            KH = Abs(CDbl(h0))
        Catch ex As Exception
            DispContant("第3个参数有误")
            Exit Sub
        End Try
        '设置Ph文件
        InputFile = Run_Function.GetTempFilePath()
        ' A matrix x0 is written row-major as comma-terminated values. When x0 is a plain number,
        ' Row and Cow keep their default 0, so the outputs are 1x1.
        B = Me.GetMathIndex(x0)
        If B <> -1 Then
            Row = Math1(B).m
            Cow = Math1(B).K1.Length \ Row - 1
            Row = Row - 1
            j = 0
            Dim Str__ As String = ""
            For i = 0 To Row
                For k = 0 To Cow
                    Str__ &= Math1(B).K1(i, k).ToString() & ","
                    j += 1
                    ' j reaches 513 before a flush, so the text is appended to the temporary file
                    ' in batches of 513 values instead of as one large string.
                    If j > 512 Then
                        j = 0
                        File.AppendAllText(InputFile, Str__, System.Text.Encoding.UTF8)
                        Str__ = ""
                    End If
                Next
            Next
            File.AppendAllText(InputFile, Str__, System.Text.Encoding.UTF8)
        Else
            x0 = GetSymMatrix(x0)
            Try
                KX = CDbl(x0)
            Catch ex As Exception
                DispContant("第2个参数有误")
                Exit Sub
            End Try
            My.Computer.FileSystem.WriteAllText(InputFile, KX.ToString() & ",", False, System.Text.Encoding.UTF8)
        End If

        ' Placeholders are replaced with case-insensitive patterns; @ph receives the temporary
        ' input file path that the script reads.
        PhFile = My.Computer.FileSystem.ReadAllText(PhFile, System.Text.Encoding.UTF8)
        PhFile = RegReplace(PhFile, "(?i)@h", KH.ToString())
        PhFile = RegReplace(PhFile, "(?i)@m", m.ToString())
        PhFile = RegReplace(PhFile, "(?i)@Error", Error1.ToString())
        PhFile = RegReplace(PhFile, "(?i)@ph", InputFile)
        PhFile = RegReplace(PhFile, "(?i)@f", f0)
        Dim TempFile As String = InputFile
        ' RunCode returns the path of a result file, or an empty string on failure. The input file
        ' is deleted in either case.
        InputFile = RunCode(PhFile & vbCrLf & FunStr, False)
        File.Delete(TempFile)
        If InputFile = "" Then
            DispContant("执行出错,请检查输入参数是否有误,")
            Exit Sub
        End If
        PhFile = My.Computer.FileSystem.ReadAllText(InputFile, System.Text.Encoding.UTF8)
        ' Results are separated by semicolons, one group per output name, and each group holds
        ' (Row+1)*(Cow+1) comma-separated values in row-major order.
        L2 = PhFile.Split(";"c)
        ReDim L3(0)
        ' At most two output names are filled, even if Names holds more.
        m = Names.Length - 1
        If m > 1 Then m = 1
        For j = 0 To m
            B = MathIndex(Names(j))
            M1 = Math1(B)
            M1.m = Row + 1
            ReDim M1.K1(Row, Cow)
            L3 = L2(j).Split(","c)
            k = 0
            For i = 0 To Row
                For m = 0 To Cow
                    M1.K1(i, m) = CDbl(L3(k))
                    k += 1
                Next
            Next
            显示矩阵(M1.K1, M1.m, B)
        Next
        My.Computer.FileSystem.DeleteFile(InputFile)
    End Sub

    ''' <summary>
    ''' Runs DiffFirstOrder2.sym when Type_ is 1 or DiffSecondOrder.sym when Type_ is 2, evaluating
    ''' f at x_value with the variable renamed to x.
    ''' </summary>
    Public Sub DiffOrder(ByRef f As String, ByRef x_value As String, ByRef n_Max0 As String, ByRef Error0 As String, ByRef x_name As String, ByRef h0 As String, ByRef name_ As String, ByRef Type_ As Short)
        Dim m1, n, m, k, Row, Cow, L4, L5, Len_ As Integer
        Dim PhFile, FunStr, InputFile As String
        Dim Error1, KK As Double
        Dim L1 As System.Exception
        Dim M2 As Matrix
        Dim L2() As String
        If Type_ = 1 Then
            PhFile = ApplicationDirectoryName & "DiffFirstOrder2.sym"
        ElseIf Type_ = 2 Then
            PhFile = ApplicationDirectoryName & "DiffSecondOrder.sym"
        End If
        If My.Computer.FileSystem.FileExists(PhFile) = False Then
            DispContant("文件丢失:" & PhFile)
            Exit Sub
        End If
        Dim AK(,) As Double = New Double(0, 0) {}
        '把变量替换
        n = GetSymIndex(x_name)
        ' If x_name is a symbolic variable, its stored text replaces the name before the
        ' expression is built.
        If n <> -1 Then x_name = SymsMath(1, n)
        n_Max0 = GetSymMatrix(n_Max0)
        Try
            ' If a value does not convert, a default is used instead of an error: 20 iterations, a
            ' tolerance of 1e-16 and a step of 0.16. A step that converts to 0 is also replaced by
            ' 0.16.
            m = Abs(CInt(n_Max0))
        Catch ex As Exception
            m = 20 '最大递推次数默认20
        End Try
        Error0 = GetSymMatrix(Error0)
        Try
            Error1 = Abs(CDbl(Error0))
        Catch ex As Exception
            Error1 = 0.0000000000000001 '默认1的负16次方作为误差
        End Try
        h0 = GetSymMatrix(h0)
        Try
            KK = Abs(CDbl(h0))
            If KK = 0 Then KK = 0.16
        Catch ex As Exception
            KK = 0.16
        End Try
        '把表达式变量换成x

        FunStr = SymFunction(f, Nothing, x_name)
        ' The template expects the variable x, so whole-word occurrences of another name are
        ' rewritten. For example, t*sin(t) becomes x*sin(x).
        If x_name <> "x" Then
            f = RegReplace(f, "\b" & x_name & "\b", "x")
        End If
        n = GetMathIndex(x_value)
        If n <> -1 Then
            M2 = Math1(n)
            Row = M2.m - 1
            Cow = M2.K1.Length \ M2.m - 1
            AK = M2.K1
        Else
            Try
                AK(0, 0) = CDbl(x_value)
            Catch ex As Exception
                DispContant("第2个参数无法识别")
                Exit Sub
            End Try
        End If
        L4 = AK.Length - 1
        InputFile = Run_Function.GetTempFilePath()
        m1 = 0
        Dim Str__ As String = ""
        For n = 0 To Row
            For k = 0 To Cow
                Str__ &= AK(n, k).ToString() & ","
                m1 += 1
                ' As in DiffFirstOrder, text is flushed to the temporary file every 513 values.
                If m1 > 512 Then
                    File.AppendAllText(InputFile, Str__, System.Text.Encoding.UTF8)
                    m1 = 0
                    Str__ = ""
                End If
            Next
        Next
        File.AppendAllText(InputFile, Str__, System.Text.Encoding.UTF8)

        PhFile = My.Computer.FileSystem.ReadAllText(PhFile, System.Text.Encoding.UTF8)
        PhFile = RegReplace(PhFile, "(?i)@PH", InputFile)
        PhFile = RegReplace(PhFile, "(?i)@Error", Error1.ToString())
        PhFile = RegReplace(PhFile, "(?i)@h", KK.ToString())
        PhFile = RegReplace(PhFile, "(?i)@f", f)
        ' @Loop receives the iteration limit, and the built function text is appended after the
        ' filled template.
        PhFile = RegReplace(PhFile, "(?i)@Loop", m.ToString()) & vbCrLf & FunStr
        Dim TempFile As String = InputFile
        InputFile = RunCode(PhFile, False)
        File.Delete(TempFile)
        If InputFile = "" Then
            DispContant("执行出错,请仔细检查输入参数是否有误")
            Exit Sub
        End If
        ' The result file is read and then deleted. Its contents form one comma-separated stream
        ' shared by all outputs.
        PhFile = My.Computer.FileSystem.ReadAllText(InputFile, System.Text.Encoding.UTF8)
        My.Computer.FileSystem.DeleteFile(InputFile)
        '拆分计算结果
        L2 = PhFile.Split(","c)
        '给矩阵变量赋值
        L4 = Names.Length - 1
        If L4 > 1 Then L4 = 1
        ' m1 is not reset between names, so the second name continues where the first stopped: for
        ' a 2x3 input, the first takes values 0 to 5 and the second takes values 6 to 11.
        m1 = 0
        For n = 0 To L4
            k = MathIndex(Names(n))
            M2 = Math1(k)
            ReDim M2.K1(Row, Cow)
            M2.m = Row + 1
            For m = 0 To Row
                For L5 = 0 To Cow
                    M2.K1(m, L5) = CDbl(L2(m1))
                    m1 += 1
                Next
            Next
            显示矩阵(M2.K1, M2.m, k)

        Next

    End Sub

    ''' <summary>
    ''' Runs Math_Matrix_PCA on matrix a. On success, V0 goes to the first output name and U0 to a
    ''' second name when one is given.
    ''' </summary>
    Public Sub PCA(ByRef a As String, ByRef m0 As String, ByRef name_ As String)
        Dim i1 As Integer
        Dim i As Integer
        ' An empty or unparsable m0 leaves i at 0, because the conversion error is ignored.
        If m0 = "" Then
            i = 0
        Else
            m0 = GetSymMatrix(m0)
            Try
                i = CInt(m0)
            Catch ex As Exception
            End Try
        End If
        i1 = GetMathIndex(a)
        If i1 = -1 Then
            DispContant("第1个参数无法识别")
            Exit Sub
        End If
        Dim V0(,) As Double = New Double(0, 0) {}
        Dim U0(,) As Double = New Double(0, 0) {}
        If Run_Function.Math_Matrix_PCA(Math1(i1).K1, U0, V0, i) Then
            i1 = MathIndex(Names(0))
            Math1(i1).m = V0.GetLength(0)
            Math1(i1).K1 = V0
            显示矩阵(V0, Math1(i1).m, i1)
            If Names.Length > 1 Then
                i1 = MathIndex(Names(1))
                Math1(i1).m = U0.GetLength(0)
                Math1(i1).K1 = U0
                显示矩阵(U0, Math1(i1).m, i1)
            End If

        Else
            DispContant("数据有误")
        End If
    End Sub

    ''' <summary>
    ''' Loads every byte of a file into a one-row matrix of values from 0 to 255.
    ''' </summary>
    Public Sub FileRead(ByRef f As String, ByRef Name_ As String)
        Dim AK1(1023) As Byte
        Dim AK1_len As Integer
        Dim i, j As Integer
        Dim AK(,) As Double = New Double(0, 0) {}
        '获取文件名
        AK1_len = GetSymIndex(f)
        ' A symbolic name is replaced by its stored text. If the resulting path does not exist, an
        ' open dialog lets the user pick a file, and cancelling ends the command silently.
        If AK1_len <> -1 Then f = SymsMath(1, AK1_len)
        If My.Computer.FileSystem.FileExists(f) = False Then
            Dim L1 As New OpenFileDialog
            L1.Filter = "*.*|*.*"
            If L1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                f = L1.FileName
            Else
                Exit Sub
            End If
        End If
        Try
            Using io1 As New FileStream(f, FileMode.Open, FileAccess.Read)
            ' The row is sized from the stream length before reading, and chunks of up to 1024
            ' bytes are copied in order: a 2500-byte file is read as 1024, 1024 and 452.
            Dim k As Integer = CInt(io1.Length - 1)
            ReDim AK(0, k)
            AK1_len = 0
            i = io1.Read(AK1, 0, 1024)
            While i > 0
                For j = 0 To i - 1
                    AK(0, AK1_len) = AK1(j)
                    AK1_len += 1
                Next
                i = io1.Read(AK1, 0, 1024)
            End While
            End Using
        Catch ex As Exception
            DispContant("读取文件出错")
            Exit Sub
        End Try
        ' The target is assigned only after a successful read; any exception leaves it unchanged.
        AK1_len = MathIndex(Name_)
        Math1(AK1_len).m = 1
        Math1(AK1_len).K1 = AK
        显示矩阵(AK, 1, AK1_len)
    End Sub

    ''' <summary>
    ''' Writes a one-row matrix of values in [0,255] as bytes to file f, then stores 1 in the target
    ''' for success or 0 for failure.
    ''' </summary>
    Public Sub FileWrite(ByRef data As String, ByRef f As String, ByRef name_ As String)
        Dim AK1_len As Integer
        Dim AK1() As Byte
        Dim j, K As Integer
        Dim M1 As Matrix
        Dim ispass As Integer
        AK1_len = GetSymIndex(f)
        If AK1_len <> -1 Then f = SymsMath(1, AK1_len)
        ' The save dialog appears only when no path is given, and cancelling ends the command.
        If f = "" Then
            Dim L1 As New SaveFileDialog
            L1.Filter = "*.txt|*.txt|*.exe|*.exe|*.mp3|*.mp3|*.png|*.png|*.mp4|*.mp4|*.*|*.*"
            If L1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                f = L1.FileName
            Else
                Exit Sub
            End If
        End If
        AK1_len = GetMathIndex(data)
        If AK1_len = -1 Then
            DispContant("第1个参数必须是行数为1的矩阵变量")
            Exit Sub
        End If
        M1 = Math1(AK1_len)
        If M1.m <> 1 Then
            DispContant("第1个参数必须是行数为1的矩阵变量")
            Exit Sub
        End If
        K = M1.K1.Length - 1
        For AK1_len = 0 To K
            ' Every element is range-checked before the file is opened, so bad data never
            ' truncates an existing file.
            If M1.K1(0, AK1_len) < 0 Or M1.K1(0, AK1_len) > 255 Then
                DispContant("第1个矩阵变量里元素的值必须介于[0,255]之间")
                Exit Sub
            End If
        Next
        Try
            Using io1 As New FileStream(f, FileMode.Create)
            ReDim AK1(1023)
            ' Whole 1024-byte blocks are written first. For 2500 values j becomes 2048, so two
            ' blocks are written and the remaining 452 bytes follow.
            j = M1.K1.Length \ 1024
            j = j * 1024
            AK1_len = 0
            While AK1_len < j
                For ispass = 0 To 1023
                    ' CByte rounds fractional values to the nearest integer, with halves going to
                    ' the even value, so 2.5 is written as 2.
                    AK1(ispass) = CByte(M1.K1(0, AK1_len))
                    AK1_len += 1
                Next
                io1.Write(AK1, 0, 1024)
            End While
            If K >= AK1_len Then
                ispass = 0
                While AK1_len <= K
                    AK1(ispass) = CByte(M1.K1(0, AK1_len))
                    AK1_len += 1
                    ispass += 1
                End While
                io1.Write(AK1, 0, ispass)
            End If
            End Using
            j = 1
        Catch ex As Exception
            j = 0
        End Try
        AK1_len = MathIndex(name_)
        ' Only element (0,0) of the target's existing K1 receives the status, and m is set to 1.
        Math1(AK1_len).K1(0, 0) = j
        Math1(AK1_len).m = 1
        显示矩阵(Math1(AK1_len).K1, 1, AK1_len)
    End Sub

    ''' <summary>
    ''' Starts every existing path in a comma-separated list through Process.Start. Missing paths
    ''' are skipped, and launch errors are caught without a message.
    ''' </summary>
    Public Sub RunFile(ByVal f As String)
        Dim i As Integer
        Dim L1() As String
        Dim A As System.Exception
        i = GetSymIndex(f)
        If i <> -1 Then f = SymsMath(1, i)
        L1 = f.Split(","c)
        For Each f In L1
            If My.Computer.FileSystem.FileExists(f) Then
                Try
                    Process.Start(f)
                Catch ex As Exception
                    A = ex
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies rows (IsRow True) or columns from matrix A, taken between the 1-based indices x0 and
    ''' x1 in steps of the absolute value of StepX.
    ''' </summary>
    Public Sub GetRowCol(ByRef A As String, ByRef x0 As String, ByRef x1 As String, ByRef StepX As String, ByRef Name_ As String, ByRef IsRow As Boolean)
        Dim i, j, m, cow1, row1 As Integer
        Dim row, col As Integer
        Dim Index As Integer
        Dim M1 As Matrix
        Dim M2 As Matrix
        Dim ispass As System.Exception
        i = GetMathIndex(A)
        If i = -1 Then
            DispContant("第1个参数必须是矩阵变量")
            Exit Sub
        End If
        M1 = Math1(i)
        Dim Src(,) As Double = M1.K1
        row1 = M1.m
        ' The column count is derived as the total length divided by the row count.
        col = M1.K1.Length \ row1
        x1 = GetSymMatrix(x1)
        x0 = GetSymMatrix(x0)
        StepX = GetSymMatrix(StepX)
        Try
            row = CInt(x0)
        Catch ex As Exception
            ispass = ex
            DispContant("第2个参数有误")
            Exit Sub
        End Try
        If row < 1 Then
            DispContant("第2个参数索引值不能小于1")
            Exit Sub
        End If
        Try
            cow1 = CInt(x1)
        Catch ex As Exception
            ispass = ex
            DispContant("第3个参数有误")
            Exit Sub
        End Try
        If cow1 < 1 Then
            DispContant("第3个参数索引值不能小于1")
            Exit Sub
        End If
        Try
            j = Abs(CInt(StepX))
        Catch ex As Exception
            ispass = ex
            DispContant("第4个参数有误")
            Exit Sub
        End Try
        If j = 0 Then
            DispContant("第4个参数步长不能为0")
            Exit Sub
        End If
        ' The bounds are swapped when given in reverse, so extraction always runs in ascending
        ' order.
        If row > cow1 Then
            m = row
            row = cow1
            cow1 = m
        End If
        If IsRow Then
            ' Only the lower bound must lie inside the matrix; an upper bound that is too large is
            ' clamped to the last row.
            If row > row1 Then
                DispContant("索引参数超出取值范围")
                Exit Sub
            End If
            If cow1 > row1 Then cow1 = row1
            ' The number of picked rows is (hi-lo)\step+1: rows 2 to 7 with step 2 give 5\2+1 = 3
            ' rows, namely 2, 4 and 6.
            i = cow1 - row
            m = i \ j
            Index = MathIndex(Name_)
            M2 = Math1(Index)
            M2.m = m + 1
            col -= 1
            ReDim M2.K1(m, col)
            i = 0
            row -= 1
            cow1 -= 1
            While row <= cow1
                For m = 0 To col
                    M2.K1(i, m) = Src(row, m)
                Next
                i += 1
                row += j
            End While
        Else
            ' Column mode applies the same bound checks and count against the column count, and
            ' keeps all source rows.
            If row > col Then
                DispContant("索引参数超出取值范围")
                Exit Sub
            End If
            If cow1 > col Then cow1 = col
            i = cow1 - row
            m = i \ j
            Index = MathIndex(Name_)
            M2 = Math1(Index)
            ' m must be set before row1 is turned into an upper bound, so that it keeps the full
            ' row count.
            M2.m = row1
            row1 -= 1
            ReDim M2.K1(row1, m)
            i = 0
            row -= 1
            cow1 -= 1
            While row <= cow1
                For m = 0 To row1
                    M2.K1(m, i) = Src(m, row)
                Next
                i += 1
                row += j
            End While
        End If
        显示矩阵(M2.K1, M2.m, Index)
    End Sub

End Class
