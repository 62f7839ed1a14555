' Fits the parameters of an expression to sample data by generating a script from a .sym template
' and running it, with particle-swarm settings for the first template. The single method resolves
' parameter and variable names through the symbol table. It rewrites the expression so that
' parameters become a(i) and variables become x(j,i), and reads y data, x data, starting values
' and bounds from matrix variables or plain numbers. Those numbers go into a temporary text file,
' and the template's placeholders are filled with the settings, the file path and the rewritten
' expression before RunCode executes it. IntergalIndex and IntegralCodeReturn are reset before the
' integrals are rewritten and read again when the code is assembled.
Option Strict Off
Option Explicit On
Imports System.IO.StringReader
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.IO
Imports System.Math
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Each text argument may name a symbol or matrix or hold a literal. A bad required input
    ''' prints a message through DispContant and returns before anything runs, while a bad optional
    ''' tuning value falls back to a default. Name_ is not read here.
    ''' </summary>
    Private Sub nlinFitPSO3(ByVal f As String, ByVal a_Name As String, ByVal x_Name As String, ByVal y_Data As String, ByVal x_Data As String, ByVal a0 As String, ByVal NBird As String, ByVal LoopSum As String, ByVal ErrorAbs As String, ByVal c1 As String, ByVal c2 As String, ByVal weight As String, ByVal Accelerate_A As String, ByVal MaxSpeed As String, ByVal MinSpeed As String, ByVal MaxA As String, ByVal MinA As String, ByRef Type_ As Short, ByRef Name_ As String)
        Dim c, d, e As Double
        Dim random_test As Random
        Dim Speed_max() As Double
        Dim Speed_min() As Double
        Dim A_max() As Double
        Dim A_min() As Double
        Dim A() As Double
        Dim B(,) As Double
        Dim Speedj() As Double
        Dim K1 As Integer
        Dim n, K, c_, B_, m_ As Integer
        Dim weightv As Double
        Dim Nl As Integer
        Dim Symx() As String
        Dim code As String
        Dim TempFilePath As String
        Dim DataText As String
        Dim A_1 As Double
        Dim K_NbarSum As Integer

        Dim NbarCn As Integer
        Dim Regit, a_Sym_, x_Sym_ As String
        ' If a_Name matches a symbol, the text at SymsMath(1, K1) replaces it before splitting;
        ' x_Name is handled the same way.
        K1 = GetSymIndex(a_Name)
        If K1 <> -1 Then
            a_Name = SymsMath(1, K1)
        End If
        K1 = GetSymIndex(x_Name)
        If K1 <> -1 Then
            x_Name = SymsMath(1, K1)
        End If

        a_Sym_ = a_Name
        x_Sym_ = x_Name
        Dim a_Gets() As String
        Dim x_Gets() As String
        a_Gets = a_Sym_.Split(",")
        x_Gets = x_Sym_.Split(",")
        ' Nl is the last index of Symx, which holds the parameter names followed by the variable
        ' names; with 2 parameters and 1 variable, Symx has indices 0 to 2.
        Nl = a_Gets.Length + x_Gets.Length - 1
        ReDim Symx(Nl)
        K = 0
        For n = 0 To a_Gets.Length - 1
            Symx(K) = a_Gets(n)
            K = K + 1
        Next
        For n = 0 To x_Gets.Length - 1
            Symx(K) = x_Gets(n)
            K = K + 1
        Next
        ' Regit is computed from the unrewritten expression and all names, and it is appended to
        ' the generated code at the very end.
        Regit = SymFunction(f, Symx, "")
        Nl = a_Gets.Length - 1
        ' Both are cleared before the regex pass so that only integrals found in this expression
        ' reach the code; a nonzero IntergalIndex later decides whether IntegralCodeReturn is
        ' appended.
        IntergalIndex = 0
        IntegralCodeReturn = ""
        f = Reg_Integral_0.Replace(f, AddressOf IntegralFunctionReplace)
        ' Names are first swapped for #(n) and &(j,n) and only turned into a and x afterwards, so
        ' a variable named a or x cannot match text produced by an earlier replacement. For
        ' parameters k,b and variable t, k*t+b becomes a(0)*x(j,0)+a(1).
        For n = 0 To Nl
            f = RegReplace(f, "\b" & a_Gets(n) & "\b", "#(" & n.ToString & ")")
        Next
        Nl = x_Gets.Length - 1
        For n = 0 To Nl
            f = RegReplace(f, "\b" & x_Gets(n) & "\b", "&(j," & n.ToString & ")")
        Next
        f = f.Replace("&", "x").Replace("#", "a")
        ReDim Speedj(0)
        ReDim B(0, 0)
        ReDim A(0)
        ReDim Speed_max(0)
        ReDim Speed_min(0)
        ReDim A_max(0)
        ReDim A_min(0)

        K1 = GetMathIndex(y_Data)
        If K1 = -1 Then
            DispContant("第4个参数有误")
            Exit Sub
        End If
        ' A one-row matrix (m = 1) is read along row 0, and a one-column matrix (m equal to the
        ' element count) is read down column 0. Speedj ends up holding the observed y values, one
        ' per sample.
        If Math1(K1).m = 1 Then
            Nl = Math1(K1).K1.Length - 1
            ReDim Speedj(Nl)
            For n = 0 To Nl
                Speedj(n) = Math1(K1).K1(0, n)
            Next
        ElseIf Math1(K1).m = Math1(K1).K1.Length Then
            Nl = Math1(K1).K1.Length - 1
            ReDim Speedj(Nl)
            For n = 0 To Nl
                Speedj(n) = Math1(K1).K1(n, 0)
            Next
        Else
            DispContant("第4个参数必须是行或列为1的矩阵变量")
            Exit Sub
        End If

        K1 = GetMathIndex(x_Data)
        If K1 = -1 Then
            DispContant("第5个参数有误")
            Exit Sub
        End If
        ' The x matrix must hold exactly one value per variable per sample; with 2 variables and
        ' 10 samples it needs 20 elements.
        If Math1(K1).K1.Length <> x_Gets.Length * Speedj.Length Then
            DispContant("第5个参数与3、4个参数不对应")
            Exit Sub
        End If
        ' B is stored as samples by variables. A matrix whose row count equals the sample count is
        ' used as is, and one with a row per variable is transposed, so a 2x10 matrix becomes
        ' B(9,1). When both counts are equal, no transpose happens.
        If Math1(K1).m = Speedj.Length Then
            B = Math1(K1).K1
        ElseIf Math1(K1).m = x_Gets.Length Then
            Nl = x_Gets.Length - 1
            c_ = Speedj.Length - 1
            ReDim B(c_, Nl)
            For n = 0 To c_
                For K = 0 To Nl
                    B(n, K) = Math1(K1).K1(K, n)
                Next
            Next
        Else
            DispContant("第5个参数与3、4个参数不对应")
            Exit Sub
        End If
        ' Seeded from the tick count, so random starting values differ between runs.
        random_test = New Random(Environment.TickCount)
        ' With no a0, each parameter starts at a random value in [0,100). A plain number sets
        ' every parameter to that value, and a matrix of matching size is read row by row into A.
        If a0 = "" Then
            c_ = a_Gets.Length - 1
            ReDim A(c_)
            For n = 0 To c_
                A(n) = random_test.NextDouble() * 100
            Next
        Else
            K1 = GetMathIndex(a0)
            If K1 = -1 Then
                Try
                    e = CDbl(a0)
                Catch ex As Exception
                    DispContant("第6个参数有误")
                    Exit Sub
                End Try
                c_ = a_Gets.Length - 1
                ReDim A(c_)
                For n = 0 To c_
                    A(n) = e
                Next
            Else
                If Math1(K1).K1.Length <> a_Gets.Length Then
                    DispContant("第2、6个参数不对应")
                    Exit Sub
                End If
                c_ = a_Gets.Length - 1
                ReDim A(c_)
                m_ = Math1(K1).m - 1
                ' B_ is the last column index, derived from the element count divided by the row
                ' count.
                B_ = Math1(K1).K1.Length \ (m_ + 1) - 1
                c_ = 0
                For n = 0 To m_
                    For K = 0 To B_
                        A(c_) = Math1(K1).K1(n, K)
                        c_ = c_ + 1
                    Next
                Next
            End If
        End If
        ' Particle count: a value below 1, or text that is not a number, gives 50. CInt rounds, so
        ' 20.6 becomes 21.
        NBird = GetSymMatrix(NBird)
        Try
            K_NbarSum = CInt(CDbl(NBird))
            If CDbl(NBird) < 1 Then
                K_NbarSum = 50
            End If
        Catch ex As Exception
            K_NbarSum = 50
        End Try
        LoopSum = GetSymMatrix(LoopSum)
        ' When LoopSum cannot be read, NbarCn keeps its default of 0.
        Try
            NbarCn = CInt(CDbl(LoopSum))
        Catch
        End Try
        ErrorAbs = GetSymMatrix(ErrorAbs)
        ' The tolerance is taken as an absolute value and falls back to 1E-16.
        Try
            e = Abs(CDbl(ErrorAbs))
        Catch
            e = 0.0000000000000001
        End Try
        c1 = GetSymMatrix(c1)
        Try
            c = CDbl(c1)
        Catch ex As Exception
            c = 2
        End Try
        c2 = GetSymMatrix(c2)
        Try
            d = CDbl(c2)
        Catch ex As Exception
            d = 2
        End Try
        ' Without Accelerate_A, weightv is the constriction factor 2/|2-φ-sqrt(φ(φ-4))| with φ =
        ' c+d, which is defined only for φ above 4; for φ of 4 or less it is 1. With c = d = 2.05,
        ' φ is 4.1, the root is about 0.640 and weightv is about 2/2.740 = 0.730. The defaults c =
        ' d = 2 therefore give 1.
        If Accelerate_A = "" Then
            weightv = c + d
            If weightv <= 4 Then
                weightv = 1
            Else
                weightv = 2 - weightv - Sqrt(weightv * (weightv - 4))
                weightv = 2 / Abs(weightv)
            End If
        Else
            Accelerate_A = GetSymMatrix(Accelerate_A)
            Try
                weightv = CDbl(Accelerate_A)
            Catch ex As Exception
                weightv = 1
            End Try
        End If
        c_ = A.Length - 1
        ReDim Speed_max(c_)
        ReDim Speed_min(c_)
        ReDim A_max(c_)
        ReDim A_min(c_)

        ' Each of the four limits accepts either a plain number, copied to every parameter, or a
        ' matrix with exactly one value per parameter, read row by row. The inner Catch only
        ' rethrows, so any parse failure reaches the outer handler and ends the method.
        K1 = GetMathIndex(MaxSpeed)
        If K1 = -1 Then
            Try
                Try
                    A_1 = CDbl(MaxSpeed)
                Catch
                    Throw
                End Try
            Catch ex As Exception
                DispContant("第14个参数有误")
                Exit Sub
            End Try
            For n = 0 To c_
                Speed_max(n) = A_1
            Next
        Else
            If Math1(K1).K1.Length <> A.Length Then
                DispContant("第14个参数有误")
                Exit Sub
            End If
            Nl = Math1(K1).m
            ' m_ is the last column index; for a 2x3 matrix, Nl is 2 and m_ is 2, which fills six
            ' entries.
            m_ = Math1(K1).K1.Length \ Nl - 1
            Nl = Nl - 1
            K = 0
            For n = 0 To Nl
                For B_ = 0 To m_
                    Speed_max(K) = Math1(K1).K1(n, B_)
                    K = K + 1
                Next
            Next
        End If
        K1 = GetMathIndex(MinSpeed)
        If K1 = -1 Then
            Try
                Try
                    A_1 = CDbl(MinSpeed)
                Catch
                    Throw
                End Try
            Catch ex As Exception
                DispContant("第15个参数有误")
                Exit Sub
            End Try
            For n = 0 To c_
                Speed_min(n) = A_1
            Next
        Else
            If Math1(K1).K1.Length <> A.Length Then
                DispContant("第15个参数有误")
                Exit Sub
            End If
            Nl = Math1(K1).m
            m_ = Math1(K1).K1.Length \ Nl - 1
            Nl = Nl - 1
            K = 0
            For n = 0 To Nl
                For B_ = 0 To m_
                    Speed_min(K) = Math1(K1).K1(n, B_)
                    K = K + 1
                Next
            Next
        End If
        K1 = GetMathIndex(MaxA)
        If K1 = -1 Then
            Try
                Try
                    A_1 = CDbl(MaxA)
                Catch
                    Throw
                End Try
            Catch ex As Exception
                DispContant("参数上限有误")
                Exit Sub
            End Try
            For n = 0 To c_
                A_max(n) = A_1
            Next
        Else
            If Math1(K1).K1.Length <> A.Length Then
                DispContant("参数上限有误")
                Exit Sub
            End If
            Nl = Math1(K1).m
            m_ = Math1(K1).K1.Length \ Nl - 1
            Nl = Nl - 1
            K = 0
            For n = 0 To Nl
                For B_ = 0 To m_
                    A_max(K) = Math1(K1).K1(n, B_)
                    K = K + 1
                Next
            Next
        End If
        K1 = GetMathIndex(MinA)
        If K1 = -1 Then
            Try
                Try
                    A_1 = CDbl(MinA)
                Catch
                    Throw
                End Try
            Catch ex As Exception
                DispContant("参数下限有误")
                Exit Sub
            End Try
            For n = 0 To c_
                A_min(n) = A_1
            Next
        Else
            If Math1(K1).K1.Length <> A.Length Then
                DispContant("参数下限有误")
                Exit Sub
            End If
            Nl = Math1(K1).m
            m_ = Math1(K1).K1.Length \ Nl - 1
            Nl = Nl - 1
            K = 0
            For n = 0 To Nl
                For B_ = 0 To m_
                    A_min(K) = Math1(K1).K1(n, B_)
                    K = K + 1
                Next
            Next
        End If

        ' Bounds given in reverse are swapped per parameter. A starting value outside [A_min,
        ' A_max] is redrawn uniformly inside it, so with limits 0 and 10 a random start of 57 is
        ' replaced by 10 times a fresh random number.
        c_ = A.Length - 1
        For n = 0 To c_
            If Speed_max(n) < Speed_min(n) Then
                A_1 = Speed_max(n)
                Speed_max(n) = Speed_min(n)
                Speed_min(n) = A_1
            End If
            If A_max(n) < A_min(n) Then
                A_1 = A_max(n)
                A_max(n) = A_min(n)
                A_min(n) = A_1
            End If
            If A(n) > A_max(n) Or A(n) < A_min(n) Then
                A(n) = (A_max(n) - A_min(n)) * random_test.NextDouble() + A_min(n)
            End If
        Next
        ' A_1 is reused here for the weight placed at @W; unreadable input gives 1.
        weight = GetSymMatrix(weight)
        Try
            A_1 = CDbl(weight)
        Catch
            A_1 = 1
        End Try
        DataText = ""
        ' The data file is built in chunks. K counts values written across all sections, and every
        ' 512 values the buffer is appended to the file and cleared, which keeps the string from
        ' growing with the data size.
        TempFilePath = Run_Function.GetTempFilePath
        Nl = Speedj.Length - 1
        K = 0
        ' Line layout: y values; B with columns split by commas and rows by semicolons; the
        ' starting A; speed maxima and minima only for Type_ 0; A_max; and A_min without a
        ' trailing line break.
        For n = 0 To Nl - 1
            DataText = DataText & Speedj(n).ToString & ","
            K = K + 1
            If K >= 512 Then
                K = 0
                IO.File.AppendAllText(TempFilePath, DataText, Encoding.UTF8)
                DataText = ""
            End If
        Next
        ' After the loop, n equals Nl, so this adds the last y value without a comma. With a
        ' single sample the loop body never runs and n stays 0.
        DataText = DataText & Speedj(n).ToString & vbCrLf
        ' c_ is the last column index of B, found as the element count divided by the sample
        ' count, minus one.
        c_ = B.Length \ (Nl + 1) - 1
        For n = 0 To Nl - 1
            For m_ = 0 To c_ - 1
                DataText = DataText & B(n, m_).ToString & ","
                K = K + 1
                If K >= 512 Then
                    K = 0
                    IO.File.AppendAllText(TempFilePath, DataText, Encoding.UTF8)
                    DataText = ""
                End If
            Next
            DataText = DataText & B(n, c_).ToString & ";"
        Next
        For m_ = 0 To c_ - 1
            DataText = DataText & B(Nl, m_).ToString & ","
            K = K + 1
            If K >= 512 Then
                K = 0
                IO.File.AppendAllText(TempFilePath, DataText, Encoding.UTF8)
                DataText = ""
            End If
        Next
        DataText = DataText & B(Nl, c_).ToString & vbCrLf
        c_ = A.Length - 1
        ' Nl now covers every parameter index except the last; each row writes the last one
        ' separately to end the line.
        Nl = c_ - 1
        For n = 0 To Nl
            DataText = DataText & A(n).ToString & ","
            K = K + 1
            If K >= 512 Then
                K = 0
                IO.File.AppendAllText(TempFilePath, DataText, Encoding.UTF8)
                DataText = ""
            End If
        Next
        DataText = DataText & A(c_).ToString & vbCrLf
        If Type_ = 0 Then
            For n = 0 To Nl
                DataText = DataText & Speed_max(n).ToString & ","
                K = K + 1
                If K >= 512 Then
                    K = 0
                    IO.File.AppendAllText(TempFilePath, DataText, Encoding.UTF8)
                    DataText = ""
                End If
            Next
            DataText = DataText & Speed_max(c_).ToString & vbCrLf
            For n = 0 To Nl
                DataText = DataText & Speed_min(n).ToString & ","
                K = K + 1
                If K >= 512 Then
                    K = 0
                    IO.File.AppendAllText(TempFilePath, DataText, Encoding.UTF8)
                    DataText = ""
                End If
            Next
            DataText = DataText & Speed_min(c_).ToString & vbCrLf
        End If
        For n = 0 To Nl
            DataText = DataText & A_max(n).ToString & ","
            K = K + 1
            If K >= 512 Then
                K = 0
                IO.File.AppendAllText(TempFilePath, DataText, Encoding.UTF8)
                DataText = ""
            End If
        Next
        DataText = DataText & A_max(c_).ToString & vbCrLf
        For n = 0 To Nl
            DataText = DataText & A_min(n).ToString & ","
            K = K + 1
            If K >= 512 Then
                K = 0
                IO.File.AppendAllText(TempFilePath, DataText, Encoding.UTF8)
                DataText = ""
            End If
        Next
        DataText = DataText & A_min(c_).ToString
        ' The final append writes whatever is left in the buffer, including the tail of the A_min
        ' row.
        IO.File.AppendAllText(TempFilePath, DataText, Encoding.UTF8)

        ' Type_ selects the template: 0 uses nlinFitPSO3.sym, which also receives speed limits. 1
        ' and 2 use nlinFit2.sym and nlinFit4.sym, which receive neither speeds nor swarm
        ' coefficients.
        DataText = ApplicationDirectoryName
        If Type_ = 0 Then
            DataText = DataText & "nlinFitPSO3.sym"
        ElseIf Type_ = 1 Then
            DataText = DataText & "nlinFit2.sym"
        ElseIf Type_ = 2 Then
            DataText = DataText & "nlinFit4.sym"
        End If
        ' A missing template ends the method with a message naming the path it looked for.
        If My.Computer.FileSystem.FileExists(DataText) = False Then
            DispContant("文件丢失:" & DataText)
            Exit Sub
        End If
        f = Run_Function.GetShortFunctionExpress(f)

        ' The template is read in the system default encoding, while the data file was written as
        ' UTF-8.
        code = My.Computer.FileSystem.ReadAllText(DataText, System.Text.Encoding.Default)
        If Type_ = 0 Then
            ' In both branches @F is replaced last. @FilePath starts with @F and must be replaced
            ' first, and inserting the expression last keeps any @ text inside it from being taken
            ' as a placeholder.
            code = code.Replace("@C1", c.ToString).Replace("@C2", d.ToString).Replace(
"@A", weightv.ToString)
            code = code.Replace("@W", A_1.ToString).Replace("@LoopSum", NbarCn.ToString).Replace(
                "@Error", e.ToString)
            code = code.Replace("@PN", K_NbarSum.ToString).Replace(
            "@FilePath", TempFilePath).Replace("@F", f)
        ElseIf Type_ = 1 Or Type_ = 2 Then
            code = code.Replace("@LS", NbarCn.ToString).Replace("@EA", e.ToString)
            code = code.Replace("@BN", K_NbarSum.ToString).Replace("@PH", TempFilePath).Replace("@F", f)
        End If

        ' Integral helper code and then Regit go after the template body.
        If IntergalIndex <> 0 Then code = code & IntegralCodeReturn
        code = code & vbCrLf & Regit
        ' The text RunCode returns decides the message: an empty result prompts the user to check
        ' the expression, and anything else is passed to DispError.
        f = RunCode(code, False)
        If f = "" Then
            DispContant("请检查表达式是否有误")
        Else
            DispError(f)
        End If
    End Sub

End Class
