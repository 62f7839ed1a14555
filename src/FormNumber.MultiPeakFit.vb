' Reads a fitting request given as text arguments, turns it into arrays, runs
' Run_Function.MultiPeakFit and writes the results back into the form's matrix variables. X and Y
' come from two matrix variables that must have the same row count and the same element count. The
' counts N and m set the sizes of two parameter groups, and each parameter has a start value plus
' two limits. Every parameter may be a number in text, a one-element matrix copied to all slots,
' or a matrix with exactly as many elements as its count, read row by row. After defaults are
' applied and each limit pair is ordered, results go to the variables listed in Names in a fixed
' slot order, and output stops as soon as Names runs out.
Partial Public Class FormNumber
    Inherits Form

    Public Sub MultiPeakFit(
                    ByVal k_x As String,
                    ByVal k_y As String,
                    ByVal k_n As String,
                    ByVal k_m As String,
                    ByVal k_b0 As String,
                    ByVal k_bMax As String,
                    ByVal k_bMin As String,
                    ByVal k_c0 As String,
                    ByVal k_cMax As String,
                    ByVal k_cMin As String,
                    ByVal k_e0 As String,
                    ByVal k_eMax As String,
                    ByVal k_eMin As String,
                    ByVal k_g0 As String,
                    ByVal k_gMax As String,
                    ByVal k_gMin As String,
                    ByVal k_Nbird As String,
                    ByVal k_LoopSum As String, ByVal k_Error0 As String)
        Dim i, j, k, p, q, Index As Integer
        Dim values As Double
        ' Every array starts with one element, so each one exists even when its count is zero and
        ' its block is skipped. b through g and b0 belong to the N group; v, h, emax, emin, gmax,
        ' gmin and e0 belong to the m group.
        Dim X(0), Y(0, 0), b(0), c(0), d(0), e(0), f(0), g(0), h(0), v(0) As Double
        Dim emax(0), emin(0), gmax(0), gmin(0) As Double
        Dim b0(0), e0(0) As Double
        Dim Nbird, LoopSum, m, N As Integer
        Dim Error0 As Double
        ' GetMathIndex returns -1 when the text does not name a matrix variable, so the first two
        ' arguments cannot be literal numbers.
        Index = GetMathIndex(k_x) : If Index = -1 Then DispContant("第1个参数必须为矩阵变量") : Exit Sub
        i = GetMathIndex(k_y) : If i = -1 Then DispContant("第2个参数必须为矩阵变量") : Exit Sub
        ' With equal row counts and equal element counts, the column counts also match, so the
        ' flattened X and the row-by-row Y line up element for element.
        If Math1(Index).m <> Math1(i).m Or Math1(Index).K1.Length <> Math1(i).K1.Length Then DispContant("第1、2个矩阵变量维数不一致") : Exit Sub
        ' X is the first matrix flattened to one dimension. Y gets one row per X element and a
        ' single column. N here only sizes Y and is overwritten by the third argument below.
        X = Run_Function.CopyArry2DTo1D(Math1(Index).K1) : N = X.Length - 1 : ReDim Y(N, 0) : j = 0
        ' Index is reused as the row counter. For a 2x3 matrix, Length \ m gives 3 columns, so Y
        ' takes (0,0),(0,1),(0,2),(1,0),(1,1),(1,2) in that order.
        For Index = 0 To Math1(i).m - 1
            For k = 0 To Math1(i).K1.Length \ Math1(i).m - 1
                Y(j, 0) = Math1(i).K1(Index, k) : j += 1
            Next
        Next
        ' Empty text means that group is unused. A negative count is clamped to 0 rather than
        ' rejected.
        If k_n = "" Then
            N = 0
        Else
            k_n = GetSymMatrix(k_n)
            Try
                ' The text is assigned to an Integer by implicit conversion. Non-numeric text
                ' throws and is reported, while a decimal rounds to the nearest even integer, so
                ' "2.5" gives 2.
                N = k_n
                If N < 0 Then N = 0
            Catch ex As Exception
                DispContant("第3个参数输入有误") : Exit Sub
            End Try
        End If
        If k_m = "" Then
            m = 0
        Else
            k_m = GetSymMatrix(k_m)
            Try
                m = k_m
                If m < 0 Then m = 0
            Catch ex As Exception
                DispContant("第4个参数输入有误") : Exit Sub
            End Try
        End If
        ' Both counts can only be zero here if both were empty, negative or rounded down to 0, and
        ' a fit with no parameters is refused.
        If m = 0 And N = 0 Then DispContant("第3、4个参数至少有一个必须为大于0的整数") : Exit Sub
        If N <> 0 Then
            ' All seven N-group arrays are resized to N, including b0. b0 is not filled in this
            ' method; it is only handed to the fitting routine and written out afterwards.
            k = N - 1 : ReDim b(k), c(k), d(k), e(k), f(k), g(k), b0(k)
            ' Each of the six N-group arguments follows the same pattern. Text that is not a
            ' matrix name is parsed as one number and copied to every slot, and a failed parse
            ' reports that argument's position and stops.
            Index = GetMathIndex(k_b0)
            If Index = -1 Then
                Try
                    values = k_b0
                Catch ex As Exception
                    DispContant("第5个参数有误") : Exit Sub
                End Try
' This label is reached by falling through after parsing the text and by the GoTo from the
' one-element matrix case. Either way, the single value in values fills all N slots.
Loop0:
                For j = 0 To N - 1
                    b(j) = values
                Next
            Else
                ' A 1x1 matrix is treated like a scalar and broadcast to all N slots, even when N
                ' is larger than 1.
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop0
                End If
                ' Only the element count must equal N; the matrix may have any shape with that
                ' many elements.
                If Math1(Index).K1.Length <> N Then DispContant("第5个矩阵变量元素个数与第3个参数不对应") : Exit Sub
                ' k is the last column index, worked out from N and the row count. For N = 6 in a
                ' 2x3 matrix, i = 1 and k = 6 \ 2 - 1 = 2, so j runs 0..5 in row order.
                j = 0 : i = Math1(Index).m - 1 : k = N \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        b(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            ' c is filled from the sixth argument by the same rules; the swap loop below leaves
            ' the larger of each c/d pair in c.
            Index = GetMathIndex(k_bMax)
            If Index = -1 Then
                Try
                    values = k_bMax
                Catch ex As Exception
                    DispContant("第6个参数有误") : Exit Sub
                End Try
Loop1:
                For j = 0 To N - 1
                    c(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop1
                End If
                If Math1(Index).K1.Length <> N Then DispContant("第6个矩阵变量元素个数与第3个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = N \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        c(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            ' d, filled from the seventh argument, holds the smaller value of each c/d pair once
            ' the swap loop has run.
            Index = GetMathIndex(k_bMin)
            If Index = -1 Then
                Try
                    values = k_bMin
                Catch ex As Exception
                    DispContant("第7个参数有误") : Exit Sub
                End Try
Loop2:
                For j = 0 To N - 1
                    d(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop2
                End If
                If Math1(Index).K1.Length <> N Then DispContant("第7个矩阵变量元素个数与第3个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = N \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        d(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            ' e is filled from the eighth argument and is written out later as the fifth result
            ' slot.
            Index = GetMathIndex(k_c0)
            If Index = -1 Then
                Try
                    values = k_c0
                Catch ex As Exception
                    DispContant("第8个参数有误") : Exit Sub
                End Try
Loop3:
                For j = 0 To N - 1
                    e(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop3
                End If
                If Math1(Index).K1.Length <> N Then DispContant("第8个矩阵变量元素个数与第3个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = N \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        e(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            ' f and g, from the ninth and tenth arguments, form the second limit pair of the N
            ' group, ordered so that f is not less than g.
            Index = GetMathIndex(k_cMax)
            If Index = -1 Then
                Try
                    values = k_cMax
                Catch ex As Exception
                    DispContant("第9个参数有误") : Exit Sub
                End Try
Loop4:
                For j = 0 To N - 1
                    f(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop4
                End If
                If Math1(Index).K1.Length <> N Then DispContant("第9个矩阵变量元素个数与第3个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = N \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        f(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            Index = GetMathIndex(k_cMin)
            If Index = -1 Then
                Try
                    values = k_cMin
                Catch ex As Exception
                    DispContant("第10个参数有误") : Exit Sub
                End Try
Loop5:
                For j = 0 To N - 1
                    g(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop5
                End If
                If Math1(Index).K1.Length <> N Then DispContant("第10个矩阵变量元素个数与第3个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = N \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        g(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
        End If
        ' The m group repeats the same three-way parsing for six arguments, checking matrix sizes
        ' against m instead of N.
        If m <> 0 Then
            ' e0 is resized to m but not filled here; like b0, it is only passed to the fitting
            ' routine and written out afterwards.
            i = m - 1 : ReDim v(i), e0(i), h(i), emax(i), emin(i), gmax(i), gmin(i)
            Index = GetMathIndex(k_e0)
            If Index = -1 Then
                Try
                    values = k_e0
                Catch ex As Exception
                    DispContant("第11个参数有误") : Exit Sub
                End Try
Loop6:
                For j = 0 To m - 1
                    v(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop6
                End If
                ' The error message ties this size to the fourth argument, m, not to N.
                If Math1(Index).K1.Length <> m Then DispContant("第11个矩阵变量元素个数与第4个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = m \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        v(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            Index = GetMathIndex(k_eMax)
            If Index = -1 Then
                Try
                    values = k_eMax
                Catch ex As Exception
                    DispContant("第12个参数有误") : Exit Sub
                End Try
Loop7:
                For j = 0 To m - 1
                    emax(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop7
                End If
                If Math1(Index).K1.Length <> m Then DispContant("第12个矩阵变量元素个数与第4个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = m \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        emax(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            Index = GetMathIndex(k_eMin)
            If Index = -1 Then
                Try
                    values = k_eMin
                Catch ex As Exception
                    DispContant("第13个参数有误") : Exit Sub
                End Try
Loop8:
                For j = 0 To m - 1
                    emin(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop8
                End If
                If Math1(Index).K1.Length <> m Then DispContant("第13个矩阵变量元素个数与第4个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = m \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        emin(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            ' h is filled from the fourteenth argument and is written out as the eighth result
            ' slot.
            Index = GetMathIndex(k_g0)
            If Index = -1 Then
                Try
                    values = k_g0
                Catch ex As Exception
                    DispContant("第14个参数有误") : Exit Sub
                End Try
Loop9:
                For j = 0 To m - 1
                    h(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop9
                End If
                If Math1(Index).K1.Length <> m Then DispContant("第14个矩阵变量元素个数与第4个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = m \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        h(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            Index = GetMathIndex(k_gMax)
            If Index = -1 Then
                Try
                    values = k_gMax
                Catch ex As Exception
                    DispContant("第15个参数有误") : Exit Sub
                End Try
Loop10:
                For j = 0 To m - 1
                    gmax(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop10
                End If
                If Math1(Index).K1.Length <> m Then DispContant("第15个矩阵变量元素个数与第4个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = m \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        gmax(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
            Index = GetMathIndex(k_gMin)
            If Index = -1 Then
                Try
                    values = k_gMin
                Catch ex As Exception
                    DispContant("第16个参数有误") : Exit Sub
                End Try
Loop11:
                For j = 0 To m - 1
                    gmin(j) = values
                Next
            Else
                If Math1(Index).K1.Length = 1 Then
                    values = Math1(Index).K1(0, 0)
                    GoTo Loop11
                End If
                If Math1(Index).K1.Length <> m Then DispContant("第16个矩阵变量元素个数与第4个参数不对应") : Exit Sub
                j = 0 : i = Math1(Index).m - 1 : k = m \ Math1(Index).m - 1
                For p = 0 To i
                    For q = 0 To k
                        gmin(j) = Math1(Index).K1(p, q) : j += 1
                    Next
                Next
            End If
        End If
        ' These three settings go through GetSymMatrix before conversion, just as the counts did.
        k_Nbird = GetSymMatrix(k_Nbird)
        k_LoopSum = GetSymMatrix(k_LoopSum)
        k_Error0 = GetSymMatrix(k_Error0)
        Try
            Nbird = k_Nbird
            ' Zero, negative or unparsable values fall back to 100.
            If Nbird < 1 Then Nbird = 100
        Catch ex As Exception
            Nbird = 100
        End Try
        Try
            LoopSum = k_LoopSum
            ' Unlike Nbird, a value of 0 is kept here; only negative or unparsable values fall
            ' back to 3000.
            If LoopSum < 0 Then LoopSum = 3000
        Catch ex As Exception
            LoopSum = 3000
        End Try
        Try
            Error0 = k_Error0
            ' Zero is kept, while negative or unparsable values fall back to 1.0E-12.
            If Error0 < 0 Then Error0 = 1.0E-12
        Catch ex As Exception
            Error0 = 1.0E-12
        End Try
        ' Each limit pair is ordered so that the first array holds the larger value. For example,
        ' c = 1 and d = 5 become c = 5 and d = 1. When N is 0 the loop does not run.
        For j = 0 To N - 1
            If c(j) < d(j) Then values = c(j) : c(j) = d(j) : d(j) = values
            If f(j) < g(j) Then values = f(j) : f(j) = g(j) : g(j) = values
        Next
        For j = 0 To m - 1
            If emax(j) < emin(j) Then values = emax(j) : emax(j) = emin(j) : emin(j) = values
            If gmax(j) < gmin(j) Then values = gmax(j) : gmax(j) = gmin(j) : gmin(j) = values
        Next
        ' The return value replaces Error0 and becomes the first result. values is passed in the
        ' call, and whatever it holds afterwards is written to the second slot. b0, e0 and the
        ' other arrays are written out with the contents they have after the call.
        Error0 = Run_Function.MultiPeakFit(X, Y, N, m, LoopSum, Error0, Nbird, b, c, d, e,
                                            f, g, v, emax, emin, h, gmax, gmin, b0, e0, values)
        ' MathIndex resolves each output name to a variable. The first slot is stored as a single
        ' element in K1(0,0) and shown with 显示矩阵.
        j = MathIndex(Names(0)) : Math1(j).m = 1 : Math1(j).K1(0, 0) = Error0 : 显示矩阵(Math1(j).K1, 1, j)
        ' Each further slot is written only if Names has an entry for it, so a short Names list
        ' ends output early with no error.
        If Names.Length <= 1 Then Exit Sub
        j = MathIndex(Names(1)) : Math1(j).m = 1 : Math1(j).K1(0, 0) = values : 显示矩阵(Math1(j).K1, 1, j)
        If Names.Length <= 2 Then Exit Sub
        If N <> 0 Then
            ' N becomes the last index, so ReDim K1(0, N) makes a row vector with exactly N
            ' elements. Slots 2 to 4 receive b0, b and e in that order.
            N -= 1 : j = MathIndex(Names(2)) : Math1(j).m = 1 : ReDim Math1(j).K1(0, N)
            For i = 0 To N : Math1(j).K1(0, i) = b0(i) : Next : 显示矩阵(Math1(j).K1, 1, j)
            If Names.Length <= 3 Then Exit Sub
            j = MathIndex(Names(3)) : Math1(j).m = 1 : ReDim Math1(j).K1(0, N)
            For i = 0 To N : Math1(j).K1(0, i) = b(i) : Next : 显示矩阵(Math1(j).K1, 1, j)
            If Names.Length <= 4 Then Exit Sub
            j = MathIndex(Names(4)) : Math1(j).m = 1 : ReDim Math1(j).K1(0, N)
            For i = 0 To N : Math1(j).K1(0, i) = e(i) : Next : 显示矩阵(Math1(j).K1, 1, j)
        End If
        If m <> 0 Then
            ' m is turned into the last index before the length check. If output stops here, the
            ' change has no effect.
            m -= 1
            ' Slot 5 gets e0 whether or not slots 2 to 4 were written, so the slot positions do
            ' not move when N is 0.
            If Names.Length <= 5 Then Exit Sub
            j = MathIndex(Names(5)) : Math1(j).m = 1 : ReDim Math1(j).K1(0, m)
            For i = 0 To m : Math1(j).K1(0, i) = e0(i) : Next : 显示矩阵(Math1(j).K1, 1, j)
            If Names.Length <= 6 Then Exit Sub
            j = MathIndex(Names(6)) : Math1(j).m = 1 : ReDim Math1(j).K1(0, m)
            For i = 0 To m : Math1(j).K1(0, i) = v(i) : Next : 显示矩阵(Math1(j).K1, 1, j)
            If Names.Length <= 7 Then Exit Sub
            j = MathIndex(Names(7)) : Math1(j).m = 1 : ReDim Math1(j).K1(0, m)
            For i = 0 To m : Math1(j).K1(0, i) = h(i) : Next : 显示矩阵(Math1(j).K1, 1, j)
        End If
        ' Slot 8 receives LoopSum as it stands after the call, written as a single element.
        If Names.Length <= 8 Then Exit Sub
        j = MathIndex(Names(8)) : Math1(j).m = 1 : Math1(j).K1(0, 0) = LoopSum : 显示矩阵(Math1(j).K1, 1, j)
    End Sub
End Class
