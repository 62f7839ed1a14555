' Runs swarm-style (PSO) and genetic (GA) optimisation for systems of equations, and PSO for
' nonlinear least-squares fitting, by filling a template .sym script with numbers and generated
' code. Each solver resolves its text arguments with GetSymMatrix, GetSymMatrix2 and GetDouble. It
' then rewrites the user's expressions so that unknown names become array slots, and generates
' code that sums squared residuals. Finally it replaces the @-placeholders in the template and
' passes the script, followed by the SymFunction output, to RunCode. IntergalIndex and
' IntegralCodeReturn are shared state: each solver clears them before rewriting integrals, and
' appends IntegralCodeReturn to the script when IntergalIndex is nonzero.
Imports System.Text.RegularExpressions
Imports System.Text

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows ObjForma when the event fires, then disposes the object that raised it through a
    ''' late-bound call, since sender is typed Object.
    ''' </summary>
    Public Sub TimerTick(ByVal sender As Object, ByVal e As EventArgs)
        '窗体显示
        ObjForma.Show()
        sender.Dispose()
    End Sub
    ''' <summary>
    ''' Resolves an argument that should hold one value. A symbol name yields its stored text
    ''' SymsMath(1,k), and a matrix name yields only its top-left element. Anything else comes back
    ''' unchanged, so literals such as "0.5" pass straight through. Symbols are checked before
    ''' matrices.
    ''' </summary>
    Public Function GetSymMatrix(ByVal x As String) As String
        Dim k As Integer
        k = GetSymIndex(x)
        If k <> -1 Then
            Return SymsMath(1, k)
        Else
            k = GetMathIndex(x)
            If k <> -1 Then
                Return Math1(k).K1(0, 0).ToString
            End If
        End If
        Return x
    End Function
    ''' <summary>
    ''' Lenient number parse: empty or unconvertible text gives 0 instead of an exception. Every
    ''' solver therefore sees a blank or bad option as 0 and then applies Abs or its own default.
    ''' CDbl follows the current culture.
    ''' </summary>
    Public Function GetDouble(ByVal f As String) As Double
        If f = "" Then
            Return 0
        End If
        Try
            Return CDbl(f)
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Like GetSymMatrix, except that a matrix expands to all of its elements, row by row and
    ''' comma-separated. Here matrices are checked before symbols.
    ''' </summary>
    Public Function GetSymMatrix2(ByVal x As String) As String
        Dim i, j, k As Integer
        k = GetMathIndex(x)
        If k <> -1 Then
            ' i is the last row index and j the last column index, derived from the total element
            ' count divided by the row count m. For example, a 2x3 matrix has Length 6, so j =
            ' 6\2-1 = 2.
            i = Math1(k).m - 1
            j = Math1(k).K1.Length \ Math1(k).m - 1
            x = ""
            ' Every row but the last is written with a comma after each element; the last row
            ' stops before its final element, which is appended without a comma. So [[1,2],[3,4]]
            ' becomes "1,2,3,4".
            For a0 = 0 To i - 1
                For a1 = 0 To j
                    x = x & Math1(k).K1(a0, a1).ToString & ","
                Next
            Next
            For a1 = 0 To j - 1
                x = x & Math1(k).K1(i, a1).ToString & ","
            Next
            Return x & Math1(k).K1(i, j).ToString
        End If
        i = GetSymIndex(x)
        If i <> -1 Then
            Return SymsMath(1, i)
        End If
        Return x
    End Function
    ''' <summary>
    ''' Sets up an equation-system solve. Is2 picks the template and is only read. Each
    ''' comma-separated name in x is an unknown, each entry of IntergalArry(f) is an equation, and
    ''' the objective is the sum of the squared equation values.
    ''' </summary>
    Public Sub nlinSolvePSO(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal v_Max As String, ByVal v_min As String, ByVal w_Max As String, ByVal w_Min As String, ByVal c1 As String, ByVal c2 As String, ByVal X2 As String, ByVal LoopN As String, ByVal Error0 As String, ByVal NBird As String, ByVal Randn As String, ByVal Name_ As String, ByRef Is2 As Boolean)
        Dim ProjectPath As String = ApplicationDirectoryName
        If Is2 Then
            ProjectPath &= "nlinSolvePSO2.sym"
        Else
            ProjectPath &= "nlinSolvePSO.sym"
        End If
        If My.Computer.FileSystem.FileExists(ProjectPath) = False Then
            DispContant("文件丢失:" & ProjectPath)
            Exit Sub
        End If
        ' x0 goes through GetSymMatrix2 so that a matrix of starting values expands to one value
        ' per unknown; the other options are read as single values.
        x = GetSymMatrix(x)
        x0 = GetSymMatrix2(x0)
        w_Max = GetSymMatrix(w_Max)
        w_Min = GetSymMatrix(w_Min)
        c1 = GetSymMatrix(c1)
        c2 = GetSymMatrix(c2)
        LoopN = GetSymMatrix(LoopN)
        Error0 = GetSymMatrix(Error0)
        NBird = GetSymMatrix(NBird)
        v_Max = GetSymMatrix(v_Max)
        v_min = GetSymMatrix(v_min)
        Randn = GetSymMatrix(Randn)
        X2 = GetSymMatrix(X2)
        ' A blank seed falls back to the tick count, converted implicitly to text, so that
        ' GetDouble below reads it as a number.
        If Randn = "" Then Randn = Environment.TickCount
        Dim t1 As Double
        Dim Xs() As String = x.Split(",")
        Dim xs0() As String = x0.Split(",")
        Dim f1, s As String
        Dim i, j, n, m As Integer
        Dim r1 As String
        Dim r2 As String

        f1 = SymFunction(f, Xs, "")
        m = Xs.Length - 1
        ' Starting-point rules: a blank x0 gives each unknown a random value in [0,100), and a
        ' single value is copied to every unknown (x="a,b,c" with x0="1" gives 1,1,1). Otherwise
        ' the counts must match exactly.
        If xs0.Length = 1 Then
            If xs0(0) = "" Then
                ReDim xs0(m)
                Dim r3 As New Random(Environment.TickCount)
                For i = 0 To m
                    xs0(i) = (r3.NextDouble * 100).ToString
                Next
            Else
                If m <> 0 Then
                    ReDim Preserve xs0(m)
                    For i = 1 To m
                        xs0(i) = xs0(0)
                    Next
                End If

            End If
        Else
            If xs0.Length <> m + 1 Then
                DispContant("第2、3个参数不对应")
                Exit Sub
            End If

        End If
        Dim ff() As String = IntergalArry(f)
        n = ff.Length - 1

        Dim v_m, v_min0, rangmax, rangmin, c_1, c_2, finnaly, xmax2, dx As Double
        Dim LoopN0, Nbird0 As Integer
        v_m = GetDouble(v_Max)
        v_min0 = GetDouble(v_min)
        ' The velocity bounds are swapped if given in the wrong order, so the template always
        ' receives v_min <= v_max.
        If v_min0 > v_m Then
            t1 = v_min0
            v_min0 = v_m
            v_m = t1

        End If
        rangmax = GetDouble(w_Max)
        rangmin = GetDouble(w_Min)
        c_1 = GetDouble(c1)
        c_2 = GetDouble(c2)
        finnaly = Math.Abs(GetDouble(Error0))
        ' Abs turns negative counts positive, and the Double result is converted implicitly
        ' (rounded) to Integer.
        LoopN0 = Math.Abs(GetDouble(LoopN))
        Nbird0 = Math.Abs(GetDouble(NBird))
        dx = Math.Abs(GetDouble(Randn))
        xmax2 = GetDouble(X2)
        ' Both are cleared here and tested after the template is filled; the integral Replace
        ' callback below is the only step in between.
        IntergalIndex = 0
        IntegralCodeReturn = ""
        For i = 0 To n
            ff(i) = Reg_Integral_0.Replace(ff(i), AddressOf IntegralFunctionReplace)
            For j = 0 To m

                ' Each unknown name, matched as a whole word, becomes sk_x(j), the array slot that
                ' the template code works on.
                ff(i) = RegReplace(ff(i), "\b" & Xs(j) & "\b", "sk_x(" & j.ToString & ")")
            Next
            ff(i) = Run_Function.GetShortFunctionExpress(ff(i))
        Next
        ' r1 fills @SA. It assigns the starting point, then adds each equation's square into
        ' sk_error.
        r1 = ""
        For i = 0 To m
            r1 &= vbCrLf & "sk_x(" & i.ToString & ")=" & xs0(i)
        Next

        For i = 0 To n
            r1 &= vbCrLf & "sk_temp=" & ff(i)
            r1 &= vbCrLf & "sk_error+=sk_temp*sk_temp"
        Next
        ' An infinite or NaN total is clamped to 1e200, so it compares as a very poor result
        ' instead of a NaN that fails every comparison.
        r1 &= vbCrLf & "If Double.IsInfinity(sk_error) Or Double.IsNaN(sk_error) Then" & vbCrLf _
        & "sk_error=1e200" & vbCrLf & "End If"

        ' r2 fills @SB. It computes the same sum of squares into sk_temp through sk_temp2, using
        ' whatever sk_x values the template holds at that point.
        r2 = ""
        For i = 0 To n
            r2 &= vbCrLf & "sk_temp2=" & ff(i)
            r2 &= vbCrLf & "sk_temp+=sk_temp2^2"
        Next
        r2 &= vbCrLf & "If Double.IsInfinity(sk_temp) Or Double.IsNaN(sk_temp) Then" & vbCrLf _
        & "sk_temp=1e200" & vbCrLf & "End If"

        ' Reads the template in the system default encoding and replaces each @ tag
        ' case-insensitively. The numeric tags go first, so the code inserted later through @SA
        ' and @SB is not rescanned for them. @xn receives the last unknown index, not the count.
        Dim r As String = My.Computer.FileSystem.ReadAllText(ProjectPath, System.Text.Encoding.Default)
        r = RegReplace(r, "(?i)@xn", m.ToString)
        r = RegReplace(r, "(?i)@v_max", v_m.ToString)
        r = RegReplace(r, "(?i)@v_min", v_min0.ToString)
        r = RegReplace(r, "(?i)@Error", finnaly.ToString)
        r = RegReplace(r, "(?i)@c1", c_1.ToString)
        r = RegReplace(r, "(?i)@c2", c_2.ToString)
        r = RegReplace(r, "(?i)@LoopN", LoopN0.ToString)
        r = RegReplace(r, "(?i)@w_max", rangmax.ToString)
        r = RegReplace(r, "(?i)@w_min", rangmin.ToString)
        r = RegReplace(r, "(?i)@Nbird", Nbird0.ToString)
        r = RegReplace(r, "(?i)@Rand", dx.ToString)
        r = RegReplace(r, "(?i)@x2", xmax2.ToString)
        r = RegReplace(r, "(?i)@SA", r1)
        r = RegReplace(r, "(?i)@SB", r2)
        ' Equation solving has no data table, so @SF is removed.
        r = RegReplace(r, "(?i)@SF", "")

        ' Helper code produced while rewriting integrals is appended only when IntergalIndex is
        ' nonzero.
        If IntergalIndex Then
            r &= vbCrLf & IntegralCodeReturn
        End If
        ' The filled script is followed by f1, the SymFunction output for f over the unknown
        ' names. A non-empty result from RunCode goes to DispError; an empty one reports "计算出错".
        s = RunCode(r & vbCrLf & f1, False)
        If s <> "" Then
            DispError(s)
        Else
            DispContant("计算出错")
        End If
    End Sub
    ''' <summary>
    ''' Least-squares fit. a lists the parameter names (the unknowns), x the independent variable
    ''' names, y0 and x0 name the observed matrices, and a0 gives the starting parameters. The
    ''' residual for each data row is the model value minus the observed y.
    ''' </summary>
    Public Sub nlinFitPSO(ByVal f As String, ByVal a As String, ByVal x As String, ByVal y0 As String, ByVal x0 As String, ByVal a0 As String, ByVal v_Max As String, ByVal v_min As String, ByVal w_Max As String, ByVal w_Min As String, ByVal c1 As String, ByVal c2 As String, ByVal X2 As String, ByVal LoopN As String, ByVal Error0 As String, ByVal NBird As String, ByVal Randn As String, ByVal Name_ As String, ByRef Is2 As Boolean)
        Dim ProjectPath As String = ApplicationDirectoryName
        If Is2 Then
            ProjectPath &= "nlinSolvePSO2.sym"
        Else
            ProjectPath &= "nlinSolvePSO.sym"
        End If
        If My.Computer.FileSystem.FileExists(ProjectPath) = False Then
            DispContant("文件丢失:" & ProjectPath)
            Exit Sub
        End If
        x = GetSymMatrix(x)
        a0 = GetSymMatrix2(a0)
        w_Max = GetSymMatrix(w_Max)
        w_Min = GetSymMatrix(w_Min)
        c1 = GetSymMatrix(c1)
        c2 = GetSymMatrix(c2)
        LoopN = GetSymMatrix(LoopN)
        Error0 = GetSymMatrix(Error0)
        NBird = GetSymMatrix(NBird)
        v_Max = GetSymMatrix(v_Max)
        v_min = GetSymMatrix(v_min)
        Randn = GetSymMatrix(Randn)
        X2 = GetSymMatrix(X2)
        a = GetSymMatrix(a)
        If Randn = "" Then Randn = Environment.TickCount
        Dim t1 As Double
        Dim a2() As String = a.Split(",")
        Dim a0s() As String = a0.Split(",")
        Dim Xs() As String = x.Split(",")
        Dim f1 As String

        Dim p, m, MatCol, st As Integer
        Dim YIndex, XIndex, ParamN As Integer
        Dim r1, ds As String
        Dim r2 As String

        ' AllNames holds the parameters first and then the variables, for SymFunction; m is reused
        ' as the fill counter.
        m = a2.Length + Xs.Length - 1
        Dim AllNames(m) As String
        m = 0
        For p = 0 To a2.Length - 1
            AllNames(m) = a2(p)
            m += 1
        Next
        For p = 0 To Xs.Length - 1
            AllNames(m) = Xs(p)
            m += 1
        Next
        f1 = SymFunction(f, AllNames, "")
        ' y0 and x0 must be matrix names. They are looked up directly, not through GetSymMatrix.
        YIndex = GetMathIndex(y0)
        If YIndex = -1 Then
            DispContant("第3个参数必须是矩阵变量")
            Exit Sub
        End If
        XIndex = GetMathIndex(x0)
        If XIndex = -1 Then
            DispContant("第4个参数必须是矩阵变量")
            Exit Sub
        End If
        ' ParamN is the last parameter index. Starting values follow the same rules as the
        ' equation solver: blank gives random values, a single value is copied, otherwise the
        ' counts must match.
        ParamN = a2.Length - 1
        If a0s.Length = 1 Then
            If a0s(0) = "" Then
                ReDim a0s(ParamN)
                Dim r0 As New Random(Environment.TickCount)
                For p = 0 To ParamN
                    a0s(p) = (r0.NextDouble * 100).ToString
                Next
            Else
                If ParamN <> 0 Then
                    ReDim Preserve a0s(ParamN)
                    For p = 1 To ParamN
                        a0s(p) = a0s(0)
                    Next

                End If

            End If

        Else
            If a0s.Length <> ParamN + 1 Then
                DispContant("第2、5个参数不对应")
                Exit Sub
            End If

        End If

        Dim ff As String
        IntergalIndex = 0
        IntegralCodeReturn = ""
        ' Only the parameters are mapped to sk_x(p) here; variables are mapped to data columns
        ' once the layout, and so MatCol, is known. Whole-word matching keeps a variable named x
        ' from hitting the x inside sk_x, because the underscore is a word character.
        ff = Reg_Integral_0.Replace(f, AddressOf IntegralFunctionReplace)
        For p = 0 To ParamN
            ff = RegReplace(ff, "\b" & a2(p) & "\b", "sk_x(" & p.ToString & ")")
        Next

        ' ds becomes a VB array literal Data(,). Column 0 holds y and columns 1 onward hold the x
        ' values.
        ds = "Dim Data(,)As Double={"

        ' y is a column vector (its element count equals its row count). X must have the same
        ' number of rows and one column per variable name. For example, y=[[5],[7]],
        ' X=[[1,2],[3,4]] and x="u,v" give {{5,1,2},{7,3,4}}.
        If Math1(YIndex).m = Math1(YIndex).K1.Length Then  'x,y
            If (Math1(XIndex).m <> Math1(YIndex).m) Then
                DispContant("第4、5个矩阵参数的行数不一致")
                Exit Sub
            End If
            If (Math1(XIndex).K1.Length <> Math1(XIndex).m * Xs.Length) Then
                DispContant("第3个参数的变量个数与第5个矩阵变量的列数不一致")
                Exit Sub
            End If
            m = Math1(YIndex).m - 1
            MatCol = Xs.Length - 1
            For p = 0 To m
                ds &= "{" & Math1(YIndex).K1(p, 0).ToString & ","
                For st = 0 To MatCol - 1
                    ds &= Math1(XIndex).K1(p, st).ToString & ","
                Next
                ds &= Math1(XIndex).K1(p, MatCol).ToString & "}"
                If p < m Then
                    ds &= ","
                Else
                    ds &= "}"
                End If
            Next
        Else
            ' Otherwise y must be a single row, and X a single row of the same length, so only one
            ' variable is used. MatCol keeps its initial 0, so only Xs(0) is mapped to Data(i,1).
            If Math1(YIndex).m <> 1 Then
                DispContant("第4个参数必须是行数为1或者列数为1的矩阵变量")
                Exit Sub
            End If
            If Math1(XIndex).m <> 1 Or Math1(XIndex).K1.Length <> Math1(YIndex).K1.Length Then
                DispContant("第4、5个矩阵参数维数不一致")
                Exit Sub
            End If
            m = Math1(YIndex).K1.Length - 2
            For p = 0 To m
                ds &= "{" & Math1(YIndex).K1(0, p).ToString & "," & Math1(XIndex).K1(0, p).ToString & "},"
            Next
            ' After the loop, p equals Length-1, so this line writes the final pair and closes the
            ' literal; with Length 3 the loop covers p=0 and 1, and this line writes p=2. m is
            ' then reset to the last data row index for the generated loop.
            ds &= "{" & Math1(YIndex).K1(0, p).ToString & "," & Math1(XIndex).K1(0, p).ToString & "}}"
            m = Math1(YIndex).K1.Length - 1

        End If

        For p = 0 To MatCol
            ff = RegReplace(ff, "\b" & Xs(p) & "\b", "Data(i," & (p + 1).ToString & ")")
        Next

        ds = Run_Function.GetShortFunctionExpress(ds)
        Dim v_m, v_min0, rangmax, rangmin, c_1, c_2, finnaly, xmax2, dx As Double
        Dim LoopN0, Nbird0 As Integer
        v_m = GetDouble(v_Max)
        v_min0 = GetDouble(v_min)
        If v_min0 > v_m Then
            t1 = v_min0
            v_min0 = v_m
            v_m = t1

        End If
        rangmax = GetDouble(w_Max)
        rangmin = GetDouble(w_Min)
        c_1 = GetDouble(c1)
        c_2 = GetDouble(c2)

        finnaly = Math.Abs(GetDouble(Error0))
        LoopN0 = Math.Abs(GetDouble(LoopN))
        Nbird0 = Math.Abs(GetDouble(NBird))
        dx = Math.Abs(GetDouble(Randn))
        xmax2 = GetDouble(X2)
        ' Appending -Data(i,0) makes each evaluation the residual (model minus y) for row i.
        ff = Run_Function.GetShortFunctionExpress(ff) & "-Data(i,0)"
        r1 = ""
        For p = 0 To ParamN
            r1 &= vbCrLf & "sk_x(" & p.ToString & ")=" & a0s(p)
        Next
        ' Unlike in the equation solver, these sums have no infinity or NaN clamp.
        r1 &= vbCrLf & "For i=0 to " & m.ToString
        r1 &= vbCrLf & "sk_temp=" & ff
        r1 &= vbCrLf & "sk_error+=sk_temp*sk_temp"
        r1 &= vbCrLf & "Next"

        r2 = ""
        r2 &= vbCrLf & "For i=0 to " & m.ToString
        r2 &= vbCrLf & "sk_temp2=" & ff
        r2 &= vbCrLf & "sk_temp+=sk_temp2^2"
        r2 &= vbCrLf & "Next"

        Dim r As String = My.Computer.FileSystem.ReadAllText(ProjectPath, System.Text.Encoding.Default)
        ' @xn gets the last parameter index, and @SF gets the data declaration built above.
        r = RegReplace(r, "(?i)@xn", ParamN.ToString)
        r = RegReplace(r, "(?i)@v_max", v_m.ToString)
        r = RegReplace(r, "(?i)@v_min", v_min0.ToString)
        r = RegReplace(r, "(?i)@Error", finnaly.ToString)
        r = RegReplace(r, "(?i)@c1", c_1.ToString)
        r = RegReplace(r, "(?i)@c2", c_2.ToString)
        r = RegReplace(r, "(?i)@LoopN", LoopN0.ToString)
        r = RegReplace(r, "(?i)@w_max", rangmax.ToString)
        r = RegReplace(r, "(?i)@w_min", rangmin.ToString)
        r = RegReplace(r, "(?i)@Nbird", Nbird0.ToString)
        r = RegReplace(r, "(?i)@Rand", dx.ToString)
        r = RegReplace(r, "(?i)@x2", xmax2.ToString)
        r = RegReplace(r, "(?i)@SA", r1)
        r = RegReplace(r, "(?i)@SB", r2)
        r = RegReplace(r, "(?i)@SF", ds)
        If IntergalIndex Then
            r &= vbCrLf & IntegralCodeReturn
        End If

        Dim s As String = RunCode(r & vbCrLf & f1, False)
        If s <> "" Then
            DispError(s)
        Else
            DispContant("计算出错")
        End If
    End Sub

    ''' <summary>
    ''' Genetic search for a root of an equation system. Each unknown gets a start value, lower and
    ''' upper bounds (xmin, xmax) and a value d. The run also takes rates pc, pm and dw, a
    ''' population size N_DNA, a loop limit and a tolerance.
    ''' </summary>
    Public Sub nlinSolveGA(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal pc As String, ByVal pm As String, ByVal d As String, ByVal dw As String, ByVal x_max As String, ByVal x_min As String, ByVal N_DNA As String, ByVal LoopN As String, ByVal ErrorT As String, ByVal Randn As String, ByVal Name_ As String)
        Dim ProjectPath As String = ApplicationDirectoryName & "nlinSolveGA.sym"
        If My.Computer.FileSystem.FileExists(ProjectPath) = False Then
            DispContant("文件丢失:" & ProjectPath)
            Exit Sub
        End If
        x = GetSymMatrix(x)
        N_DNA = GetSymMatrix(N_DNA)
        LoopN = GetSymMatrix(LoopN)
        ErrorT = GetSymMatrix(ErrorT)
        Randn = GetSymMatrix(Randn)
        x0 = GetSymMatrix2(x0)
        x_min = GetSymMatrix2(x_min)
        x_max = GetSymMatrix2(x_max)
        pm = GetSymMatrix(pm)
        pc = GetSymMatrix(pc)
        d = GetSymMatrix2(d)
        dw = GetSymMatrix(dw)
        Dim i, j, k As Integer
        Dim x2() As String
        Dim f1, s As String
        Dim xA() As String = x.Split(",")
        Dim xA0() As String = x0.Split(",")
        Dim xmax() As String = x_max.Split(",")
        Dim xmin() As String = x_min.Split(",")
        Dim sella() As String = d.Split(",")
        ' One Random instance serves all the random starting values.
        Dim r As New Random(Environment.TickCount)
        f1 = SymFunction(f, xA, "")
        j = xA.Length
        ' With a single unknown, every list must hold exactly one item, and a blank x0 is not
        ' filled in on this path.
        If j = 1 Then
            If xA0.Length <> 1 Then
                DispContant("第2、3个参数不对应")
                Exit Sub
            End If
            If xmax.Length <> 1 Then
                DispContant("第2、7个参数不对应")
                Exit Sub
            End If
            If xmin.Length <> 1 Then
                DispContant("第2、8个参数不对应")
                Exit Sub
            End If
            If sella.Length <> 1 Then
                DispContant("第2、6个参数不对应")
                Exit Sub
            End If

        Else
            ' With several unknowns, x0, d, xmax and xmin may each be a single value that is
            ' copied to every unknown, or must list one value per unknown. A blank x0 gets random
            ' values in [0,100).
            j -= 1
            If xA0.Length = 1 Then
                If xA0(0) = "" Then
                    ReDim xA0(j)
                    For i = 0 To j
                        xA0(i) = (r.NextDouble * 100).ToString
                    Next
                Else
                    ReDim Preserve xA0(j)
                    For i = 1 To j
                        xA0(i) = xA0(0)
                    Next
                End If
            Else
                If xA0.Length <> xA.Length Then
                    DispContant("第2、3个参数不对应")
                    Exit Sub
                End If
            End If
            If sella.Length = 1 Then
                ReDim Preserve sella(j)
                For i = 1 To j
                    sella(i) = sella(0)
                Next
            Else
                If sella.Length <> xA.Length Then
                    DispContant("第2、7个参数不对应")
                    Exit Sub
                End If
            End If
            If xmax.Length = 1 Then
                ReDim Preserve xmax(j)
                For i = 1 To j
                    xmax(i) = xmax(0)
                Next
            Else
                If xmax.Length <> xA.Length Then
                    DispContant("第2、7个参数不对应")
                    Exit Sub
                End If
            End If
            If xmin.Length = 1 Then
                ReDim Preserve xmin(j)
                For i = 1 To j
                    xmin(i) = xmin(0)
                Next

            Else
                If xmin.Length <> xA.Length Then
                    DispContant("第2、8个参数不对应")
                    Exit Sub
                End If
            End If


        End If
        Dim LoopN0, N_DNA0, Randn2 As Integer
        Dim ErrorT0, pm0, pc0, dw2 As Double
        ' Unlike in the PSO solvers, a blank seed is not replaced by the tick count and reaches
        ' the template as 0.
        Randn2 = Math.Abs(GetDouble(Randn))

        LoopN0 = Math.Abs(GetDouble(LoopN))
        N_DNA0 = Math.Abs(GetDouble(N_DNA))
        ErrorT0 = Math.Abs(GetDouble(ErrorT))
        pm0 = Math.Abs(GetDouble(pm))
        pc0 = Math.Abs(GetDouble(pc))
        dw2 = Math.Abs(GetDouble(dw))
        ' Zero here also covers blank or unparsable text, since GetDouble returns 0 for those; dw,
        ' pc and pm then get the defaults 0.955, 0.9 and 0.2.
        If dw2 = 0 Then
            dw2 = 0.955
        End If
        If pc0 = 0 Then
            pc0 = 0.9
        End If
        If pm0 = 0 Then
            pm0 = 0.2
        End If
        Dim ProgramText As String, ProgramText2 As String
        IntergalIndex = 0
        IntegralCodeReturn = ""
        x2 = IntergalArry(f)


        j = x2.Length

        ' The equations are rewritten from last to first; each one is handled independently.
        While j
            j -= 1
            x2(j) = Reg_Integral_0.Replace(x2(j), AddressOf IntegralFunctionReplace)
            For i = 0 To xA.Length - 1
                ' Names are mapped to #(i) first and only afterwards to x(i). Mapping straight to
                ' x(i) would let a later unknown named x match the inserted x: with names "a,x", a
                ' would become x(0) and then x(1)(0). "#" is not a word character, so the \b
                ' patterns never match it.
                x2(j) = RegReplace(x2(j), "\b" & xA(i) & "\b", "#(" & i.ToString & ")")
            Next
            x2(j) = x2(j).Replace("#(", "x(")
        End While

        k = x2.Length - 1
        For i = 0 To k
            x2(i) = Run_Function.GetShortFunctionExpress(x2(i))
        Next

        k = xA0.Length - 1
        j = x2.Length - 1

        ' ProgramText fills @SA. It sets the start value, the bounds and d for each unknown.
        ProgramText = ""
        For i = 0 To k
            ProgramText &= vbCrLf & "x(" & i.ToString & ")=" & xA0(i)
            ProgramText &= vbCrLf & "xmin(" & i.ToString & ")=" & xmin(i)
            ProgramText &= vbCrLf & "xmax(" & i.ToString & ")=" & xmax(i)
            ProgramText &= vbCrLf & "d(" & i.ToString & ")=" & sella(i)
        Next
        ' ProgramText2 fills @SB. It sums the squared equation values into temp, with the same
        ' 1e200 clamp.
        ProgramText2 = ""
        For i = 0 To j
            ProgramText2 &= vbCrLf & "temp2=" & x2(i)
            ProgramText2 &= vbCrLf & "temp+=temp2^2"
        Next
        ProgramText2 &= vbCrLf & "If Double.IsInfinity(temp) Or Double.IsNaN(temp) Then" & vbCrLf _
        & "temp=1e200" & vbCrLf & "End If"

        ' @N_DNA is replaced before @n because the case-insensitive @n pattern would otherwise
        ' match the start of @N_DNA. @n gets the last unknown index k.
        Dim r0 As String = My.Computer.FileSystem.ReadAllText(ProjectPath, System.Text.Encoding.Default)
        r0 = RegReplace(r0, "(?i)@N_DNA", N_DNA0.ToString)
        r0 = RegReplace(r0, "(?i)@LoopN", LoopN0.ToString)
        r0 = RegReplace(r0, "(?i)@Error", ErrorT0.ToString)
        r0 = RegReplace(r0, "(?i)@Rand", Randn2.ToString)
        r0 = RegReplace(r0, "(?i)@pm", pm0.ToString)
        r0 = RegReplace(r0, "(?i)@pc", pc0.ToString)
        r0 = RegReplace(r0, "(?i)@n", k.ToString)
        r0 = RegReplace(r0, "(?i)@SA", ProgramText)
        r0 = RegReplace(r0, "(?i)@SB", ProgramText2)
        r0 = RegReplace(r0, "(?i)@dw", dw2.ToString)

        If IntergalIndex Then
            r0 &= vbCrLf & IntegralCodeReturn
        End If

        ' The script runs and reports its result the same way as in the PSO solvers.
        s = RunCode(r0 & vbCrLf & f1, False)
        If s <> "" Then
            DispError(s)
        Else
            DispContant("计算出错")
        End If

    End Sub

End Class
