' Fits a feed-forward neural network to sample data by generating code from a template and running
' it. nlinFitNN reads the sample and target matrices from Math1 and parses the optional iteration,
' step and error limits and the activation functions. It then reads per-layer groups of start,
' upper-bound and lower-bound parameter matrices and checks that the layer shapes chain down to a
' single output. The samples go to a temp file, and the template's placeholders are filled with
' generated functions, declarations and forward-pass code before RunCode executes it. The returned
' weights, iteration count and residual are stored into the matrix variables named in Names and
' displayed.
Imports System.IO
Imports System.Text

Partial Public Class FormNumber
    Inherits Form
#Region "神经网络拟合"
    '神经网络拟合
    '参数1:样本数据矩阵
    '参数2:样本目标值矩阵
    '参数3:最大迭代次数(直接回车为200)
    '参数4:每次作用最大次数(直接回车为30000)
    '参数5:最小误差(直接回车为1.0E-12)
    '参数6:激励函数(直接回车为"1/(1+exp(x))")
    Private Sub nlinFitNN(ByRef ar() As String, ByRef Type_ As Int16)
        ' The code template must sit in the application directory; without it nothing is parsed or
        ' run.
        Dim strFilePath As String = ApplicationDirectoryName & "nlinFitNN.sym"
        If Not My.Computer.FileSystem.FileExists(strFilePath) Then
            DispContant("文件丢失:" & strFilePath)
            Return
        End If
        Dim QiuJie, miu As Double
        Dim strS() As String
        Dim i, j, k, dim3, aSymIndex, count As Int32
        Dim n1, n2, n3, n42, n47, tempStr As String
        Dim Arg, m2, m3, i1 As Int32
        Dim paramLen As Int32
        ' Arguments after ar(5) come in groups of four (start values, upper bound, lower bound,
        ' next layer's activation), so Arg is the last layer index.
        paramLen = ar.Length
        If paramLen < 6 Then
            Arg = 0
        Else
            ' CInt rounds, so Arg can overshoot and the next check pulls it back. For paramLen 9,
            ' 3/4 rounds to 1, and 1*4+6=10 exceeds 9, giving Arg 0. For paramLen 10, Arg is 1,
            ' and layer 1 then takes all-default bounds.
            Arg = CInt((paramLen - 6) / 4)
            If Arg * 4 + 6 > paramLen Then
                Arg -= 1
            End If
        End If
        ' Each array holds Arg+1 layers, indexed 0 to Arg. Math7 holds start values, Math5 upper
        ' bounds and Math6 lower bounds.
        Dim Math7(Arg) As Matrix
        Dim Math5(Arg) As Matrix
        Dim Math6(Arg) As Matrix
        Dim lrs(Arg), lca(Arg) As Int32
        Dim str_f(Arg) As String
        Dim ndim As Integer
        ndim = GetMathIndex(ar(0))
        If ndim = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Return
        End If
        Dim Math3 As Matrix = Math1(ndim)
        ndim = GetMathIndex(ar(1))
        If ndim = -1 Then
Label0:
            DispContant("第2个参数必须为列数为1的矩阵变量")
            Return
        End If
        Dim Math4 As Matrix = Math1(ndim)
        ' The target must be a single column, so its element count must equal its row count.
        If Math4.m <> Math4.K1.Length Then
            GoTo Label0
        End If
        If Math4.m <> Math3.m Then
            DispContant("第1、2个矩阵变量行数不一致")
            Return
        End If
        ' A blank, non-numeric or negative iteration limit falls back to 200.
        If paramLen > 2 Then
            If ar(2) = "" Then
                m2 = 200
            Else
                ar(2) = GetSymMatrix(ar(2))
                Try
                    m2 = CInt(ar(2))
                    If m2 < 0 Then
                        m2 = 200
                    End If
                Catch ex As Exception
                    m2 = 200
                End Try
            End If
        Else
            m2 = 200
        End If
        If paramLen > 3 Then
            If ar(3) = "" Then
                m3 = 30000
            Else
                ' Unlike m2, any integer is accepted here, including negatives.
                ar(3) = GetSymMatrix(ar(3))
                Try
                    m3 = CInt(ar(3))
                Catch ex As Exception
                    m3 = 30000
                End Try
            End If
        Else
            m3 = 30000
        End If
        If paramLen > 4 Then
            If ar(4) = "" Then
                miu = 0.000000000001
            Else
                ar(4) = GetSymMatrix(ar(4))
                Try
                    miu = CDbl(ar(4))
                Catch ex As Exception
                    miu = 0.000000000001
                End Try
            End If
        Else
            miu = 0.000000000001
        End If
        If paramLen > 5 Then
            If ar(5) = "" Then
                str_f(0) = "1/(1+exp(x))"
            Else
                ' The activation may be given as a symbol name, resolved through SymsMath, or as a
                ' literal expression in x.
                aSymIndex = GetSymIndex(ar(5))
                If aSymIndex = -1 Then
                    str_f(0) = ar(5)
                Else
                    str_f(0) = SymsMath(1, aSymIndex)
                End If
            End If
        Else
            str_f(0) = "1/(1+exp(x))"
        End If
        count = 0 '用于计算数据的个数
        i = 6
        ' Each pass fills one layer. A missing argument becomes a one-element matrix with m=1, and
        ' the upper bound defaults to 1.
        Do
            If i < paramLen Then
                ndim = GetMathIndex(ar(i))
                If ndim = -1 Then
                    Try
                        QiuJie = CDbl(ar(i))
                    Catch ex As Exception
                        DispContant("第" & (i + 1).ToString & "参数有误")
                        Return
                    End Try
                    Math7(count) = New Matrix
                    Math7(count).K1(0, 0) = QiuJie
                    Math7(count).m = 1
                Else
                    Math7(count) = Math1(ndim)
                End If
            Else
                Math7(count) = New Matrix
                Math7(count).m = 1
            End If
            i += 1
            If i < paramLen Then
                ndim = GetMathIndex(ar(i))
                If ndim = -1 Then
                    Try
                        QiuJie = CDbl(ar(i))
                    Catch ex As Exception
                        DispContant("第" & (i + 1).ToString & "参数有误")
                        Return
                    End Try
                    Math5(count) = New Matrix
                    Math5(count).K1(0, 0) = QiuJie
                    Math5(count).m = 1
                Else
                    Math5(count) = Math1(ndim)
                End If
            Else
                Math5(count) = New Matrix
                Math5(count).K1(0, 0) = 1
                Math5(count).m = 1
            End If
            i += 1
            If i < paramLen Then
                ndim = GetMathIndex(ar(i))
                If ndim = -1 Then
                    Try
                        QiuJie = CDbl(ar(i))
                    Catch ex As Exception
                        DispContant("第" & (i + 1).ToString & "参数有误")
                        Return
                    End Try
                    Math6(count) = New Matrix
                    Math6(count).K1(0, 0) = QiuJie
                    Math6(count).m = 1
                Else
                    Math6(count) = Math1(ndim)
                End If
            Else
                Math6(count) = New Matrix
                Math6(count).m = 1
            End If
            i += 1
            count += 1 '用于计算数据的个数
            ' The fourth argument of a group is the activation of the following layer, stored at
            ' the new count.
            If i >= paramLen Then
                Exit Do
            Else
                If ar(i) = "" Then
                    str_f(count) = "1/(1+exp(x))"
                Else
                    aSymIndex = GetSymIndex(ar(i))
                    If aSymIndex = -1 Then
                        str_f(count) = ar(i)
                    Else
                        str_f(count) = SymsMath(1, aSymIndex)
                    End If
                End If
            End If
            i += 1
        Loop
        Dim xx As Int32
        ' lrs holds row counts and lca holds total element counts. A scalar start matrix takes its
        ' shape from a non-scalar bound; otherwise every non-scalar matrix in the layer must match
        ' it.
        For j = 0 To Arg
            lrs(j) = Math7(j).m
            lca(j) = Math7(j).K1.Length
            If Math5(j).K1.Length <> 1 Then '若阀值不是标量
                If lca(j) = 1 Then
                    lrs(j) = Math5(j).m
                    lca(j) = Math5(j).K1.Length
                Else
                    If lrs(j) <> Math5(j).m Or lca(j) <> Math5(j).K1.Length Then
                        ' The reported position is 1-based: the upper bound of layer j sits at
                        ' ar(7+4j), i.e. argument 8+4j.
                        DispContant("第" & (5 + j * 4 + 3).ToString & "个矩阵变量维数不对应")
                        Return
                    End If
                End If
            End If
            If Math6(j).K1.Length <> 1 Then '若权重系数矩阵不是标量
                If lca(j) = 1 Then
                    lrs(j) = Math6(j).m
                    lca(j) = Math6(j).K1.Length
                Else
                    If lrs(j) <> Math6(j).m Or lca(j) <> Math6(j).K1.Length Then
                        DispContant("第" & (5 + j * 4 + 4).ToString & "个矩阵变量维数不对应")
                        Return
                    End If
                End If
            End If
        Next
        ' xx is the number of sample columns, i.e. inputs. An all-scalar first layer becomes an
        ' xx-by-1 weight matrix, since its rows and elements are both xx.
        xx = Math3.K1.Length \ Math3.m
        If lca(0) = 1 Then
            lrs(0) = xx
            lca(0) = xx
        ElseIf xx <> lrs(0) Then
            DispContant("第1个参数的列数与第1层权重系数的参数行数不对应")
            Return
        End If
        ' A layer's rows must equal the previous layer's columns (elements divided by rows). A
        ' scalar layer becomes a column vector of that length.
        For j = 1 To Arg
            If lca(j) = 1 Then '为标量
                lca(j) = lca(j - 1) / lrs(j - 1)
                lrs(j) = lca(j)
            ElseIf lrs(j) * lrs(j - 1) <> lca(j - 1) Then
                DispContant("第" & (j + 1).ToString & "层权重系数矩阵维数有误")
                Return
            End If
        Next
        ' Equal rows and elements means a single column, i.e. one network output.
        If lca(Arg) <> lrs(Arg) Then
            DispContant("输出层的变量只能为1个,请重新设置权重系数矩阵")
            Return
        End If
        ' The temp file holds the samples column by column, comma-separated with ";" after each
        ' column, followed by the targets.
        tempStr = Run_Function.GetTempFilePath()
        xx = Math3.K1.Length \ Math3.m - 1
        n1 = ""
        k = 0
        For j = 0 To xx
            For i = 0 To Math3.m - 1
                n1 += Math3.K1(i, j).ToString & ","
                k += 1
                ' The buffer is appended to the file after every 513 values to keep the string
                ' short; the remainder is written after the target loop.
                If k > 512 Then
                    k = 0
                    System.IO.File.AppendAllText(tempStr, n1, System.Text.Encoding.UTF8)
                    n1 = ""
                End If
            Next
            n1 += ";"
        Next
        For i = 0 To Math4.m - 1
            n1 += Math4.K1(i, 0).ToString & ","
            k += 1
            If k > 512 Then
                k = 0
                System.IO.File.AppendAllText(tempStr, n1, System.Text.Encoding.UTF8)
                n1 = ""
            End If
        Next
        System.IO.File.AppendAllText(tempStr, n1, System.Text.Encoding.UTF8)
        n1 = ""
        n2 = "" '定义权重系数矩阵和阀值矩阵,矩阵x0
        n3 = "" '计算方程的值,输出结果
        n42 = ""
        n47 = ""
        k = 0
        ' minW ends as the last index of the flat parameter vector. For a 2x3 first layer and a
        ' 3x1 second layer: -1+6+3=8, so a(0..5) fills w0 and a(6..8) fills w1.
        Dim minW As Integer = -1
        For i = 0 To Arg
            minW += lca(i)
            ' From here on, lca and lrs are upper bounds: lca is columns-1 and lrs is rows-1, as
            ' the generated Dim statements need.
            lca(i) = lca(i) / lrs(i) - 1
            lrs(i) -= 1
        Next
        For i = 0 To Arg
            n1 += "Public Function Fun" & i.ToString & "(ByVal x As Double) As Double" & vbCrLf
            n1 += "Return " & str_f(i) & vbCrLf
            n1 += "End Function" & vbCrLf
            n2 += "Dim w" & i.ToString & "(" & lrs(i).ToString & "," & lca(i).ToString & ") As Double" & vbCrLf
            n2 += "Dim x" & (i + 1).ToString & "(" & lca(i).ToString & ") As Double" & vbCrLf
            ' dim3 marks where this layer starts in the flat vector. The weight mapping, start
            ' values and both bounds all use the same index run, in column-major order.
            dim3 = k
            For j = 0 To lca(i)
                For i1 = 0 To lrs(i)
                    n3 += "w" & i.ToString & "(" & i1.ToString & "," & j.ToString & ")=a(" & k.ToString & ")" & vbCrLf
                    k += 1
                Next
            Next
            n42 += "For j=0 to " & lca(i).ToString & vbCrLf
            n42 += "temp=0" & vbCrLf
            n42 += "For i=0 to " & lrs(i).ToString & vbCrLf
            ' Each neuron j of the next layer applies the layer's activation to the weighted sum
            ' of the current layer's outputs.
            n42 += "temp+=w" & i.ToString & "(i,j)*x" & i.ToString & "(i)" & vbCrLf
            n42 += "Next" & vbCrLf
            n42 += "x" & (i + 1).ToString & "(j)=Fun" & i.ToString & "(temp)" & vbCrLf
            n42 += "Next" & vbCrLf
            k = dim3
            ' A scalar is repeated for every weight of the layer; otherwise values are copied
            ' element by element in column-major order.
            If Math7(i).K1.Length = 1 Then '第i层阀值矩阵(行数=lrs(i),列数=lsa(i))
                QiuJie = Math7(i).K1(0, 0)
                For j = 0 To lca(i)
                    For i1 = 0 To lrs(i)
                        n47 += "a0(" & k.ToString & ")=" & QiuJie.ToString & vbCrLf
                        k += 1
                    Next
                Next
            Else
                For j = 0 To lca(i)
                    For i1 = 0 To lrs(i)
                        n47 += "a0(" & k.ToString & ")=" & Math7(i).K1(i1, j).ToString & vbCrLf
                        k += 1
                    Next
                Next
            End If
            k = dim3
            If Math5(i).K1.Length = 1 Then '第i层阀值矩阵(行数=lrs(i),列数=lsa(i))
                QiuJie = Math5(i).K1(0, 0)
                For j = 0 To lca(i)
                    For i1 = 0 To lrs(i)
                        n47 += "max_a(" & k.ToString & ")=" & QiuJie.ToString & vbCrLf
                        k += 1
                    Next
                Next
            Else
                For j = 0 To lca(i)
                    For i1 = 0 To lrs(i)
                        n47 += "max_a(" & k.ToString & ")=" & Math5(i).K1(i1, j).ToString & vbCrLf
                        k += 1
                    Next
                Next
            End If
            k = dim3
            If Math6(i).K1.Length = 1 Then '第i层阀值矩阵(行数=lrs(i),列数=lsa(i))
                QiuJie = Math6(i).K1(0, 0)
                For j = 0 To lca(i)
                    For i1 = 0 To lrs(i)
                        n47 += "min_a(" & k.ToString & ")=" & QiuJie.ToString & vbCrLf
                        k += 1
                    Next
                Next
            Else
                For j = 0 To lca(i)
                    For i1 = 0 To lrs(i)
                        n47 += "min_a(" & k.ToString & ")=" & Math6(i).K1(i1, j).ToString & vbCrLf
                        k += 1
                    Next
                Next
            End If
        Next
        ' The final layer's single output is compared with the target, and squared errors are
        ' summed.
        n42 += "temp=x" & (Arg + 1).ToString & "(0)-y(i1)" & vbCrLf
        n42 += "sum+=temp*temp" & vbCrLf
        ' strFilePath is reused to hold the template text, which is then filled placeholder by
        ' placeholder.
        strFilePath = My.Computer.FileSystem.ReadAllText(strFilePath, System.Text.Encoding.UTF8)
        strFilePath = RegReplace(strFilePath, "@SA", n1)
        strFilePath = RegReplace(strFilePath, "@SB", n2)
        strFilePath = RegReplace(strFilePath, "@SC", n3)
        strFilePath = RegReplace(strFilePath, "@SD", n42)
        strFilePath = RegReplace(strFilePath, "@SE", n47)
        strFilePath = RegReplace(strFilePath, "@SF", tempStr)
        strFilePath = RegReplace(strFilePath, "@NB", m2.ToString)
        strFilePath = RegReplace(strFilePath, "@LS", m3.ToString)
        strFilePath = RegReplace(strFilePath, "@ER", miu.ToString)
        strFilePath = RegReplace(strFilePath, "@AN", minW.ToString)
        ' These give the upper bounds of the sample columns and rows for the generated loops.
        strFilePath = RegReplace(strFilePath, "@XN", (Math3.K1.Length / Math3.m - 1).ToString)
        strFilePath = RegReplace(strFilePath, "@XM", (Math3.m - 1).ToString)
        Dim TempFile As String = tempStr
        tempStr = RunCode(strFilePath, False) '第几次迭代,残差
        ' The temp data file is deleted right after the run, whether or not it succeeded.
        System.IO.File.Delete(TempFile)
        If tempStr = "" Then
            DispContant("执行出错,请检查输入参数是否有误")
            Return
        End If
        ' The output is expected to hold the minW+1 parameters in the same column-major layer
        ' order, then the iteration count, then the residual.
        strS = tempStr.Split(",")
        count = 0 '用于保存结果
        For i = 0 To Arg
            ' Results are stored only for as many layers as there are names; the earlier layers
            ' are already saved and shown when this exits.
            If Names.Length < i + 1 Then '变量名称个数不够
                Exit Sub
            End If
            aSymIndex = MathIndex(Names(i)) '矩阵变量名称的索引
            ' The target variable is reshaped to rows lrs(i)+1 and columns lca(i)+1, replacing its
            ' previous contents.
            Math1(aSymIndex).K1 = New Double(lrs(i), lca(i)) {}
            Math1(aSymIndex).m = lrs(i) + 1
            For j = 0 To lca(i)
                ' m2 is reused as the row index, since the iteration limit has already been
                ' written into the script.
                For m2 = 0 To lrs(i)
                    Math1(aSymIndex).K1(m2, j) = CDbl(strS(count))
                    count += 1
                Next
            Next
            显示矩阵(Math1(aSymIndex).K1, Math1(aSymIndex).m, aSymIndex)
        Next
        ' The iteration count and the residual are stored only if names beyond the layer weights
        ' were supplied.
        If Names.Length < Arg + 2 Then
            Exit Sub
        End If
        aSymIndex = MathIndex(Names(Arg + 1)) '第几次迭代
        Math1(aSymIndex).m = 1
        Math1(aSymIndex).K1(0, 0) = CDbl(strS(count))
        显示矩阵(Math1(aSymIndex).K1, 1, aSymIndex)
        If Names.Length < Arg + 3 Then
            Exit Sub
        End If
        aSymIndex = MathIndex(Names(Arg + 2)) '残差
        Math1(aSymIndex).m = 1
        Math1(aSymIndex).K1(0, 0) = CDbl(strS(count + 1))
        显示矩阵(Math1(aSymIndex).K1, 1, aSymIndex)
    End Sub
#End Region
End Class
