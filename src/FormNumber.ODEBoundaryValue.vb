' Implements several calculator commands on FormNumber: fitting an ellipse to coordinate matrices,
' substituting numbers into a symbolic expression, solving a two-point boundary value problem
' through a script template, importing clipboard contents, and pausing. Arguments arrive as names
' and are looked up in two shared tables: matrices in Math1 (via GetMathIndex) and symbolic text
' in SymsMath (via GetSymIndex). Results go to the output names in Names, resolved with MathIndex
' or SymIndex and shown with 显示矩阵 or DispSyms. Most commands report a bad argument through
' DispContant and return before writing any output.
Imports plugin.ClassCalculate
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Threading

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fits an ellipse to the points given by two or three matrix variables of equal shape. Each
    ''' matrix is flattened to a 1-D array and passed to Run_Function.EllipseFit, which fills Result
    ''' by reference and returns a scalar. Result becomes the first output as a one-row matrix, and
    ''' the scalar goes to element (0,0) of the second output when one is named.
    ''' </summary>
    Public Sub EllipseFit(ByVal x As String, y As String, z As String)
        Dim index As Integer, index1 As Integer, index2 As Integer
        Dim A As Double
        Dim X1 As Double() = New Double(0) {}
        Dim Y1 As Double() = New Double(0) {}
        Dim Z1 As Double() = New Double(0) {}
        Dim Result(,) As Double = New Double(0, 0) {}

        index = GetMathIndex(x)
        If index = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Return
        End If
        index1 = GetMathIndex(y)
        If index1 = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Return
        End If
        ' Or evaluates both sides, so x and y must agree in row count and in total element count
        ' before any copying starts.
        If Math1(index).m <> Math1(index1).m Or Math1(index).K1.Length <> Math1(index1).K1.Length Then
            DispContant("第1、2个矩阵变量维数不对应")
            Return
        End If
        ' With no third argument, Nothing is passed in place of the Z coordinates and the fit uses
        ' only X and Y.
        If z = "" Then
            X1 = Run_Function.CopyArry2DTo1D(Math1(index).K1)
            Y1 = Run_Function.CopyArry2DTo1D(Math1(index1).K1)
            A = Run_Function.EllipseFit(X1, Y1, Nothing, Result)
        Else
            index2 = GetMathIndex(z)
            If index2 = -1 Then
                DispContant("第2个参数必须为矩阵变量")
                Return
            End If
            ' The third matrix is checked against the first one; since the first already matches
            ' the second, all three share one shape.
            If Math1(index).m <> Math1(index2).m Or Math1(index2).K1.Length <> Math1(index).K1.Length Then
                DispContant("第2、3个矩阵变量维数不对应")
                Return
            End If
            X1 = Run_Function.CopyArry2DTo1D(Math1(index).K1)
            Y1 = Run_Function.CopyArry2DTo1D(Math1(index1).K1)
            Z1 = Run_Function.CopyArry2DTo1D(Math1(index2).K1)
            A = Run_Function.EllipseFit(X1, Y1, Z1, Result)
        End If
        ' The first output's row count is set to 1 to match the one-row Result array returned by
        ' the fit.
        index = MathIndex(Names(0))
        Math1(index).m = 1
        Math1(index).K1 = Result
        显示矩阵(Result, 1, index)
        If Names.Length > 1 Then
            index = MathIndex(Names(1))
            Math1(index).m = 1
            Math1(index).K1(0, 0) = A
            显示矩阵(Math1(index).K1, 1, index)
        End If
    End Sub

    ''' <summary>
    ''' Releasing any key while both Ctrl and the left mouse button are tracked as down shows
    ''' MoveCursor; the Ctrl flag is then cleared on every key release.
    ''' </summary>
    Private Sub RichTextBox_math1_KeyUp(sender As Object, e As KeyEventArgs) Handles RichTextBox_math1.KeyUp
        If CtrlDown And MouseLeftDown Then
            Me.Cursor = MoveCursor
        End If
        CtrlDown = False
    End Sub

    ''' <summary>
    ''' Substitutes numbers for the variables of an expression. f and var may be symbol names, which
    ''' resolve to their stored text. var is a comma-separated list of variable names. varReplace is
    ''' either a matrix whose elements are taken in row-major order, one per name, or a single
    ''' number used for every name. The rewritten text is stored in the first output symbol.
    ''' </summary>
    Private Sub ReplaceValue(f As String, var As String, varReplace As String)
        Dim index As Integer
        index = GetSymIndex(f)
        If index <> -1 Then
            f = SymsMath(1, index)
        End If
        index = GetSymIndex(var)
        If index <> -1 Then
            var = SymsMath(1, index)
        End If
        ' cols is the last index into the name list: "a,b,c" gives cols = 2.
        Dim StrArr() As String = var.Split(",")
        Dim cols = StrArr.Length - 1
        Dim Matr As Matrix
        index = GetMathIndex(varReplace)
        ' When varReplace is not a matrix it must parse as a number; it is expanded into a
        ' 1×(cols+1) matrix so the loop below handles both cases the same way.
        If index = -1 Then
            Dim a As Double
            Try
                a = CDbl(varReplace)
            Catch ex As Exception
                DispContant("第3个参数有误")
                Return
            End Try
            Matr = New Matrix
            Matr.m = 1
            ReDim Matr.K1(0, cols)
            For index = 0 To cols
                Matr.K1(0, index) = a
            Next
        Else
            Matr = Math1(index)
            ' Only the element count must equal the number of names; the matrix may have any
            ' shape, because elements are paired with names in row-major order.
            If Matr.K1.Length <> cols + 1 Then
                DispContant("第2、3个参数不对应")
                Return
            End If
        End If
        Dim rows = Matr.m - 1
        Dim cols1 = Matr.K1.Length \ Matr.m - 1
        ' index is reused as the position in StrArr, advancing once per matrix element.
        index = 0
        Try
            For row = 0 To rows
                For col = 0 To cols1
                    var = Matr.K1(row, col).ToString
                    ' Non-negative values replace whole-word occurrences of the name directly; the
                    ' variable names go into the patterns unescaped.
                    If Matr.K1(row, col) >= 0 Then
                        f = RegReplace(f, "\b" & StrArr(index) & "\b", var)
                    Else
                        var = "(" & var & ")"
                        f = RegReplace(f, "-" & StrArr(index) & "\b", "+" & Math.Abs(Matr.K1(row, col)).ToString)
                        f = RegReplace(f, "\+" & StrArr(index) & "\b", Matr.K1(row, col).ToString)
                        f = RegReplace(f, "\b" & StrArr(index) & "(?=[\*\/\^\\])", var)
                        f = RegReplace(f, "(?<=[\*\/\^\\])" & StrArr(index) & "\b", var)
                        f = RegReplace(f, "\b" & StrArr(index) & "\b", Matr.K1(row, col).ToString)
                    End If
                    index += 1
                Next
            Next
        Catch ex As Exception
            DispContant("第2个参数有误")
            Return
        End Try
        index = SymIndex(Names(0))
        SymsMath(1, index) = f
        DispSyms(index)
    End Sub

    ''' <summary>
    ''' Solves a boundary value problem. Coefficient functions Fp, Fq and Fr of x, two boundary
    ''' conditions, evaluation points x, and optional solver settings are turned into a script from
    ''' a template file. The script runs through RunCode, and its result file is parsed into up to
    ''' three outputs shaped like x.
    ''' </summary>
    Private Sub ODEBoundary(Fp As String, Fq As String, Fr As String, Boundary As String, x As String, Nspit As String, Error_ As String, LoopN As String)
        Dim index As Integer, code As String

        ' Each coefficient resolves first to a symbol's stored expression, then to the first
        ' element of a matrix variable, and otherwise stays as the literal text.
        index = GetSymIndex(Fp)
        If index <> -1 Then
            Fp = SymsMath(1, index)
        Else
            index = GetMathIndex(Fp)
            If index <> -1 Then
                Fp = Math1(index).K1(0, 0).ToString
            End If
        End If
        index = GetSymIndex(Fq)
        If index <> -1 Then
            Fq = SymsMath(1, index)
        Else
            index = GetMathIndex(Fq)
            If index <> -1 Then
                Fq = Math1(index).K1(0, 0).ToString
            End If
        End If
        index = GetSymIndex(Fr)
        If index <> -1 Then
            Fr = SymsMath(1, index)
        Else
            index = GetMathIndex(Fr)
            If index <> -1 Then
                Fr = Math1(index).K1(0, 0).ToString
            End If
        End If

        index = GetSymIndex(Boundary)
        If index <> -1 Then
            Boundary = SymsMath(1, index)
        End If
        If Boundary = "" Then
            DispContant("第4个边值参数有误,少边界条件")
            Return
        End If
        index = GetSymIndex(index)
        If index <> -1 Then
            Boundary = SymsMath(1, index)
        End If
        ' Boundary holds one or two comma-separated conditions. More than two are rejected here; a
        ' single condition is rejected after it has been parsed.
        Dim Arry() As String = Boundary.Split(",")
        Dim x1, y1, x2, y2 As Double, yx_a As Double, yx_b As Double, Old As String
        Dim index1, index2 As Integer, j As Integer, rows, cols As Integer
        Dim Matrix0 As Matrix, Matrix1 As Matrix, BoundaryType1 As Integer, BoundaryType As Integer
        Dim te As Double
        If Arry.Length > 2 Then
            DispContant("第4个参数有误")
            Return
        End If
        ' A condition containing y'(number) is read as a derivative condition. The number inside
        ' the parentheses becomes the x position, and the rest supplies a coefficient on y and a
        ' constant.
        Dim re As New Regex("y'\([-]*\d+[\.\d]*\)")
        Boundary = Arry(0)
        If re.IsMatch(Boundary) Then
            Old = re.Match(Boundary).Value
            ' "=" is simply deleted. For "y'(0)=2", removing y'(0) leaves "=2", then "2". The Mid
            ' call takes the text between "y'(" and ")", giving "0". No y term is found, so yx_a =
            ' 0 and y1 = 2.
            code = re.Replace(Boundary, "").Replace("=", "")
            Old = Mid(Old, 4, Old.Length - 4)
            Try
                x1 = CDbl(Old)
            Catch ex As Exception
                DispContant("第4个参数有误")
                Return
            End Try
            ' Type 2 marks a derivative condition and type 1 a plain value condition; these flags
            ' later select the template file.
            BoundaryType1 = &H2

            re = New Regex("y\([-]*\d+[\.\d]*\)")
            code = re.Replace(code, "y")
            ' After y(number) is reduced to y, the first term of the form y, -y, y*k or k*y is
            ' taken as the coefficient. For "+2*y3" this yields "2*y", leaving "+3".
            re = New Regex("-*y\*\d+[\.\d]*|-*\d+[\.\d]*\*y|-*y")
            Old = re.Match(code).Value
            code = re.Replace(code, "")
            ' One leading or trailing "+" left by removing the y term is trimmed. A lone "+" means
            ' no constant was given and is rejected.
            If code.StartsWith("+") Then
                If code.Length = 1 Then
                    DispContant("第4个参数有误")
                    Return
                End If
                code = Mid(code, 2, code.Length - 1)
            ElseIf code.EndsWith("+") Then
                If code.Length = 1 Then
                    DispContant("第4个参数有误")
                    Return
                End If
                code = Mid(code, 1, code.Length - 1)
            End If
            ' A missing y term gives coefficient 0, bare y or -y gives ±1, and otherwise the
            ' number is what remains after removing y and *.
            If Old = "" Then
                yx_a = 0
            ElseIf Old = "-y" Then
                yx_a = -1
            ElseIf Old = "y" Then
                yx_a = 1
            Else
                Old = Old.Replace("y", "").Replace("*", "")
                Try
                    yx_a = CDbl(Old)
                Catch ex As Exception
                    DispContant("第4个参数有误")
                    Return
                End Try
            End If
            If code = "" Then
                y1 = 0
            Else
                Try
                    y1 = CDbl(code)
                Catch ex As Exception
                    DispContant("第4个参数有误")
                    Return
                End Try
            End If
        Else
            ' A value condition such as "y(0.5)=1" yields x1 = 0.5 (the text between "y(" and ")")
            ' and y1 = 1. Anything after "=" that is not a plain number is rejected.
            re = New Regex("y\([-]*\d+[\.\d]*\)")
            If re.IsMatch(Boundary) Then
                Old = re.Match(Boundary).Value
                code = re.Replace(Boundary, "").Replace("=", "")
                BoundaryType1 = &H1
                Old = Mid(Old, 3, Old.Length - 3)
                Try
                    y1 = CDbl(code)
                    x1 = CDbl(Old)
                Catch ex As Exception
                    DispContant("第4个参数有误")
                    Return
                End Try
            Else
                DispContant("第4个参数有误")
                Return
            End If
        End If

        If Arry.Length = 1 Then
            DispContant("第4个边值参数有误,少边界条件")
            Return
        End If

        ' The second condition is parsed in exactly the same way into x2, y2, yx_b and
        ' BoundaryType.
        Boundary = Arry(1)
        re = New Regex("y'\([-]*\d+[\.\d]*\)")
        If re.IsMatch(Boundary) Then
            Old = re.Match(Boundary).Value
            code = re.Replace(Boundary, "")
            code = code.Replace("=", "")
            Old = Mid(Old, 4, Old.Length - 4)
            Try
                x2 = CDbl(Old)
            Catch ex As Exception
                DispContant("第4个参数有误")
                Return
            End Try
            BoundaryType = &H2

            re = New Regex("y\([-]*\d+[\.\d]*\)")
            code = re.Replace(code, "y")
            re = New Regex("-*y\*\d+[\.\d]*|-*\d+[\.\d]*\*y|-*y")
            Old = re.Match(code).Value
            code = re.Replace(code, "")
            If code.StartsWith("+") Then
                If code.Length = 1 Then
                    DispContant("第4个参数有误")
                    Return
                End If
                code = Mid(code, 2, code.Length - 1)
            ElseIf code.EndsWith("+") Then
                If code.Length = 1 Then
                    DispContant("第4个参数有误")
                    Return
                End If
                code = Mid(code, 1, code.Length - 1)
            End If
            If Old = "" Then
                yx_b = 0
            ElseIf Old = "-y" Then
                yx_b = -1
            ElseIf Old = "y" Then
                yx_b = 1
            Else
                Old = Old.Replace("y", "").Replace("*", "")
                Try
                    yx_b = CDbl(Old)
                Catch ex As Exception
                    DispContant("第4个参数有误")
                    Return
                End Try
            End If
            If code = "" Then
                y2 = 0
            Else
                Try
                    y2 = CDbl(code)
                Catch ex As Exception
                    DispContant("第4个参数有误")
                    Return
                End Try
            End If
        Else
            re = New Regex("y\([-]*\d+[\.\d]*\)")
            If re.IsMatch(Boundary) Then
                Old = re.Match(Boundary).Value
                code = re.Replace(Boundary, "")
                code = code.Replace("=", "")
                BoundaryType = &H1
                Old = Mid(Old, 3, Old.Length - 3)
                Try
                    y2 = CDbl(code)
                    x2 = CDbl(Old)
                Catch ex As Exception
                    DispContant("第4个参数有误")
                    Return
                End Try
            Else
                DispContant("第4个参数有误")
                Return
            End If
        End If
        ' x is either a matrix variable or a single number. Its elements are the points where the
        ' solution is requested.
        index = GetMathIndex(x)
        If index = -1 Then
            Matrix0 = New Matrix()
            Matrix0.m = 1
            Try
                Matrix0.K1(0, 0) = CDbl(x)
            Catch ex As Exception
                DispContant("第5个参数有误")
                Return
            End Try
        Else
            Matrix0 = Math1(index)
        End If

        ' min and max span all elements of x and are used for the range check below.
        Dim min As Double, max As Double
        min = Matrix0.K1(0, 0)
        max = min
        rows = Matrix0.m - 1
        cols = Matrix0.K1.Length \ Matrix0.m - 1
        For index = 0 To rows
            For j = 0 To cols
                If Matrix0.K1(index, j) < min Then
                    min = Matrix0.K1(index, j)
                ElseIf Matrix0.K1(index, j) > max Then
                    max = Matrix0.K1(index, j)
                End If
            Next
        Next
        ' The two conditions are swapped as whole units so that x1 is always the left endpoint,
        ' each keeping its own type, coefficient and constant.
        If x1 > x2 Then
            index = BoundaryType1
            BoundaryType1 = BoundaryType
            BoundaryType = index
            te = x1
            x1 = x2
            x2 = te
            te = yx_a
            yx_a = yx_b
            yx_b = te
            te = y1
            y1 = y2
            y2 = te
        End If
        ' A call is rejected only when every point lies above x2 or every point lies below x1; a
        ' set that partly overlaps the interval passes.
        If min > x2 Or max < x1 Then
            DispContant("第5个参数值超出边界值范围")
            Return
        End If
        ' Solver settings fall back to defaults when they do not parse: 256 for Nspit (raised to
        ' at least 1), 1e-12 for the tolerance (made positive), and 8 for LoopN (made
        ' non-negative).
        Nspit = GetSymMatrix(Nspit)
        Error_ = GetSymMatrix(Error_)
        LoopN = GetSymMatrix(LoopN)
        Try
            index1 = CInt(Nspit)
            If index1 < 1 Then index1 = 1
        Catch ex As Exception
            index1 = 256
        End Try
        Try
            te = Math.Abs(CDbl(Error_))
        Catch ex As Exception
            te = 0.000000000001
        End Try
        Try
            index2 = Math.Abs(CInt(LoopN))
        Catch ex As Exception
            index2 = 8
        End Try

        ' The two types are merged into one template choice. Two value conditions use
        ' ODEBoundary1.sym, two derivative conditions use ODEBoundary3.sym, and one of each uses
        ' ODEBoundary13.sym.
        Old = ApplicationDirectoryName
        If BoundaryType1 = &H1 Then
            If BoundaryType = &H1 Then
                BoundaryType1 = &H1
            Else
                BoundaryType1 = &H2
            End If
        ElseIf BoundaryType = &H2 Then
            BoundaryType1 = &H3
        End If

        If BoundaryType1 = &H1 Then
            Old += "ODEBoundary1.sym"
        ElseIf BoundaryType1 = &H2 Then
            Old += "ODEBoundary13.sym"
        Else
            Old += "ODEBoundary3.sym"
        End If
        If My.Computer.FileSystem.FileExists(Old) = False Then
            DispContant("文件丢失:" & Old)
            Return
        End If
        Old = My.Computer.FileSystem.ReadAllText(Old, System.Text.Encoding.Default)
        ' Placeholders are replaced case-insensitively with the settings, endpoints and constants.
        ' @ya and @xa cannot match inside @yx_a, so the order is harmless.
        Old = RegReplace(Old, "(?i)@LN", index2.ToString)
        Old = RegReplace(Old, "(?i)@ER", te.ToString)
        Old = RegReplace(Old, "(?i)@NS", index1.ToString)
        Old = RegReplace(Old, "(?i)@xa", x1.ToString)
        Old = RegReplace(Old, "(?i)@xb", x2.ToString)
        Old = RegReplace(Old, "(?i)@ya", y1.ToString)
        Old = RegReplace(Old, "(?i)@yb", y2.ToString)

        ' In the mixed case only one coefficient is used. @Is tells the template whether the
        ' derivative condition is at the right end (True, coefficient yx_b) or the left end
        ' (False, coefficient yx_a).
        If BoundaryType1 = &H1 Or BoundaryType1 = &H3 Then
            Old = RegReplace(Old, "(?i)@yx_a", yx_a.ToString)
            Old = RegReplace(Old, "(?i)@yx_b", yx_b.ToString)
        ElseIf BoundaryType = &H2 Then
            Old = RegReplace(Old, "(?i)@Is", "True")
            Old = RegReplace(Old, "(?i)@yx_a", yx_b.ToString)
        Else
            Old = RegReplace(Old, "(?i)@Is", "False")
            Old = RegReplace(Old, "(?i)@yx_a", yx_a.ToString)
        End If

        ' SymFunction generates code for each coefficient as a function of x, which is appended to
        ' the script. GetShortFunctionExpress gives the expression that replaces @FP, @FR or @FQ.
        code = SymFunction(Fp, Nothing, "x")
        Fp = Run_Function.GetShortFunctionExpress(Fp)
        Old += Chr(13) + Chr(10) + code

        code = SymFunction(Fr, Nothing, "x")
        Fr = Run_Function.GetShortFunctionExpress(Fr)
        Old += Chr(13) + Chr(10) + code

        code = SymFunction(Fq, Nothing, "x")
        Fq = Run_Function.GetShortFunctionExpress(Fq)
        Old += Chr(13) + Chr(10) + code


        Old = RegReplace(Old, "(?i)@FP", Fp)
        Old = RegReplace(Old, "(?i)@FQ", Fq)
        Old = RegReplace(Old, "(?i)@FR", Fr)

        ' The x values are written to a temporary file as comma-terminated text in row-major
        ' order. The buffer is flushed every 513 values so the string stays small. The file's path
        ' replaces @PH.
        Fp = Run_Function.GetTempFilePath
        Fr = ""
        cols = Matrix0.K1.Length \ Matrix0.m - 1
        index1 = 0
        For index = 0 To Matrix0.m - 1
            For j = 0 To cols
                Fr += Matrix0.K1(index, j).ToString + ","
                index1 += 1
                If index1 > 512 Then
                    index1 = 0
                    File.AppendAllText(Fp, Fr, System.Text.Encoding.UTF8)
                    Fr = ""
                End If
            Next
        Next
        File.AppendAllText(Fp, Fr, System.Text.Encoding.UTF8)
        Old = RegReplace(Old, "(?i)@PH", Fp)

        ' RunCode returns the path of a result file, or an empty string when the script failed.
        Fq = RunCode(Old, False)
        If Fq = "" Then
            DispContant("运算出错,请检查表达式是否有误")
            Return
        End If
        Fr = My.Computer.FileSystem.ReadAllText(Fq, System.Text.Encoding.UTF8)
        My.Computer.FileSystem.DeleteFile(Fq)
        ' The result file is deleted after reading. Its text is split on ";": part 1 fills the
        ' first output and part 2 the second, each shaped like x, and part 0 is a scalar for the
        ' third output.
        Dim t As String() = Fr.Split(";")
        Dim data1() As String = t(1).Split(",")
        index1 = MathIndex(Names(0))
        Matrix1 = Math1(index1)
        Matrix1.m = Matrix0.m
        ReDim Matrix1.K1(Matrix1.m - 1, cols)
        index2 = 0
        For index = 0 To Matrix1.m - 1
            For j = 0 To cols
                Matrix1.K1(index, j) = CDbl(data1(index2))
                index2 += 1
            Next
        Next
        显示矩阵(Matrix1.K1, Matrix1.m, index1)
        If Names.Length > 1 Then
            index1 = MathIndex(Names(1))
            Matrix1 = Math1(index1)
            Matrix1.m = Matrix0.m
            ReDim Matrix1.K1(Matrix1.m - 1, cols)
            data1 = t(2).Split(",")
            index2 = 0
            For index = 0 To Matrix1.m - 1
                For index3 = 0 To cols
                    Matrix1.K1(index, index3) = CDbl(data1(index2))
                    index2 += 1
                Next
            Next
            显示矩阵(Matrix1.K1, Matrix1.m, index1)
            If Names.Length > 2 Then
                index = MathIndex(Names(2))
                Math1(index).m = 1
                Math1(index).K1(0, 0) = CDbl(t(0))
                显示矩阵(Math1(index).K1, 1, index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Imports the clipboard according to Type_: 0 or empty takes text into a symbol, 1 takes an
    ''' image into a matrix, and 2 takes the first dropped-file path into a symbol. A second output,
    ''' when named, receives 1 if the requested content was present and 0 otherwise.
    ''' </summary>
    Private Sub GetDataFromClipboard(Type_ As String)
        Dim index As Integer, index1 As Integer, index2 As Integer, index3 As Integer
        If Type_ = "" Then
            index = 0
        Else
            Try
                index = CInt(Type_)
            Catch ex As Exception
                DispContant("参数有误")
                Return
            End Try
        End If
        If index = 0 Then
            If Clipboard.ContainsText = True Then
                index1 = SymIndex(Names(0))
                SymsMath(1, index1) = Clipboard.GetText
                DispSyms(index1)
                index = 1
            End If
        ElseIf index = 1 Then
            If Clipboard.ContainsImage = True Then
                ' Each pixel becomes its signed ARGB integer. Rows follow the image height and
                ' columns the width, so GetPixel is called as (column, row).
                Dim Bitmap1 As Bitmap = CType(Clipboard.GetImage(), Bitmap)
                Dim rows, cols As Integer
                index1 = MathIndex(Names(0))
                rows = Bitmap1.Height - 1
                cols = Bitmap1.Width - 1
                ReDim Math1(index1).K1(rows, cols)
                Math1(index1).m = Bitmap1.Height
                For index2 = 0 To rows
                    For index3 = 0 To cols
                        Math1(index1).K1(index2, index3) = Bitmap1.GetPixel(index3, index2).ToArgb
                    Next
                Next
                Bitmap1.Dispose()
                显示矩阵(Math1(index1).K1, rows + 1, index1)
            Else
                index = 0
            End If
        ElseIf index = 2 Then
            If Clipboard.ContainsFileDropList Then
                index1 = SymIndex(Names(0))
                SymsMath(1, index1) = Clipboard.GetFileDropList()(0)
                DispSyms(index1)
                index = 1
            Else
                index = 0
            End If
        Else
            DispContant("参数有误")
            Return
        End If
        If Names.Length <> 1 Then
            index1 = MathIndex(Names(1))
            Math1(index1).m = 1
            Math1(index1).K1(0, 0) = index
            显示矩阵(Math1(index1).K1, 1, index1)
        End If
    End Sub

    ''' <summary>
    ''' Pauses the calling thread for the given number of milliseconds. A value that does not parse
    ''' is ignored silently, and zero or a negative value does nothing.
    ''' </summary>
    Private Sub ApplicationSleep(TimeS As String)
        TimeS = GetSymMatrix(TimeS)
        Dim ls As Integer
        Try
            ls = CInt(TimeS)
        Catch ex As Exception
            Return
        End Try
        If ls > 0 Then
            Thread.Sleep(ls)
        End If
    End Sub
End Class
