' Implements form command handlers. They fit expression parameters with a script generated from a
' template and run through RunCode, export and import stored variables, convert between images and
' matrices, and evaluate a Mittag-Leffler routine on matrix elements. Every handler resolves
' argument names against the shared tables: Math1 for matrices, found with GetMathIndex, and
' SymsMath for symbols, found with GetSymIndex. Each handler checks its arguments in order and
' returns after reporting the first problem through DispContant. Results are stored in the matrix
' slot that MathIndex returns for the output name, and that matrix is then shown with 显示矩阵.
Imports System.Math
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' nlinFit算法全局最小化拟合函数:一个自变量的曲经验函数
    ''' </summary>
    Public Sub nlinFitGA(ByVal f As String, ByVal x As String, ByVal a As String, ByVal b0 As String, ByVal a0 As String, ByVal x0 As String, ByVal pc As String, ByVal pm As String, ByVal d As String, ByVal dw As String, ByVal x_max As String, ByVal x_min As String, ByVal N_DNA As String, ByVal LoopN As String, ByVal ErrorT As String, ByVal Randn As String, ByVal Name_ As String)
        ' Fits the parameters named in x of expression f to data. It fills the template
        ' nlinSolveGA.sym and runs the resulting script with RunCode. The matrix a0 supplies
        ' values for the variable names in a, and b0 supplies the observed values. The template
        ' receives the data table, start values, bounds and steps for each parameter, and a sum of
        ' squared residuals as the objective.
        Dim str, Path0 As String

        ' The template must exist before any parsing, since its text is read and filled in near
        ' the end.
        Path0 = ApplicationDirectoryName & "nlinSolveGA.sym"
        If My.Computer.FileSystem.FileExists(Path0) = False Then
            DispContant("文件丢失:" & Path0)
            Exit Sub
        End If

        x = GetSymMatrix(x)
        N_DNA = GetSymMatrix(N_DNA)
        LoopN = GetSymMatrix(LoopN)
        ErrorT = GetSymMatrix(ErrorT)
        Randn = GetSymMatrix(Randn)

        ' Start values, bounds and d are read through GetSymMatrix2, the other settings through
        ' GetSymMatrix. Each result is then split on commas into one entry per parameter.
        x0 = GetSymMatrix2(x0)
        x_min = GetSymMatrix2(x_min)
        x_max = GetSymMatrix2(x_max)

        pm = GetSymMatrix(pm)
        pc = GetSymMatrix(pc)
        d = GetSymMatrix2(d)
        dw = GetSymMatrix(dw)
        a = GetSymMatrix(a)
        Dim Temp_a, Temp_c, Temp_d As Double
        Dim AryA() As String = a.Split(",")
        Dim AryX() As String = x.Split(",")
        Dim AryX0() As String = x0.Split(",")
        Dim AryXMax() As String = x_max.Split(",")
        Dim AryXMin() As String = x_min.Split(",")
        Dim AryD() As String = d.Split(",")
        Dim MySeed As New Random(System.Environment.TickCount)
        Dim Aryxy() As String
        Dim xi As Integer
        ' Several locals are reused for unrelated values later: xi holds the Randn setting, temp
        ' holds a matrix index and then LoopN, yMax holds pm, and yMin holds the last data row
        ' index.
        Dim i, j, xn, xCount As Integer
        Dim yMax As Double
        Dim yMin As Integer
        Dim Caozuo1, Caozuo2 As String
        Dim temp As Integer
        Dim Result00 As Integer

        ' Aryxy lists the parameter names first, then the variable names, so SymFunction sees
        ' every name in f. Its output Caozuo1 is appended after the filled template.
        i = AryA.Length + AryX.Length - 1
        ReDim Aryxy(i)
        i = 0
        For xi = 0 To AryX.Length - 1
            Aryxy(i) = AryX(xi)
            i += 1
        Next
        For xi = 0 To AryA.Length - 1
            Aryxy(i) = AryA(xi)
            i += 1
        Next
        Caozuo1 = SymFunction(f, Aryxy, "")
        ' With one parameter, every per-parameter setting must have exactly one entry. With more,
        ' a single entry is copied to every parameter, and any other count must match the number
        ' of parameters.
        i = AryX.Length

        Select Case i
            Case 1
                If AryX0.Length <> 1 Then
                    DispContant("第2、6个参数不对应")
                    Exit Sub
                End If
                If AryXMax.Length <> 1 Then
                    DispContant("第2、10个参数不对应")
                    Exit Sub
                End If
                If AryXMin.Length <> 1 Then
                    DispContant("第2、11个参数不对应")
                    Exit Sub
                End If
                If AryD.Length <> 1 Then
                    DispContant("第2、9个参数不对应")
                    Exit Sub
                End If
            Case Else
                i -= 1
                If AryX0.Length = 1 Then
                    ' An empty start value with several parameters is replaced by random starts in
                    ' [0, 100), drawn from MySeed, which is seeded from TickCount.
                    If AryX0(0) = "" Then
                        ReDim AryX0(i)
                        For xi = 0 To i
                            AryX0(xi) = (MySeed.NextDouble * 100.0#).ToString
                        Next
                    Else
                        ' Example: with three parameters and x0 "1", ReDim Preserve keeps AryX0(0)
                        ' = "1" and the loop copies it, giving {1, 1, 1}.
                        ReDim Preserve AryX0(i)
                        For xi = 1 To i
                            AryX0(xi) = AryX0(0)
                        Next
                    End If
                ElseIf AryX0.Length <> AryX.Length Then
                    DispContant("第2、6个参数不对应")
                    Exit Sub
                End If
                If AryD.Length = 1 Then
                    ReDim Preserve AryD(i)
                    For xi = 1 To i
                        AryD(xi) = AryD(0)
                    Next
                ElseIf AryD.Length <> AryX.Length Then
                    DispContant("第2、10个参数不对应")
                    Exit Sub
                End If
                If AryXMax.Length = 1 Then
                    ReDim Preserve AryXMax(i)
                    For xi = 1 To i
                        AryXMax(xi) = AryXMax(0)
                    Next
                ElseIf AryXMax.Length <> AryX.Length Then
                    DispContant("第2、10个参数不对应")
                    Exit Sub
                End If
                If AryXMin.Length = 1 Then
                    ReDim Preserve AryXMin(i)
                    For xi = 1 To i
                        AryXMin(xi) = AryXMin(0)
                    Next
                ElseIf AryXMin.Length <> AryX.Length Then
                    DispContant("第2、11个参数不对应")
                    Exit Sub
                End If
        End Select

        ' Both a0 and b0 must name matrix variables. a0 is tested first, so its message is the one
        ' shown when both are missing.
        Result00 = GetMathIndex(a0)
        temp = GetMathIndex(b0)
        If Result00 = -1 Then
            DispContant("第5个参数必须为矩阵变量")
            Exit Sub
        ElseIf temp = -1 Then
            DispContant("第4个参数必须为矩阵变量")
            Exit Sub
        End If
        str = "Dim Datak(,) as Double={"
        ' Element counts must agree. For example, 10 data points and two variables need a b0 of 10
        ' elements and an a0 of 20.
        If Math1(temp).K1.Length * AryA.Length <> Math1(Result00).K1.Length Then
            DispContant("第3、4、5个参数数据不对应")
            Exit Sub
        End If
        ' A b0 with one row, which includes a 1×1 b0, means data points run along columns. In that
        ' case a0 needs one row per variable and is read as K1(variable, point), and each point
        ' becomes one Datak row with its observed value last.
        If Math1(temp).m = 1 Then
            If Math1(Result00).m <> AryA.Length Then
                DispContant("第4、5个参数列数不对应")
                Exit Sub
            End If
            yMin = Math1(temp).K1.Length - 1
            j = AryA.Length - 1
            For i = 0 To yMin
                str = str & "{"
                For xi = 0 To j
                    str = str & Math1(Result00).K1(xi, i).ToString & ","
                Next
                str = str & Math1(temp).K1(0, i).ToString & "}"
                If i < yMin Then
                    str = str & ","
                Else
                    str = str & "}"
                End If
            Next
        ElseIf Math1(temp).m = Math1(temp).K1.Length Then
            If Math1(Result00).m <> Math1(temp).m Then
                DispContant("第4、5个参数行数不对应")
                Exit Sub
            End If
            yMin = Math1(Result00).m - 1
            j = AryA.Length - 1
            For i = 0 To yMin
                str = str & "{"
                For xi = 0 To j
                    str = str & Math1(Result00).K1(i, xi).ToString & ","
                Next
                str = str & Math1(temp).K1(i, 0).ToString & "}"
                If i < yMin Then
                    str = str & ","
                Else
                    str = str & "}"
                End If
            Next
        Else
            DispContant("第5个变量只能是行数或列数为1的矩阵")
            Exit Sub
        End If
        ' Abs turns negative settings into positive ones. A pm, pc or dw of zero falls back to
        ' 0.2, 0.9 or 0.955.
        xi = Abs(GetDouble(Randn))
        temp = Abs(GetDouble(LoopN))
        xn = Abs(GetDouble(N_DNA))


        Temp_a = Abs(GetDouble(ErrorT))
        yMax = Abs(GetDouble(pm))
        Temp_c = Abs(GetDouble(pc))
        Temp_d = Abs(GetDouble(dw))
        If Temp_d = 0.0# Then
            Temp_d = 0.955
        End If

        If Temp_c = 0.0# Then
            Temp_c = 0.9
        End If
        If yMax = 0.0# Then
            yMax = 0.2
        End If


        ' IntergalIndex and IntegralCodeReturn are shared state filled by IntegralFunctionReplace.
        ' They are reset first so that only code for integrals found in this f is appended to the
        ' script.
        IntergalIndex = 0
        IntegralCodeReturn = ""
        f = Reg_Integral_0.Replace(f, AddressOf IntegralFunctionReplace)




        ' Each variable name becomes Datak(i,k), where i is the loop variable of the generated
        ' code, so f is evaluated against one data row at a time. The \b anchors leave longer
        ' words that merely contain a name untouched.
        For i = 0 To AryA.Length - 1
            f = RegReplace(f, "\b" & AryA(i) & "\b", "Datak(i," & i.ToString & ")")
        Next


        ' Parameters are first written as #(k) and turned into x(k) only afterwards. This way the
        ' x inserted for one parameter cannot be matched by a later parameter literally named x,
        ' because \b finds no boundary before #.
        For i = 0 To AryX.Length - 1
            f = RegReplace(f, "\b" & AryX(i) & "\b", "#(" & i.ToString & ")")

        Next
        f = f.Replace("#(", "x(")

        ' Subtracting the observed value in the last Datak column turns f into the residual of row
        ' i.
        f = f & "-Datak(i," & AryA.Length.ToString & ")"

        f = Run_Function.GetShortFunctionExpress(f)

        xCount = AryX0.Length - 1
        ' The @SA block gets the Datak declaration, followed by the start value, xmin, xmax and d
        ' assignments for each parameter.
        str = Run_Function.GetShortFunctionExpress(str) & ""
        For i = 0 To xCount
            str = str & (vbCrLf & "x(" & i.ToString & ")=" & AryX0(i))
            str = str & (vbCrLf & "xmin(" & i.ToString & ")=" & AryXMin(i))
            str = str & (vbCrLf & "xmax(" & i.ToString & ")=" & AryXMax(i))
            str = str & (vbCrLf & "d(" & i.ToString & ")=" & AryD(i))
        Next
        ' Caozuo2 becomes the @SB block: a loop over all yMin+1 data rows that adds each squared
        ' residual to temp.
        Caozuo2 = ""
        Caozuo2 = Caozuo2 & vbCrLf & "For i=0 to " & yMin.ToString
        Caozuo2 = Caozuo2 & vbCrLf & "temp2=" & f
        Caozuo2 = Caozuo2 & vbCrLf & "temp+=temp2^2"
        Caozuo2 = Caozuo2 & vbCrLf & "Next"

        Path0 = My.Computer.FileSystem.ReadAllText(Path0, System.Text.Encoding.Default)
        ' @N_DNA must be replaced before the case-insensitive @n, which would otherwise match its
        ' first two characters.
        Path0 = RegReplace(Path0, "(?i)@N_DNA", xn.ToString)
        Path0 = RegReplace(Path0, "(?i)@LoopN", temp.ToString)
        Path0 = RegReplace(Path0, "(?i)@Error", Temp_a.ToString)
        Path0 = RegReplace(Path0, "(?i)@Rand", xi.ToString)
        Path0 = RegReplace(Path0, "(?i)@pm", yMax.ToString)
        Path0 = RegReplace(Path0, "(?i)@pc", Temp_c.ToString)
        Path0 = RegReplace(Path0, "(?i)@n", xCount.ToString)
        Path0 = RegReplace(Path0, "(?i)@SA", str)
        Path0 = RegReplace(Path0, "(?i)@SB", Caozuo2)
        Path0 = RegReplace(Path0, "(?i)@dw", Temp_d.ToString)

        ' Helper code produced for integrals is appended only when at least one integral was
        ' replaced in f.
        If IntergalIndex <> 0 Then
            Path0 += vbCrLf & IntegralCodeReturn
        End If
        ' Non-empty output from RunCode is passed to DispError. An empty string is reported as a
        ' calculation failure.
        Path0 = RunCode(Path0 & vbCrLf & Caozuo1, False)
        If Path0 <> "" Then
            DispError(Path0)
        Else
            DispContant("计算出错")
        End If


    End Sub
    ''' <summary>
    ''' Decompresses Private.sym to a temporary file and treats every occurrence of 773 as a
    ''' separator. It turns each numeric field into a character with ChrW, stores the text in the
    ''' symbol named Name_, and shows it in a message box. A field that fails to convert ends in the
    ''' Catch, which reports the file as altered.
    ''' </summary>
    Private Sub I_Love_You(ByVal Name_ As String)
        Dim str, str2 As String
        Dim Aryrrr() As String
        Dim i, j As Integer
        str = ApplicationDirectoryName & "Private.sym"
        If My.Computer.FileSystem.FileExists(str) = True Then
            str2 = Run_Function.GetTempFilePath()
            Run_Function.GZipDeCompress(str, str2)
            str = My.Computer.FileSystem.ReadAllText(str2, System.Text.Encoding.Default)
            Try
                str = str.Replace("773", ",")
                Aryrrr = str.Split(",")
                ' The final split field is skipped, since the loop stops at Length - 2.
                i = Aryrrr.Length - 2
                str = vbCrLf
                For j = 0 To i
                    str = str & ChrW(Aryrrr(j))
                Next
                i = SymIndex(Name_)

                SymsMath(1, i) = str

                DispSyms(i)

                MessageBox.Show(str, "爱你这一生!")
            Catch
                DispContant("文件Private.sym被篡改数据")
            End Try
        Else
            DispContant("文件丢失:Private.sym")
        End If


    End Sub
    ''' <summary>
    ''' 导出stream文件
    ''' </summary>
    Public Function SaveStream(ByVal arry() As String, ByRef FilePath As String, ByRef IsText As Integer) As Boolean
        ' Chooses which symbols, matrices and plural entries to export from arry, then writes them
        ' with the writer selected by IsText: 0 for text, 1 for stream, 2 for Excel, whose result
        ' is returned. The keywords all, sym, matrix and plural select whole categories, and other
        ' entries are looked up as symbol and matrix names. Returns False when no category has
        ' anything to write.
        Dim i, j As Integer
        Dim SymArray(), MathArray(), PluralArray() As Integer
        Dim Pi As Integer
        Dim temp1, temp2, temp3 As Integer
        ReDim SymArray(0)
        ReDim MathArray(0)
        ReDim PluralArray(0)
        Pi = arry.Length - 1

        For i = 0 To Pi

            ' temp1, temp2 and temp3 start at zero and are set to -1 as flags for the matrix,
            ' symbol and plural categories. The keyword all sets every flag and ends the scan.
            If arry(i) = "all" Then
                temp2 = -1
                temp1 = -1
                temp3 = -1
                Exit For
            End If
            If arry(i) = "sym" Then
                temp2 = -1
            ElseIf arry(i) = "matrix" Then
                temp1 = -1
            ElseIf arry(i) = "plural" Then
                temp3 = -1
            End If
        Next

        ' Erase leaves each index array as Nothing, which marks a category with nothing to write
        ' in the check before the writers.
        Erase SymArray
        Erase MathArray
        Erase PluralArray
        If temp2 = -1 Then
            ' Length \ 2 is taken as the column count of the two-row symbol table, and column 0 is
            ' left out. Example: 5 columns gives temp2 = 4, then 3, and SymArray = {1, 2, 3, 4}. A
            ' single column leaves SymArray as Nothing.
            temp2 = SymsMath.Length \ 2 - 1
            If temp2 > 0 Then
                temp2 -= 1
                ReDim SymArray(temp2)
                While temp2 >= 0
                    SymArray(temp2) = temp2 + 1
                    temp2 -= 1
                End While
            End If


        Else
            temp2 = -1
            For i = 0 To Pi
                j = GetSymIndex(arry(i))
                If j <> -1 Then
                    temp2 += 1
                    ReDim Preserve SymArray(temp2)
                    SymArray(temp2) = j
                End If
            Next
            ' Duplicates are removed in place by moving the last live entry over each duplicate
            ' and shrinking Pi, so order is not kept. Example: in {3, 5, 3, 7} the second 3 is
            ' overwritten by 7, Pi drops to 2, and the array is trimmed to {3, 5, 7}.
            If SymArray Is Nothing = False Then
                Pi = SymArray.Length - 1
                i = 0
                While i < Pi

                    j = i + 1
                    While j <= Pi
                        If SymArray(i) = SymArray(j) Then
                            SymArray(j) = SymArray(Pi)
                            Pi -= 1
                        Else
                            j += 1
                        End If
                    End While
                    i += 1
                End While
                ' The array is resized only when something was removed, that is, when Pi is no
                ' longer the last index.
                If SymArray.Length - Pi <> 1 Then
                    ReDim Preserve SymArray(Pi)
                End If
            End If
        End If
        If temp1 = -1 Then
            ' Unlike symbols, matrices are exported from index 0.
            temp1 = Math1.Length - 1
            ReDim MathArray(temp1)
            For i = 0 To temp1
                MathArray(i) = i
            Next
        Else
            temp2 = -1
            For i = 0 To arry.Length - 1
                j = GetMathIndex(arry(i))
                If j <> -1 Then
                    temp2 += 1
                    ReDim Preserve MathArray(temp2)
                    MathArray(temp2) = j
                End If
            Next
            If MathArray Is Nothing = False Then
                Pi = MathArray.Length - 1
                i = 0
                While i < Pi
                    j = i + 1
                    While j <= Pi
                        If MathArray(i) = MathArray(j) Then
                            MathArray(j) = MathArray(Pi)
                            Pi -= 1
                        Else
                            j += 1
                        End If
                    End While
                    i += 1
                End While
                If MathArray.Length - Pi <> 1 Then
                    ReDim Preserve MathArray(Pi)
                End If
            End If
        End If



        ' Plural entries are exported only through the plural or all keyword. Names in arry are
        ' never looked up among them.
        If temp3 = -1 Then
            temp3 = PluralRunData.Length - 1
            ReDim PluralArray(temp3)
            While temp3 >= 0
                PluralArray(temp3) = temp3
                temp3 -= 1
            End While
        End If

        If (MathArray Is Nothing = False) Or (SymArray Is Nothing = False) Or (PluralArray Is Nothing = False) Then
            ' An existing file at FilePath is deleted before any writer runs.
            If My.Computer.FileSystem.FileExists(FilePath) = True Then
                My.Computer.FileSystem.DeleteFile(FilePath)

            End If

            If IsText = 0 Then
                Run_Function.Txt_Write(FilePath, SymArray, MathArray, PluralArray)
            ElseIf IsText = 1 Then
                Run_Function.SK_Write(FilePath, SymArray, MathArray, PluralArray)
            ElseIf IsText = 2 Then

                Return SaveAsExcelFile(FilePath, MathArray, SymArray, PluralArray)
            End If
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' The last entry of arry is either a symbol holding a path or a path itself. If that file
    ''' exists, the entry is dropped from arry; otherwise an OpenFileDialog using Filter picks the
    ''' file. Paths ending in .stream go to SK_Read with the remaining names and IsMatrix, and all
    ''' others go to Txt_Read. Filter is ByRef and comes back holding the lowercase path.
    ''' </summary>
    Private Sub ImportData(ByRef arry() As String, ByRef IsMatrix As Boolean, ByRef Filter As String)
        Dim i As Integer
        Dim Fpath As String
        i = arry.Length - 1
        i = GetSymIndex(arry(i))
        If i <> -1 Then
            Fpath = SymsMath(1, i)
        Else
            Fpath = arry(arry.Length - 1)
        End If


        If My.Computer.FileSystem.FileExists(Fpath) = True Then
            i = arry.Length - 2
            ' When the path was the only entry, the method returns without reading.
            If i < 0 Then
                Exit Sub
            End If
            ReDim Preserve arry(i)
        Else


            Dim myFileDialog As New OpenFileDialog
            myFileDialog.Filter = Filter
            If myFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Fpath = myFileDialog.FileName

            Else
                Exit Sub
            End If

        End If
        Filter = Fpath.ToLower
        If Filter.EndsWith(".stream") Then
            Run_Function.SK_Read(Fpath, arry, IsMatrix)
        Else
            Run_Function.Txt_Read(Fpath)
        End If

    End Sub

    ''' <summary>
    ''' Converts a matrix variable or an image file into a gray matrix with the given channel
    ''' weights, stored under name_.
    ''' </summary>
    Private Sub ImageToGray(ByVal a As String, ByVal R0 As String, ByVal G0 As String, ByVal B0 As String, ByVal name_ As String)

        Dim i, j, myR, myC As Integer
        Dim PP1 As Matrix
        Dim value_R As Double
        Dim value_G, Value_B As Double
        Dim str(0, 0) As Double

        Dim temp As Double
        Try
            ' The weights go through VB string-to-Double conversion. Text that cannot convert
            ' throws and is reported, and negative weights are rejected.
            value_R = R0
            If value_R < 0.0# Then
                DispContant("第2个参数的范围在[0,∞]之间")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第2个参数法识别")
            Exit Sub
        End Try
        Try
            value_G = G0
            If value_G < 0.0# Then
                DispContant("第3个参数的范围在[0,∞]之间")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第3个参数法识别")
            Exit Sub
        End Try
        Try
            Value_B = B0
            If Value_B < 0.0# Then
                DispContant("第4个参数的范围在[0,∞]之间")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第4个参数法识别")
            Exit Sub
        End Try
        ' Weights are scaled to sum to 1, so 2, 1, 1 become 0.5, 0.25, 0.25. If all weights are
        ' zero, each becomes one third.
        temp = value_R + value_G + Value_B
        If temp = 0.0# Then
            value_R = 1.0# / 3.0#
            value_G = 1.0# / 3.0#
            Value_B = 1.0# / 3.0#
        Else
            value_R /= temp
            value_G /= temp
            Value_B /= temp
        End If
        ' A matrix variable is copied as it is. Otherwise the argument, or the path stored in the
        ' named symbol, is loaded as an image.
        myR = GetMathIndex(a)

        If myR <> -1 Then
            PP1 = Math1(myR)
            myC = PP1.m - 1
            myR = PP1.K1.Length \ PP1.m - 1
            ReDim str(myC, myR)
            For i = 0 To myC
                For j = 0 To myR
                    str(i, j) = PP1.K1(i, j)
                Next
            Next
        Else
            myR = GetSymIndex(a)

            If myR <> -1 Then
                a = SymsMath(1, myR)
            End If
            If My.Computer.FileSystem.FileExists(a) = True Then
                Dim MyBm As Bitmap
                Try
                    MyBm = System.Drawing.Image.FromFile(a)
                Catch ex As Exception
                    DispContant("第1个参数法识别")
                    Exit Sub
                End Try
                ' Pixels are indexed (x, y), so the first dimension is the image width. Each entry
                ' is the pixel's packed ToArgb value.
                myC = MyBm.Width - 1
                myR = MyBm.Height - 1
                ReDim str(myC, myR)

                For i = 0 To myC
                    For j = 0 To myR
                        str(i, j) = MyBm.GetPixel(i, j).ToArgb
                    Next
                Next
                MyBm.Dispose()

            Else

                DispContant("第1个参数法识别")
                Exit Sub
            End If

        End If

        ' Run_Function.ImageToGray writes its result back into str. On success the matrix for
        ' name_ gets m equal to the first dimension length. A False return is reported as elements
        ' out of range.
        If Run_Function.ImageToGray(str, value_R, value_G, Value_B, str) = True Then
            myR = MathIndex(name_)
            myC = str.GetLength(0)

            Math1(myR).m = myC
            Math1(myR).K1 = str
            显示矩阵(str, myC, myR)
        Else
            DispContant("请仔细检查第1个参数里的元素是否超出范围")
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Combines the R, G, B and optional Alpha matrices into one matrix through
    ''' Run_Function.ImageFromArgb, then stores it under Name_ and displays it. Every channel must
    ''' share m and element count with R. Note that mM2 holds R and mM1 holds G, and an empty Alpha
    ''' passes Nothing for that channel.
    ''' </summary>
    Private Sub ImageFromArgb(ByVal R As String, ByVal G As String, ByVal B As String, ByVal Alpha As String, ByVal Name_ As String)
        Dim myR As Integer
        Dim mM1, mM2, mM3, mM4 As Matrix
        Dim str(0, 0) As Double
        myR = GetMathIndex(R)

        If myR = -1 Then
            DispContant("第1个参数必须是矩阵变量")
            Exit Sub
        Else

            mM2 = Math1(myR)

        End If
        myR = GetMathIndex(G)

        If myR = -1 Then
            DispContant("第2个参数必须是矩阵变量")
            Exit Sub
        Else

            mM1 = Math1(myR)

        End If
        If (mM2.m <> mM1.m) Or (mM2.K1.Length <> mM1.K1.Length) Then
            DispContant("第1、2个矩阵变量维数不一致")
            Exit Sub
        End If
        myR = GetMathIndex(B)

        If myR = -1 Then
            DispContant("第3个参数必须是矩阵变量")
            Exit Sub
        Else

            mM3 = Math1(myR)

        End If
        If (mM2.m <> mM3.m) Or (mM2.K1.Length <> mM3.K1.Length) Then
            DispContant("第1、3个矩阵变量维数不一致")
            Exit Sub
        End If
        If Alpha = "" Then

            ReDim str(mM3.m - 1, mM3.K1.Length \ mM3.m - 1)

            Run_Function.ImageFromArgb(str, mM2.K1, mM1.K1, mM3.K1, Nothing)
        Else

            myR = GetMathIndex(Alpha)
            If myR = -1 Then
                DispContant("第4个参数必须是矩阵变量")
                Exit Sub
            Else

                mM4 = Math1(myR)

            End If
            If (mM2.m <> mM4.m) Or (mM2.K1.Length <> mM4.K1.Length) Then
                DispContant("第1、4个矩阵变量维数不一致")
                Exit Sub
            End If
            ReDim str(mM3.m - 1, mM3.K1.Length \ mM3.m - 1)

            Run_Function.ImageFromArgb(str, mM2.K1, mM1.K1, mM3.K1, mM4.K1)

        End If
        myR = MathIndex(Name_)

        Math1(myR).m = mM2.m
        Math1(myR).K1 = str
        显示矩阵(str, mM2.m, myR)

    End Sub

    ''' <summary>
    ''' Splits a matrix variable or an image file, given directly or through a symbol, into red,
    ''' green, blue and alpha arrays of equal shape. The arrays go, in that order, to the matrices
    ''' named in the shared Names array. Only as many channels are stored as Names has entries, so
    ''' two names keep just red and green.
    ''' </summary>
    Private Sub ImageToArgb(ByVal obj As String)
        Dim output_R, output_G, output_B, output_Alpha As Double(,)
        Dim i As Integer
        Dim myM, myN As Integer
        Dim MyBm As Bitmap
        ReDim output_R(0, 0)
        ReDim output_G(0, 0)
        ReDim output_B(0, 0)
        ReDim output_Alpha(0, 0)


        i = GetMathIndex(obj)

        If i <> -1 Then
            myM = Math1(i).m
            ' K1.Length \ m gives the column count, and myM and myN then become upper bounds for
            ' ReDim.
            myN = Math1(i).K1.Length \ myM - 1
            myM -= 1

            ReDim output_R(myM, myN)
            ReDim output_G(myM, myN)
            ReDim output_B(myM, myN)
            ReDim output_Alpha(myM, myN)
            If Run_Function.ImageToArgb(Math1(i).K1, output_R, output_G, output_B, output_Alpha) = False Then
                DispContant("矩阵参数里有数据超出颜色值范围")
                Exit Sub
            End If

        Else
            i = GetSymIndex(obj)
            If i <> -1 Then
                obj = SymsMath(1, i)
            End If
            If My.Computer.FileSystem.FileExists(obj) = True Then


                Try

                    MyBm = System.Drawing.Image.FromFile(obj)
                Catch ex As Exception
                    DispContant("参数无法识别")
                    Exit Sub
                End Try
                myM = MyBm.Width - 1
                myN = MyBm.Height - 1
                ReDim output_R(myM, myN)
                ReDim output_G(myM, myN)
                ReDim output_B(myM, myN)
                ReDim output_Alpha(myM, myN)

                Run_Function.ImageToArgb(MyBm, output_R, output_G, output_B, output_Alpha)
                MyBm.Dispose()

            Else
                DispContant("参数无法识别")
                Exit Sub

            End If
        End If

        ' Each output's m is its first dimension length, which for an image is the width.
        myM = output_R.GetLength(0)
        i = MathIndex(Names(0))

        Math1(i).m = myM
        Math1(i).K1 = output_R
        显示矩阵(output_R, myM, i)

        If Names.Length > 1 Then
            i = MathIndex(Names(1))

            Math1(i).m = myM
            Math1(i).K1 = output_G

            显示矩阵(output_G, myM, i)
            If Names.Length > 2 Then
                i = MathIndex(Names(2))

                Math1(i).m = myM
                Math1(i).K1 = output_B

                显示矩阵(output_B, myM, i)
                If Names.Length > 3 Then
                    i = MathIndex(Names(3))

                    Math1(i).m = myM
                    Math1(i).K1 = output_Alpha
                    显示矩阵(output_Alpha, myM, i)

                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Evaluates Run_Function.MittagLeffler with alpha, beta and count n on every element of z0.
    ''' Each element is passed as a complex number with zero imaginary part, and only the real part
    ''' of the result is kept. z0 may be a matrix variable or a single value, and the result is
    ''' stored under name_ with the same shape.
    ''' </summary>
    Private Sub MittagLeffler(ByVal z0 As String, ByVal Alpha0 As String, ByVal Beta0 As String, ByVal n0 As String, ByVal name_ As String)
        Dim i, j, k As Integer
        Dim myM, myN As Integer

        Dim Complex1 As Plural
        Dim Alpha As Double
        Dim BetaValue As Double
        Dim z1 As Double(,)

        ReDim z1(0, 0)

        i = GetMathIndex(z0)
        If i <> -1 Then

            myM = Math1(i).m - 1
            myN = Math1(i).K1.Length \ Math1(i).m - 1
            ReDim z1(myM, myN)
            For j = 0 To myM
                For k = 0 To myN
                    z1(j, k) = Math1(i).K1(j, k)
                Next
            Next
        Else
            Try
                ' For a single value, myM and myN stay 0, so the loops below handle just that one
                ' element.
                z1(0, 0) = GetSymMatrix(z0)
            Catch
                DispContant("无法识别的数据:" & z0)
                Exit Sub
            End Try
        End If

        Try
            Alpha = GetSymMatrix(Alpha0)
        Catch
            DispContant("无法识别的数据:" & Alpha0)
            Exit Sub
        End Try
        Try
            BetaValue = GetSymMatrix(Beta0)
        Catch
            DispContant("无法识别的数据:" & Beta0)
            Exit Sub
        End Try
        Try
            ' The converted count is raised to at least 1, so an n of 0 or below becomes 1.
            i = GetSymMatrix(n0)
            If i < 1 Then
                i = 1
            End If
        Catch
            DispContant("无法识别的数据:" & n0)
            Exit Sub
        End Try
        Complex1 = New Plural
        For j = 0 To myM
            For k = 0 To myN
                Complex1.Real = z1(j, k)
                Complex1.Imag = 0.0#
                Complex1 = Run_Function.MittagLeffler(Alpha, BetaValue, Complex1, i)
                z1(j, k) = Complex1.Real
            Next
        Next


        i = MathIndex(name_)
        myM += 1
        Math1(i).m = myM
        Math1(i).K1 = z1
        显示矩阵(z1, myM, i)
    End Sub

    ''' <summary>
    ''' The single empty entry names no file, so ImportData opens the dialog, with IsMatrix set to
    ''' True.
    ''' </summary>
    Private Sub 导入ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 导入ToolStripMenuItem.Click
        Dim Adim() As String
        ReDim Adim(0)
        ImportData(Adim, True, "*.Stream;*.Txt|*.Stream;*.Txt")
    End Sub

    ''' <summary>
    ''' Same as the other import item, but with IsMatrix set to False.
    ''' </summary>
    Private Sub 导入ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 导入ToolStripMenuItem1.Click
        Dim Adim() As String
        ReDim Adim(0)
        ImportData(Adim, False, "*.Stream;*.Txt|*.Stream;*.Txt")
    End Sub

End Class
