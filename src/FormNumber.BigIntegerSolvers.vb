' Command handlers for a calculator form. They cover symbolic sums and products, big-integer GCD
' and congruence solving, rational and sphere fitting, HSV image conversion, iterative root
' solving and a timed system shutdown. Each handler resolves its text arguments through the symbol
' table SymsMath or the matrix table Math1 and validates them, reporting a message through
' DispContant and returning early on failure. The work is delegated to Run_Function or a script.
' Results go into the slots named by Names, Names(0) first, and each later name only while Names
' is long enough, then shown with DispSyms or 显示矩阵. The shutdown pair shares CloseTimer and
' CloseTimeLength: SetCloseTimer creates and arms the timer, and Timer_Tick only acts once the
' stored tick target has passed.
Imports System.Text

Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits Form


    ''' <summary>
    ''' Expands f into an explicit sum (Type_ "0") or product (Type_ "1") over the integer range
    ''' n_Start..n_End, with np as an exponent. Every comma-separated name in varName gets the index
    ''' appended in each copy. Example: f="a*x", varName="x", range 1..3, np=2, Type_ 0 gives
    ''' "((a*x1)^2+(a*x2)^2+(a*x3)^2)". Type_ 1 gives "(((a*x1)*(a*x2)*(a*x3))^2)".
    ''' </summary>
    Private Sub SymSumMul(ByVal f As String, ByVal varName As String, ByVal n_Start As String, ByVal n_End As String, ByVal np As String, ByRef Type_ As String)
        Dim Index0 As Integer, s As String, ss As String, temp As Integer
        Dim i As Integer, i_Start As Integer, i_End As Integer, i_n As Integer, L As Integer
        Dim Cs(0) As String, Cn As Double

        ' f and varName may be the names of stored symbols; in that case their stored text
        ' replaces them before expansion.
        Index0 = GetSymIndex(f)
        If Index0 <> -1 Then f = SymsMath(1, Index0)
        Index0 = GetSymIndex(varName)
        If Index0 <> -1 Then varName = SymsMath(1, Index0)

        n_Start = GetSymMatrix(n_Start)
        ' CInt rounds fractional text, so "2.7" becomes 3, while non-numeric text throws and is
        ' reported as a bad third argument.
        Try
            i_Start = CInt(n_Start)
            If i_Start < 0 Then
                DispContant("第3个参数有误")
                Return
            End If
        Catch ex As Exception
            DispContant("第3个参数有误")
            Return
        End Try

        n_End = GetSymMatrix(n_End)
        Try
            i_End = CInt(n_End)

            If i_End < 0 Then
                DispContant("第4个参数有误")
                Return
            End If
        Catch ex As Exception
            DispContant("第4个参数有误")
            Return
        End Try

        np = GetSymMatrix(np)
        Try
            Cn = CDbl(np)
        Catch ex As Exception
            DispContant("第5个参数有误")
            Return
        End Try

        ' Reversed bounds are swapped so the loops always run upward; 5..2 becomes 2..5. The range
        ' therefore holds at least one index, so the trimmed strings below are never empty.
        If i_Start > i_End Then
            temp = i_End
            i_End = i_Start
            i_Start = temp
        End If

        i_n = i_Start
        temp = i_End

        Cs = varName.Split(",")
        L = Cs.Length - 1

        ' An exponent of zero collapses the result to a constant, "0" for a sum and "1" for a
        ' product, without expanding f.
        If Cn = 0.0 Then
            If CDbl(Type_) = 0 Then
                f = "0"
            ElseIf CDbl(Type_) = 1 Then
                f = "1"
            End If
        ElseIf CDbl(Type_) = 0 Then
            s = f
            f = ""
            If Cn = 1.0 Then
                Do While i_n <= i_End
                    ss = s
                    For Index0 = 0 To L
                        ' The \b word boundaries keep a short variable from matching inside a
                        ' longer name, so "x" becomes "x1" but "xy" is left alone.
                        ss = RegReplace(ss, "\b" & Cs(Index0) & "\b", Cs(Index0) & i_n.ToString)
                    Next
                    f = f & ss & "+"
                    i_n += 1
                Loop
                ' Terms that start with a minus sign would otherwise read "+-". For example,
                ' "x1+-x2" turns into "x1-x2".
                f = f.Replace("+-", "-")
            Else
                If Cn < 0 Then
                    ' Negative exponents are parenthesised so the power reads "^(-2)" rather than
                    ' "^-2".
                    np = "(" & Cn.ToString & ")"
                Else
                    np = Cn.ToString
                End If
                np = ")^" & np
                Do While i_n <= i_End
                    ss = s
                    For Index0 = 0 To L
                        ss = RegReplace(ss, "\b" & Cs(Index0) & "\b", Cs(Index0) & i_n.ToString)
                    Next
                    f = f & "(" & ss & np & "+"
                    i_n += 1
                Loop
            End If
            ' Mid drops the trailing "+" left by the loop before the whole sum is wrapped in
            ' parentheses.
            f = "(" & Mid(f, 1, f.Length - 1) & ")"

        ElseIf CDbl(Type_) = 1 Then
            s = f
            f = ""
            Do While i_n <= i_End
                ss = s
                For Index0 = 0 To L
                    ss = RegReplace(ss, "\b" & Cs(Index0) & "\b", Cs(Index0) & i_n.ToString)
                Next
                f = f & "(" & ss & ")*"
                i_n += 1
            Loop
            ' Mid drops the trailing "*". When the exponent is not 1, the product is then raised
            ' to it, negative exponents again in parentheses, as in "(...^(-2))".
            f = "(" & Mid(f, 1, f.Length - 1) & ")"
            If Cn <> 1.0 Then
                f = "(" & f & "^"
                If Cn > 0 Then
                    f = f & Cn.ToString & ")"
                Else
                    f = f & "(" & Cn.ToString & "))"
                End If
            End If
        End If

        ' The expanded expression is stored as the symbol named by Names(0) and displayed.
        Index0 = SymIndex(Names(0))
        SymsMath(1, Index0) = f
        DispSyms(Index0)

        ' Each extra output name Names(i) receives the indexed names of the (i-1)th variable as a
        ' comma list, such as "x1,x2,x3" for range 1..3. This stops when either names or variables
        ' run out.
        For i = 1 To Cs.Length
            If Names.Length <= i Then Exit For
            s = ""
            For temp = i_Start To i_End
                s = s & Cs(i - 1) & temp.ToString & ","
            Next
            Index0 = SymIndex(Names(i))
            SymsMath(1, Index0) = Mid(s, 1, s.Length - 1)
            DispSyms(Index0)
        Next
    End Sub

    ''' <summary>
    ''' Parses "h:m:s" after StrConvSK and requires exactly three fields with hours 0..23 and
    ''' minutes and seconds 0..59. On success it sets the ByRef parts and IsOk and returns the
    ''' fields without leading zeros, so "07:05:09" gives "7:5:9". A wrong field count, non-numeric
    ''' text (caught) or an out-of-range field (GoTo) all reach Invalid.
    ''' </summary>
    Public Function CloseTimeT(ByVal obj As String, ByRef Hour0 As Integer, ByRef Minute0 As Integer, ByRef Second0 As Integer, ByRef IsOk As Boolean) As String
        Dim Cs() As String
        obj = StrConvSK(obj)
        Cs = obj.Split(":")

        Dim a As Integer

        If Cs.Length = 3 Then
            Try
                a = CInt(Cs(0))
                If a < 0 Or a > 23 Then GoTo Invalid

                Hour0 = a

                a = CInt(Cs(1))
                If a < 0 Or a > 59 Then GoTo Invalid

                Minute0 = a

                a = CInt(Cs(2))
                If a < 0 Or a > 59 Then GoTo Invalid

                Second0 = a

                IsOk = True
                Return Hour0.ToString & ":" & Minute0.ToString & ":" & Second0.ToString
            Catch ex As Exception

            End Try
        End If

Invalid:
        ' The parts are reset here because a later field can fail after earlier ones were already
        ' written, such as a valid hour followed by minute 75.
        Hour0 = 0 : Minute0 = 0 : Second0 = 0
        IsOk = False
        Return "0:0:0"
    End Function

    ''' <summary>
    ''' Runs once a second while the timer is on and compares the current tick count with the target
    ''' set by SetCloseTimer. When the target is reached, it stops the timer first so it cannot fire
    ''' again, closes the form and launches shutdown.exe with "-s -t 0", which shuts Windows down
    ''' immediately.
    ''' </summary>
    Public Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
        If Environment.TickCount >= CloseTimeLength Then
            CloseTimer.Enabled = False
            Me.Close()
            System.Diagnostics.Process.Start("shutdown.exe", "-s -t 0")
        End If
    End Sub

    ''' <summary>
    ''' The options hand back the shutdown time of day "h:m:s" here; the timer runs while it is valid and IsOn.
    ''' </summary>
    Public Sub SetCloseTimer(ByVal text As String, ByVal IsOn As Boolean)
        Dim h As Integer, m As Integer, s As Integer, ok As Boolean
        CloseTime = CloseTimeT(text, h, m, s, ok)
        ' The timer is created and its handler attached only on the first call, so repeated calls
        ' never add a second Tick handler.
        If CloseTimer Is Nothing Then CloseTimer = New Timer With {.Interval = 1000} : AddHandler CloseTimer.Tick, AddressOf Timer_Tick
        ' Converts the wall-clock target into a tick-count deadline for the next time that time of
        ' day occurs. Adding a day and taking the remainder turns a time already passed today into
        ' tomorrow. Example: at 23:00 a target of 1:00 gives -79,200,000 ms, plus 86,400,000,
        ' which is 7,200,000 ms, so two hours.
        CloseTimeLength = Environment.TickCount + (CLng((New TimeSpan(h, m, s) - Now.TimeOfDay).TotalMilliseconds) + 86400000) Mod 86400000
        ' An unparsable time leaves h, m and s at zero, which gives a deadline at midnight, but
        ' the timer then stays off because ok is False.
        CloseTimer.Enabled = ok And IsOn
    End Sub

    ''' <summary>
    ''' Solves A·x = B with Run_Function.Math_DiagSolve on the stored array of A, treated as a
    ''' diagonal-band storage format. B must be a single column with the same row count as A. The
    ''' solution column is stored in Names(0).
    ''' </summary>
    Private Sub SolveSparseDiagonalLU(ByVal A As String, ByVal B As String)

        Dim index0 As Integer = GetMathIndex(A)
        If index0 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Return
        End If
        Dim Matrix0 As Matrix = Math1(index0)
        index0 = GetMathIndex(B)
        If index0 = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Return
        End If
        Dim Matrix1 As Matrix = Math1(index0)

        If Matrix0.m <> Matrix1.m Then
            DispContant("第1、2个矩阵变量行数不一致")
            Return
        End If

        ' A single-column matrix has exactly as many elements as rows, so this test rejects any B
        ' with more than one column.
        If Matrix1.m <> Matrix1.K1.Length Then
            DispContant("第2个参数必须为列数为1的矩阵变量")
            Return
        End If

        Dim x(Matrix1.m - 1, 0) As Double
        ' Per the messages, return code 0 means A is singular, -1 means a bad storage format and
        ' -2 means too few rows. Any other value is treated as success.
        index0 = Run_Function.Math_DiagSolve(Matrix0.K1, Matrix1.K1, x)
        If index0 = 0 Then
            DispContant("此矩阵奇异,无法进行LU分解求解")
            Return
        ElseIf index0 = -1 Then
            DispContant("第1个参数存储格式有误")
            Return
        ElseIf index0 = -2 Then
            DispContant("第1个参数行数太少,不建议使用本函数")
            Return
        End If

        index0 = MathIndex(Names(0))
        Matrix0 = Math1(index0)
        Matrix0.m = Matrix1.m
        Matrix0.K1 = x
        显示矩阵(x, Matrix0.m, index0)
    End Sub

    ''' <summary>
    ''' Fits paired data from two equally shaped matrix variables, where m and n are non-negative
    ''' integers that size the coefficient arrays. Only Type_ 1 runs Run_Function.RationalFit, which
    ''' is passed the y data before the x data. Any other Type_ leaves both arrays and the error at
    ''' zero but still writes them out.
    ''' </summary>
    Private Sub ArbitraryFunction(ByVal x0 As String, ByVal y0 As String, ByVal m0 As String, ByVal n0 As String, ByRef Type_ As Short)

        Dim index0 As Integer = GetMathIndex(x0)
        If index0 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Return
        End If
        Dim index1 As Integer = GetMathIndex(y0)
        If index1 = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Return
        End If

        If Math1(index0).m <> Math1(index1).m Or Math1(index0).K1.Length <> Math1(index1).K1.Length Then
            DispContant("第1、2个矩阵变量维数不正确")
            Return
        End If

        Dim m, n As Integer

        m0 = GetSymMatrix(m0)
        Try
            m = CInt(m0)
            If m < 0 Then
                DispContant("第3个参数不能小于0")
                Return
            End If
        Catch ex As Exception
            DispContant("第3个参数有误")
            Return
        End Try

        n0 = GetSymMatrix(n0)
        Try
            n = CInt(n0)
            If n < 0 Then
                DispContant("第4个参数不能小于0")
                Return
            End If
        Catch ex As Exception
            DispContant("第4个参数有误")
            Return
        End Try

        ' The coefficient arrays have m+1 and n+1 entries, so m=2 gives a 1×3 row.
        Dim a0(0, m) As Double
        Dim b0(0, n) As Double
        Dim Err0 As Double

        If Type_ = 1 Then
            Err0 = Run_Function.RationalFit(Math1(index1).K1, Math1(index0).K1, a0, b0)
        End If

        index0 = MathIndex(Names(0))
        Math1(index0).m = 1
        Math1(index0).K1 = a0
        显示矩阵(a0, 1, index0)

        If Names.Length > 1 Then
            index0 = MathIndex(Names(1))
            Math1(index0).m = 1
            Math1(index0).K1 = b0
            显示矩阵(b0, 1, index0)

            If Names.Length > 2 Then
                index0 = MathIndex(Names(2))
                Math1(index0).m = 1
                ' The error is written into element (0,0) of the array already held by the third
                ' output slot, so that slot needs at least one element.
                Math1(index0).K1(0, 0) = Err0
                显示矩阵(Math1(index0).K1, 1, index0)

            End If
        End If


    End Sub

    ''' <summary>
    ''' Takes two or three big integers, given as literals or symbol names, and dispatches on Type_.
    ''' Type_ 1 runs the extended GCD routine and stores its three results in Names(0..2). Type_ 2
    ''' runs the two-variable indeterminate-equation routine, which uses the optional third number.
    ''' </summary>
    Private Sub BigNumberGCD(ByVal var() As String, ByRef Type_ As Short)

        Dim ok() As Boolean, temp As String, i As Integer, bl As Boolean, bl0 As Boolean
        Dim l As Integer = var.Length - 1
        ReDim ok(l)

        temp = ""
        Dim index0 As Integer
        For i = 0 To l
            index0 = GetSymIndex(var(i))
            If index0 <> -1 Then
                var(i) = SymsMath(1, index0)
            End If
        Next
        Dim x(0) As Int64, y(0) As Int64, m(0) As Int64, n(0) As Int64, P(0) As Int64, Q(0) As Int64

        ' BigNumberGet normalises the text into temp and reports a sign flag in ok(i).
        ' BigNumberGetArry then unpacks temp into the limb array that the routines consume.
        If Not Run_Function.BigNumberGet(var(0), temp, "", ok(0)) Then
            DispContant("第1个参数有误")
            Return
        Else
            Run_Function.BigNumberGetArry(temp, x)
        End If
        If Not Run_Function.BigNumberGet(var(1), temp, "", ok(1)) Then
            DispContant("第2个参数有误")
            Return
        Else
            Run_Function.BigNumberGetArry(temp, y)
        End If

        ' The third number is optional; without it m stays a one-element array holding zero.
        If var.Length > 2 Then
            If Not Run_Function.BigNumberGet(var(2), temp, "", ok(2)) Then
                DispContant("第3个参数有误")
                Return
            Else
                Run_Function.BigNumberGetArry(temp, m)
            End If
        End If

        If Type_ = 1 Then
            Run_Function.BigNumberExtendGCD(x, y, P, n, Q, bl, bl0)
            ' The sign flag returned by the GCD routine is inverted when the matching input's flag
            ' is False. The display helper then prefixes "-" whenever the flag it receives is
            ' False.
            If Not ok(0) Then bl = Not bl
            BigNumberGCD_Call_Disp(P, bl, Names(0))
            If Names.Length > 1 Then
                If Not ok(1) Then bl0 = Not bl0
                BigNumberGCD_Call_Disp(n, bl0, Names(1))
                If Names.Length > 2 Then
                    BigNumberGCD_Call_Disp(Q, True, Names(2))
                End If
            End If
        ElseIf Type_ = 2 Then
            index0 = Run_Function.BigNumberIndeterminateEquation21(x, y, m, ok(0), ok(1), ok(2), P, n, bl, bl0)
            ' A zero return leaves Names(0) showing its existing contents with the row count set
            ' to 1. Otherwise Names(0) becomes 1.0 and the two solution numbers go to Names(1) and
            ' Names(2).
            If index0 = 0 Then
                index0 = MathIndex(Names(0))
                Math1(index0).m = 1
                显示矩阵(Math1(index0).K1, 1, index0)
            Else
                index0 = MathIndex(Names(0))
                Math1(index0).m = 1
                Math1(index0).K1(0, 0) = 1.0
                显示矩阵(Math1(index0).K1, 1, index0)
                If Names.Length > 1 Then
                    BigNumberGCD_Call_Disp(P, bl, Names(1))
                    If Names.Length > 2 Then
                        BigNumberGCD_Call_Disp(n, bl0, Names(2))
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds decimal text from an array of base-10^9 limbs stored least significant first. Lower
    ''' limbs are left-padded to nine digits, so {5, 12} becomes "12" followed by "000000005",
    ''' giving "12000000005". A False flag adds a minus sign unless the text is "0".
    ''' </summary>
    Private Sub BigNumberGCD_Call_Disp(ByRef x() As Int64, ByRef IsOver0 As Boolean, ByRef names As String)
        Dim l As Integer = x.Length - 1
        Dim s As String = x(l).ToString()
        Dim ss As String
        Do While l > 0
            l -= 1
            ss = x(l).ToString
            s = s & StrDup(9 - ss.Length, "0") & ss
        Loop
        If IsOver0 = False And s <> "0" Then s = "-" & s

        l = SymIndex(names)
        SymsMath(1, l) = s
        DispSyms(l)
    End Sub

    ''' <summary>
    ''' Splits the image matrix held by img into H, S and V matrices through
    ''' Run_Function.ImageToHSV. The row count of H is used for all three outputs. A False result
    ''' means the elements were not image data.
    ''' </summary>
    Private Sub ImageToHSV(ByVal img As String)

        Dim index0 As Integer = GetMathIndex(img)
        If index0 = -1 Then
            DispContant("参数有误")
            Return
        End If
        Dim H(0, 0) As Double, S(0, 0) As Double, V(0, 0) As Double
        If Run_Function.ImageToHSV(Math1(index0).K1, H, S, V) Then
            Dim n As Integer = H.GetLength(0)
            index0 = MathIndex(Names(0))
            Math1(index0).m = n
            Math1(index0).K1 = H
            显示矩阵(H, n, index0)


            If Names.Length > 1 Then
                index0 = MathIndex(Names(1))
                Math1(index0).m = n
                Math1(index0).K1 = S
                显示矩阵(S, n, index0)


                If Names.Length > 2 Then
                    index0 = MathIndex(Names(2))
                    Math1(index0).m = n
                    Math1(index0).K1 = V
                    显示矩阵(V, n, index0)
                End If
            End If
        Else
            DispContant("参数元素非图片数据")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds an image matrix from three equally shaped H, S and V matrix variables. Shapes are
    ''' compared by row count and total element count, and the output's row count is taken from the
    ''' result's first dimension.
    ''' </summary>
    Private Sub ImageFromHSV(ByVal h As String, ByVal s As String, ByVal v As String)

        Dim index0 As Integer = GetMathIndex(h)
        If index0 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Return
        End If
        Dim index1 As Integer = GetMathIndex(s)
        If index1 = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Return
        End If
        '比较H,S维数
        If Math1(index0).m <> Math1(index1).m Or Math1(index0).K1.Length <> Math1(index1).K1.Length Then
            DispContant("第1、2个矩阵变量维数不一致")
            Return
        End If
        Dim index2 As Integer = GetMathIndex(v)
        If index2 = -1 Then
            DispContant("第3个参数必须为矩阵变量")
            Return
        End If
        If Math1(index0).m <> Math1(index2).m Or Math1(index0).K1.Length <> Math1(index2).K1.Length Then
            DispContant("第2、3个矩阵变量维数不一致")
            Return
        End If

        Dim img(0, 0) As Double
        Run_Function.ImageFromHSV(Math1(index0).K1, Math1(index1).K1, Math1(index2).K1, img)
        index1 = img.GetLength(0)

        index0 = MathIndex(Names(0))
        Math1(index0).K1 = img
        Math1(index0).m = index1
        显示矩阵(img, index1, index0)

    End Sub

    ''' <summary>
    ''' Evaluates a big-integer expression, given directly or as a symbol name, with BgExpressRun.
    ''' An empty result signals a bad expression; otherwise the text result goes to Names(0).
    ''' </summary>
    Private Sub BgIntegerExpression(ByVal f As String)
        Dim index0 As Integer = GetSymIndex(f)
        If index0 <> -1 Then f = SymsMath(1, index0)
        f = Run_Function.BgExpressRun(f)
        If f = "" Then
            DispContant("错误的表达式")
        Else
            index0 = SymIndex(Names(0))
            SymsMath(1, index0) = f
            DispSyms(index0)
        End If
    End Sub

    ''' <summary>
    ''' Solves a system by fixed-point iteration in a script: each equation is used as the update
    ''' rule for its variable. The script template is read from SolveRootIteration.sym beside the
    ''' application, its placeholders are filled in and it is run with RunCode. The comma-separated
    ''' result supplies the solution and up to three further values.
    ''' </summary>
    Public Sub SolveRootIteration(ByVal f As String, ByVal x As String, ByVal x0 As String, _
                                  ByVal LoopN As String, ByVal Error_ As String)
        '求解方程组 f(x) = 0
        Dim path As String = ApplicationDirectoryName & "SolveRootIteration.sym"
        If Not My.Computer.FileSystem.FileExists(path) Then
            DispContant("文件丢失:" & path)
            Return
        End If

        Dim index0 As Integer = GetSymIndex(f)
        If index0 <> -1 Then f = SymsMath(1, index0)
        index0 = GetSymIndex(x)
        If index0 <> -1 Then x = SymsMath(1, index0)

        Dim cs0() As String, cs() As String
        Dim i, L As Integer, dbl() As Double, script As String

        ' Leading and trailing commas are stripped one at a time, but the loop never shortens the
        ' text below one character.
        index0 = f.Length
        Do While f.StartsWith(",") And index0 > 1
            index0 -= 1
            f = Mid(f, 2, index0)
        Loop
        Do While f.EndsWith(",") And index0 > 1
            index0 -= 1
            f = Mid(f, 1, index0)
        Loop

        index0 = x.Length
        Do While x.StartsWith(",") And index0 > 1
            index0 -= 1
            x = Mid(x, 2, index0)
        Loop
        Do While x.EndsWith(",") And index0 > 1
            index0 -= 1
            x = Mid(x, 1, index0)
        Loop

        cs0 = x.Split(",")
        L = cs0.Length - 1

        ' Each variable name becomes an element of the script array sk_x. Example: x="a,b" and
        ' f="a*b+1,b-a" become "sk_x(0)*sk_x(1)+1,sk_x(1)-sk_x(0)".
        For i = 0 To L
            f = RegReplace(f, "\b" & cs0(i) & "\b", "sk_x(" & i.ToString & ")")
        Next

        cs = f.Split(",")
        ReDim dbl(0)
        L = cs.Length
        ' Each expression updates exactly one variable, so the two comma lists must have the same
        ' length.
        If cs0.Length <> L Then
            DispContant("第1(表达式个数)、2(变量个数)参数不对应")
            Return
        End If

        index0 = GetMathIndex(x0)
        L -= 1
        ReDim dbl(L)
        Dim n As Integer, k As Integer, row As Integer, col As Integer
        ' Initial values come from a matrix variable or a literal number. A one-element matrix or
        ' a literal is copied to every variable. A larger matrix is read row by row until L+1
        ' values are taken, and fewer than L+1 elements is an error.
        If index0 <> -1 Then
            If Math1(index0).K1.Length = 1 Then
                For i = 0 To L
                    dbl(i) = Math1(index0).K1(0, 0)
                Next
            Else
                If Math1(index0).K1.Length < L + 1 Then
                    DispContant("第3个变量初始化值太少")
                    Return
                Else
                    n = Math1(index0).m - 1
                    k = Math1(index0).K1.Length \ Math1(index0).m - 1
                    i = 0
                    For row = 0 To n
                        For col = 0 To k
                            dbl(i) = Math1(index0).K1(row, col)
                            i += 1
                            If i > L Then Exit For
                        Next
                        If i > L Then Exit For
                    Next
                End If
            End If
        Else
            Try
                dbl(0) = CDbl(x0)
            Catch ex As Exception
                DispContant("第3个变量无法识别")
                Return
            End Try
            For i = 1 To L
                dbl(i) = dbl(0)
            Next
        End If

        ' A bad iteration limit falls back to 1024 and a bad tolerance to 1e-16; Math.Abs makes
        ' both non-negative.
        LoopN = GetSymMatrix(LoopN)
        Try
            n = Math.Abs(CInt(LoopN))
        Catch ex As Exception
            n = 1024
        End Try

        Error_ = GetSymMatrix(Error_)
        Dim VarError As Double
        Try
            VarError = Math.Abs(CDbl(Error_))
        Catch ex As Exception
            VarError = 0.0000000000000001
        End Try

        x = ""
        ' Builds the script fragments. x holds one "x0(i)=value" line per variable. f holds, per
        ' equation, lines that compute the new value, record its squared change in TempErro and
        ' store it back into sk_x(i).
        f = "TempErro=0" & vbNewLine
        For index0 = 0 To L
            x = x & "x0(" & index0.ToString & ")=" & dbl(index0).ToString & vbNewLine
            f = f & "temp=" & Run_Function.GetShortFunctionExpress(cs(index0)) & vbNewLine
            f = f & "TempErro=(temp-sk_x(" & index0.ToString & "))^2" & vbNewLine
            f = f & "sk_x(" & index0.ToString & ")=temp" & vbNewLine
        Next

        script = My.Computer.FileSystem.ReadAllText(path, System.Text.Encoding.Default)
        ' The placeholders are replaced case-insensitively: @n with the last variable index, @f
        ' and @x with the fragments, @L with the iteration limit and @E with the tolerance.
        script = RegReplace(script, "(?i)@n", L.ToString)
        script = RegReplace(script, "(?i)@f", f)
        script = RegReplace(script, "(?i)@x", x)
        script = RegReplace(script, "(?i)@L", n.ToString)
        script = RegReplace(script, "(?i)@E", VarError.ToString)
        ' An empty result from RunCode is the failure signal. Otherwise the first L+1
        ' comma-separated values are the solution, and the values after them go to Names(1),
        ' Names(2) and Names(3) in order.
        f = RunCode(script, False)
        If f = "" Then
            DispContant("请仔细检查输入的表达式或变量是否有误")
            Return
        End If
        cs = f.Split(",")
        Dim ds(0, L) As Double
        For index0 = 0 To L
            ds(0, index0) = CDbl(cs(index0))
        Next
        index0 = MathIndex(Names(0))
        Math1(index0).m = 1
        Math1(index0).K1 = ds
        显示矩阵(ds, 1, index0)
        If Names.Length > 1 Then
            index0 = MathIndex(Names(1))
            Math1(index0).m = 1
            L += 1
            Math1(index0).K1(0, 0) = CDbl(cs(L))
            显示矩阵(Math1(index0).K1, 1, index0)
            If Names.Length > 2 Then
                index0 = MathIndex(Names(2))
                Math1(index0).m = 1
                L += 1
                Math1(index0).K1(0, 0) = CDbl(cs(L))
                显示矩阵(Math1(index0).K1, 1, index0)
                If Names.Length > 3 Then
                    index0 = MathIndex(Names(3))
                    Math1(index0).m = 1
                    L += 1
                    Math1(index0).K1(0, 0) = CDbl(cs(L))
                    显示矩阵(Math1(index0).K1, 1, index0)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads congruence triples, each exactly three unsigned decimal integers "x,y,md", into
    ''' ClassBgInteger arrays and passes them to BgLinearCongruenceEquation. Names(0) receives n
    ''' only when that call returns True. c, d and f are written to Names(1..3) whatever the call
    ''' returns.
    ''' </summary>
    Public Sub BgLineCongEquation(ByVal a() As String)
        Dim l As Integer = a.Length - 1
        Dim x(l) As ClassBgInteger, y(l) As ClassBgInteger, c As ClassBgInteger, d As ClassBgInteger
        Dim e(l) As ClassBgInteger, Cs0(2) As String, m As Integer, f As ClassBgInteger

        Dim r As New System.Text.RegularExpressions.Regex("\d+,\d+,\d+")

        Dim n As ClassBgInteger, index0 As Integer
        For m = 0 To l
            '格式"x,y,md"
            index0 = GetSymIndex(a(m))
            If index0 <> -1 Then
                a(m) = SymsMath(1, index0)
            End If
            ' Match finds the first match only, so comparing its value with the whole argument
            ' demands a full match. "3,5,7" passes, while "3,5,7,9" and "-3,5,7" fail.
            If r.Match(a(m)).Value() <> a(m) Then
                DispContant("第" & (m + 1).ToString & "参数格式有误")
                Return
            End If
            Cs0 = a(m).Split(",")

            x(m) = New ClassBgInteger : Run_Function.BigNumberGetArry(Cs0(0), x(m).Value)
            y(m) = New ClassBgInteger : Run_Function.BigNumberGetArry(Cs0(1), y(m).Value)
            e(m) = New ClassBgInteger : Run_Function.BigNumberGetArry(Cs0(2), e(m).Value)

        Next
        c = New ClassBgInteger : d = New ClassBgInteger : f = New ClassBgInteger : n = New ClassBgInteger
        If Run_Function.BgLinearCongruenceEquation(x, y, e, c, d, f, n) Then
            m = SymIndex(Names(0))
            SymsMath(1, m) = Run_Function.BigNumberToString(n.Value)
            DispSyms(m)
        End If
        If Names.Length > 1 Then
            m = SymIndex(Names(1))
            SymsMath(1, m) = Run_Function.BigNumberToString(c.Value)
            DispSyms(m)
            If Names.Length > 2 Then
                m = SymIndex(Names(2))
                SymsMath(1, m) = Run_Function.BigNumberToString(d.Value)
                DispSyms(m)
                If Names.Length > 3 Then
                    m = SymIndex(Names(3))
                    SymsMath(1, m) = Run_Function.BigNumberToString(f.Value)
                    DispSyms(m)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Least-squares circle fit (x and y) or sphere fit (with z), using the linear form x²+y²(+z²)
    ''' = 2a·x + 2b·y (+2c·z) + d. Each point gives a row [2x, 2y, (2z), 1] of A and its squared
    ''' norm in B. The output is the centre followed by d plus the centre's squared length, which is
    ''' the squared radius.
    ''' </summary>
    Public Sub SphereFit(ByVal x0 As String, ByVal y0 As String, ByVal z0 As String)
        Dim A(0, 0) As Double, B(0, 0) As Double, Index0 As Integer, i As Integer, j As Integer
        Dim Matrix0 As Matrix, Matrix1 As Matrix, Matrix2 As Matrix, r As Integer, C As Integer
        Dim m As Integer, n As Integer, k As Double, Matrix_x(0, 0) As Double
        Index0 = GetMathIndex(x0)
        If Index0 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Return
        Else
            Matrix0 = Math1(Index0)
        End If
        Index0 = GetMathIndex(y0)
        If Index0 = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Return
        Else
            Matrix1 = Math1(Index0)
        End If

        If Matrix1.m <> Matrix0.m Or Matrix1.K1.Length <> Matrix0.K1.Length Then
            DispContant("第1、2个矩阵变量维数不对应")
            Return
        End If

        ' m and n are the last row and column indexes of the input matrices, and r is the last
        ' index once all elements are flattened into one list of points.
        m = Matrix0.m - 1
        n = Matrix0.K1.Length \ Matrix0.m - 1
        r = Matrix0.K1.Length - 1
        ' With no third argument the fit is a circle with three unknowns, so at least three points
        ' are needed; the sphere needs four.
        If z0 = "" Then
            If Matrix0.K1.Length < 3 Then
                DispContant("第1、2个参数里数据不能少于3个")
                Return
            End If
            ReDim B(r, 0), A(r, 2)
            C = 0
            For i = 0 To m
                For j = 0 To n
                    B(C, 0) = Math.Pow(Matrix0.K1(i, j), 2.0) + Math.Pow(Matrix1.K1(i, j), 2.0)
                    A(C, 0) = Matrix0.K1(i, j) + Matrix0.K1(i, j)
                    A(C, 1) = Matrix1.K1(i, j) + Matrix1.K1(i, j)
                    A(C, 2) = 1.0
                    C += 1
                Next
            Next
        Else
            Index0 = GetMathIndex(z0)
            If Index0 = -1 Then
                DispContant("第3个参数必须为矩阵变量")
                Return
            Else
                Matrix2 = Math1(Index0)
            End If
            If Matrix2.m <> Matrix0.m Or Matrix2.K1.Length <> Matrix0.K1.Length Then
                DispContant("第2、3个矩阵变量维数不对应")
                Return
            End If
            If Matrix2.K1.Length < 4 Then
                DispContant("矩阵变量里的数据不能少于4个")
                Return
            End If
            ReDim B(r, 0), A(r, 3)
            C = 0
            For i = 0 To m
                For j = 0 To n
                    B(C, 0) = Math.Pow(Matrix0.K1(i, j), 2.0) + Math.Pow(Matrix1.K1(i, j), 2.0) + Math.Pow(Matrix2.K1(i, j), 2.0)
                    A(C, 0) = Matrix0.K1(i, j) + Matrix0.K1(i, j)
                    A(C, 1) = Matrix1.K1(i, j) + Matrix1.K1(i, j)
                    A(C, 2) = Matrix2.K1(i, j) + Matrix2.K1(i, j)
                    A(C, 3) = 1.0
                    C += 1
                Next
            Next
        End If

        ' The Golub least-squares solver, with a 1e-12 tolerance, is tried first. Gaussian
        ' division is the fallback, and a Nothing result from it means both failed.
        If Not Run_Function.Math_Matrix_GolubSolve(A, r + 1, B, 1.0E-12, Matrix_x) Then
            Matrix_x = Run_Function.Math_Matrix_Div_Gauss(A, B, False)
            If Matrix_x Is Nothing Then DispContant("求解失败，请仔细检查矩阵是否有误") : Return
        End If

        Index0 = MathIndex(Names(0))
        Matrix0 = Math1(Index0)
        m = Matrix_x.Length
        ReDim Matrix0.K1(0, m - 1)
        k = 0.0
        For n = 0 To m - 2
            Matrix0.K1(0, n) = Matrix_x(n, 0)
            k += Math.Pow(Matrix0.K1(0, n), 2.0)
        Next
        ' The last unknown d becomes r² = d + a² + b² (+ c²). Example: points (1,0), (0,1), (-1,0)
        ' solve to a=0, b=0, d=1, so the output is [0, 0, 1].
        Matrix0.K1(0, m - 1) = Matrix_x(m - 1, 0) + k
        Matrix0.m = m

        显示矩阵(Matrix0.K1, 1, Index0)
        If Names.Length > 1 Then
            Dim Matrix3(0, 0) As Double
            ' The second output is the sum of squared residuals of A·x − B over all points, which
            ' is 0 for points lying exactly on the fitted shape.
            Run_Function.Math_Matrix_Mul(A, Matrix_x, m, Matrix3)
            k = 0.0
            For i = 0 To r
                k += Math.Pow(Matrix3(i, 0) - B(i, 0), 2.0)
            Next
            Index0 = MathIndex(Names(1))
            Matrix0 = Math1(Index0)
            Matrix0.m = 1
            Matrix0.K1(0, 0) = k
            显示矩阵(Matrix0.K1, 1, Index0)
        End If
    End Sub

End Class
