' Implements numeric commands of the calculator form. They read and write the shared matrix table
' Math1 and the symbolic table SymsMath through index lookups, and report through DispContant and
' 显示矩阵. FourierSeriesFit delegates the fit to Run_Function and splits the returned row among up to
' three output names in Names. Intergal fills a .sym template with the limits and integrand, runs
' it with RunCode and reads the comma-separated result file back into matrices. RunProgramCode
' normalizes program text and builds the block regexes that RunProgramCode_Call needs while it
' splits statements and recursively runs if and loop bodies.
Imports System.IO
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Checks that x0 and y0 name matrices of equal shape and that the period parses to a number
    ''' above zero, then fits through Run_Function and spreads the returned coefficient row over the
    ''' names in Names.
    ''' </summary>
    Private Sub FourierSeriesFit(ByVal x0 As String, ByVal y0 As String, ByVal times As String, ByVal np As String, ByVal name_ As String)
        '傅里叶级数拟合
        Dim indexMath_x0 As Integer
        Dim indexMath_y0 As Integer
        Dim indexMath_name_ As Integer
        Dim arr1(,) As Double = New Double(0, 0) {}
        Dim n As Integer
        Dim T As Double
        indexMath_x0 = GetMathIndex(x0)
        If indexMath_x0 = -1 Then '不存在矩阵变量或系统矩阵变量
            Me.DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        indexMath_y0 = GetMathIndex(y0)
        If indexMath_y0 = -1 Then '不存在矩阵变量或系统矩阵变量
            Me.DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        ' Both row count and element count must match; comparing only Length would let a 2x3 and a
        ' 3x2 matrix pass.
        If Math1(indexMath_x0).m <> Math1(indexMath_y0).m Or Math1(indexMath_x0).K1.Length <> Math1(indexMath_y0).K1.Length Then
            Me.DispContant("第1、2个矩阵变量维数不对应")
            Exit Sub
        End If
        times = GetSymMatrix(times)
        Try
            T = CDbl(times)
            If T <= 0 Then
                Me.DispContant("第3个时间周期参数必须大于0")
                Exit Sub
            End If
        Catch ex As Exception
            Me.DispContant("第3个时间周期参数有误")
            Exit Sub
        End Try
        np = GetSymMatrix(np)
        Try
            n = CInt(np)
            ' A term count below 1 and one that fails to parse both fall back to 4.
            If n < 1 Then n = 4
        Catch ex As Exception
            n = 4
        End Try
        arr1 = Me.Run_Function.FourierSeriesFit(Math1(indexMath_x0).K1, Math1(indexMath_y0).K1, T, n)
        indexMath_name_ = MathIndex(name_)

        ' The first output takes arr1(0,0) plus the odd positions, so n is half the element count
        ' minus one; for a 10-element row n = 4 and positions 0,1,3,5,7 are copied.
        n = arr1.Length \ 2 - 1
        ReDim Math1(indexMath_name_).K1(0, n)
        ' indexMath_x0 is reused here as the source position, stepping by 2.
        indexMath_x0 = 1
        Math1(indexMath_name_).K1(0, 0) = arr1(0, 0)
        For i As Integer = 1 To n
            Math1(indexMath_name_).K1(0, i) = arr1(0, indexMath_x0)
            indexMath_x0 += 2
        Next
        Math1(indexMath_name_).m = 1
        显示矩阵(Math1(indexMath_name_).K1, 1, indexMath_name_)

        ' A second name receives the even positions from 2 on, n values; for the 10-element row
        ' that is positions 2,4,6,8.
        If Names.Length > 1 Then
            indexMath_name_ = MathIndex(Names(1))
            ReDim Math1(indexMath_name_).K1(0, n - 1)
            indexMath_x0 = 2
            For i As Integer = 0 To n - 1
                Math1(indexMath_name_).K1(0, i) = arr1(0, indexMath_x0)
                indexMath_x0 += 2
            Next
            Math1(indexMath_name_).m = 1
            显示矩阵(Math1(indexMath_name_).K1, 1, indexMath_name_)
            ' A third name receives only the last element of the row, position 9 in the 10-element
            ' example, written into its existing cell (0,0).
            If Names.Length > 2 Then
                indexMath_name_ = MathIndex(Names(2))
                Math1(indexMath_name_).m = 1
                Math1(indexMath_name_).K1(0, 0) = arr1(0, arr1.Length - 1)
                显示矩阵(Math1(indexMath_name_).K1, 1, indexMath_name_)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Integrates f between down and up with the method chosen by TypeIntegral. Infinite limits are
    ''' first mapped onto forms the templates handle, and the limits are written to a temp file. The
    ''' filled-in template is then run, and up to three result matrices are stored in Names(0..2).
    ''' </summary>
    Private Sub Intergal(ByVal f As String, ByVal down As String, ByVal up As String, ByVal np As String, ByVal error_ As String, ByVal x As String, ByVal TypeIntegral As Short)
        Dim vfile, vh As String
        Dim vm() As String
        Dim arr1(,) As Double = New Double(0, 0) {}
        Dim err_double As Double
        Dim tempfun As String
        Dim index, i, j, n As Integer
        Dim indexMath As Integer
        Dim counter, nameCount As Integer
        Dim arr1m As Matrix
        Dim History_ As String
        Dim arr2(,) As Double = New Double(0, 0) {}
        ' np below 2 is raised to 2 and an unparsable np gives 4; the tolerance is taken as an
        ' absolute value and is 1E-16 when it cannot be parsed.
        error_ = GetSymMatrix(error_)
        np = GetSymMatrix(np)
        Try
            n = CInt(np)
            If n < 2 Then n = 2
        Catch ex As Exception
            n = 4
        End Try
        Try
            err_double = Math.Abs(CDbl(error_))
        Catch ex As Exception
            err_double = 0.0000000000000001
        End Try
        ' Both the variable and the integrand may be names of symbolic variables, in which case
        ' their stored text is used.
        index = GetSymIndex(x)
        If index <> -1 Then
            x = SymsMath(1, index)
        End If
        index = GetSymIndex(f)
        If index <> -1 Then
            f = SymsMath(1, index)
        End If
        ' The script works in terms of x, so another variable is renamed at word boundaries; with
        ' x = t, "t*sin(t)" becomes "x*sin(x)".
        If x <> "x" Then '变量名不为x
            f = RegReplace(f, "\b" + x + "\b", "x")
        End If
        ' tempfun is built before the sign and x→-x rewrites below, which reach the script only
        ' through @f.
        tempfun = SymFunction(f, Nothing, "x")

        ' Equal infinite limits short-circuit to the literal result "0,0,0"; from +inf to b is
        ' rewritten as minus the integral from b to +inf.
        If down = "inf" Then '下限为正无穷
            If up = "inf" Then
                vfile = "0,0,0"
                GoTo call3
            ElseIf up = "-inf" Then '下限为正无穷，上限为负无穷
                ' From +inf to -inf is the negated whole-line integral, type 2048.
                TypeIntegral = 2048
                f = "-(" + f + ")"
            Else
                f = "-(" + f + ")"
                If TypeIntegral <> 1026 Then
                    TypeIntegral = 1024
                End If
                down = up
            End If
        ElseIf down = "-inf" Then '下限为负无穷
            If up = "-inf" Then
                vfile = "0,0,0"
                GoTo call3
            ElseIf up = "inf" Then '下限为负无穷，上限为正无穷
                TypeIntegral = 2048
            Else
                ' From -inf to b substitutes x→-x and marks the type negative so the lower limit b
                ' is negated later; for b = 2 the script integrates f(-x) from -2 to +inf.
                If TypeIntegral <> 1026 Then
                    TypeIntegral = -1024
                Else
                    TypeIntegral = -1026
                End If
                f = RegReplace(f, "\bx\b", "(-x)")
                down = up
            End If
        Else '下限不是正负无穷
            ' From a to +inf keeps f and selects the semi-infinite type unless the 1026 variant
            ' was requested.
            If up = "inf" Then '上限为正无穷
                If TypeIntegral <> 1026 Then
                    TypeIntegral = 1024
                End If
            ElseIf up = "-inf" Then '上限为负无穷
                If TypeIntegral <> 1026 Then
                    TypeIntegral = -1024
                Else
                    TypeIntegral = -1026
                End If
                ' From a to -inf equals minus the integral of f(-x) from -a to +inf, hence both
                ' the negation and the substitution.
                f = "-(" + RegReplace(f, "\bx\b", "(-x)") + ")"
            End If
        End If

        ' ±1024 and ±1026 each share one template; the sign is consumed later when the lower limit
        ' is negated.
        If TypeIntegral = 0 Then
            vfile = ApplicationDirectoryName + "RombergInt.sym"
        ElseIf TypeIntegral = 2 Then
            vfile = ApplicationDirectoryName + "IntegralCortez.sym"
        ElseIf TypeIntegral = 4 Then
            vfile = ApplicationDirectoryName + "Integraldiff.sym"
        ElseIf TypeIntegral = 1026 Or TypeIntegral = -1026 Then    '指数变换
            vfile = ApplicationDirectoryName + "IntegralInfinite2.sym"
        ElseIf TypeIntegral = 8 Then
            vfile = ApplicationDirectoryName + "IntegralGauss.sym"
        ElseIf TypeIntegral = 16 Then
            vfile = ApplicationDirectoryName + "IntegralGaussAdapt.sym"
        ElseIf TypeIntegral = 256 Then '辛普森
            vfile = ApplicationDirectoryName + "IntegralSimpson.sym"
        ElseIf TypeIntegral = 1024 Or TypeIntegral = -1024 Then
            vfile = ApplicationDirectoryName + "IntegralInfinite.sym"
        ElseIf TypeIntegral = 2048 Then
            vfile = ApplicationDirectoryName + "IntegralInfinited.sym"
        End If
        ' A missing template stops the command before any limit file is written.
        If My.Computer.FileSystem.FileExists(vfile) = False Then
            Me.DispContant("文件丢失:" + vfile)
            Exit Sub
        End If

        vfile = My.Computer.FileSystem.ReadAllText(vfile, System.Text.Encoding.UTF8)

        ' The whole-line type 2048 writes no limits; every other type needs the lower limit, a
        ' number or a matrix whose elements are separate lower limits.
        If TypeIntegral <> 2048 Then
            index = GetMathIndex(down)
            If index = -1 Then  '如果下限变量不是矩阵
                Try
                    arr1(0, 0) = CDbl(down)
                Catch ex As Exception
                    Me.DispContant("参数无法识别:" + down)
                    Exit Sub
                End Try
                ' A negative type marks the x→-x substitution: the limit is negated and the type
                ' made positive, so the checks below see 1024 or 1026.
                If TypeIntegral < 0 Then
                    TypeIntegral = CShort(-TypeIntegral)
                    arr1(0, 0) = -arr1(0, 0)
                End If
            Else '是矩阵
                arr1m = Math1(index)
                ' i and j are the last row and column indices; they stay 0 for scalar limits and
                ' later size the result matrices.
                i = arr1m.m - 1
                j = arr1m.K1.Length \ arr1m.m - 1
                ReDim arr1(i, j)
                If TypeIntegral < 0 Then
                    TypeIntegral = CShort(-TypeIntegral)
                    For index = 0 To i
                        For indexMath = 0 To j
                            arr1(index, indexMath) = -arr1m.K1(index, indexMath)
                        Next
                    Next
                Else
                    For index = 0 To i
                        For indexMath = 0 To j
                            arr1(index, indexMath) = arr1m.K1(index, indexMath)
                        Next
                    Next
                End If
            End If
            History_ = Run_Function.GetTempFilePath

            vh = ""
            ' Semi-infinite templates get only lower limits, written as "l1,l2,...," and flushed
            ' to the file every 513 values and after each row.
            If TypeIntegral = 1024 Or TypeIntegral = 1026 Then
                counter = 0
                For index = 0 To i
                    For indexMath = 0 To j
                        vh = vh + arr1(index, indexMath).ToString + ","
                        counter += 1
                        If counter > 512 Then
                            counter = 0
                            File.AppendAllText(History_, vh, System.Text.Encoding.UTF8)
                            vh = ""
                        End If
                    Next
                    File.AppendAllText(History_, vh, System.Text.Encoding.UTF8)
                    vh = ""
                Next
            Else
                ' Finite ranges also need upper limits; a scalar or single-element matrix upper
                ' limit is later repeated for every lower limit.
                index = GetMathIndex(up)
                If index = -1 Then  '如果上限变量不是矩阵
                    Try
                        arr2(0, 0) = CDbl(up)
                    Catch ex As Exception
                        Me.DispContant("参数无法识别:" + up)
                        Exit Sub
                    End Try
                Else '是矩阵
                    arr1m = Math1(index)
                    If arr1m.K1.Length = 1 Then
                        arr2(0, 0) = arr1m.K1(0, 0)
                    Else
                        ' A scalar lower limit takes its shape from the upper matrix; two matrices
                        ' must agree in element count and row count.
                        If arr1.Length = 1 Then
                            i = arr1m.m - 1
                            j = arr1m.K1.Length \ arr1m.m - 1
                        ElseIf arr1.Length <> arr1m.K1.Length Or i + 1 <> arr1m.m Then
                            Me.DispContant("积分上下限矩阵维数不一致")
                            Exit Sub
                        End If
                        ReDim arr2(i, j)
                        For index = 0 To i
                            For indexMath = 0 To j
                                arr2(index, indexMath) = arr1m.K1(index, indexMath)
                            Next
                        Next
                    End If
                End If
                ' Lower limits are written first, a scalar repeated to the larger count so both
                ' lists have equal length; for lower limit 0 and a 2x2 upper matrix the file
                ' starts "0,0,0,0,".
                counter = arr1.Length
                If arr2.Length > counter Then counter = arr2.Length
                If arr1.Length = 1 Then '下限为常数
                    indexMath = 0
                    For index = 1 To counter
                        vh = vh + arr1(0, 0).ToString + ","
                        indexMath += 1
                        If indexMath > 512 Then
                            indexMath = 0
                            File.AppendAllText(History_, vh, System.Text.Encoding.UTF8)
                            vh = ""
                        End If
                    Next
                Else
                    counter = 0
                    For index = 0 To i
                        For indexMath = 0 To j
                            vh = vh + arr1(index, indexMath).ToString + ","
                            counter += 1
                            If indexMath > 512 Then
                                counter = 0
                                File.AppendAllText(History_, vh, System.Text.Encoding.UTF8)
                                vh = ""
                            End If
                        Next
                    Next
                End If
                ' A semicolon separates the two lists, giving "l1,...,;u1,...,".
                vh = vh + ";"

                counter = arr1.Length
                If arr2.Length > counter Then counter = arr2.Length
                If arr2.Length = 1 Then
                    indexMath = 0
                    For index = 1 To counter
                        vh = vh + arr2(0, 0).ToString + ","
                        indexMath += 1
                        If indexMath > 512 Then
                            indexMath = 0
                            File.AppendAllText(History_, vh, System.Text.Encoding.UTF8)
                            vh = ""
                        End If
                    Next
                Else
                    counter = 0
                    For index = 0 To i
                        For indexMath = 0 To j
                            vh = vh + arr2(index, indexMath).ToString + ","
                            counter += 1
                            If indexMath > 512 Then
                                counter = 0
                                File.AppendAllText(History_, vh, System.Text.Encoding.UTF8)
                                vh = ""
                            End If
                        Next
                    Next
                End If
                ' Whatever is left in vh after the last flush is written here.
                File.AppendAllText(History_, vh, System.Text.Encoding.UTF8)
            End If
        End If
        '下面是积分核心

        vfile = RegReplace(vfile, "(?i)@ph", History_)
        ' Placeholders are replaced case-insensitively: @ph above gets the limit file path, @np
        ' the count, @Error the tolerance and @f the possibly rewritten integrand.
        vfile = RegReplace(vfile, "(?i)@np", n.ToString)
        vfile = RegReplace(vfile, "(?i)@Error", err_double.ToString)
        vfile = RegReplace(vfile, "(?i)@f", f)

        vfile = vfile + vbCrLf + tempfun

        ' RunCode yields the path of a result file, or an empty string on failure, in which case
        ' nothing is stored.
        vfile = RunCode(vfile, False)
        If vfile = "" Then
            Me.DispContant("请检查表达式是否有误")
            GoTo call4
        End If
call3:
        ' The shortcut for equal infinite limits uses the literal text as the result instead of a
        ' file.
        If vfile = "0,0,0" Then
            tempfun = vfile
        Else
            tempfun = My.Computer.FileSystem.ReadAllText(vfile, System.Text.Encoding.UTF8)
        End If
        ' Values are read consecutively, one block of (i+1)*(j+1) per output name in order; with a
        ' 2x2 limit matrix, values 0-3 go to Names(0) and 4-7 to Names(1).
        vm = tempfun.Split(","c)
        nameCount = Names.Length - 1
        If nameCount > 2 Then nameCount = 2
        counter = 0
        For n = 0 To nameCount
            ReDim arr1(i, j)
            For index = 0 To i
                For indexMath = 0 To j
                    arr1(index, indexMath) = CDbl(vm(counter))
                    counter += 1
                Next
            Next
            index = MathIndex(Names(n))
            arr1m = Math1(index)
            arr1m.m = i + 1
            arr1m.K1 = arr1
            显示矩阵(arr1m.K1, arr1m.m, index)
        Next
        ' The result file is removed after reading; the literal shortcut has no file.
        If vfile <> "0,0,0" Then My.Computer.FileSystem.DeleteFile(vfile)
call4:
    End Sub

    ''' <summary>
    ''' Joins the items of arry into one string and stores it in symbolic variable name_. A symbolic
    ''' variable adds its stored text and a matrix adds its elements, "," between columns and ";"
    ''' between rows. Anything else is added literally. For the matrix [1 2; 3 4] the part added is
    ''' "1,2;3,4".
    ''' </summary>
    Private Sub SymAppend(ByVal arry() As String, ByRef name_ As String)
        Dim tempfun As String
        Dim indexSym, index_x1, index_y1, i, x, y, indexMath_name_ As Integer
        Dim J2 As Matrix

        tempfun = ""
        y = arry.Length - 1
        For i = 0 To y
            indexSym = GetSymIndex(arry(i))
            If indexSym <> -1 Then
                tempfun = tempfun + SymsMath(1, indexSym)
            Else
                indexMath_name_ = GetMathIndex(arry(i))
                If indexMath_name_ = -1 Then
                    tempfun = tempfun + arry(i)
                Else
                    J2 = Math1(indexMath_name_)
                    index_x1 = J2.m - 1
                    index_y1 = J2.K1.Length \ J2.m - 1
                    ' Every row but the last ends with ";" and the last element gets no separator,
                    ' so the next item joins directly after it.
                    For indexSym = 0 To index_x1 - 1
                        For indexMath_name_ = 0 To index_y1 - 1
                            tempfun = tempfun + J2.K1(indexSym, indexMath_name_).ToString + ","
                        Next
                        tempfun = tempfun + J2.K1(indexSym, index_y1).ToString + ";"
                    Next
                    For indexMath_name_ = 0 To index_y1 - 1
                        tempfun = tempfun + J2.K1(index_x1, indexMath_name_).ToString + ","
                    Next
                    tempfun = tempfun + J2.K1(index_x1, index_y1).ToString
                End If
            End If
        Next
        indexSym = SymIndex(name_)
        SymsMath(1, indexSym) = tempfun
        Me.DispContant(name_ + " = """ + tempfun + """")
    End Sub

    ''' <summary>
    ''' Runs a program given as code text, as a symbolic variable holding it, or as a file path,
    ''' with the form shown in red while it runs.
    ''' </summary>
    Public Sub RunProgramCode(ByVal a As String, ByRef e As Object)
        Dim index, I As Integer
        Dim tempfun, TempHistory As String
        ' History holds a file path; the program is appended once, History is emptied for the run
        ' and restored from TempHistory at the end.
        TempHistory = History
        If History <> "" Then '改用文件记录，可以应付大容量写入
            File.AppendAllText(History, a + vbCrLf)
            History = ""
        End If

        index = GetSymIndex(a)
        If index <> -1 Then
            a = SymsMath(1, index) '返回表达式
        End If
        ' File contents use the system default encoding; all text is lower-cased so it matches the
        ' lower-case patterns below.
        If My.Computer.FileSystem.FileExists(a) Then
            a = My.Computer.FileSystem.ReadAllText(a, System.Text.Encoding.Default)
            a = a.ToLower
        Else
            a = a.ToLower
        End If
        ' Without Multiline, ^ and $ anchor at the whole text, so only leading and trailing blank
        ' runs go; .* stops at a newline, so each // comment is cut to its line end.
        a = RegReplace(a, "//.*|^[ \n]+|[ \n]+$", "") '去行首行尾空余行,及注释
        a = RegReplace(a, "(?<= *\n)[ \n]+", "") '去中间空余行
        a = RegReplace(a, " +(?=\n)|(?<=\n) +", "")
        ' These steps turn "if(a>1)\n{\nb=2\n}" into "if(a>1);{;b=2;}"; the next three drop the
        ' inner semicolons, join ");{" and put ";" before "}", giving "if(a>1){b=2;}" and then
        ' "if(a>1){b=2;};".
        a = RegReplace(a, "[\n;]+", ";")
        a = RegReplace(a, "(?<=[{\[]);|;(?=[}\]])", "") '去掉无用的空表,表达式
        a = RegReplace(a, "\);{", "){")
        a = RegReplace(a, "}", ";}")


        If a.EndsWith(";") = False Then a = a + ";"

        ' Reg_IfLoop uses .NET balancing groups so an if( or loop( header and its {...} block
        ' match only when parentheses and braces balance, nested blocks included. Reg_Judge
        ' matches a balanced (...) group not preceded by a letter, digit or underscore, which
        ' excludes function-call argument lists.
        Reg_IfLoop = New Regex("(loop|if)\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)[ \n]*\{(?>[^\{\}]+|\{(?<Open>)|\}(?<-Open>))*(?(Open)(?!))\}")
        Reg_Judge = New Regex("(?<=[^a-z\d_])\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)")
        Reg_Judge_IsOK = New Regex("[a-z\d]")

        BackColor = Color.Red
        Button_Close.BackColor = BackColor
        Button_Min.BackColor = BackColor
        Button_Express.BackColor = BackColor
        Button_Matrix.BackColor = BackColor
        Button_topan.BackColor = BackColor
        Button_Close.BackColor = BackColor
        Button_Max.BackColor = BackColor

        Try
            RunProgramCode_Call(a, e)
        Catch ex As Exception
            Me.DispContant("代码有误:" + ex.Message)
        End Try
        Me.RichTextBox_math1.AppendText(vbCrLf)
        ' Colors return to MatrixBack only when Button_Express is enabled; otherwise the red
        ' stays.
        If Button_Express.Enabled = True Then
            BackColor = MatrixBack
            Button_Max.BackColor = BackColor
            Button_Close.BackColor = BackColor
            Button_Min.BackColor = BackColor
            Button_Express.BackColor = BackColor
            Button_Matrix.BackColor = BackColor
            Button_topan.BackColor = BackColor
            Button_Close.BackColor = BackColor
        End If
        ' RunProgramCode_Call relies on these fields, so it works only while a RunProgramCode run
        ' is in progress.
        Reg_IfLoop = Nothing
        Reg_Judge = Nothing
        Reg_Judge_IsOK = Nothing

        History = TempHistory
    End Sub

    ''' <summary>
    ''' Each if/loop block is rewritten by RunProgramCode_Call_2 and "$" then acts as the statement
    ''' separator: doubled "$" collapses and a leading or trailing "$" is dropped before splitting.
    ''' </summary>
    Private Sub RunProgramCode_Call(ByVal f As String, ByRef e As Object)
        Dim A_ As String
        Dim tempfun, vh As String
        Dim i, x, indexBrace As Integer
        Dim vicq As Boolean
        Dim arry(0) As String

        tempfun = Reg_IfLoop.Replace(f, AddressOf RunProgramCode_Call_2)
        tempfun = tempfun.Replace("$$", "$")
        If tempfun.StartsWith("$") And tempfun.Length > 1 Then
            tempfun = Mid(tempfun, 2, tempfun.Length - 1)
        End If
        If tempfun.EndsWith("$") Then
            tempfun = Mid(tempfun, 1, tempfun.Length - 1)
        End If
        arry = tempfun.Split("$"c)
        x = arry.Length - 1
        For i = 0 To x
            ' DoEvents lets the form repaint and take input between statements, including inside
            ' long loops.
            Application.DoEvents()
            A_ = arry(i)
            If A_.StartsWith("if(") Then
                vicq = False
                ' For "if(a>1){b=2;}" the "{" is at index 7, so Mid(A_, 4, 3) gives "a>1" without
                ' ")", and Mid from position 9 with length 4 gives "b=2;" without "}".
                indexBrace = A_.IndexOf("{")
                vh = Mid(A_, 4, indexBrace - 4)
                indexBrace += 2
                A_ = Mid(A_, indexBrace, A_.Length - indexBrace)
            ElseIf A_.StartsWith("loop(") Then
                vicq = True
                indexBrace = A_.IndexOf("{")
                ' "loop(" is five characters, so the condition starts at position 6.
                vh = Mid(A_, 6, indexBrace - 6)
                indexBrace += 2
                A_ = Mid(A_, indexBrace, A_.Length - indexBrace)
            Else
                ' Any other segment is a plain statement passed to RunMyCode_.
                RunMyCode_(A_, True, e)
                Continue For
            End If
retest:
            ' A condition holds only when RunProgramCode_Call_3 returns exactly "1"; an if body
            ' runs once, while a loop body runs recursively and is re-tested after each pass until
            ' the result stops being "1".
            If RunProgramCode_Call_3(vh) <> "1" Then
            ElseIf vicq Then
                RunProgramCode_Call(A_, e)
                GoTo retest
            Else
                RunProgramCode_Call(A_, e)
            End If
        Next
    End Sub
End Class
