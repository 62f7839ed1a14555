' Command handlers that image-processing, matrix-editing and wave-propagation commands call with
' their raw string arguments. Each handler turns those strings into numbers or into matrix
' variables held in Math1, and stops with a DispContant message at the first argument it cannot
' use. Heavy work is passed to Run_Function routines. The result is stored in the Math1 slot
' returned by MathIndex for the target name (name_, Name_ or Names(0)) and shown with 显示矩阵. Image
' data moves through these matrices as one ARGB integer per pixel, as produced by Color.ToArgb.
' The wave handler instead fills a script template, runs it and reads its comma-separated output
' back into a matrix.
Imports System.IO
Imports System.Text

Partial Public Class FormNumber : Inherits System.Windows.Forms.Form

#Region "图像处理"
    ''' <summary>
    ''' 设置单个数据
    ''' </summary>
    Private Sub SetValueByIndex(ByRef value0 As String, ByRef a0 As String, ByRef i0 As String, ByRef j0 As String, ByRef name_ As String)
        ' value0 may be a symbol name, so GetSymMatrix resolves it first, and the implicit
        ' String-to-Double conversion then throws on non-numeric text; every argument below
        ' follows this same pattern.
        Dim value As Double
        value0 = GetSymMatrix(value0)
        Try
            value = value0
        Catch ex As Exception
            DispContant("第1个参数无法识别")
            Exit Sub
        End Try
        Dim index0 As Integer = GetMathIndex(a0)
        If index0 = -1 Then
            DispContant("第2个参数非矩阵变量")
            Exit Sub
        End If
        i0 = GetSymMatrix(i0)
        Dim index1 As Integer
        Try
            index1 = i0
        Catch ex As Exception
            DispContant("第3个参数无法识别")
            Exit Sub
        End Try
        ' With no fourth argument, i0 is a 1-based linear index over all elements, counted row by
        ' row, and the valid range is 1 to K1.Length.
        If j0 = "" Then
            Dim len As Integer = Math1(index0).K1.Length
            If index1 < 1 Or index1 > len Then
                DispContant("第3个参数索引不在范围内")
                Exit Sub
            End If
            ' Matrices store their row count in m, so the column count is K1.Length \ m. Example
            ' with 2 rows and 3 columns: index 3 gives row 1, remainder 0, which wraps to row 0,
            ' column 2. Index 4 gives row 1, remainder 1, which becomes column 0.
            Dim n As Integer = Math1(index0).m
            Dim n1 As Integer = Math1(index0).K1.Length \ n
            Dim index11 As Integer = index1 \ n1
            index1 = index1 - index11 * n1
            If index1 = 0 Then
                index1 = n1 - 1
                index11 = index11 - 1
            Else
                index1 = index1 - 1
            End If
            Math1(index0).K1(index11, index1) = value
        Else
            Dim n As Integer = Math1(index0).m
            Dim n1 As Integer = Math1(index0).K1.Length \ n
            ' With four arguments, i0 and j0 are 1-based row and column numbers, checked against m
            ' and the column count before being shifted to 0-based.
            If index1 < 1 Or index1 > n Then
                DispContant("第3个参数索引不在范围内")
                Exit Sub
            End If
            j0 = GetSymMatrix(j0)
            Dim index11 As Integer
            Try
                index11 = j0
            Catch ex As Exception
                DispContant("第4个参数无法识别")
                Exit Sub
            End Try
            If index11 < 1 Or index11 > n1 Then
                DispContant("第4个参数索引不在范围内")
                Exit Sub
            End If
            index1 = index1 - 1
            index11 = index11 - 1
            Math1(index0).K1(index1, index11) = value
        End If
        ' The target variable receives the scalar 1. Only m and the first element are written, and
        ' the display treats it as a single row.
        Dim index_ As Integer = MathIndex(name_)
        Math1(index_).m = 1
        Math1(index_).K1(0, 0) = 1
        显示矩阵(Math1(index_).K1, 1, index_)
    End Sub

    ''' <summary>
    ''' Builds a new matrix the same size as A by passing A, a comparison code, a comparison value
    ''' and a replacement value to Run_Function.Math_Matrix_SetDataByCondition, and stores it in
    ''' name_.
    ''' </summary>
    Private Sub SetDataByCondition(ByRef A As String, ByRef condition As String, ByRef value0 As String, ByRef value As String, ByRef name_ As String)
        Dim index0 As Integer = GetMathIndex(A)
        If index0 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        Dim Type_ As Integer
        condition = GetSymMatrix(condition)
        ' Comparison codes are 0 for =, 1 for >, 2 for <, 4 for >= and 8 for <=. Each of the last
        ' two also accepts reversed, doubled and full-width bracket spellings.
        If condition = "=" Then
            Type_ = 0
        ElseIf condition = ">" Then
            Type_ = 1
        ElseIf condition = "<" Then
            Type_ = 2
        ElseIf condition = ">=" Or condition = "=>" Or condition = "》" Or condition = ">>" Then
            Type_ = 4
        ElseIf condition = "<=" Or condition = "=<" Or condition = "《" Or condition = "<<" Then
            Type_ = 8
        Else
            DispContant("第2个参数无法识别")
            Exit Sub
        End If
        value0 = GetSymMatrix(value0)
        Dim value0_ As Double
        Try
            value0_ = value0
        Catch ex As Exception
            DispContant("第3个参数无法识别")
            Exit Sub
        End Try
        value = GetSymMatrix(value)
        Dim value_ As Double
        Try
            value_ = value
        Catch ex As Exception
            DispContant("第4个参数无法识别")
            Exit Sub
        End Try
        Dim m As Integer = Math1(index0).m
        Dim n As Integer = Math1(index0).K1.Length \ m - 1
        m = m - 1
        Dim K(m, n) As Double
        Run_Function.Math_Matrix_SetDataByCondition(Math1(index0).K1, K, value0_, value_, Type_)
        index0 = MathIndex(name_)
        m = m + 1
        Math1(index0).K1 = K
        Math1(index0).m = m
        显示矩阵(K, m, index0)
    End Sub

    ''' <summary>
    ''' Builds a square convolution template of size np. Type_ 0 selects Gaussian and 1 selects
    ''' Laplacian-of-Gaussian, and the template is stored in Names(0).
    ''' </summary>
    Private Sub ImageTemplate(ByVal np As String, ByVal siga As String, ByRef Type_ As Short)
        Dim np0 As Integer
        Dim siga0 As Double

        np = GetSymMatrix(np)
        siga = GetSymMatrix(siga)

        Try
            np0 = np
            ' The check rejects values below 1 and even values, so 1 itself passes despite the
            ' message text.
            If np0 < 1 Or np0 Mod 2 = 0 Then
                DispContant("第1个参数必须为大于2的奇数")
                Exit Sub
            End If
        Catch dx As Exception
            DispContant("第1个参数必须为大于2的奇数")
            Exit Sub
        End Try
        Try
            siga0 = siga
            ' Only zero is rejected for siga; negative values pass on to Run_Function.
            If siga0 = 0 Then
                DispContant("第2个参数不能为0")
                Exit Sub
            End If
        Catch dx As Exception
            DispContant("第2个参数有误")
            Exit Sub
        End Try

        Dim T(,) As Double
        ' For a Type_ other than 0 or 1, T stays this 1x1 zero matrix and is stored as the result.
        ReDim T(0, 0)

        If Type_ = 0 Then
            T = Run_Function.ImageTemplateGauss(np0, siga0)
        ElseIf Type_ = 1 Then
            T = Run_Function.ImageTemplateGaussLaplacian(np0, siga0)
        End If
        ' np0 is reused here as the index of the result variable.
        np0 = MathIndex(Names(0))
        Math1(np0).K1 = T
        Math1(np0).m = T.GetLength(0)
        显示矩阵(T, Math1(np0).m, np0)
    End Sub

    ''' <summary>
    ''' Computes one automatic threshold for image matrix img by handing a row of candidate levels
    ''' to Run_Function.ImageAutoThreshold, and stores the scalar result in Names(0).
    ''' </summary>
    Private Sub ImageAutoThreshold(ByVal img As String, ByVal lev As String)
        Dim img0 As Integer = GetMathIndex(img)
        If img0 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        Dim level As Integer
        Dim k0 As Double
        If lev = "" Then
            ' With no second argument, 256 levels (indices 0 to 255) are spread over the image's
            ' value range.
            level = 255
' Re0 is also reached by GoTo from the else branch, once a level count has been taken from lev.
Re0:        Dim m, n As Integer
            m = Math1(img0).m
            n = Math1(img0).K1.Length \ m - 1
            m = m - 1
            Dim max0, min0 As Double
            ' Seeding both max0 and min0 with the first element makes the ElseIf pair enough to
            ' track both extremes.
            max0 = Math1(img0).K1(0, 0)
            min0 = max0
            Dim i, j As Integer
            For i = 0 To m
                For j = 0 To n
                    If Math1(img0).K1(i, j) > max0 Then
                        max0 = Math1(img0).K1(i, j)
                    ElseIf Math1(img0).K1(i, j) < min0 Then
                        min0 = Math1(img0).K1(i, j)
                    End If
                Next
            Next
            Dim levels(0, level) As Double
            ' The range is split into level + 1 equal steps starting at min0. Example: min 0, max
            ' 256 and level 255 give a step of 1 and candidates 0, 1, …, 255. The maximum itself
            ' is never a candidate.
            k0 = (max0 - min0) / (level + 1)
            For i = 0 To level
                levels(0, i) = min0
                min0 = min0 + k0
            Next
            k0 = Run_Function.ImageAutoThreshold(Math1(img0).K1, levels)
        Else
            ' lev can be a plain number, a 1x1 matrix holding the level count, or a larger matrix
            ' whose elements are used directly as the candidate levels.
            Dim lev0 As Integer = GetMathIndex(lev)
            If lev0 = -1 Then
                lev = GetSymMatrix(lev)
                Try
                    level = lev
                Catch ex As Exception
                    DispContant("第2个参数有误")
                    Exit Sub
                End Try
            ElseIf Math1(lev0).K1.Length = 1 Then
                level = Math1(lev0).K1(0, 0)
            Else
                ' Caller-supplied levels skip the min/max scan entirely, and control jumps
                ' straight to storing the result.
                k0 = Run_Function.ImageAutoThreshold(Math1(img0).K1, Math1(lev0).K1)
                GoTo Re1
            End If
            ' Counts below 1 are rejected; a valid count jumps back to Re0 to build evenly spaced
            ' levels.
            If level < 1 Then
                DispContant("第2个参数必须不小于1")
                Exit Sub
            End If
            GoTo Re0
        End If
Re1:
        img0 = MathIndex(Names(0))
        ' The result is written as a scalar: only m and element (0,0) of the existing array
        ' change.
        Math1(img0).m = 1
        Math1(img0).K1(0, 0) = k0
        显示矩阵(Math1(img0).K1, 1, img0)
    End Sub

    ''' <summary>
    ''' Convolves image matrix img with kernel matrix p through Run_Function.ImageFilter and stores
    ''' the filtered matrix in Names(0).
    ''' </summary>
    Private Sub ImageFilter(ByVal img As String, ByVal p As String)
        Dim img0 As Integer = GetMathIndex(img)
        If img0 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        Dim p0 As Integer = GetMathIndex(p)
        If p0 = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        Dim N(,) As Double
        ReDim N(0, 0)
        N = Run_Function.ImageFilter(Math1(img0).K1, Math1(p0).K1)
        ' Nothing from Run_Function.ImageFilter signals a kernel whose dimensions are unusable,
        ' and the message reports it as such.
        If N Is Nothing Then
            DispContant("第2个矩阵变量行列数必须为大于2的奇数")
            Exit Sub
        End If
        img0 = MathIndex(Names(0))
        Math1(img0).m = N.GetLength(0)
        Math1(img0).K1 = N
        显示矩阵(N, Math1(img0).m, img0)
    End Sub

    ''' <summary>
    ''' Applies a median filter with an odd window of at least 3 and stores the result in Names(0).
    ''' </summary>
    Private Sub ImageMedianFilter(ByVal img As String, ByVal n As String, ByVal IsModify As String)
        Dim img0 As Integer = GetMathIndex(img)
        If img0 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        Dim m As Integer

        n = GetSymMatrix(n)

        Try
            m = n
            If m < 3 Or m Mod 2 = 0 Then
                DispContant("第2个参数必须为大于2的奇数")
                Exit Sub
            End If
        Catch dx As Exception
            DispContant("第2个参数必须为大于2的奇数")
            Exit Sub
        End Try

        IsModify = GetSymMatrix(IsModify)

        Dim filtered(,) As Double
        ReDim filtered(0, 0)

        ' Any third argument other than the text "0", including an empty one, passes True as the
        ' modify flag.
        filtered = Run_Function.ImageMedianFilter(Math1(img0).K1, m, IsModify <> "0")

        img0 = MathIndex(Names(0))
        Math1(img0).K1 = filtered
        Math1(img0).m = filtered.GetLength(0)
        显示矩阵(filtered, Math1(img0).m, img0)
    End Sub

    ''' <summary>
    ''' Converts an image to a gray or binary matrix using normalised RGB weights and a split value,
    ''' and stores it in Name_.
    ''' </summary>
    Private Sub ImageToBinary(ByRef A As String, ByRef SplitValue0 As String, ByRef R0 As String, ByRef G0 As String, ByRef B0 As String, ByRef Name_ As String)
        Dim img0 As Integer = GetMathIndex(A)
        Dim j, n, m As Integer
        Dim SplitValue As Integer
        Dim rWeight, gWeight, bWeight, w As Single
        Dim K(0, 0) As Double
        ' When A is not a matrix variable it is treated as a file path. The path can come from a
        ' symbol's text (SymsMath(1, idx)), from A itself, or from an open-file dialog when the
        ' text is empty.
        If img0 = -1 Then
            img0 = GetSymIndex(A)
            If img0 <> -1 Then
                A = SymsMath(1, img0)
            End If
            If A = "" Then
                Dim fd As New OpenFileDialog
                fd.Filter = "*.Image|*.PNG;*.BMP;*.JPG;*.JPEG;*.TIFF|*.*|*.*"
                If fd.ShowDialog <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                Else
                    A = fd.FileName
                End If
            End If
            Dim img2 As Bitmap
            If My.Computer.FileSystem.FileExists(A) Then
                Try
                    img2 = Image.FromFile(A)
                Catch ex As Exception
                    DispContant("第1个变量无法识别")
                    Exit Sub
                End Try
            Else
                DispContant("第1个变量无法识别")
                Exit Sub
            End If
            ' The first index runs over width and the second over height, so matrix rows
            ' correspond to image columns. img0 is reused as the x loop variable.
            m = img2.Width - 1
            n = img2.Height - 1
            ReDim K(m, n)
            For img0 = 0 To m
                For j = 0 To n
                    ' Each pixel is stored as its 32-bit ARGB integer. Fully opaque colours
                    ' therefore appear as negative numbers.
                    K(img0, j) = img2.GetPixel(img0, j).ToArgb
                Next
            Next
            ' Disposing the bitmap releases the file handle taken by Image.FromFile.
            img2.Dispose()
        Else
            Math1(img0).GetK(K)
        End If

        SplitValue0 = GetSymMatrix(SplitValue0)
        Try
            SplitValue = SplitValue0
        Catch ex As Exception
            DispContant("第2个变量无法识别")
            Exit Sub
        End Try

        R0 = GetSymMatrix(R0)
        Try
            ' Weights are taken as absolute values, so a negative weight counts the same as its
            ' positive value.
            rWeight = Math.Abs(CDbl(R0))
        Catch ex As Exception
            DispContant("第3个变量无法识别")
            Exit Sub
        End Try

        G0 = GetSymMatrix(G0)
        Try
            gWeight = Math.Abs(CDbl(G0))
        Catch ex As Exception
            DispContant("第4个变量无法识别")
            Exit Sub
        End Try

        B0 = GetSymMatrix(B0)
        Try
            bWeight = Math.Abs(CDbl(B0))
        Catch ex As Exception
            DispContant("第5个变量无法识别")
            Exit Sub
        End Try

        ' Weights are scaled to sum to 1, for example 3, 6 and 1 become 0.3, 0.6 and 0.1. An
        ' all-zero set falls back to equal thirds, which avoids dividing by zero.
        w = rWeight + gWeight + bWeight
        If w = 0 Then
            rWeight = 1 / 3
            gWeight = 1 / 3
            bWeight = 1 / 3
        Else
            rWeight = rWeight / w
            gWeight = gWeight / w
            bWeight = bWeight / w
        End If

        ' K is passed as both input and output, so the converted data replaces the pixel data in
        ' place. A False return means the values were not valid pixel data.
        If Run_Function.ImageToGrayBinary(K, rWeight, gWeight, bWeight, K, SplitValue) Then
            img0 = MathIndex(Name_)
            m = K.GetLength(0)
            Math1(img0).m = m
            Math1(img0).K1 = K
            显示矩阵(K, m, img0)
        Else
            DispContant("第1个变量里的数据超出范围")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Applies an image effect with two integer parameters and stores the output in Names(0). Only
    ''' Type_ 0, emboss, fills N; any other Type_ stores the 1x1 zero matrix from the ReDim.
    ''' </summary>
    Private Sub ImageEffect(ByVal obj As String, ByVal value1 As String, ByVal value2 As String, ByRef Type_ As Short)
        Dim img0 As Integer = GetMathIndex(obj)
        If img0 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        value1 = GetSymMatrix(value1)
        Dim value1_ As Double
        Try
            ' CInt rounds the argument to an integer before it is held as a Double, so 2.6 becomes
            ' 3.
            value1_ = CInt(value1)
        Catch ex As Exception
            DispContant("第2个参数有误")
            Exit Sub
        End Try
        value2 = GetSymMatrix(value2)
        Dim value2_ As Double
        Try
            value2_ = CInt(value2)
        Catch ex As Exception
            DispContant("第3个参数有误")
            Exit Sub
        End Try
        Dim N(,) As Double
        ReDim N(0, 0)
        If Type_ = 0 Then
            If Run_Function.ImageToEmboss(Math1(img0).K1, value1_, value2_, N) = False Then
                DispContant("第1个参数有误,请检查数据是否符合图像数据")
                Exit Sub
            End If
        End If
        img0 = MathIndex(Names(0))
        Math1(img0).K1 = N
        Math1(img0).m = N.GetLength(0)
        显示矩阵(N, Math1(img0).m, img0)
    End Sub

    ''' <summary>
    ''' Splits an ARGB image matrix into three hue/saturation/brightness matrices. The first always
    ''' goes to Names(0); the second and third are stored only when the command named a second or
    ''' third output variable.
    ''' </summary>
    Private Sub ImageToHSB(ByVal img As String)
        Dim img0 As Integer = GetMathIndex(img)
        If img0 = -1 Then
            DispContant("参数必须是矩阵变量")
            Exit Sub
        End If
        Dim N1(,) As Double
        Dim N2(,) As Double
        Dim N3(,) As Double
        ReDim N1(0, 0)
        ReDim N2(0, 0)
        ReDim N3(0, 0)
        If Run_Function.ImageToHSB(Math1(img0).K1, N1, N2, N3) = False Then
            DispContant("参数里的元素范围有误")
            Exit Sub
        End If
        img0 = MathIndex(Names(0))
        Math1(img0).K1 = N1
        Math1(img0).m = N1.GetLength(0)
        显示矩阵(N1, Math1(img0).m, img0)

        If Names.Length > 1 Then
            img0 = MathIndex(Names(1))
            Math1(img0).K1 = N2
            Math1(img0).m = N2.GetLength(0)
            显示矩阵(N2, Math1(img0).m, img0)
            If Names.Length > 2 Then
                img0 = MathIndex(Names(2))
                Math1(img0).K1 = N3
                Math1(img0).m = N3.GetLength(0)
                显示矩阵(N3, Math1(img0).m, img0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores 1 in name_ when every pixel of an image (matrix or file) has equal red, green and
    ''' blue channels, and 0 otherwise.
    ''' </summary>
    Private Sub ImageIsGray(ByRef A As String, ByRef name_ As String)
        Dim img0 As Integer = GetMathIndex(A)
        Dim j, n, m As Integer
        Dim K As Integer
        If img0 <> -1 Then
            Dim img1 As Matrix = Math1(img0)
            n = img1.m - 1
            m = img1.K1.Length \ img1.m - 1
            For img0 = 0 To n
                For j = 0 To m
                    ' Opaque ARGB values run from -16777216 (black) to -1 (white). Anything
                    ' non-negative or below that range is refused before any channel test.
                    If img1.K1(img0, j) >= 0 Or img1.K1(img0, j) < -16777216 Then
                        DispContant("矩阵变量元素值超出图片数据矩阵值")
                        Exit Sub
                    End If
                Next
            Next
            For img0 = 0 To n
                For j = 0 To m
                    ' Adding 16777216 strips the alpha byte and leaves a 24-bit RGB value.
                    ' Example: gray 128 is -8355712, which becomes 8421504.
                    K = img1.K1(img0, j) + 16777216
                    Dim rr, gg, bb As Integer
                    ' The lowest byte is compared with the highest byte and then with the middle
                    ' byte. For 8421504 these are 128, 128 and 128 (8421504 \ 256 = 32896 and
                    ' 32896 \ 256 = 128), so the pixel counts as gray.
                    bb = K \ 256
                    rr = K - bb * 256
                    K = bb
                    bb = K \ 256
                    ' The first mismatching pixel settles the answer, so the scan stops there and
                    ' jumps to Re0 with 0.
                    If rr <> bb Then
                        K = 0
                        GoTo Re0
                    End If
                    gg = K - bb * 256
                    If rr <> gg Then
                        K = 0
                        GoTo Re0
                    End If
                Next
            Next
            K = 1
        Else
            ' File input is resolved the same way as in ImageToBinary: symbol text, a direct path,
            ' or a file dialog.
            img0 = GetSymIndex(A)
            If img0 <> -1 Then
                A = SymsMath(1, img0)
            End If
            If A = "" Then
                Dim fd As New OpenFileDialog
                fd.Filter = "*.Image|*.PNG;*.BMP;*.JPG;*.JPEG;*.TIFF|*.*|*.*"
                If fd.ShowDialog <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                Else
                    A = fd.FileName
                End If
            End If
            Dim img2 As Bitmap
            If My.Computer.FileSystem.FileExists(A) Then
                Try
                    img2 = Image.FromFile(A)
                Catch ex As Exception
                    DispContant("无法识别的变量")
                    Exit Sub
                End Try
            Else
                DispContant("无法识别的变量")
                Exit Sub
            End If
            m = img2.Width - 1
            n = img2.Height - 1
            For img0 = 0 To m
                For j = 0 To n
                    Dim color0 As System.Drawing.Color
                    color0 = img2.GetPixel(img0, j)
                    ' For files the channels are compared directly through GetPixel, and the
                    ' bitmap is disposed on both the early-exit path and the normal path.
                    If color0.R <> color0.G Or color0.R <> color0.B Then
                        K = 0
                        img2.Dispose()
                        GoTo Re0
                    End If
                Next
            Next
            img2.Dispose()
            K = 1
        End If
Re0:
        img0 = MathIndex(name_)
        Math1(img0).m = 1
        Math1(img0).K1(0, 0) = K
        显示矩阵(Math1(img0).K1, 1, img0)
    End Sub

    ''' <summary>
    ''' Returns a single-row matrix with one column per name in arry.
    ''' </summary>
    Private Sub VariableIsExist(ByRef arry() As String, ByRef Name_ As String)
        Dim j, N, m As Integer
        Dim K(,) As Double
        m = arry.Length
        N = m - 1
        ReDim K(0, N)
        For j = 0 To N
            m = GetMathIndex(arry(j))
            ' A matrix variable scores 1, a symbol scores 2, and an unknown name keeps the default
            ' 0. The matrix check runs first, so a name that is both scores 1.
            If m <> -1 Then
                K(0, j) = 1
            Else
                m = GetSymIndex(arry(j))
                If m <> -1 Then
                    K(0, j) = 2
                End If
            End If
        Next
        m = MathIndex(Name_)
        Math1(m).m = 1
        Math1(m).K1 = K
        显示矩阵(K, 1, m)
    End Sub

#End Region

#Region "动态波形传播"

    ''' <summary>
    ''' Computes dynamic wave displacement at point (x0, z0) for each time value in t. It does this
    ''' by filling the DynamicWaveP.sym script template, running it with RunCode and reading its
    ''' output into a matrix the same shape as t.
    ''' </summary>
    Public Sub DynamicWavePropagation(ByRef f As String, ByRef t As String, ByRef x0 As String, ByRef z0 As String, ByRef Vp0 As String, ByRef Vs0 As String, ByRef Density0 As String, ByRef n0 As String, ByRef name_ As String, ByRef IsU As Boolean)
        Dim path As String = ApplicationDirectoryName & "DynamicWaveP.sym"
        If Not My.Computer.FileSystem.FileExists(path) Then
            DispContant("文件丢失:" & path)
            Exit Sub
        End If
        ' displacementStr is built from f with variable t and appended to the end of the finished
        ' script.
        Dim displacementStr As String = SymFunction(f, Nothing, "t")
        Dim Index0 As Integer = GetMathIndex(t)
        Dim t0_ As Double
        Dim t0 As Matrix
        ' A scalar time is wrapped in a new 1x1 Matrix so the rest of the method can always handle
        ' t as a matrix.
        If Index0 = -1 Then
            Try
                t0_ = t
            Catch ex As Exception
                DispContant("第2个参数无法识别")
                Exit Sub
            End Try
            t0 = New Matrix
            t0.K1(0, 0) = t0_
            t0.m = 1
        Else
            t0 = Math1(Index0)
        End If

        Dim x0_ As Double
        x0 = GetSymMatrix(x0)
        Try
            x0_ = x0
        Catch ex As Exception
            DispContant("第3个参数无法识别")
            Exit Sub
        End Try

        Dim z0_ As Double
        z0 = GetSymMatrix(z0)
        Try
            z0_ = z0
        Catch ex As Exception
            DispContant("第4个参数无法识别")
            Exit Sub
        End Try

        Dim Vp0_ As Double
        Vp0 = GetSymMatrix(Vp0)
        Try
            Vp0_ = Vp0
            If Vp0_ <= 0 Then
                DispContant("第5个参数[横波波速]必须大于0")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第5个参数无法识别")
            Exit Sub
        End Try

        Dim Vs0_ As Double
        Vs0 = GetSymMatrix(Vs0)
        Try
            Vs0_ = Vs0
            If Vs0_ <= 0 Then
                DispContant("第6个参数[纵波波速]必须大于0")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第6个参数无法识别")
            Exit Sub
        End Try

        Dim Density0_ As Double
        Density0 = GetSymMatrix(Density0)
        Try
            Density0_ = Density0
            If Density0_ <= 0 Then
                DispContant("第7个参数[介质密度]必须大于0")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第7个参数无法识别")
            Exit Sub
        End Try

        ' Non-positive or unreadable counts fall back to 500 instead of aborting.
        Dim n0_ As Integer
        n0 = GetSymMatrix(n0)
        Try
            n0_ = n0
            If n0_ <= 0 Then
                n0_ = 500
            End If
        Catch ex As Exception
            n0_ = 500
        End Try

        Dim tempPath As String = Run_Function.GetTempFilePath()
        Dim m, n As Integer
        Dim i, j As Integer
        m = t0.m - 1
        n = t0.K1.Length \ t0.m - 1
        Dim Str0 As String = ""
        Dim q_ As Integer = 0
        ' Time values are written in invariant culture, each followed by a comma, with a semicolon
        ' after each row. The buffer is flushed to the temp file every 512 values to keep string
        ' concatenation short.
        For i = 0 To m
            For j = 0 To n
                Str0 = Str0 & t0.K1(i, j).ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
                q_ = q_ + 1
                If q_ >= 512 Then
                    q_ = 0
                    IO.File.AppendAllText(tempPath, Str0, Encoding.UTF8)
                    Str0 = ""
                End If
            Next
            Str0 = Str0 & ";"
        Next
        IO.File.AppendAllText(tempPath, Str0, Encoding.UTF8)
        Dim script As String = My.Computer.FileSystem.ReadAllText(path, Encoding.UTF8)
        ' Placeholders are matched case-insensitively, and numbers are inserted as
        ' invariant-culture text so the decimal separator is always a period.
        script = RegReplace(script, "(?i)@Path", tempPath)
        script = RegReplace(script, "(?i)@x", x0_.ToString(System.Globalization.CultureInfo.InvariantCulture))
        script = RegReplace(script, "(?i)@z", z0_.ToString(System.Globalization.CultureInfo.InvariantCulture))
        script = RegReplace(script, "(?i)@Vp", Vp0_.ToString(System.Globalization.CultureInfo.InvariantCulture))
        script = RegReplace(script, "(?i)@Vs", Vs0_.ToString(System.Globalization.CultureInfo.InvariantCulture))
        script = RegReplace(script, "(?i)@Density", Density0_.ToString(System.Globalization.CultureInfo.InvariantCulture))
        script = RegReplace(script, "(?i)@n", n0_.ToString)
        ' f is inserted as given, not resolved through GetSymMatrix.
        script = RegReplace(script, "(?i)@F", f)
        If IsU Then
            script = RegReplace(script, "(?i)@Is", "True")
        Else
            script = RegReplace(script, "(?i)@Is", "False")
        End If

        script = script & vbCrLf & displacementStr
        f = RunCode(script, False)
        ' An empty return from RunCode means the script failed. Otherwise the return value is the
        ' path of a comma-separated output file, which is deleted once read.
        If f = "" Then
            DispContant("执行出错")
            Exit Sub
        Else
            script = My.Computer.FileSystem.ReadAllText(f, Encoding.UTF8)
            My.Computer.FileSystem.DeleteFile(f)
            Dim num() As String = script.Split(",")
            Dim idx As Integer = 0
            Dim K(m, n) As Double
            ' Values are read back in row-major order into an array with the same bounds as t.
            ' This assumes the script writes at least one value per time element.
            For i = 0 To m
                For j = 0 To n
                    K(i, j) = Double.Parse(num(idx), System.Globalization.CultureInfo.InvariantCulture)
                    idx = idx + 1
                Next
            Next
            Index0 = MathIndex(name_)
            Math1(Index0).K1 = K
            ' m is turned back from a last-row index into a row count before it is stored in the
            ' result variable.
            m = m + 1
            Math1(Index0).m = m
            显示矩阵(K, m, Index0)
        End If
    End Sub
#End Region

End Class
