' These are numeric commands on the form. Each one takes its arguments as text and looks them up
' either as stored symbol text (GetSymIndex and SymsMath) or as a Math1 matrix (GetMathIndex and
' MathIndex). Results go back into Math1 and are passed to 显示矩阵. nlinFitLM gathers a start point,
' per-variable precision, tolerance, iteration limit and coefficient, then hands them all to
' Run_Function.nlinFitLM. ImplicitFunction fills an .sk template, runs it with RunCode, parses the
' returned points and passes a plot form to ObjForma with a timer. The smaller routines test for
' NaN or Infinity, compare matrices pairwise, substitute a number into a script, record the tick
' count, and convert images to and from ARGB matrices; bad input is reported through DispContant
' and ends the command early.
Imports System.Text

Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Every parameter arrives as raw text. f, x and xdataname may name stored symbols, while data,
    ''' x0 and d0 may name Math1 matrices. ydata0 receives the starting values and x0_arrays_d the
    ''' per-variable precision; both are sized to the number of comma-separated names in x.
    ''' </summary>
    Private Sub nlinFitLM(ByVal f As String, ByVal x As String, ByVal xdataname As String, ByVal data As String, ByVal x0 As String, ByVal d0 As String, ByVal loop0 As String, ByVal error0 As String, ByVal v0 As String, ByVal name_ As String)
        Dim i, j, index, d1, dataIndex, cols As Integer
        Dim arr(), names_1() As String
        Dim x0_matrix_i As Integer
        Dim ydata0() As Double
        Dim x0_arrays_d() As Double
        Dim r As Random
        Dim error0_D, x0_0 As Double
        Dim loop0_File As Integer

        '变量f:函数
        '变量x:自变量
        '变量xdataname:自变量名称
        '变量data:数据矩阵
        'x0:拟合结果变量
        'd0:拟合结果精度
        'loop0:迭代次数
        'error0:求和误差
        'v0:代表初始变量系数 默认为2.5，但是也可以更改
        'name_矩阵运算结果存储地方，没有指定名称，默认为ans

        index = GetSymIndex(f)
        If index <> -1 Then
            f = SymsMath(1, index)
        End If
        index = GetSymIndex(x)
        If index <> -1 Then
            x = SymsMath(1, index)
        End If
        ' Spaces are stripped so that splitting on commas yields bare names; for example "a, b"
        ' becomes "a,b" and then a and b.
        x = x.Replace(" ", "")

        index = GetSymIndex(xdataname)
        If index <> -1 Then
            xdataname = SymsMath(1, index)
        End If
        xdataname = xdataname.Replace(" ", "")

        dataIndex = GetMathIndex(data) '矩阵数据
        If dataIndex = -1 Then
            DispContant("第4个参数必须是矩阵变量")
            Exit Sub
        End If
        arr = (xdataname).Split(New Char() {","c})
        ' The column count is computed as K1.Length \ m. With 30 elements and m = 10 that is 3, so
        ' xdataname must list exactly three names.
        If arr.Length <> Math1(dataIndex).K1.Length \ (Math1(dataIndex).m) Then
            DispContant("第3个参数变量名称个数与第4个矩阵参数的列数不一致")
            Exit Sub
        End If

        names_1 = (x).Split(New Char() {","c})
        d1 = names_1.Length - 1
        ReDim ydata0(d1)
        ReDim x0_arrays_d(d1)
        ' The generator is seeded from the tick count, so random starting points and precisions
        ' differ from run to run.
        r = New Random(Environment.TickCount)

        '取xo作为初始点
        x0_matrix_i = GetMathIndex(x0)
        If x0_matrix_i <> -1 Then
            ' A matrix start point must hold one element per variable. Its elements are copied in
            ' row-by-row order into ydata0 whatever its shape.
            If Math1(x0_matrix_i).K1.Length <> names_1.Length Then
                DispContant("第2个参数变量个数与第5个参数矩阵大小不一致")
                Exit Sub
            Else
                j = 0
                d1 = Math1(x0_matrix_i).m - 1
                cols = Math1(x0_matrix_i).K1.Length \ Math1(x0_matrix_i).m - 1
                For index = 0 To d1
                    For i = 0 To cols
                        ydata0(j) = Math1(x0_matrix_i).K1(index, i)
                        j = j + 1
                    Next
                Next
            End If
        ElseIf x0 = "" Then
' This label is reached when x0 is empty, and also through GoTo when x0 cannot be converted to a
' number. Each start value is then a random multiple of 0.01 from -10 to 9.99.
RandomStart:
            For j = 0 To names_1.Length - 1
                ydata0(j) = r.Next(-1000, 1000) * 0.01
            Next
        Else
            Try
                ' This is an implicit String-to-Double conversion, so a non-numeric x0 throws here
                ' and falls back to a random start. A number such as 1.5 becomes the start value
                ' for every variable.
                x0_0 = x0
                For j = 0 To names_1.Length - 1
                    ydata0(j) = x0_0
                Next
            Catch ex As Exception
                GoTo RandomStart
            End Try
        End If


        '求解精度
        x0_matrix_i = GetMathIndex(d0)
        If x0_matrix_i <> -1 Then
            If Math1(x0_matrix_i).K1.Length <> names_1.Length Then
                DispContant("第2个参数变量个数与第6个参数矩阵大小不一致")
                Exit Sub
            Else
                j = 0
                d1 = Math1(x0_matrix_i).m - 1
                cols = Math1(x0_matrix_i).K1.Length \ Math1(x0_matrix_i).m - 1
                For index = 0 To d1
                    For i = 0 To cols
                        x0_arrays_d(j) = Math1(x0_matrix_i).K1(index, i)
                        j = j + 1
                    Next
                Next
            End If
        Else
            If d0 = "" Then  '随机精度
                For j = 0 To names_1.Length - 1
                    ' A random precision is a multiple of 0.001 between 0.001 and 0.999.
                    x0_arrays_d(j) = r.Next(1, 1000) * 0.001
                Next
            Else
                Try
                    ' If this conversion succeeds, x0_0 now holds the number from d0 instead of
                    ' the one from x0. The coefficient step below reads whatever x0_0 last held.
                    x0_0 = d0
                    For j = 0 To names_1.Length - 1
                        x0_arrays_d(j) = x0_0
                    Next
                Catch ex As Exception
                End Try
            End If
        End If

        ' A tolerance that cannot be converted becomes 1E-12, and a negative one is made positive.
        error0 = GetSymMatrix(error0)
        Try
            error0_D = Math.Abs(CDbl(error0))
        Catch ex As Exception
            error0_D = 1E-12
        End Try

        ' The coefficient uses the magnitude of x0_0 only when it is above 1, and 2.5 otherwise.
        ' For example, -4 gives 4, 0.5 gives 2.5, and 0 (when neither x0 nor d0 was numeric) gives
        ' 2.5.
        Try
            x0_0 = Math.Abs(x0_0)
            If x0_0 <= 1 Then
                x0_0 = 2.5
            End If
        Catch ex As Exception
            x0_0 = 2.5
        End Try

        ' For the iteration limit, text that does not convert gives 3000, and any value below 2 is
        ' raised to 2.
        loop0 = GetSymMatrix(loop0)
        Try
            loop0_File = CInt(loop0)
            If loop0_File < 2 Then
                loop0_File = 2
            End If
        Catch ex As Exception
            loop0_File = 3000
        End Try

        ' An empty string returned from the fit counts as failure; any other text is shown through
        ' DispError.
        f = Run_Function.nlinFitLM(f, arr, Math1(dataIndex).K1, names_1, ydata0, x0_arrays_d, error0_D, loop0_File, x0_0)
        If f = "" Then
            DispContant("执行失败")
        Else
            DispError(f)
        End If
    End Sub

    ''' <summary>
    ''' f is passed ByRef, and in the surface branch it is overwritten with the path of the result
    ''' file. Type_ = 2 traces a plane curve through Implicit2.sk, and any other value builds a
    ''' surface through Implicit3.sk. Both branches replace placeholders, run the script with
    ''' RunCode, and treat "" as an error and "." as no drawable points.
    ''' </summary>
    Private Sub ImplicitFunction(ByRef f As String, ByVal x_Start0 As String, ByVal x_End0 As String, ByVal nx0 As String, ByVal y_Start0 As String, ByVal y_End0 As String, ByVal ny0 As String, ByVal z_start0 As String, ByVal Z_end0 As String, ByVal nz0 As String, ByVal Deep_ As String, ByVal Type_ As Integer)
        Dim nx, ny, nz, IndexSym As Integer
        Dim KK(0) As String
        Dim KK1(0) As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim n1 As Double
        Dim strData(0) As Double
        Dim x_Start, x_End As Double
        Dim y_Start, y_End As Double
        Dim x_cache(0, 0) As Double
        Dim y_cache(0, 999) As Double
        Dim Cache(0, 999) As Double
        Dim t11 As Matrix
        Dim array_x() As Matrix
        Dim array_y() As Matrix
        Dim x2, y2, z_end, z_start As Double
        Dim y_cache2(0) As Double
        Dim z_cache2(0) As Double
        Dim t22 As Matrix
        Dim method_ As String
        Dim Name_ As Matrix
        Dim depth As Integer

        IndexSym = GetSymIndex(f)
        If IndexSym <> -1 Then  '检索到变量
            f = SymsMath(1, IndexSym)
        End If

        '/*************************************************************************/
        '/*********这些函数是实现读取参数的，与具体实现过程无关，如果矩阵与表达式无关，可以获取所有参数***********/
        Try
            ' Any conversion failure in this block ends the command with the exception message.
            ' Empty y and z bounds or counts default to the x range and to nx, so a square region
            ' needs only the x arguments.
            x_Start = CDbl(x_Start0)
            x_End = CDbl(x_End0)
            nx = CInt(nx0)
            ' At least two samples are used along x.
            If nx < 2 Then
                nx = 2
            End If

            If y_Start0 = "" Then
                y_Start = x_Start
            Else
                y_Start = CDbl(y_Start0)
            End If
            If y_End0 = "" Then
                y_End = x_End
            Else
                y_End = CDbl(y_End0)
            End If
            If ny0 = "" Then
                ny = nx
            Else
                ' ny and nz go through CDbl and then CInt, so a count such as 30.6 becomes 31.
                ny = CInt(CDbl(ny0))
            End If

            If z_start0 = "" Then
                z_start = x_Start
            Else
                z_start = CDbl(z_start0)
            End If
            If Z_end0 = "" Then
                z_end = x_End
            Else
                z_end = CDbl(Z_end0)
            End If
            If nz0 = "" Then
                nz = nx
            Else
                nz = CInt(CDbl(nz0))
            End If
        Catch ex As Exception
            DispContant("Error:" & ex.Message)
            Exit Sub
        End Try

        '/*************************************************************************/
        '/*****************下面开始编写程序***********************/

        If x_Start = x_End Then
            DispContant("x轴区间太小")
            Exit Sub
        Else
            ' Reversed bounds are swapped so the templates always receive the lower bound as start
            ' or down. Equal bounds were already rejected, since they leave no interval.
            If x_Start > x_End Then
                n1 = x_Start
                x_Start = x_End
                x_End = n1
            End If
        End If

        If y_Start = y_End Then
            DispContant("y轴区间太小")
            Exit Sub
        Else
            If y_Start > y_End Then
                n1 = y_Start
                y_Start = y_End
                y_End = n1
            End If
        End If

        k = -1
        j = 999
        If Type_ = 2 Then
            ' The template file lives in the application directory. Each @ token in it is replaced
            ' with the parsed bounds and counts before the script runs.
            method_ = ApplicationDirectoryName & "Implicit2.sk"
            If My.Computer.FileSystem.FileExists(method_) Then
                method_ = My.Computer.FileSystem.ReadAllText(method_, Encoding.Default)
                method_ = RegReplace(method_, "@f", f)
                method_ = RegReplace(method_, "@xm", nx.ToString)
                method_ = RegReplace(method_, "@yn", ny.ToString)
                method_ = RegReplace(method_, "@x_up", x_End.ToString)
                method_ = RegReplace(method_, "@x_down", x_Start.ToString)
                method_ = RegReplace(method_, "@y_up", y_End.ToString)
                method_ = RegReplace(method_, "@y_down", y_Start.ToString)

                ' In this branch the result is read as two ';'-separated lists of comma-separated
                ' numbers: x values first, then y values.
                method_ = RunCode(method_, False)
                If method_ = "" Then
                    DispContant("运算出错")
                    Exit Sub
                End If
                If method_ = "." Then
                    DispContant("无法绘制图形,您可以尝试更改区间大小")
                    Exit Sub
                End If
                KK = (method_).Split(New Char() {";"c})
                KK1 = (KK(0)).Split(New Char() {","c})
                ReDim array_x(0)
                ReDim array_y(0)
                ' nx becomes the field count minus two, so the last field of the x list is
                ' skipped. For example, "1,2,3," splits into four fields and indices 0 to 2 are
                ' read.
                nx = KK1.Length - 2
                t11 = New Matrix
                t11.K1 = New Double(0, nx) {}
                For i = 0 To nx
                    t11.K1(0, i) = CDbl(KK1(i))
                Next
                array_x(0) = t11

                ' The y list is read with the same count as the x list, so it must have at least
                ' that many fields.
                KK1 = (KK(1)).Split(New Char() {","c})
                t11 = New Matrix
                t11.K1 = New Double(0, nx) {}
                For i = 0 To nx
                    t11.K1(0, i) = CDbl(KK1(i))
                Next
                Dim F1 As New FormPlot
                array_y(0) = t11
                array_x(0).m = 1
                array_y(0).m = 1
                F1.Matrix_x = array_x
                F1.Matrix_y = array_y
                F1.IsPlotLine = True '画连续线
                F1.IsImplicitFunction = True '隐函数曲线

                ' The bounds are recomputed from the returned points. x_Start and y_Start end as
                ' the largest values and x_End and y_End as the smallest; for example, x values 3,
                ' -1, 2 give x_Start = 3 and x_End = -1.
                nx = array_x(0).K1.Length - 1
                x_Start = array_x(0).K1(0, 0)
                x_End = x_Start
                y_End = array_y(0).K1(0, 0)
                y_Start = y_End
                For i = 1 To nx
                    If array_x(0).K1(0, i) > x_Start Then
                        x_Start = array_x(0).K1(0, i)
                    ElseIf array_x(0).K1(0, i) < x_End Then
                        x_End = array_x(0).K1(0, i)
                    End If
                    If array_y(0).K1(0, i) > y_Start Then
                        y_Start = array_y(0).K1(0, i)
                    ElseIf array_y(0).K1(0, i) < y_End Then
                        y_End = array_y(0).K1(0, i)
                    End If
                Next

                ' The bounding box is written to the Math1 entry for Names(0) in this order:
                ' smallest x, largest x, smallest y, largest y.
                i = MathIndex(Names(0))
                Math1(i).K1 = New Double(0, 3) {}
                Math1(i).m = 1
                Math1(i).K1(0, 0) = x_End
                Math1(i).K1(0, 1) = x_Start
                Math1(i).K1(0, 2) = y_End
                Math1(i).K1(0, 3) = y_Start
                显示矩阵(Math1(i).K1, 1, i)


                ' The plot form is not shown directly here. It is stored in ObjForma, and the
                ' enabled timer calls TimerTick every 24 ms.
                Dim DrawTimer As New Timer() With {.Interval = 24}
                ObjForma = F1
                AddHandler DrawTimer.Tick, AddressOf TimerTick
                DrawTimer.Enabled = True
            Else
                ' Without the template nothing is computed, and the message shows the path that
                ' was looked for.
                MessageBox.Show("文件丢失:" & method_)
            End If
        Else ' 隐函数曲面
            ' The z range is checked only when building a surface.
            If z_start = z_end Then
                DispContant("z轴区间太小")
                Exit Sub
            Else
                If z_start > z_end Then
                    n1 = z_start
                    z_start = z_end
                    z_end = n1
                End If
            End If

            ' depth stays 0 when Deep_ is not an integer, and negative values become 0. The value
            ' replaces the @N token.
            Try
                depth = CInt(Deep_)
                If depth < 0 Then
                    depth = 0
                End If
            Catch ex As Exception
            End Try

            method_ = ApplicationDirectoryName & "Implicit3.sk"
            If My.Computer.FileSystem.FileExists(method_) Then
                method_ = My.Computer.FileSystem.ReadAllText(method_, Encoding.Default)
                method_ = RegReplace(method_, "@f", f)
                method_ = RegReplace(method_, "@x_n", nx.ToString)
                method_ = RegReplace(method_, "@y_n", ny.ToString)
                method_ = RegReplace(method_, "@z_n", nz.ToString)
                method_ = RegReplace(method_, "@x_start", x_Start.ToString)
                method_ = RegReplace(method_, "@x_end", x_End.ToString)
                method_ = RegReplace(method_, "@y_start", y_Start.ToString)
                method_ = RegReplace(method_, "@y_end", y_End.ToString)
                method_ = RegReplace(method_, "@z_start", z_start.ToString)
                method_ = RegReplace(method_, "@z_end", z_end.ToString)
                method_ = RegReplace(method_, "@N", depth.ToString)
                method_ = RunCode(method_, False)

                If method_ = "" Then
                    DispContant("运算出错")
                    Exit Sub
                ElseIf method_ = "." Then
                    DispContant("无法绘制图形,您可以尝试更改区间大小")
                    Exit Sub
                Else
                    ' Here the script returns a file path. The point text is read as UTF-8 and the
                    ' file is deleted before parsing, so a later failure cannot reread it.
                    f = method_
                    method_ = My.Computer.FileSystem.ReadAllText(f, Encoding.UTF8)
                    My.Computer.FileSystem.DeleteFile(f)
                    KK = method_.Split(";"c) 'x,y,z 
                    KK1 = New String(2) {}
                    k = KK.Length - 1
                    t11 = New Matrix
                    t22 = New Matrix
                    Name_ = New Matrix
                    t11.m = 1
                    t22.m = 1
                    Name_.m = 1
                    t11.K1 = New Double(0, k) {}
                    t22.K1 = New Double(0, k) {}
                    Name_.K1 = New Double(0, k) {}
                    ' Each ';'-separated entry must contain three numbers, x,y,z. Unlike the curve
                    ' branch, no trailing field is skipped.
                    For j = 0 To KK.Length - 1
                        KK1 = KK(j).Split(","c)
                        t11.K1(0, j) = CDbl(KK1(0))
                        t22.K1(0, j) = CDbl(KK1(1))
                        Name_.K1(0, j) = CDbl(KK1(2))
                    Next


                    ' As in the curve branch, each start variable ends as the largest coordinate
                    ' and each end variable as the smallest.
                    k = t11.K1.Length - 1
                    x_Start = t11.K1(0, 0)
                    x_End = x_Start
                    y_Start = t22.K1(0, 0)
                    y_End = y_Start
                    z_start = Name_.K1(0, 0)
                    z_end = z_start
                    For j = 1 To k
                        If x_Start < t11.K1(0, j) Then
                            x_Start = t11.K1(0, j)
                        ElseIf x_End > t11.K1(0, j) Then
                            x_End = t11.K1(0, j)
                        End If
                        If y_Start < t22.K1(0, j) Then
                            y_Start = t22.K1(0, j)
                        ElseIf y_End > t22.K1(0, j) Then
                            y_End = t22.K1(0, j)
                        End If

                        If z_start < Name_.K1(0, j) Then
                            z_start = Name_.K1(0, j)
                        ElseIf z_end > Name_.K1(0, j) Then
                            z_end = Name_.K1(0, j)
                        End If
                    Next

                    ' Six bounds are stored: smallest and largest x, then y, then z.
                    j = MathIndex(Names(0))
                    Math1(j).m = 1
                    Math1(j).K1 = New Double(0, 5) {}
                    Math1(j).K1(0, 0) = x_End
                    Math1(j).K1(0, 1) = x_Start
                    Math1(j).K1(0, 2) = y_End
                    Math1(j).K1(0, 3) = y_Start
                    Math1(j).K1(0, 4) = z_end
                    Math1(j).K1(0, 5) = z_start

                    显示矩阵(Math1(j).K1, 1, j)

                    ' Each coordinate list is a single-row matrix placed at index 0. The form is
                    ' then handed on through ObjForma and the timer, the same way as for curves.
                    Dim F1 As New FormPlot3D
                    F1.Matrix_X(0) = t11
                    F1.Matrix_Y(0) = t22
                    F1.Matrix_Z(0) = Name_


                    F1.IsPlotImplicit = True

                    Dim DrawTimer As New Timer() With {.Interval = 24}
                    ObjForma = F1
                    AddHandler DrawTimer.Tick, AddressOf TimerTick
                    DrawTimer.Enabled = True
                End If
            Else
                MessageBox.Show("文件丢失:" & method_)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every name in a must resolve to a Math1 matrix, and the first one that does not ends the
    ''' command. The result is one row with one value per argument, taken from Run_Function.IsNaN or
    ''' Run_Function.IsInfinity depending on the IsNaN flag, and is stored under Name_.
    ''' </summary>
    Private Sub IsNaNInfinity(ByRef a() As String, ByRef Name_ As String, ByRef IsNaN As Boolean)
        Dim i As Integer
        Dim r(,) As Double
        Dim arrs_ As Integer
        Dim m_() As Integer
        Dim maxIndex As Integer
        maxIndex = a.Length - 1
        ReDim m_(maxIndex)
        For i = 0 To maxIndex
            m_(i) = GetMathIndex(a(i))
            If m_(i) = -1 Then
                DispContant("第" + (i + 1).ToString + "参数非矩阵变量")
                Exit Sub
            End If
        Next
        ReDim r(0, maxIndex)
        If IsNaN Then
            For i = 0 To maxIndex
                r(0, i) = Run_Function.IsNaN(Math1(m_(i)).K1)
            Next
        Else
            For i = 0 To maxIndex
                r(0, i) = Run_Function.IsInfinity(Math1(m_(i)).K1)
            Next
        End If

        arrs_ = MathIndex(Name_)
        Math1(arrs_).m = 1
        Math1(arrs_).K1 = r
        显示矩阵(r, 1, arrs_)
    End Sub

    ''' <summary>
    ''' Compares matrices pairwise and stores a symmetric result with 1 on the diagonal and 1
    ''' wherever two inputs match within e. With three or more arguments, a final argument that is
    ''' not a matrix name is read as the tolerance: a,b,c,0.01 compares a, b and c with e = 0.01. If
    ''' that final argument is a matrix, it is compared too and e is 1E-16. With only two arguments,
    ''' e keeps its initial value of zero.
    ''' </summary>
    Private Sub Isequ(ByVal a() As String, ByVal Name_ As String)
        Dim i As Integer
        Dim m1, j As Integer
        Dim e As Double
        Dim r(,) As Double
        i = a.Length - 1
        If i > 1 Then
            m1 = GetMathIndex(a(i))
            If m1 = -1 Then
                Try
                    e = CDbl(a(i))
                    i = i - 1
                Catch ex As Exception
                    DispContant("最后一个参数无法识别:" + a(i))
                    Exit Sub
                End Try
            Else
                e = 0.0000000000000001
            End If
        End If
        Dim m_(i) As Integer
        For j = 0 To i
            m1 = GetMathIndex(a(j))
            If m1 = -1 Then
                DispContant("无法识别的矩阵变量:" + a(j))
                Exit Sub
            Else
                m_(j) = m1
            End If
        Next
        ' r starts as zeros. Only pairs above the diagonal are tested, and each match is mirrored
        ' below the diagonal.
        ReDim r(i, i)
        For j = 0 To i
            r(j, j) = 1
            For m1 = j + 1 To i
                If Isequ(Math1(m_(j)).K1, Math1(m_(m1)).K1, e) Then
                    r(j, m1) = 1
                    r(m1, j) = 1
                End If
            Next
        Next
        j = MathIndex(Name_)
        ' i becomes the number of compared matrices (3 for a,b,c) and is used as m.
        i = i + 1
        Math1(j).m = i
        显示矩阵(r, i, j)
    End Sub

    ''' <summary>
    ''' arry(0) must yield a number through GetSymMatrix. arry(1) is script text, a symbol holding
    ''' it, or a file path. Every whole-word occurrence of the text arry(0) is replaced by that
    ''' number: if arry(0) is a and it yields 3, each standalone a becomes 3. Then every '@' becomes
    ''' ';' and the script runs.
    ''' </summary>
    Private Sub ToNumberRun(ByVal arry() As String, ByVal Name_ As String)
        Dim i As Integer
        Dim k As Double
        Dim method_ As String
        method_ = GetSymMatrix(arry(0))
        Try
            k = CDbl(method_)
        Catch ex As Exception
            DispContant("第一个参数不包含有效数字")
            Exit Sub
        End Try
        i = GetSymIndex(arry(1))
        If i <> -1 Then
            method_ = SymsMath(1, i)
        Else
            method_ = arry(1)
        End If
        ' When the text names an existing file, the file's contents are used as the script
        ' instead.
        If My.Computer.FileSystem.FileExists(method_) Then
            method_ = My.Computer.FileSystem.ReadAllText(method_, Encoding.Default)
        End If

        method_ = RegReplace(method_, "\b" + arry(0) + "\b", k.ToString) '改变变量
        RunMyCode_(method_.Replace("@", ";"), True, Nothing)
    End Sub


    ''' <summary>
    ''' Stores Environment.TickCount, the milliseconds since system start, into element (0,0) of the
    ''' entry for Name_. K1 is not reallocated here.
    ''' </summary>
    Private Sub GetTime(ByVal Name_ As String)
        Dim Index As Integer
        Index = MathIndex(Name_)
        Math1(Index).K1(0, 0) = Environment.TickCount
        Math1(Index).m = 1
        显示矩阵(Math1(Index).K1, 1, Index)
    End Sub

    ''' <summary>
    ''' A non-empty name_ reads an image into that matrix, with one element per pixel holding its
    ''' ARGB value. An empty name_ writes the matrix ImageMatrix to FilePath. When the path does not
    ''' exist or cannot be written, a file dialog asks for one, and cancelling it ends the command.
    ''' </summary>
    Public Sub ImageReadWrite(ByVal ImageMatrix As String, ByVal FilePath As String, ByVal name_ As String)

        Dim MyBitmap As Bitmap

        Dim h, w As Integer
        Dim i As Integer
        Dim j As Integer
        Dim m1, k As Integer
        Dim t As Matrix
        Dim IndexSym As Integer
        IndexSym = GetSymIndex(FilePath)
        If IndexSym <> -1 Then
            FilePath = SymsMath(1, IndexSym)
        End If
        If name_ <> "" Then  '读取图片            
            If My.Computer.FileSystem.FileExists(FilePath) = False Then
                Dim F As New OpenFileDialog
                F.Filter = "*.png;*.jpeg;*.jpg;*.bmp;*.tiff;*.emf;*.exif;*.Gif;*.icon;*.wmf;*.MemoryBmp|*.png;*.jpeg;*.jpg;*.bmp;*.tiff;*.emf;*.exif;*.gif;*.icon;*.wmf;*.MemoryBmp|*.*|*.*"
                If F.ShowDialog() = DialogResult.OK Then
                    FilePath = F.FileName
                Else
                    Exit Sub
                End If
            End If
            Try
                MyBitmap = Bitmap.FromFile(FilePath)
            Catch ex As Exception
                DispContant("无法识别的图片文件:" & FilePath)
                Exit Sub
            End Try

            h = MyBitmap.Height - 1
            w = MyBitmap.Width - 1
            m1 = MathIndex(name_)
            t = Math1(m1)
            ' Element (i,j) holds the pixel at x = j, y = i, so a 640 by 480 image gives 480 rows
            ' of 640 values, and m is set to that row count.
            t.m = h + 1
            ReDim t.K1(h, w)
            For i = 0 To h
                For j = 0 To w
                    t.K1(i, j) = CDbl(MyBitmap.GetPixel(j, i).ToArgb)
                Next
            Next
            ' Disposing the bitmap releases the file that Bitmap.FromFile keeps open.
            MyBitmap.Dispose()
            显示矩阵(t.K1, t.m, m1)
        Else '保存
            m1 = GetMathIndex(ImageMatrix)
            If m1 = -1 Then
                DispContant("第一个参数必须是矩阵变量")
                Exit Sub
            End If
            ' Writing and then deleting an empty file tests whether the path can be written. The
            ' save dialog appears only if that test throws, and it suggests a name built from the
            ' current time.
            If My.Computer.FileSystem.FileExists(FilePath) = False Then
                Try
                    My.Computer.FileSystem.WriteAllText(FilePath, "", False)
                    My.Computer.FileSystem.DeleteFile(FilePath)
                Catch ex As Exception
                    Dim saveFileDialog_ As New SaveFileDialog()

                    saveFileDialog_.FileName = (Now.Year.ToString & "_" & Now.Month.ToString & "_" & Now.Day.ToString & "_" & Now.Hour.ToString & "_" & Now.Minute.ToString & "_" & Now.Second.ToString)
                    saveFileDialog_.Filter = "*.png|*.png|*.jpeg;*.jpg|*.jpeg|*.bmp|*.bmp|*.tiff|*.tiff|*.emf|*.emf|*.exif|*.exif|*.gif|*.gif|*.Icon|*.Icon|*.wmf|*.wmf|*.MemoryBmp|*.MemoryBmp"

                    If (saveFileDialog_.ShowDialog() = DialogResult.OK) Then
                        FilePath = saveFileDialog_.FileName
                    Else
                        Exit Sub
                    End If

                End Try
            End If

            t = Math1(m1)
            h = t.m - 1
            ' The width is the element count divided by m. CInt rounds each value to an Integer
            ' ARGB colour, and a value outside Integer range throws and ends the command with its
            ' message.
            w = t.K1.Length \ t.m - 1
            MyBitmap = New Bitmap(w + 1, t.m)

            Try
                For i = 0 To h
                    For j = 0 To w
                        k = CInt(t.K1(i, j))
                        MyBitmap.SetPixel(j, i, Color.FromArgb(k))
                    Next
                Next
            Catch ex As Exception
                DispContant("数据有误:" & ex.Message)
                Exit Sub
            End Try

            ' The file format follows the extension, ignoring case. Any extension not listed,
            ' including .jpg and .jpeg, is saved as JPEG.
            If FilePath.ToLower.EndsWith(".png") Then
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.Png)
            ElseIf FilePath.ToLower.EndsWith(".tiff") Then
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.Tiff)
            ElseIf FilePath.ToLower.EndsWith(".bmp") Then
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.Bmp)
            ElseIf FilePath.ToLower.EndsWith(".emf") Then
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.Emf)
            ElseIf FilePath.ToLower.EndsWith(".exif") Then
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.Exif)
            ElseIf FilePath.ToLower.EndsWith(".gif") Then
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.Gif)
            ElseIf FilePath.ToLower.EndsWith(".icon") Then
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.Icon)
            ElseIf FilePath.ToLower.EndsWith(".wmf") Then
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.Wmf)
            ElseIf FilePath.ToLower.EndsWith(".memorybmp") Then
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.MemoryBmp)
            Else
                MyBitmap.Save(FilePath, System.Drawing.Imaging.ImageFormat.Jpeg)
            End If
            DispContant("已经生产图片文件:" & FilePath)
        End If
    End Sub

End Class
