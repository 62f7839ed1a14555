' Fits a Fourier series to two matrix variables with a genetic-style search and stores the results
' back into the matrix variables. Each of the nine text arguments is first resolved through
' GetSymMatrix and then parsed. Parameters 3, 5 and 6 stop the run on bad input, while the rest
' fall back to defaults. The x matrix is flattened and the y matrix is copied into one column.
' These go to Run_Function.FourierFitGA together with the parsed settings. Afterwards min1,
' xrange, K9, A0, B0 and k1 are written, in that order, into the variables listed in Names, as far
' as Names reaches.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Public Sub FourierFitGA(ByVal x0 As String, ByVal y0 As String, ByVal n0 As String, ByVal w0 As String, ByVal Maxw0 As String, ByVal Minw0 As String, ByVal Nbird0 As String, ByVal LoopSum0 As String, ByVal Error_0 As String)
        Dim min1 As Double
        Dim i, j, k1, K3, K2, P, m As Integer
        Dim w1 As Double
        Dim K9, xrange As Double
        Dim a1() As Double = New Double() {0}, A2(,) As Double = New Double(,) {{0}}
        Dim A0(), B0() As Double
        ReDim A0(0)
        ReDim B0(0)
        n0 = GetSymMatrix(n0)
        w0 = GetSymMatrix(w0)
        Maxw0 = GetSymMatrix(Maxw0)
        Minw0 = GetSymMatrix(Minw0)
        Nbird0 = GetSymMatrix(Nbird0)
        LoopSum0 = GetSymMatrix(LoopSum0)
        Error_0 = GetSymMatrix(Error_0)
        Try
            K2 = CInt(n0)
            ' n0 sets how many entries A0 and B0 get, and values below 1 stop the run before any
            ' later parsing.
            If K2 < 1 Then DispContant("第3个参数值不能小于1") : Exit Sub
        Catch sException As Exception
            DispContant("第3个参数有误") : Exit Sub
        End Try
        Dim Max_w As Double, Min_w As Double
        Try
            Max_w = CDbl(Maxw0)
        Catch sException As Exception
            DispContant("第5个参数有误") : Exit Sub
        End Try
        Try
            Min_w = CDbl(Minw0)
        Catch sException As Exception
            DispContant("第6个参数有误") : Exit Sub
        End Try
        ' Bounds given in the wrong order are swapped, so Maxw0 = 2 and Minw0 = 5 give Max_w = 5
        ' and Min_w = 2.
        If Max_w < Min_w Then
            w1 = Max_w
            Max_w = Min_w
            Min_w = w1
        End If

        ' A negative or unparsable tolerance falls back to 1e-12 instead of stopping the run.
        Try
            min1 = CDbl(Error_0)
            If min1 < 0 Then min1 = 0.000000000001
        Catch sException As Exception
            min1 = 0.000000000001
        End Try

        Try
            k1 = CInt(LoopSum0)
            If k1 < 1 Then k1 = 3000
        Catch sException As Exception
            k1 = 3000
        End Try
        ' Without a usable w0, the start value is the midpoint of the bounds, so bounds 2 and 6
        ' give 4.
        Try
            xrange = CDbl(w0)
        Catch sException As Exception
            xrange = (Max_w + Min_w) / 2
        End Try
        Try
            m = CInt(Nbird0)
            If m < 1 Then m = 100
        Catch sException As Exception
            m = 100
        End Try


        i = GetMathIndex(x0)
        If (i = -1) Then DispContant("第1个参数必须为矩阵变量") : Exit Sub
        j = GetMathIndex(y0)
        If (j = -1) Then DispContant("第2个参数必须为矩阵变量") : Exit Sub
        ' Only total element counts are compared, so a 1x6 matrix and a 6x1 matrix pass this
        ' check.
        If Math1(i).K1.Length <> Math1(j).K1.Length Then DispContant("第1、2个矩阵变量维数不对应") : Exit Sub

        a1 = Run_Function.CopyArry2DTo1D(Math1(i).K1)
        K3 = Math1(j).m - 1
        ' P is the last column index of y: its element count divided by its row count, minus one.
        P = Math1(j).K1.Length \ Math1(j).m - 1

        Dim i0, j0, k0 As Integer
        k0 = a1.Length - 1
        ReDim A2(k0, 0)
        k0 = 0
        ' The copy is row-major, so element (i0, j0) lands at row i0*(P+1)+j0 of the single column
        ' A2.
        For i0 = 0 To K3
            For j0 = 0 To P
                A2(k0, 0) = Math1(j).K1(i0, j0)
                k0 = k0 + 1
            Next
        Next
        ' The count becomes a last index, so n0 = 3 gives A0 and B0 three entries each.
        K2 = K2 - 1
        ReDim A0(K2)
        ReDim B0(K2)


        Run_Function.FourierFitGA(a1, A2, min1, k1, m, xrange, Max_w, Min_w, K9, A0, B0)

        ' Names(0) is always written, and each later result is stored only when Names has that
        ' many entries.
        i = MathIndex(Names(0)) : Math1(i).K1(0, 0) = min1
        Math1(i).m = 1
        显示矩阵(Math1(i).K1, 1, i)

        If Names.Length > 1 Then
            i = MathIndex(Names(1)) : Math1(i).K1(0, 0) = xrange
            Math1(i).m = 1
            显示矩阵(Math1(i).K1, 1, i)


            If Names.Length > 2 Then
                i = MathIndex(Names(2)) : Math1(i).K1(0, 0) = K9
                Math1(i).m = 1
                显示矩阵(Math1(i).K1, 1, i)


                If Names.Length > 3 Then
                    ' The target is resized to one row of K2+1 columns before the coefficients are
                    ' copied in.
                    i = MathIndex(Names(3)) : ReDim Math1(i).K1(0, K2)
                    For j = 0 To K2
                        Math1(i).K1(0, j) = A0(j)
                    Next
                    Math1(i).m = 1
                    显示矩阵(Math1(i).K1, 1, i)


                    If Names.Length > 4 Then
                        i = MathIndex(Names(4)) : ReDim Math1(i).K1(0, K2)
                        For j = 0 To K2
                            Math1(i).K1(0, j) = B0(j)
                        Next
                        Math1(i).m = 1
                        显示矩阵(Math1(i).K1, 1, i)


                        If Names.Length > 5 Then
                            i = MathIndex(Names(5)) : Math1(i).K1(0, 0) = k1
                            Math1(i).m = 1
                            显示矩阵(Math1(i).K1, 1, i)

                        End If
                    End If
                End If
            End If
        End If
    End Sub


End Class
