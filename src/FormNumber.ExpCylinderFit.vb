' Implements two fitting commands that read inputs from named matrix variables in Math1, pass
' flattened arrays to Run_Function routines, and write results back into the variables listed in
' Names. ExpFitGA resolves each argument as a variable, a literal number or a default, builds
' equal-length start and bound vectors, then calls a genetic-algorithm fit of y=exp(bx+c)+d.
' CylindFit checks that three coordinate matrices share an element count, then fits a cylindrical
' surface. In both, outputs go out in a fixed order: Names(0) first, and each later output only
' when Names has that many entries. Each output is shown with 显示矩阵. Input errors are reported
' through DispContant and end the call before any output variable is touched.
Partial Public Class FormNumber
    Inherits Form

    '********************************************************************************
    '   实现遗传算法拟合指数函数y=exp(bx+c)+d
    '   x1表示x值(column vector)
    '   y1表示y值(column vector)
    '   n0为b、c、d的维数
    '   b01, b_max, b_min
    '   c01, c_max, c_min  
    '   nbird1种群数,loopSum1最大迭代数，error_1误差精度
    '   返回结果依次为拟合度、d、b、c、误差与迭代数
    '********************************************************************************
    Public Sub ExpFitGA(ByVal x1 As String, ByVal y1 As String, ByVal n0 As String, ByVal b01 As String, ByVal c01 As String, ByVal b_max1 As String, ByVal b_min1 As String, ByVal c_max1 As String, ByVal c_min1 As String, ByVal nbird1 As String, ByVal loopSum1 As String, ByVal error_1 As String)
        Dim index As Integer
        Dim x(0) As Double, y(0, 0) As Double, i, j, k, n, m, rows, nbird, loopSum As Integer
        Dim b(0) As Double, c(0) As Double, d(0) As Double, bMax(0) As Double, bMin(0) As Double, cMax(0) As Double
        Dim cMin(0) As Double, error_2 As Double, fit As Double, rnd As Random
        Dim numTemp As Double

        ' Seeded from the tick count, so the default random start values for b and c differ
        ' between runs.
        rnd = New Random(Environment.TickCount)
        ' GetMathIndex returns -1 when the argument isn't a stored variable; x must be one, and
        ' its flattened length fixes the number of data points.
        index = GetMathIndex(x1)
        If index = -1 Then                          '第1个参数必须是变量
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        '变换为列向量
        x = Run_Function.CopyArry2DTo1D(Math1(index).K1)
        index = GetMathIndex(y1)
        If index = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        ' Only total element counts are compared, so a 2×3 y matrix is accepted against six x
        ' values.
        If Math1(index).K1.Length <> x.Length Then
            DispContant("第1、2个矩阵变量维数不一致")
            Exit Sub
        End If
        '变换为列向量
        If Math1(index).m = x.Length Then
            y = Math1(index).K1
        Else
            rows = Math1(index).m - 1
            m = Math1(index).K1.Length \ Math1(index).m - 1
            ReDim y(x.Length - 1, 0)
            j = 0
            For i = 0 To rows
                For k = 0 To m
                    y(j, 0) = Math1(index).K1(i, k)
                    j += 1
                Next
            Next
        End If
        ' n0 gives how many b, c and d values are fitted; empty means one, and anything that fails
        ' CInt or is below 1 is rejected.
        If n0 = "" Then
            n = 1
        Else
            ' n0 passes through GetSymMatrix before conversion, and CInt rounds a fractional value
            ' such as 2.5 instead of rejecting it.
            n0 = GetSymMatrix(n0)
            Try
                n = CInt(n0)
                If n < 1 Then
                    DispContant("第3个参数有误")
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("第3个参数有误")
                Exit Sub
            End Try
        End If
        ' n becomes the top index, so n0="3" gives n=2 and every parameter array below holds three
        ' elements.
        n -= 1
        ReDim b(n), c(n), d(n), bMax(n), bMin(n), cMax(n), cMin(n)
        ' b, c and their four bounds are resolved the same way: a one-element variable is
        ' broadcast, a larger variable must hold exactly n+1 elements and is copied in row-major
        ' order, any other string must parse as a number and is broadcast, and an empty string
        ' falls back to a default.
        If b01 <> "" Then
            index = GetMathIndex(b01)
            If index <> -1 Then
                If Math1(index).K1.Length = 1 Then
                    numTemp = Math1(index).K1(0, 0)
                    For i = 0 To n
                        b(i) = numTemp
                    Next
                Else
                    If Math1(index).K1.Length <> b.Length Then
                        DispContant("第4个参数维数与第3个参数不对应")
                        Exit Sub
                    End If
                    rows = Math1(index).m - 1
                    m = Math1(index).K1.Length \ Math1(index).m - 1
                    j = 0
                    For i = 0 To rows
                        For k = 0 To m
                            b(j) = Math1(index).K1(i, k)
                            j += 1
                        Next
                    Next
                End If
            Else
                Try
                    numTemp = CDbl(b01)
                Catch ex As Exception
                    DispContant("第4个参数有误")
                    Exit Sub
                End Try
                For i = 0 To n
                    b(i) = numTemp
                Next
            End If
        Else
            ' With no start value, each b is drawn uniformly from [0, 3).
            For i = 0 To n
                b(i) = rnd.NextDouble * 3
            Next
        End If

        If c01 <> "" Then
            index = GetMathIndex(c01)
            If index <> -1 Then
                If Math1(index).K1.Length = 1 Then
                    numTemp = Math1(index).K1(0, 0)
                    For i = 0 To n
                        c(i) = numTemp
                    Next
                Else
                    ' Compared with b.Length, which equals the length of every parameter array
                    ' because all were sized together.
                    If Math1(index).K1.Length <> b.Length Then
                        DispContant("第5个参数维数与第3个参数不对应")
                        Exit Sub
                    End If
                    rows = Math1(index).m - 1
                    m = Math1(index).K1.Length \ Math1(index).m - 1
                    j = 0
                    For i = 0 To rows
                        For k = 0 To m
                            c(j) = Math1(index).K1(i, k)
                            j += 1
                        Next
                    Next
                End If
            Else
                Try
                    numTemp = CDbl(c01)
                Catch ex As Exception
                    DispContant("第5个参数有误")
                    Exit Sub
                End Try
                For i = 0 To n
                    c(i) = numTemp
                Next
            End If
        Else
            ' Default starting c values also lie in [0, 3).
            For i = 0 To n
                c(i) = rnd.NextDouble * 3
            Next
        End If

        If b_max1 <> "" Then
            index = GetMathIndex(b_max1)
            If index <> -1 Then
                If Math1(index).K1.Length = 1 Then
                    numTemp = Math1(index).K1(0, 0)
                    For i = 0 To n
                        bMax(i) = numTemp
                    Next
                Else
                    If Math1(index).K1.Length <> b.Length Then
                        DispContant("第6个参数维数与第3个参数不对应")
                        Exit Sub
                    End If
                    rows = Math1(index).m - 1
                    m = Math1(index).K1.Length \ Math1(index).m - 1
                    j = 0
                    For i = 0 To rows
                        For k = 0 To m
                            bMax(j) = Math1(index).K1(i, k)
                            j += 1
                        Next
                    Next
                End If
            Else
                Try
                    numTemp = CDbl(b_max1)
                Catch ex As Exception
                    DispContant("第6个参数有误")
                    Exit Sub
                End Try
                For i = 0 To n
                    bMax(i) = numTemp
                Next
            End If
        Else
            ' The default search range for b is -100 to 100, with bMax set here and bMin below.
            For i = 0 To n
                bMax(i) = 100
            Next
        End If
        If b_min1 <> "" Then
            index = GetMathIndex(b_min1)
            If index <> -1 Then
                If Math1(index).K1.Length = 1 Then
                    numTemp = Math1(index).K1(0, 0)
                    For i = 0 To n
                        bMin(i) = numTemp
                    Next
                Else
                    If Math1(index).K1.Length <> b.Length Then
                        DispContant("第7个参数维数与第3个参数不对应")
                        Exit Sub
                    End If
                    rows = Math1(index).m - 1
                    m = Math1(index).K1.Length \ Math1(index).m - 1
                    j = 0
                    For i = 0 To rows
                        For k = 0 To m
                            bMin(j) = Math1(index).K1(i, k)
                            j += 1
                        Next
                    Next
                End If
            Else
                Try
                    numTemp = CDbl(b_min1)
                Catch ex As Exception
                    DispContant("第7个参数有误")
                    Exit Sub
                End Try
                For i = 0 To n
                    bMin(i) = numTemp
                Next
            End If
        Else
            For i = 0 To n
                bMin(i) = -100
            Next
        End If

        If c_max1 <> "" Then
            index = GetMathIndex(c_max1)
            If index <> -1 Then
                If Math1(index).K1.Length = 1 Then
                    numTemp = Math1(index).K1(0, 0)
                    For i = 0 To n
                        cMax(i) = numTemp
                    Next
                Else
                    If Math1(index).K1.Length <> b.Length Then
                        DispContant("第8个参数维数与第3个参数不对应")
                        Exit Sub
                    End If
                    rows = Math1(index).m - 1
                    m = Math1(index).K1.Length \ Math1(index).m - 1
                    j = 0
                    For i = 0 To rows
                        For k = 0 To m
                            cMax(j) = Math1(index).K1(i, k)
                            j += 1
                        Next
                    Next
                End If
            Else
                Try
                    numTemp = CDbl(c_max1)
                Catch ex As Exception
                    DispContant("第8个参数有误")
                    Exit Sub
                End Try
                For i = 0 To n
                    cMax(i) = numTemp
                Next
            End If
        Else
            ' c also defaults to the range -100 to 100.
            For i = 0 To n
                cMax(i) = 100
            Next
        End If


        If c_min1 <> "" Then
            index = GetMathIndex(c_min1)
            If index <> -1 Then
                If Math1(index).K1.Length = 1 Then
                    numTemp = Math1(index).K1(0, 0)
                    For i = 0 To n
                        cMin(i) = numTemp
                    Next
                Else
                    If Math1(index).K1.Length <> b.Length Then
                        DispContant("第9个参数维数与第3个参数不对应")
                        Exit Sub
                    End If
                    rows = Math1(index).m - 1
                    m = Math1(index).K1.Length \ Math1(index).m - 1
                    j = 0
                    For i = 0 To rows
                        For k = 0 To m
                            cMin(j) = Math1(index).K1(i, k)
                            j += 1
                        Next
                    Next
                End If
            Else
                Try
                    numTemp = CDbl(c_min1)
                Catch ex As Exception
                    DispContant("第9个参数有误")
                    Exit Sub
                End Try
                For i = 0 To n
                    cMin(i) = numTemp
                Next
            End If
        Else
            For i = 0 To n
                cMin(i) = -100
            Next
        End If

        If nbird1 <> "" Then
            nbird1 = GetSymMatrix(nbird1)
            Try
                nbird = CInt(nbird1)
                ' A population size below 1 or unparsable falls back to 200.
                If nbird < 1 Then nbird = 200
            Catch ex As Exception
                nbird = 200
            End Try
        Else
            nbird = 200
        End If
        If loopSum1 <> "" Then
            loopSum1 = GetSymMatrix(loopSum1)
            Try
                ' Going through CDbl first accepts forms such as "3e3" or "2500.6"; CInt then
                ' rounds to an integer, and any parse failure gives 3000.
                loopSum = CInt(CDbl(loopSum1))
            Catch ex As Exception
                loopSum = 3000
            End Try
        Else
            loopSum = 3000
        End If
        If error_1 <> "" Then
            error_1 = GetSymMatrix(error_1)
            Try
                ' The error tolerance defaults to 1e-16 when it is empty or unparsable.
                error_2 = CDbl(error_1)
            Catch ex As Exception
                error_2 = 0.0000000000000001
            End Try
        Else
            error_2 = 0.0000000000000001
        End If
        ' The GA receives the flattened x, the column y, and the start and bound arrays.
        ' Afterwards fit and d are read as results, and b and c are written out as the fitted
        ' values.
        Run_Function.ExpFitGA(x, y, loopSum, error_2, nbird, b, bMax, bMin, c, cMax, cMin, fit, d)
        ' MathIndex finds the output variable for Names(0). fit goes into K1(0,0) without
        ' resizing, so that entry must already exist.
        index = MathIndex(Names(0))
        Math1(index).K1(0, 0) = fit
        Math1(index).m = 1
        显示矩阵(Math1(index).K1, 1, index)
        ' Outputs follow the fixed order fit, d, b, c, error, iterations. Each is written only
        ' when Names has enough entries, so a call with three names gets fit, d and b.
        If Names.Length > 1 Then
            n = d.Length - 1
            index = MathIndex(Names(1))
            ' d, b and c are stored as 1×(n+1) row vectors with m=1, replacing whatever shape the
            ' target held.
            ReDim Math1(index).K1(0, n)
            For i = 0 To n
                Math1(index).K1(0, i) = d(i)
            Next
            Math1(index).m = 1
            显示矩阵(Math1(index).K1, 1, index)
            If Names.Length > 2 Then
                index = MathIndex(Names(2))
                ReDim Math1(index).K1(0, n)
                For i = 0 To n
                    Math1(index).K1(0, i) = b(i)
                Next
                Math1(index).m = 1
                显示矩阵(Math1(index).K1, 1, index)
                If Names.Length > 3 Then
                    index = MathIndex(Names(3))
                    ReDim Math1(index).K1(0, n)
                    For i = 0 To n
                        Math1(index).K1(0, i) = c(i)
                    Next
                    Math1(index).m = 1
                    显示矩阵(Math1(index).K1, 1, index)
                    ' The last two outputs hold whatever error_2 and loopSum contain after the GA
                    ' call. Like fit, they go into K1(0,0) of the existing array.
                    If Names.Length > 4 Then
                        index = MathIndex(Names(4))
                        Math1(index).K1(0, 0) = error_2
                        Math1(index).m = 1
                        显示矩阵(Math1(index).K1, 1, index)
                        If Names.Length > 5 Then
                            index = MathIndex(Names(5))
                            Math1(index).K1(0, 0) = loopSum
                            Math1(index).m = 1
                            显示矩阵(Math1(index).K1, 1, index)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fits a cylindrical surface to points given as three matrix variables. It writes the
    ''' coefficient matrix, a normalised vector built from two of its entries, and the fit value to
    ''' up to three outputs.
    ''' </summary>
    Public Sub CylindFit(x As String, y As String, z As String)
        Dim index As Integer
        Dim MatX As Matrix
        Dim MatY As Matrix
        Dim MatZ As Matrix
        Dim fit As Double
        Dim x1(0) As Double
        Dim y1(0) As Double
        Dim z1(0) As Double
        Dim cylindric(,) As Double = New Double(0, 0) {}
        Dim a As Double

        index = GetMathIndex(x)
        If index = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        MatX = Math1(index)
        index = GetMathIndex(y)
        If index = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        MatY = Math1(index)
        ' x, y and z may have different shapes but need the same total element count, because they
        ' are flattened into matched coordinate lists.
        If MatX.K1.Length <> MatY.K1.Length Then
            DispContant("第1、2个矩阵变量维数不对应")
            Exit Sub
        End If
        index = GetMathIndex(z)
        If index = -1 Then
            DispContant("第3个参数必须为矩阵变量")
            Exit Sub
        End If
        MatZ = Math1(index)
        If MatZ.K1.Length <> MatY.K1.Length Then
            DispContant("第2、3个矩阵变量维数不对应")
            Exit Sub
        End If

        x1 = Run_Function.CopyArry2DTo1D(MatX.K1)
        y1 = Run_Function.CopyArry2DTo1D(MatY.K1)
        z1 = Run_Function.CopyArry2DTo1D(MatZ.K1)
        ' The fit value is returned, and the coefficients are read from cylindric afterwards. They
        ' go to Names(0) as the same array object, not a copy.
        fit = Run_Function.CylindricalSurfaceFit(x1, y1, z1, cylindric)
        index = MathIndex(Names(0))
        Math1(index).m = 1
        Math1(index).K1 = cylindric
        显示矩阵(cylindric, 1, index)
        If Names.Length > 1 Then
            index = MathIndex(Names(1))
            Math1(index).m = 1
            Math1(index).K1 = New Double(0, 2) {}
            ' This normalises (p, q, 1) to unit length, with p=cylindric(0,0) and
            ' q=cylindric(0,2): a=1/sqrt(p²+q²+1) and the stored row is (p·a, q·a, a). Example:
            ' p=q=1 gives a≈0.577 and (0.577, 0.577, 0.577); p=q=0 gives (0, 0, 1). cylindric must
            ' have at least three columns.
            a = cylindric(0, 0) ^ 2 + cylindric(0, 2) ^ 2 + 1
            a = Math.Sqrt(1 / a)
            Math1(index).K1(0, 2) = a
            Math1(index).K1(0, 0) = cylindric(0, 0) * a
            Math1(index).K1(0, 1) = cylindric(0, 2) * a
            显示矩阵(Math1(index).K1, 1, index)
            If Names.Length > 2 Then
                index = MathIndex(Names(2))
                Math1(index).m = 1
                ' The fit value is written into K1(0,0) of the target's existing array, so that
                ' array must hold at least one element.
                Math1(index).K1(0, 0) = fit
                显示矩阵(Math1(index).K1, 1, index)
            End If
        End If
    End Sub
End Class
