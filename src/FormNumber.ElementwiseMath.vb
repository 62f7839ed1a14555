' Runs numeric commands for the form: root finding, element-wise math on matrices, converting
' symbol text into a matrix, a Hamiltonian-style product, DFT/IDFT, and help lookup for function
' names. The root solvers read a template script from the application directory, fill its
' @-placeholders and run it through RunCode. The matrix routines read operands from Math1 (found
' by GetMathIndex) or from SymsMath. They write results into the Math1 slot returned by MathIndex
' for the target name, then display them with 显示矩阵. Failures are reported to the user through
' DispContant, not thrown.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the Aitken template: x0, ero and n are resolved through GetSymMatrix, f is shortened,
    ''' and f1 is f's text followed by "+x". For example, f "x^2-2" with x "x" gives f1 "x^2-2+x".
    ''' Returns RunCode's output, or an empty string when the template file is absent.
    ''' </summary>
    Public Function Aitken_Call(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal ero As String, ByVal n As String) As String
        Dim adfile As String = ApplicationDirectoryName & "SolveRootAitken.sym"
        If My.Computer.FileSystem.FileExists(adfile) Then
            x0 = GetSymMatrix(x0)
            ero = GetSymMatrix(ero)
            n = GetSymMatrix(n)
            adfile = My.Computer.FileSystem.ReadAllText(adfile, System.Text.Encoding.Default)
            f = Run_Function.GetShortFunctionExpress(f)
            Dim f1 As String = f + "+" + x
            ' "@f1" must be replaced before "@f", because "@f" is a prefix of it; in the other
            ' order "@f1" would become f's text followed by a stray "1".
            adfile = adfile.Replace("@f1", f1)
            adfile = adfile.Replace("@f", f)
            ' "@x0" is replaced before "@x" for the same prefix reason.
            adfile = adfile.Replace("@x0", x0)
            adfile = adfile.Replace("@x", x)
            adfile = adfile.Replace("@n", n)
            adfile = adfile.Replace("@error", ero)


            Return RunCode(adfile, False)
        Else
            DispContant("SolveRootAitken.sym文件丢失")
            Return ""
        End If
    End Function
    ''' <summary>
    ''' A symbol name in f is swapped for its stored expression from row 1 of SymsMath. False means
    ''' Root_Call gave back an empty string, as it does when the Newton template is missing; any
    ''' other output is shown through DispError and counts as handled.
    ''' </summary>
    Private Function Root(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal erro As String, ByVal n As String, ByVal retname As String) As Boolean
        Dim index As Integer = GetSymIndex(f)
        If index <> -1 Then f = SymsMath(1, index)
        f = Root_Call(f, x, x0, erro, n)
        If f = "" Then Return False
        DispError(f)
        Return True
    End Function
    Private Function Root_Call(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal erro As String, ByVal n As String) As String
        Dim temppath As String = ApplicationDirectoryName & "SolveRootNewton.sym"
        If My.Computer.FileSystem.FileExists(temppath) Then
            x0 = GetSymMatrix(x0)
            erro = GetSymMatrix(erro)
            n = GetSymMatrix(n)
            temppath = My.Computer.FileSystem.ReadAllText(temppath, System.Text.Encoding.Default)
            temppath = temppath.Replace("@x0", x0)
            temppath = temppath.Replace("@x", x)
            temppath = temppath.Replace("@n", n)
            temppath = temppath.Replace("@error", erro)
            f = Run_Function.GetShortFunctionExpress(f)
            temppath = temppath.Replace("@f", f)
            Return RunCode(temppath, False)
        Else
            DispContant("SolveRootNewton.sym文件丢失")
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Applies the function named in comment to every element of a stored matrix or a single
    ''' numeric literal, and stores the result under name_. False means not handled: an operand that
    ''' is neither a known matrix nor a plain number, or an unknown function name. True covers both
    ''' success and errors already reported to the user.
    ''' </summary>
    Private Function MathCalculate(ByVal comment As String, ByVal a As String, ByVal name_ As String) As Boolean
        Dim index As Integer = GetMathIndex(a)
        ' Starts as 1x1 so that a scalar operand fits in (0,0); for a matrix operand, GetK
        ' supplies the stored values and v1 takes its row count.
        Dim k1(,) As Double = New Double(0, 0) {}
        Dim v1 As Integer = 1
        If index <> -1 Then
            v1 = Math1(index).m
            Math1(index).GetK(k1)
        Else
            ' Text containing a comma is never treated as a scalar, so it is rejected before CDbl
            ' is tried.
            If a.IndexOf(",") <> -1 Then Return False
            Try
                k1(0, 0) = CDbl(a)
            Catch ex As Exception
                Return False
            End Try
        End If

        ' Column upper bound is total elements divided by rows, minus one. For a 2x3 matrix,
        ' Length 6 and v1 2 give v2 = 6\2-1 = 2, and v1 becomes 1, so the loops cover i 0..1 and j
        ' 0..2. A scalar gives 0 and 0.
        Dim v2 As Integer = k1.Length \ v1 - 1
        v1 -= 1

        Dim i, j As Integer
        Try
            Select Case comment
                Case "abs"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Abs(k1(i, j))
                        Next
                    Next

                Case "acos"

                    For i = 0 To v1
                        For j = 0 To v2
                            ' The first element outside [-1,1] stops the whole call with True.
                            ' Elements already converted stay only in the local k1, so nothing is
                            ' stored.
                            If Math.Abs(k1(i, j)) > 1 Then
                                DispContant("acos函数不能接收" + k1(i, j).ToString + "这个参数,因为acos运算对象只能在[-1,1]之间.")
                                Return True
                            End If
                            k1(i, j) = Math.Acos(k1(i, j))
                        Next
                    Next

                Case "asin"
                    For i = 0 To v1
                        For j = 0 To v2
                            If Math.Abs(k1(i, j)) > 1 Then
                                DispContant("asin函数不能接收" + k1(i, j).ToString + "这个参数,因为asin运算对象只能在[-1,1]之间.")
                                Return True
                            End If
                            k1(i, j) = Math.Asin(k1(i, j))
                        Next
                    Next
                Case "atan"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Atan(k1(i, j))
                        Next
                    Next
                Case "ceiling"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Ceiling(k1(i, j))
                        Next
                    Next
                Case "cos"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Run_Function.Cos(k1(i, j))
                        Next
                    Next
                Case "cosh"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Cosh(k1(i, j))
                        Next
                    Next
                Case "exp"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Exp(k1(i, j))
                        Next
                    Next
                Case "floor"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Floor(k1(i, j))
                        Next
                    Next
                Case "rounding"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Run_Function.Rounding(k1(i, j))
                        Next
                    Next
                ' Both names compute the natural logarithm; zero or negative elements are reported
                ' and abort without storing.
                Case "log", "ln"
                    For i = 0 To v1
                        For j = 0 To v2
                            If k1(i, j) <= 0 Then
                                DispContant(comment & "函数不能接收" & k1(i, j).ToString & "参数")
                                Return True
                            End If
                            k1(i, j) = Math.Log(k1(i, j))
                        Next
                    Next
                Case "log10"
                    For i = 0 To v1
                        For j = 0 To v2
                            If k1(i, j) <= 0 Then
                                DispContant("log10函数不能接收" & k1(i, j).ToString & "参数")
                                Return True
                            End If
                            k1(i, j) = Math.Log10(k1(i, j))
                        Next
                    Next
                Case "round"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Round(k1(i, j))
                        Next
                    Next
                Case "sign"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Sign(k1(i, j))
                        Next
                    Next
                Case "sin"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Run_Function.Sin(k1(i, j))
                        Next
                    Next
                Case "sinh"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Sinh(k1(i, j))
                        Next
                    Next
                Case "sqrt"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Sqrt(k1(i, j))
                        Next
                    Next
                Case "tan"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Run_Function.Tan(k1(i, j))
                        Next
                    Next
                Case "tanh"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Tanh(k1(i, j))
                        Next
                    Next
                Case "truncate" '取整函数
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Truncate(k1(i, j))
                        Next
                    Next
                ' Tangent of zero makes this 1/0, which yields infinity for Double division rather
                ' than an exception.
                Case "cot" '输入弧度，返回余切的值！
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = 1 / Run_Function.Tan(k1(i, j))
                        Next
                    Next

                Case "acot"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Atan(1 / k1(i, j))
                        Next
                    Next
                Case "coth"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = 1 / Math.Tanh(k1(i, j))
                        Next
                    Next
                ' Uses the identity 0.5*ln((x+1)/(x-1)); for x = 3 this is 0.5*ln(2) ≈ 0.3466.
                Case "acoth"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = 0.5 * Math.Log((k1(i, j) + 1) / (k1(i, j) - 1))
                        Next
                    Next
                Case "csc"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = 1 / Run_Function.Sin(k1(i, j))
                        Next
                    Next
                Case "sec"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = 1 / Run_Function.Cos(k1(i, j))
                        Next
                    Next
                ' Inverse hyperbolic sine through ln(x + sqrt(x^2+1)); acosh and atanh below use
                ' the matching logarithm identities.
                Case "asinh"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Log(k1(i, j) + Math.Sqrt((k1(i, j) ^ 2 + 1)))
                        Next
                    Next
                Case "acosh"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Log(k1(i, j) + Math.Sqrt((k1(i, j) ^ 2 - 1)))
                        Next
                    Next
                Case "atanh"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = (0.5 * Math.Log((k1(i, j) + 1) / (1 - k1(i, j))))
                        Next
                    Next
                Case "asec"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Acos(1 / k1(i, j))
                        Next
                    Next
                Case "acsc"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = Math.Asin(1 / k1(i, j))
                        Next
                    Next
                ' Takes the reciprocal first, then applies the acosh formula. For x = 0.5 this
                ' gives 2, then ln(2+√3) ≈ 1.317.
                Case "asech"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = 1 / k1(i, j)
                            k1(i, j) = Math.Log(k1(i, j) + Math.Sqrt((k1(i, j) ^ 2 - 1)))
                        Next
                    Next
                Case "acsch"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = 1 / k1(i, j)
                            k1(i, j) = Math.Log(k1(i, j) + Math.Sqrt((k1(i, j) ^ 2 + 1)))
                        Next
                    Next
                Case "sech"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = 1 / Math.Cosh(k1(i, j))
                        Next
                    Next
                Case "csch"
                    For i = 0 To v1
                        For j = 0 To v2
                            k1(i, j) = 1 / Math.Sinh(k1(i, j))
                        Next
                    Next
                ' Unknown names return before anything is written to Math1.
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            ' Any exception during the element loop is reported with the function name, and the
            ' call still counts as handled.
            DispContant(comment + "函数执行期间数据出现了问题.请仔细检查你变量的数据是否合适本函数进行计算.")
            Return True
        End Try

        ' v1 was reduced to serve as a loop bound, so it is raised back to the row count before
        ' being stored as m.
        index = MathIndex(name_)
        v1 += 1
        Math1(index).m = v1
        Math1(index).SetK(k1)
        显示矩阵(k1, v1, index)
        Return True
    End Function
    ''' <summary>
    ''' Searches row 0 of SymsMath for the symbol named f. The two-row table makes Length\2 its
    ''' column count, and the loop checks columns from the last one down to 1; column 0 is never
    ''' compared. With 5 columns, columns 4, 3, 2 and 1 are tried.
    ''' </summary>
    Private Sub SymToMatrix(ByVal f As String, ByVal Name_ As String)
        Dim i As Integer = SymsMath.Length \ 2

        While i >= 2
            i -= 1
            If SymsMath(0, i) = f Then
                ' i is reused to hold the Math1 index returned for Name_, or -1 when the symbol
                ' text could not be parsed.
                i = SymToMatrix_(SymsMath(1, i), Name_)
                If i = -1 Then
                    DispContant("symtomatrix函数接收的符号数据有误")
                    Return
                End If
                Dim m(0, 0) As Double
                Math1(i).GetK(m)
                显示矩阵(m, Math1(i).m, i)
                Return
            End If
        End While
        DispContant("symtomatrix函数接收的符号句柄有误")
    End Sub
    ''' <summary>
    ''' Parses rows separated by line breaks or semicolons, with values separated by commas or
    ''' spaces. It stores them in Math1 under Name_ and returns that slot's index, or -1. For
    ''' example, "1,2" CR LF "3 4" becomes "1 2;3 4", which gives a 2x2 matrix.
    ''' </summary>
    Public Function SymToMatrix_(ByVal f As String, ByVal Name_ As String) As Integer
        'b6= @<1 2 3 4
        '@1 1 3 5
        '@3 3 6 8>
        f = f.Replace(vbCr, "")
        f = f.Replace(vbLf, ";")
        f = f.Replace(",", " ")
        ' Collapses runs of spaces, so after the split each row has at most one leading and one
        ' trailing space to trim.
        While f.IndexOf("  ") <> -1
            f = f.Replace("  ", " ")
        End While
        Dim fd() As String = f.Split(New Char() {";"c})
        Dim i As Integer = fd.Length
        Dim j As Integer
        Try
            While i > 0
                i -= 1
                If fd(i).EndsWith(" ") Then fd(i) = Mid(fd(i), 1, fd(i).Length - 1)
                If fd(i).StartsWith(" ") Then fd(i) = Mid(fd(i), 2, fd(i).Length - 1)
            End While
            ' The first row fixes the column count, and every row is checked against it. A
            ' trailing line break always fails: it leaves an empty last row, which either has the
            ' wrong count or fails to convert "" to Double.
            i = fd.Length - 1
            Dim td() As String = fd(0).Split(New Char() {" "c})
            j = td.Length
            Dim sum(i, j - 1) As Double
            Dim k As Integer = j
            While i >= 0
                td = fd(i).Split(New Char() {" "c})
                If td.Length <> k Then
                    Return -1
                End If
                j = k
                While j > 0
                    j -= 1
                    ' The string-to-Double conversion throws on non-numeric text, and the Catch
                    ' turns that into -1.
                    sum(i, j) = td(j)
                End While
                i -= 1
            End While
            ' j now holds the Math1 index, and m is set to the number of rows.
            j = MathIndex(Name_)
            Math1(j).m = fd.Length
            Math1(j).SetK(sum)
        Catch ex As Exception
            Return -1
        End Try
        Return j
    End Function
    ''' <summary>
    ''' Returns 1 for an odd order and 2 when Math_Matrix_SPD reports -1 for k. Otherwise it builds
    ''' the block matrix [[0,-I],[I,0]] of order m, sets ret to that matrix times k, and returns 0.
    ''' </summary>
    Private Function Hamiltonian(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double) As Integer
        If m Mod 2 = 1 Then Return 1
        If Run_Function.Math_Matrix_SPD(k) = -1 Then Return 2
        Dim sum(,) As Double
        Dim i As Integer
        Dim v As Integer = m \ 2
        m -= 1
        ReDim sum(m, m)
        ' For m = 4, v = 2: this loop sets (2,0) and (3,1) to 1, and the next one sets (0,2) and
        ' (1,3) to -1. m was reduced by one, so m+1 passes the order back to the multiply.
        For i = v To m
            sum(i, i - v) = 1
        Next
        For i = 0 To v - 1
            sum(i, i + v) = -1
        Next

        Run_Function.Math_Matrix_Mul(sum, k, m + 1, ret)
        Return 0
    End Function

    ''' <summary>
    ''' IsDFT selects the transform: 1 for DFT, 2 for IDFT. Any other value leaves b False and is
    ''' reported as an out-of-range number.
    ''' </summary>
    Private Sub DFTandIDFT(ByVal x As String, ByVal n_ As String, ByVal name_ As String, ByVal IsDFT As Integer)
        Dim index As Integer = GetMathIndex(x)
        If index = -1 Then
            DispContant("无法识别的矩阵句柄:" & x)
            Return
        Else
            Dim mh As Matrix = Math1(index)
            ' Accepts only matrices whose element count is one or two times their row count,
            ' meaning one or two columns.
            If mh.m <> mh.K1.Length And mh.m + mh.m <> mh.K1.Length Then
                DispContant("第1个参数必须为列数为1或者2的矩阵变量")
                Return
            End If
            Dim n As Integer
            ' An empty length argument defaults to the row count; otherwise the value is resolved
            ' through GetSymMatrix and made non-negative.
            If n_ = "" Then
                n = mh.m
            Else
                n_ = GetSymMatrix(n_)
                Try
                    n = Math.Abs(CInt(n_))
                    If n < 0 Then n = mh.m
                Catch ex As Exception
                    DispContant("错误的数字变量:" & n_)
                    Return
                End Try

            End If

            Dim ret(,) As Double = New Double(0, 0) {}
            Dim b As Boolean
            If IsDFT = 1 Then
                b = Run_Function.Math_Matrix_DFT(mh.K1, n, ret)
            ElseIf IsDFT = 2 Then
                b = Run_Function.Math_Matrix_IDFT(mh.K1, n, ret)
            End If

            If b = False Then
                DispContant("数字变量超出范围:" & n_)
            Else
                index = MathIndex(name_)
                ' The row count of the result is taken as half its element count, so the result is
                ' stored as a two-column matrix.
                n = ret.Length \ 2
                Math1(index).m = n
                Math1(index).SetK(ret)
                显示矩阵(ret, n, index)
            End If
        End If
    End Sub
     
    ''' <summary>
    ''' For a name in the "|"-delimited FunctionNameVar list, opens the built-in help page. Because
    ''' only the list is lowercased, name_ must already be lowercase to match. Otherwise it looks
    ''' for a user-defined function: it first shows DefineFunction\Matrix\name.txt as text, then
    ''' opens VBNET\name.txt or name.vb in a FormProgram.
    ''' </summary>
    Private Sub Helpommant(ByVal name_ As String, ByRef e As KeyEventArgs)
        Dim FunctionNamePath As String = ApplicationDirectoryName
        If FunctionNameVar.ToLower.IndexOf("|" & name_ & "|") <> -1 Then
            Dim FH As New FormHelp
            FH.BackColor = Me.BackColor
            FH.TopMost = Me.TopMost
            FH.SetText = "矩阵运算\" + name_

            ' When called from a key press, the key is suppressed and a line break is appended to
            ' whichever input box matches Button_Matrix's state.
            If e IsNot Nothing Then
                e.SuppressKeyPress = True
                If Button_Matrix.Enabled = True Then
                    RichTextBox_express.AppendText(vbCrLf)
                Else
                    RichTextBox_math1.AppendText(vbCrLf)
                End If
            End If

            ' ObjForma is set before the 24 ms timer is enabled, so it already holds the new form
            ' when the first tick fires.
            Dim tim1 As New Timer
            tim1.Interval = 24
            ObjForma = FH
            AddHandler tim1.Tick, AddressOf TimerTick
            tim1.Enabled = True
            Return
        Else
            FunctionNamePath &= "DefineFunction\"

            Dim temppath As String = FunctionNamePath & "Matrix\" & name_ & ".txt"
            If My.Computer.FileSystem.FileExists(temppath) Then
                temppath = (name_ + "为自定义函数,其执行代码如下:" + vbCrLf) + My.Computer.FileSystem.ReadAllText(temppath) + vbCrLf
                DispContant(temppath)
            Else
                temppath = FunctionNamePath & "VBNET\" & name_ & ".txt"
                If Not My.Computer.FileSystem.FileExists(temppath) Then
                    temppath = FunctionNamePath & "VBNET\" & name_ & ".vb"
                    If Not My.Computer.FileSystem.FileExists(temppath) Then
                        DispContant("本程序内部不支持本函数的调用:" + name_)
                        Return
                    End If
                End If

                RichTextBox_HighlightFunction.Text = My.Computer.FileSystem.ReadAllText(temppath, System.Text.Encoding.Default)

                ' The form is shown while invisible, with IsPop -1, so that the VBNET mode and
                ' syntax colouring run on its created controls. The coloured text is then copied
                ' into its code box.
                Dim fp As New FormProgram
                fp.RichTextBox_HighlightFunction = RichTextBox_HighlightFunction
                fp.FilePath = temppath
                fp.IsPop = -1
                fp.Visible = False
                fp.Show()

                fp.VBNETToolStripMenuItem_Click(Nothing, Nothing)
                fp.ColorFunction(0, RichTextBox_HighlightFunction.Lines.Count - 1)
                CopyRtf(RichTextBox_HighlightFunction, fp.RichTextBox_Code)
                fp.IsPop = 0
                fp.Visible = True
                fp.Show()
                fp.TopMost = TopMost
                ObjForma = fp
                fp.Hide()
                Dim tim1 As New Timer
                tim1.Interval = 24
                AddHandler tim1.Tick, AddressOf TimerTick
                tim1.Enabled = True
                If e IsNot Nothing Then e.SuppressKeyPress = True
                RichTextBox_math1.AppendText(vbCrLf)

            End If
        End If
    End Sub


End Class
