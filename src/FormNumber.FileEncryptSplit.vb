Imports System.Math
Imports Calculator
Imports System.Numerics
Imports System.IO
Imports System.Drawing.Text

Partial Public Class FormNumber
    Inherits Form

    Private Sub SetDataByRange(ByVal obj As String, ByVal setValue As String, ByVal Low_Value As String, ByVal Up_Value As String, ByVal name_ As String)

        Dim i3 As Integer = GetMathIndex(obj)
        If i3 = -1 Then DispContant("第1个参数必须是矩阵变量") : Exit Sub

        setValue = GetSymMatrix(setValue)
        Low_Value = GetSymMatrix(Low_Value)
        Up_Value = GetSymMatrix(Up_Value)

        Dim x, y1, y2, y3 As Double
        If Low_Value = "inf" Then y1 = Double.PositiveInfinity
        If Low_Value = "-inf" Then y1 = Double.NegativeInfinity
        If y1 = 0 Then
            Try
                y1 = CDbl(Low_Value)
            Catch ex As Exception : DispContant("第3个数据参数填写有误") : Exit Sub
            End Try
        End If

        If Up_Value = "inf" Then y2 = Double.PositiveInfinity
        If Up_Value = "-inf" Then y2 = Double.NegativeInfinity
        If y2 = 0 Then
            Try
                y2 = CDbl(Up_Value)
            Catch ex As Exception : DispContant("第4个数据参数填写有误") : Exit Sub
            End Try
        End If
        If y1 > y2 Then x = y1 : y1 = y2 : y2 = x

        If setValue = "inf" Then y3 = Double.PositiveInfinity
        If setValue = "-inf" Then y3 = Double.NegativeInfinity
        If y3 = 0 Then
            Try
                y3 = CDbl(setValue)
            Catch ex As Exception : DispContant("第2个数据参数填写有误") : Exit Sub
            End Try
        End If

        Dim dimension1 As Integer = Math1(i3).m - 1
        Dim dimension2 As Integer = Math1(i3).K1.Length \ Math1(i3).m - 1
        Dim g1(dimension1, dimension2) As Double

        For i As Integer = 0 To dimension1
            For j As Integer = 0 To dimension2

                x = Math1(i3).K1(i, j)
                If (x <= y1 Or x >= y2) Then
                    g1(i, j) = y3
                Else
                    g1(i, j) = x
                End If
            Next
        Next

        i3 = MathIndex(name_)
        dimension1 += 1
        Math1(i3).m = dimension1
        Math1(i3).K1 = g1
        显示矩阵(g1, dimension1, i3)

    End Sub

    Private Sub Chaos(ByRef m1 As String, ByRef n1 As String, ByRef a01 As String, ByRef x1 As String, ByRef y1 As Double, ByRef min1 As Double, ByRef max1 As String, ByRef name_ As String)

        Dim a1(,) As Double
        Dim i, j As Integer
        Dim a, b, c, d As Double
        Dim value1, value2 As Integer

        Try
            value1 = CInt(m1)
            If value1 < 1 Then DispContant("第1个参数有误") : Exit Sub
        Catch ex As Exception : DispContant("第1个参数有误") : Exit Sub
        End Try

        Try
            value2 = CInt(n1)
            If value2 < 1 Then DispContant("第2个参数有误") : Exit Sub
        Catch ex As Exception : DispContant("第2个参数有误") : Exit Sub
        End Try

        Try
            a = CDbl(a01)
        Catch ex As Exception : DispContant("第3个参数有误") : Exit Sub
        End Try

        Dim x, y As Double
        Try : x = CDbl(x1) : Catch ex As Exception : DispContant("第4个参数有误") : Exit Sub : End Try
        Try : y = y1 : Catch ex As Exception : DispContant("第5个参数有误") : Exit Sub : End Try
        Try
            b = CInt(min1)
        Catch ex As Exception : DispContant("第6个参数有误") : Exit Sub
        End Try
        Try
            c = CInt(max1)
        Catch ex As Exception : DispContant("第7个参数有误") : Exit Sub
        End Try

        value1 -= 1 : value2 -= 1
        ReDim a1(value1, value2)
        If c < b Then
            a1(0, 0) = c : c = b : b = a1(0, 0)
        End If
        d = c - b
        a1(0, 0) = a
        For i = 0 To value1
            For j = 0 To value2

                c = Sin(a * x + y)
                c = b + d * Abs(c)
                If (a = c) Then
                    If (a = 0) Then
                        c = b + d * Sin(x * 1.23456 + y + 0.23)
                    Else
                        c = b + d * Sin(a)
                    End If
                End If
                a1(i, j) = c
                a = c
            Next
        Next

        i = MathIndex(name_)
        value1 += 1
        Math1(i).m = value1
        Math1(i).K1 = a1
        显示矩阵(a1, value1, i)
    End Sub

    Private Sub ImageWaterMark(ByVal LoadImage0 As String, ByVal WaterMark0 As String, ByVal LoadImage_x0 As String, ByVal LoadImage_y0 As String, ByVal width0 As String, ByVal height0 As String, ByVal zoon0 As String, ByVal key0 As String, ByRef name_ As String)

        Dim height_ As Integer
        Dim index1 As Integer = GetMathIndex(LoadImage0)
        If index1 = -1 Then DispContant("第1个参数有误") : Exit Sub

        Dim index2 As Integer = GetMathIndex(WaterMark0)
        If index2 = -1 Then DispContant("第2个参数有误") : Exit Sub

        Dim index3 As Integer
        Dim key() As Integer
        Dim index_key As Integer
        Dim index_row As Integer
        Dim index_col As Integer
        Dim Matrix2(,) As Double

        Dim width1, height1, x1, y1 As Integer
        Try
            x1 = Abs(CInt(LoadImage_x0))
        Catch ex As Exception : x1 = 0
        End Try
        Try
            y1 = Abs(CInt(LoadImage_y0))
        Catch ex As Exception : y1 = 0
        End Try

        If width0 = "" Then
            width1 = Math1(index2).m
        Else
            Try
                width1 = CInt(Abs(CInt(width0)))
            Catch ex As Exception : width1 = Math1(index2).m
            End Try
        End If

        If height0 = "" Then
            height_ = Math1(index2).K1.Length \ Math1(index2).m
        Else
            Try
                height_ = Abs(CInt(height0))
            Catch ex As Exception : height_ = Math1(index2).K1.Length \ Math1(index2).m
            End Try
        End If

        Dim zoon As Integer
        Try
            zoon = Abs(CInt(zoon0))
            If zoon = 0 Then zoon = 1
        Catch ex As Exception : zoon = 4
        End Try

        ReDim key(0)
        If key0 = "" Then
            key = Nothing
        Else
            index_key = GetMathIndex(key0)
            If index_key = -1 Then DispContant("最后一个参数有误") : Exit Sub

            index3 = Math1(index_key).K1.Length - 1
            ReDim key(index3)
            index3 = 0
            index_row = Math1(index_key).m
            index_col = Math1(index_key).K1.Length \ index_row - 1
            index_row -= 1
            For i As Integer = 0 To index_row
                For j As Integer = 0 To index_col
                    key(index3) = Math1(index_key).K1(i, j)
                    index3 += 1
                Next
            Next

        End If

        ReDim Matrix2(0, 0)
        With Run_Function
            Matrix2 = .ImageToWaterMark(Math1(index1).K1, Math1(index2).K1, x1, y1, width1 * zoon - 1, height_ * zoon - 1, key, zoon)
        End With
        If Matrix2 Is Nothing Then
            DispContant("请仔细检查你输入的参数是否有误") : Exit Sub
        End If

        index_row = MathIndex(name_)
        Math1(index_row).m = Matrix2.GetLength(0)
        Math1(index_row).K1 = Matrix2
        显示矩阵(Matrix2, Math1(index_row).m, index_row)

    End Sub

    Private Sub ImageHist(ByVal Image_ As String, ByVal InterVal_ As String, ByVal MinValue_ As String, ByVal MaxValue_ As String)

        Dim Math2() As Matrix
        Dim index, i2 As Integer
        Dim Interval, a1, a2 As Double
        Dim dimension1_index, Dimension2_index, super_dimen2 As Integer
        Dim MinValue, MaxValue As Double
        Dim m1 As Matrix
        Dim FormPlot1 As FormFPlot
        Dim Matrix_x(,) As Double
        Dim Matrix_y(,) As Double

        Try
            MinValue = CDbl(MinValue_)
        Catch ex As Exception : DispContant("第3个参数有误") : Exit Sub
        End Try
        Try
            MaxValue = CDbl(MaxValue_)
        Catch ex As Exception : DispContant("第4个参数有误") : Exit Sub
        End Try
        If MinValue > MaxValue Then
            a1 = MinValue
            MinValue = MaxValue
            MaxValue = a1
        ElseIf MinValue = MaxValue Then
            DispContant("第3、4个参数大小不能一样") : Exit Sub
        End If

        Try
            Interval = CDbl(InterVal_)
            If Interval <= 0 Then DispContant("第2个参数有误,此值必须大于0") : Exit Sub
        Catch ex As Exception : DispContant("第2个参数有误") : Exit Sub
        End Try

        Dim i1 As Integer = GetMathIndex(Image_)
        If i1 = -1 Then DispContant("第1个参数必须为矩阵变量") : Exit Sub

        '将数据转到矩阵
        m1 = Math1(i1)

        Dimension2_index = m1.m - 1 : dimension1_index = m1.K1.Length \ m1.m - 1

        super_dimen2 = CInt(Floor((MaxValue - MinValue) / Interval))

        ReDim Matrix_x(0, super_dimen2), Matrix_y(0, super_dimen2)
        For i As Integer = 0 To super_dimen2
            Matrix_x(0, i) = MinValue + Interval * i
        Next
        For i As Integer = 0 To Dimension2_index
            For j As Integer = 0 To dimension1_index
                If (m1.K1(i, j) >= MinValue And m1.K1(i, j) <= MaxValue) Then
                    super_dimen2 = CInt(Floor((m1.K1(i, j) - MinValue) / Interval))
                    Matrix_y(0, super_dimen2) += 1
                End If
            Next
        Next

        ReDim Math2(1)
        Math2(0) = New Matrix
        With Math2(0)
            .m = 1
            .SetK(Matrix_x)
        End With
        Math2(1) = New Matrix
        With Math2(1)
            .m = 1
            .SetK(Matrix_y)
        End With

        FormPlot1 = New FormFPlot
        FormPlot1.x = Math2
        FormPlot1.Number = True
        FormPlot1.Show()

    End Sub

    Private Sub FileEncryption2(ByVal a As String)

        Dim i1 As Integer = GetSymIndex(a)
        Dim a0, a1, a2, a3 As String
        If i1 <> -1 Then a = SymsMath(1, i1)
        If a = "" Then a = "user@mail.example"
        a0 = ""
        Dim n1 As Integer = a.Length
        While (n1 >= 1)
            a0 &= Asc(Mid(a, n1, 1)).ToString
            n1 -= 1
        End While
        n1 = a0.Length Mod 3
        If n1 = 1 Then
            a0 &= "1"
        ElseIf n1 = 2 Then
            a0 &= "12"
        End If
        n1 = a0.Length \ 3
        If n1 = 1 Then
            a1 = Mid(a0, 1, 1) : a2 = Mid(a0, 2, 1) : a3 = Mid(a0, 3, 1)
        Else
            a1 = Mid(a0, 1, 1) & "." & Mid(a0, 2, n1 - 1) : a2 = Mid(a0, n1 + 1, 1) & "." & Mid(a0, n1 + 2, n1 - 1) : a3 = Mid(a0, n1 + n1 + 1, 1) & "." & Mid(a0, n1 + n1 + 2, n1 - 1)
        End If
        FileEncryption(a1, a2, a3, "0", "10", Names(0))
    End Sub

    Private Sub FileEncryption(ByRef a01 As String, ByRef x1 As String, ByRef y1 As Double, ByRef min1 As Double, ByRef max1 As String, ByRef name_ As String)
        Dim a, b, c, d, a1 As Double
        Try : a = CDbl(a01) : Catch ex As Exception : DispContant("第1个参数有误") : Exit Sub : End Try

        Dim x, y As Double
        Try : x = CDbl(x1) : Catch ex As Exception : DispContant("第2个参数有误") : Exit Sub : End Try
        Try : y = y1 : Catch ex As Exception : DispContant("第3个参数有误") : Exit Sub : End Try
        Try : b = CInt(min1) : Catch ex As Exception : DispContant("第4个参数有误") : Exit Sub : End Try
        Try : c = CInt(max1) : Catch ex As Exception : DispContant("第7个参数有误") : Exit Sub : End Try
        If c < b Then a1 = c : c = b : b = a1
        If b < 0 Then DispContant("最小值设置范围不能小于0") : Exit Sub
        d = c - b
        Dim path1 As New OpenFileDialog
        path1.Filter = "文本|*.PDF;*.TXT;*.DOC;*.XML;*.xls;*.WPS;*.Stream;*.Html|加密/解密|*.Encryption|图片|*.PNG;*.JPEG;*.JPG;*.BMP;*.TIFF|视频|*.MP4;*.Rmvb;*.mkv;*.AVI;*.swf;*.flv;*.wmv;*.xv|音频|*.mp3;*.wma|*.*|*.*"
        path1.Multiselect = True
        If path1.ShowDialog = DialogResult.OK Then
            Dim n1 As Double
            Dim n As Integer
            Dim buffer(0) As Byte
            Dim Readfilestream, WriteFileStream As FileStream
            Dim starttime As Integer = Environment.TickCount
            Dim file_ As String
            Dim n2 As Integer
            For Each file_ In path1.FileNames
                Application.DoEvents()
                a1 = a
                n1 = a
                Readfilestream = Nothing : WriteFileStream = Nothing
                Try
                Readfilestream = New FileStream(file_, FileMode.Open)
                file_ &= ".Encryption"
                WriteFileStream = New FileStream(file_, FileMode.Create)
                ReDim buffer(1024)
                n = Readfilestream.Read(buffer, 0, 1024)
                While (n > 0)
                    For n2 = 0 To n - 1
                        a1 = Sin(n1 * x + y)
                        a1 = b + d * Abs(a1)
                        If (n1 = a1) Then
                            If (n1 = 0) Then
                                a1 = b + d * Sin(x * 1.23456 + y + 0.23)
                            Else
                                a1 = b + d * Sin(n1)
                            End If
                        End If
                        n1 = a1
                        buffer(n2) = buffer(n2) Xor (CInt(a1 * 10000) Mod 256)
                    Next
                    WriteFileStream.Write(buffer, 0, n)
                    n = Readfilestream.Read(buffer, 0, 1024)
                End While
                Finally
                    If Readfilestream IsNot Nothing Then Readfilestream.Close()
                    If WriteFileStream IsNot Nothing Then WriteFileStream.Close()
                End Try
            Next
            starttime = Environment.TickCount - starttime
            DispContant("执行完毕,共耗时:" & starttime.ToString & "ms")
        End If
    End Sub

    Private Sub FileSplit(ByVal FileSizeLimit As String)
        Dim path As New OpenFileDialog
        Dim FileSizeLimit_long, x As Long
        Dim n As Long
        Dim n1 As Integer
        If FileSizeLimit = "" Then FileSizeLimit_long = 4 : GoTo Step2
        Try
            FileSizeLimit_long = CLng(FileSizeLimit)
            If CDbl(FileSizeLimit) < 1 Then DispContant("参数不能小于1") : Exit Sub
        Catch ex As Exception
            DispContant("参数有误") : Exit Sub
        End Try
Step2:
        path.Filter = "文本|*.PDF;*.TXT;*.DOC;*.XML;*.xls;*.WPS;*.Stream;*.Html|图片|*.PNG;*.JPEG;*.JPG;*.BMP;*.TIFF|视频|*.MP4;*.Rmvb;*.mkv;*.AVI;*.swf;*.flv;*.wmv;*.xv|音频|*.mp3;*.wma|*.*|*.*"
        path.Multiselect = True
        If path.ShowDialog = DialogResult.OK Then
            Dim buffer(1024) As Byte
            Dim Readfilestream, WriteFileStream As FileStream
            Dim file_ As String
            Dim starttime As Integer = Environment.TickCount
            For Each file_ In path.FileNames
                Application.DoEvents()
                Readfilestream = Nothing : WriteFileStream = Nothing
                Try
                Readfilestream = New FileStream(file_, FileMode.Open)
                n1 = 0
                n = 1
                While (n > 0)
                    WriteFileStream = New FileStream(file_ & "." & n1.ToString, FileMode.Create)
                    n1 += 1
                    If FileSizeLimit_long >= 100 Then
                        x = FileSizeLimit_long
                    Else
                        x = Readfilestream.Length \ FileSizeLimit_long + 1
                    End If
                    While (x >= 1024)
                        n = Readfilestream.Read(buffer, 0, 1024)
                        WriteFileStream.Write(buffer, 0, n)
                        x -= 1024
                    End While
                    If n > 0 And x > 0 Then
                        n = Readfilestream.Read(buffer, 0, x)
                        WriteFileStream.Write(buffer, 0, n)
                    End If
                    WriteFileStream.Close()
                    If Readfilestream.Position >= Readfilestream.Length Then n = 0
                End While
                Finally
                    If Readfilestream IsNot Nothing Then Readfilestream.Close()
                    If WriteFileStream IsNot Nothing Then WriteFileStream.Close()
                End Try
            Next
            starttime = Environment.TickCount - starttime
            DispContant("文件分割完毕,共耗时:" & starttime.ToString & "ms")
        End If
    End Sub

    Private Sub FileMerg()
        Dim file1, file2 As String
        Dim path1 As New OpenFileDialog
        path1.Filter = "*.0|*.0"
        path1.Multiselect = True
        If path1.ShowDialog = DialogResult.OK Then
            Dim n, n3 As Long
            Dim Readfilestream, ReadFileStream2, WriteFileStream As FileStream

            Dim buffer(1024) As Byte
            Dim starttime As Integer = Environment.TickCount
            For Each file_ As String In path1.FileNames
                Application.DoEvents()
                file1 = Mid(file_, 1, file_.Length - 2)
                If My.Computer.FileSystem.FileExists(file1) Then My.Computer.FileSystem.DeleteFile(file1)
                My.Computer.FileSystem.CopyFile(file_, file1)
                Readfilestream = Nothing : ReadFileStream2 = Nothing
                Try
                Readfilestream = New FileStream(file1, FileMode.Open)
                Readfilestream.Position = Readfilestream.Length
                n = 1
                file1 &= "."
                While (My.Computer.FileSystem.FileExists(file1 & n.ToString))
                    ReadFileStream2 = New FileStream(file1 & n.ToString, FileMode.Open)
                    n3 = ReadFileStream2.Read(buffer, 0, 1024)
                    While (n3 > 0)
                        Readfilestream.Write(buffer, 0, n3)
                        n3 = ReadFileStream2.Read(buffer, 0, 1024)
                    End While
                    ReadFileStream2.Close()
                    n += 1
                End While
                Finally
                    If ReadFileStream2 IsNot Nothing Then ReadFileStream2.Close()
                    If Readfilestream IsNot Nothing Then Readfilestream.Close()
                End Try
            Next
            starttime = Environment.TickCount - starttime
            DispContant("文件合并完毕,共耗时:" & starttime.ToString & "ms")
        End If
    End Sub

    Private Sub IntegralData(ByVal t0 As String, ByVal y0 As String, ByVal y1 As String, ByVal name_ As String)

        Dim dimension1_index, dimension2_index, index1 As Integer
        Dim Dimension1, Dimension2 As Integer
        Dim v0(0) As Double, c(0) As Double
        Dim i1, i2, i3 As Integer
        Dim y As Double

        i1 = GetMathIndex(t0)
        If i1 = -1 Then DispContant("第1个参数必须是矩阵变量") : Exit Sub

        i2 = GetMathIndex(y0)
        If i2 = -1 Then DispContant("第2个参数必须是矩阵变量") : Exit Sub

        If Math1(i1).K1.Length <> Math1(i2).K1.Length Or Math1(i1).m <> Math1(i2).m Then DispContant("第1、2个矩阵变量维数不一致") : Exit Sub

        Dimension2 = Math1(i1).m
        Dimension1 = Math1(i1).K1.Length \ Dimension2 - 1
        Dimension2 -= 1
        index1 = Math1(i1).K1.Length - 1

        If y1 = "" Then
            '当第三个参数为空,矩阵置0
            ReDim v0(index1), c(index1)
            index1 = 0
            For i As Integer = 0 To Dimension2
                For j As Integer = 0 To Dimension1
                    v0(index1) = Math1(i1).K1(i, j)
                    c(index1) = Math1(i2).K1(i, j)
                    index1 += 1
                Next
            Next
        Else
            'y1是积分常数，矩阵t0,y0,y1的大小必须一致，矩阵y0减y1等于以t0为横轴的曲线
            i3 = GetMathIndex(y1)
            If i3 = -1 Then DispContant("第3个参数必须是矩阵变量") : Exit Sub

            If Math1(i3).K1.Length <> Math1(i2).K1.Length Or Math1(i3).m <> Math1(i2).m Then DispContant("第1、3个矩阵变量维数不一致") : Exit Sub

            ReDim v0(index1), c(index1)
            index1 = 0
            For i As Integer = 0 To Dimension2
                For j As Integer = 0 To Dimension1
                    v0(index1) = Math1(i1).K1(i, j)
                    c(index1) = Math1(i2).K1(i, j) - Math1(i3).K1(i, j)
                    index1 += 1
                Next
            Next
        End If

        dimension1_index = v0.Length - 1
        y = 0

        For i As Integer = 1 To dimension1_index
            y += (v0(i) - v0(i - 1)) * (c(i) + c(i - 1))
        Next
        y /= 2

        i1 = MathIndex(name_)
        Math1(i1).K1(0, 0) = y
        Math1(i1).m = 1

        显示矩阵(Math1(i1).K1, 1, i1)
    End Sub

End Class
