' Solves initial-value ODE systems and runs several helper commands on named variables. Numeric
' variables live in Math1 and string variables in SymsMath. ODESolve turns the user's equations
' and arguments into generated source and a temporary data file. It fills a solver template chosen
' by Type_, runs the result through RunCode, and reads the output file back into the matrices
' named in Names. SymLength, SymMid, SymToClipboard and RandShuffle each read their arguments from
' those tables. They write their result to the variable named Names(0) and display it, except
' SymToClipboard, which copies text to the clipboard.
Imports System.Text
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

#Region "ODE"

    ''' <summary>
    ''' Type_ picks the template: 1 RK4, 2 Euler, 3 Adams, 4 RK36. f holds the right-hand sides, fy
    ''' the comma-separated unknowns, t the output time points, y0 the initial values and t0 the
    ''' start time. Error0 and MaxLoop are passed into the template.
    ''' </summary>
    Public Sub ODESolve(ByVal f As String, ByVal fy As String, ByVal t As String, ByVal y0 As String, ByVal t0 As String, ByVal Error0 As String, ByVal MaxLoop As String, ByVal name_ As String, ByRef Type_ As Short)
        Dim code As String
        Dim Error1 As Double
        Dim name_1() As String
        Dim name_2 As String
        Dim name_3 As String
        Dim frm() As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ii As Integer
        Dim jj As Integer
        Dim namestr As String
        Dim t1 As Double
        Dim m, n As Integer
        Dim row1 As Integer = 0, col1 As Integer = 0
        Dim Y1(,) As Double
        Dim Y2() As Double
        ReDim Y2(0)
        ReDim Y1(0, 0)
        Dim ND1 As Matrix
        code = ""
        ' For any Type_ outside 1 to 4, code stays empty, so the FileExists check below fails and
        ' the method stops with the missing-file message.
        If Type_ = 1 Then
            code = ApplicationDirectoryName + "ODESolveRK4.sym"
        ElseIf Type_ = 2 Then
            code = ApplicationDirectoryName + "ODESolveEuler.sym"
        ElseIf Type_ = 3 Then
            code = ApplicationDirectoryName + "ODESolveAdams.sym"
        ElseIf Type_ = 4 Then
            code = ApplicationDirectoryName + "ODESolveRK36.sym"
        End If

        If My.Computer.FileSystem.FileExists(code) = False Then
            DispContant("文件丢失:" + code)
            Return
        End If
        t0 = GetSymMatrix(t0)
        Error0 = GetSymMatrix(Error0)
        MaxLoop = GetSymMatrix(MaxLoop)

        ' If fy names a string variable, the list of unknowns is taken from that variable's stored
        ' text.
        i = GetSymIndex(fy)
        If i <> -1 Then
            fy = SymsMath(1, i)
        End If

        ' Repeated commas are collapsed and one leading and one trailing comma are dropped, so
        ' Split gives no empty names. For example, ",x,,v," becomes ",x,v," then ",x,v", then
        ' "x,v".
        fy = RegReplace(fy, ",{2,}", ",")

        If fy.EndsWith(",") = True Then
            fy = Mid(fy, 1, fy.Length - 1)
        End If
        If fy.StartsWith(",") = True Then
            fy = Mid(fy, 2, fy.Length - 1)
        End If

        frm = fy.Split(",")
        ' SymFunction sees the original unknown names. Its returned text is appended to the
        ' generated source at the end.
        name_2 = SymFunction(f, frm, Nothing)

        i = frm.Length - 1
        For j = 0 To i
            ' Each name from the second argument is rewritten as @(j) on word boundaries and then
            ' as y(j), so a later name y cannot match inside a y(0) already written. SymFunction
            ' above still sees the original names.
            f = RegReplace(f, "\b" + frm(j) + "\b", "@(" + j.ToString + ")")
        Next
        ' With fy "x,v" and f "v,-x", the loop gives "@(1),-@(0)" and this line gives
        ' "y(1),-y(0)".
        f = f.Replace("@", "y")
        ' name_1 gets the per-equation expressions. The check below requires exactly one per
        ' unknown.
        name_1 = IntergalArry(f)

        If name_1.Length <> frm.Length Then
            DispContant("第1、2个参数不对应")
            Return
        End If

        ' An unparseable tolerance falls back to 1e-12, and a negative one is made positive.
        Try
            Error1 = Math.Abs(CDbl(Error0))
        Catch ex As Exception
            Error1 = 0.000000000001
        End Try

        ' The iteration limit is made positive and at least 1. It defaults to 20 when it cannot be
        ' parsed.
        Try
            n = Math.Abs(CInt(MaxLoop))
            If n < 1 Then n = 1
        Catch ex As Exception
            n = 20
        End Try


        ' A plain number gives a single time point with row1 = col1 = 0. A matrix supplies every
        ' element as a time point: row1 and col1 are its last row and column indexes. For example,
        ' a 2x5 matrix has 10 elements and m = 2, so row1 = 1 and col1 = 4.
        i = GetMathIndex(t)
        If i = -1 Then
            Try
                Y1(0, 0) = CDbl(t)
            Catch ex As Exception
                DispContant("第3个参数无法识别")
                Return
            End Try
        Else
            row1 = Math1(i).m - 1
            Y1 = Math1(i).K1
            col1 = Y1.Length \ (row1 + 1) - 1
        End If


        ' A plain number is accepted only for one unknown. A matrix must hold exactly one element
        ' per unknown and is flattened row by row into Y2.
        i = GetMathIndex(y0)
        If i = -1 Then
            If frm.Length > 1 Then
                DispContant("第2、4个参数不对应")
                Return
            End If
            Try
                Y2(0) = CDbl(y0)
            Catch ex As Exception
                DispContant("第4个参数有误")
                Return
            End Try
        Else
            If Math1(i).K1.Length <> frm.Length Then
                DispContant("第2、4个参数不对应")
                Return
            End If
            m = Math1(i).m
            k = Math1(i).K1.Length \ m - 1
            m = m - 1
            j = Math1(i).K1.Length - 1
            ReDim Y2(j)
            j = 0
            For ii = 0 To m
                For jj = 0 To k
                    Y2(j) = Math1(i).K1(ii, jj)
                    j = j + 1
                Next
            Next
        End If

        Try
            t1 = CDbl(t0)
        Catch ex As Exception
            DispContant("第5个数无法识别")
            Return
        End Try


        ' Data file layout: the time points, each followed by a comma, then ";", then the initial
        ' values with commas, then the start time. For t = [0.1,0.2], y0 = [1,0] and t0 = 0 the
        ' file reads "0.1,0.2,;1,0,0".
        name_3 = Run_Function.GetTempFilePath()


        namestr = ""

        j = 0
        k = 0

        For i = 0 To row1
            For k = 0 To col1
                j = j + 1
                namestr = namestr + Y1(i, k).ToString + ","
                ' Text is flushed to the file after 513 values so the string stays short.
                ' Appending keeps the chunks in order.
                If j > 512 Then
                    System.IO.File.AppendAllText(name_3, namestr, System.Text.Encoding.UTF8)
                    j = 0
                    namestr = ""
                End If
            Next
        Next
        namestr = namestr + ";"
        j = Y2.Length - 1
        For i = 0 To j
            namestr = namestr + Y2(i).ToString + ","
            k = k + 1
            If k > 512 Then
                System.IO.File.AppendAllText(name_3, namestr, System.Text.Encoding.UTF8)
                k = 0
                namestr = ""
            End If
        Next
        namestr = namestr + t1.ToString


        System.IO.File.AppendAllText(name_3, namestr, System.Text.Encoding.UTF8)

        ' Each expression becomes a function funN(y, t), so the y(j) references produced above and
        ' a variable named t bind to its parameters. name_1 is then reused to hold the function
        ' names for the stage code.
        f = ""
        fy = ""
        j = name_1.Length - 1

        For i = 0 To j
            namestr = "fun" & i.ToString
            f = f + "Public Function " + namestr + "(ByVal y() As Double, ByVal t As Double) As Double" & vbCrLf
            f = f + "Return " & name_1(i) & vbCrLf
            f = f + "End Function" + vbCrLf
            name_1(i) = namestr
        Next

        ' Stage code is built for the placeholder @B. z, h, h2, th and t1 are not declared here,
        ' so the template must define them. K1 reads z rather than y, so updating y inside the
        ' same loop does not disturb later K1 values.
        If Type_ = 1 Then
            For i = 0 To j
                fy = fy + "K1(" & i.ToString & ")=" + name_1(i) + "(z,t)" + vbCrLf
                fy = fy & "y(" + i.ToString + ")=K1(" & i.ToString & ")*h2+z(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy + "K2(" & i.ToString & ")=" + name_1(i) + "(y,th)" + vbCrLf
            Next
            For i = 0 To j
                fy = fy & "y(" + i.ToString + ")=K2(" & i.ToString & ")*h2+z(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy + "K3(" & i.ToString & ")=" + name_1(i) + "(y,th)" + vbCrLf
            Next
            For i = 0 To j
                fy = fy & "y(" + i.ToString + ")=K3(" & i.ToString & ")*h+z(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy + "K4(" & i.ToString & ")=" + name_1(i) + "(y,t1)" + vbCrLf
            Next
        ElseIf Type_ = 3 Then
            ' Each Runge-Kutta stage is taken for every unknown before y moves on to the next stage,
            ' so coupled equations read the whole state of that stage.
            For i = 0 To j
                fy = fy + "K1(" & i.ToString & ")=" + name_1(i) + "(y,t1)" + vbCrLf
            Next
            For i = 0 To j
                fy = fy & "y(" + i.ToString + ")=z1(" & i.ToString & ")+h2*K1(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy + "K2(" & i.ToString & ")=" + name_1(i) + "(y,th)" + vbCrLf
            Next
            For i = 0 To j
                fy = fy & "y(" + i.ToString + ")=z1(" & i.ToString & ")+h2*K2(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy + "K3(" & i.ToString & ")=" + name_1(i) + "(y,th)" + vbCrLf
            Next
            For i = 0 To j
                fy = fy & "y(" + i.ToString + ")=z1(" & i.ToString & ")+h*K3(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy + "K4(" & i.ToString & ")=" + name_1(i) + "(y,t2)" + vbCrLf
            Next
            ' temp holds K2+K3, so adding it twice gives the doubled middle terms: z2 = z1 +
            ' h6*(K1 + 2*K2 + 2*K3 + K4).
            For i = 0 To j
                t = "(" + i.ToString + ")"
                fy = fy & "temp=K2" & t + "+K3" & t + vbCrLf
                fy = fy & "z2" & t + "=z1" + t + "+h6*(K1" & t + "+temp+temp+K4" & t + ")" + vbCrLf
            Next

            ' t0 is reused as the @D text, which stores each derivative into history column i_nh.
            t0 = ""
            For i = 0 To j
                t0 = t0 + "yd(" + i.ToString + ",i_nh)=" & name_1(i) & "(y,t1)" + vbCrLf
            Next

            ' namestr is reused as the @C text. It holds the Adams predictor with weights 55, -59,
            ' 37, -9 over yd columns 3 to 0, then the corrector with weights 9, 19, -5, 1. The
            ' last lines shift history columns 1 to 3 down by one.
            namestr = ""
            For i = 0 To j
                namestr = namestr & "yd(" + i.ToString + ",3)=" & name_1(i) + "(z1,t1)" + vbCrLf
                namestr = namestr + "y(" + i.ToString + ")=z1(" + i.ToString + ")+h24*(55*yd(" + i.ToString + ",3)-59*yd(" + i.ToString + ",2)+37*yd(" + i.ToString + ",1)-9*yd(" + i.ToString + ",0))" + vbCrLf
            Next
            namestr = namestr + ""
            For i = 0 To j
                namestr = namestr & "temp=" & name_1(i) + "(y,t2)" + vbCrLf
                namestr = namestr + "z2(" + i.ToString + ")=z1(" + i.ToString + ")+h24*(9*temp+19*yd(" + i.ToString + ",3)-5*yd(" + i.ToString + ",2)+yd(" + i.ToString + ",1))" + vbCrLf
                namestr = namestr + "yd(" + i.ToString + ",0)=yd(" + i.ToString + ",1)" + vbCrLf
                namestr = namestr + "yd(" + i.ToString + ",1)=yd(" + i.ToString + ",2)" + vbCrLf
                namestr = namestr + "yd(" + i.ToString + ",2)=yd(" + i.ToString + ",3)" + vbCrLf
            Next

        ElseIf Type_ = 2 Then
            ' f takes the slope at z and y is the Euler predictor. The slope at the predicted
            ' point is then added into f for the template to use.
            For i = 0 To j
                fy = fy + "f(" & i.ToString & ")=" + name_1(i) + "(z,t)" + vbCrLf
                fy = fy & "y(" + i.ToString + ")=z(" & i.ToString & ")+h*f(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy + "f(" & i.ToString & ")+=" + name_1(i) + "(y,t1)" + vbCrLf
            Next
        ElseIf Type_ = 4 Then
            ' K2 and K3 are first set to K1 so the first y stage, which also uses a(0,1) and
            ' a(0,2), reads defined values.
            For i = 0 To j
                fy = fy + "K1(" & i.ToString & ")=" + name_1(i) + "(z,t)" + vbCrLf
                fy = fy + "K2(" & i.ToString & ")=K1(" & i.ToString & ")" + vbCrLf
                fy = fy + "K3(" & i.ToString & ")=K1(" & i.ToString & ")" + vbCrLf
                fy = fy & "y(" + i.ToString + ")=z(" & i.ToString & ")+a(0,0)*K1(" & i.ToString & ")+a(0,1)*K2(" & i.ToString & ")+a(0,2)*K3(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy + "K1(" & i.ToString & ")=" + name_1(i) + "(y,ta1)" + vbCrLf
            Next
            For i = 0 To j
                fy = fy & "y(" + i.ToString + ")=z(" & i.ToString & ")+a(1,0)*K1(" & i.ToString & ")+a(1,1)*K2(" & i.ToString & ")+a(1,2)*K3(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy & "K2(" & i.ToString & ")=" + name_1(i) + "(y,ta2)" + vbCrLf
            Next
            For i = 0 To j
                fy = fy & "y(" + i.ToString + ")=z(" & i.ToString & ")+a(2,0)*K1(" & i.ToString & ")+a(2,1)*K2(" & i.ToString & ")+a(2,2)*K3(" & i.ToString & ")" + vbCrLf
            Next
            For i = 0 To j
                fy = fy & "K3(" & i.ToString & ")=" + name_1(i) + "(y,ta3)" + vbCrLf
            Next
        End If


        ' Placeholders are replaced without regard to case. @D and @C are filled only for Adams.
        code = My.Computer.FileSystem.ReadAllText(code, System.Text.Encoding.UTF8)
        code = RegReplace(code, "(?i)@LM", n.ToString)
        code = RegReplace(code, "(?i)@Error", Error1.ToString)
        code = RegReplace(code, "(?i)@PH", name_3)
        code = RegReplace(code, "(?i)@B", fy)
        If Type_ = 3 Then
            code = RegReplace(code, "(?i)@D", t0)
            code = RegReplace(code, "(?i)@C", namestr)
        End If
        code = RegReplace(code, "(?i)@A", f) + name_2

        ' An empty result means the generated code failed. Otherwise it is a file path, and the
        ' file is read and then deleted.
        name_2 = RunCode(code, False)

        If name_2 = "" Then
            DispContant("执行出错,请自行检查表达式是否有误")
        Else
            code = My.Computer.FileSystem.ReadAllText(name_2, System.Text.Encoding.UTF8)
            My.Computer.FileSystem.DeleteFile(name_2)
            name_1 = code.Split(";")

            ' The k-th ";" segment fills the variable Names(k). Its values are read row by row
            ' into the shape of t, so each segment must hold (row1+1)*(col1+1) numbers.
            n = Names.Length - 1
            If n > frm.Length Then n = frm.Length

            For k = 0 To n
                ii = MathIndex(Names(k))
                ND1 = Math1(ii)
                ND1.m = row1 + 1
                m = 0
                frm = name_1(k).Split(",")
                ND1.K1 = New Double(row1, col1) {}
                For i = 0 To row1
                    For j = 0 To col1
                        ND1.K1(i, j) = CDbl(frm(m))
                        m = m + 1
                    Next
                Next
                显示矩阵(ND1.K1, ND1.m, ii)
            Next
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The result goes into Names(0). A matrix gives a 1x2 result [rows, columns], so a 3x4 matrix
    ''' gives [3,4]. A string variable gives its text length, and anything else gives the length of
    ''' the argument itself. Only the matrix branch resizes K1; the others write into K1(0,0) of the
    ''' result variable's existing array.
    ''' </summary>
    Private Sub SymLength(ByRef f As String)
        Dim L As Integer = MathIndex(Names(0))
        Dim ND1 As Matrix = Math1(L)
        Dim i As Integer
        ND1.m = 1
        i = GetMathIndex(f)
        If i <> -1 Then
            ReDim ND1.K1(0, 1)
            ND1.K1(0, 0) = Math1(i).m
            ND1.K1(0, 1) = Math1(i).K1.Length \ Math1(i).m
        Else
            i = GetSymIndex(f)
            If i <> -1 Then
                ND1.K1(0, 0) = SymsMath(1, i).Length
            Else
                ND1.K1(0, 0) = f.Length
            End If
        End If
        显示矩阵(ND1.K1, 1, L)
    End Sub

    ''' <summary>
    ''' Positions are 1-based as in Mid, and a start below 1 is raised to 1. A start past the end
    ''' gives "". An empty length takes the rest of the text. A length below 1 gives "", and a
    ''' length running past the end is cut back to the rest. For example, "abcdef" with start 3 and
    ''' length 2 gives "cd".
    ''' </summary>
    Private Sub SymMid(ByRef f As String, ByRef start_index As String, ByRef length0 As String)
        Dim i As Integer = GetSymIndex(f)
        Dim j As Integer
        If i <> -1 Then f = SymsMath(1, i)
        start_index = GetSymMatrix(start_index)


        Try
            j = CInt(start_index)
            If j < 1 Then j = 1
        Catch ex As Exception
            DispContant("第2个参数有误")
            Return
        End Try
        If j > f.Length Then
            f = ""
        ElseIf length0 = "" Then
            f = Mid(f, j, f.Length + 1 - j)
        Else
            length0 = GetSymMatrix(length0)
            Dim k As Integer
            Try
                k = CInt(length0)
            Catch ex As Exception
                DispContant("第3个参数有误")
                Return
            End Try
            If k < 1 Then
                f = ""
            ElseIf j + k > f.Length Then
                f = Mid(f, j, f.Length + 1 - j)
            Else
                f = Mid(f, j, k)
            End If
        End If
        ' The substring is stored in the string variable named Names(0).
        i = SymIndex(Names(0))
        SymsMath(1, i) = f
        DispSyms(i)
    End Sub

    ''' <summary>
    ''' Each argument is written as a matrix "Name = [" with commas between columns, rows on
    ''' separate lines and "]" at the end, as a string variable name = "value", or as itself. A 2x2
    ''' matrix A of 1,2;3,4 becomes "A = [1,2" then "3,4]".
    ''' </summary>
    Private Sub SymToClipboard(ByVal f() As String)
        Dim i As Integer, j As Integer
        Dim i1 As Integer, j1 As Integer, h1 As Integer
        Dim m As Integer = f.Length - 1
        Dim k As Integer
        Dim s As String = ""
        Dim ND1 As Matrix
        Try
            For i = 0 To m
                j = GetMathIndex(f(i))
                If j <> -1 Then
                    ND1 = Math1(j)
                    h1 = ND1.m - 1
                    k = ND1.K1.Length \ ND1.m - 1
                    s = s + ND1.Name & " = ["
                    For i1 = 0 To h1
                        For j1 = 0 To k - 1
                            s = s + ND1.K1(i1, j1).ToString & ","
                        Next
                        s = s + ND1.K1(i1, k).ToString
                        If i1 < h1 Then
                            s = s + vbCrLf
                        Else
                            s = s + "]" + vbCrLf
                        End If
                    Next
                Else
                    j = GetSymIndex(f(i))
                    If j <> -1 Then
                        s = s & SymsMath(0, j) + " = """ + SymsMath(1, j) & """" & vbCrLf
                    Else
                        s = s & f(i) + vbCrLf
                    End If
                End If
            Next
            ' Any exception, including a clipboard failure, is caught and reported below.
            Clipboard.SetText(s)
            RichTextBox_math1.AppendText(vbCrLf)
        Catch ex As Exception
            DispContant("执行出错")
        End Try
    End Sub

    ''' <summary>
    ''' obj and con must be matrices of the same shape. T0 is parsed as the integer iteration limit
    ''' and limit as the double tolerance. Type_ chooses between RandShuff and RandShuffInv.
    ''' </summary>
    Private Sub RandShuffle(ByVal obj As String, ByVal T0 As String, ByVal con As String, ByVal limit As String, ByRef Type_ As Boolean)
        Dim i1 As Integer, i2 As Integer
        Dim Error0 As Double
        Dim MaxLoop As Integer
        Dim y0(,) As Double
        ReDim y0(0, 0)
        i1 = GetMathIndex(obj)
        If i1 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Return
        End If
        i2 = GetMathIndex(con)
        If i2 = -1 Then
            DispContant("第3个参数必须为矩阵变量")
            Return
        End If
        ' The shape is compared by row count and total element count.
        If Math1(i1).m <> Math1(i2).m Or Math1(i1).K1.Length <> Math1(i2).K1.Length Then
            DispContant("第1、3个矩阵变量维数不对应")
            Return
        End If
        limit = GetSymMatrix(limit)
        T0 = GetSymMatrix(T0)
        Try
            MaxLoop = CInt(T0)
        Catch ex As Exception
            DispContant("第2个变量有误")
            Return
        End Try

        Try
            Error0 = CDbl(limit)
        Catch ex As Exception
            DispContant("第4个变量有误")
            Return
        End Try
        If Type_ = True Then
            y0 = Run_Function.RandShuff(Math1(i1).K1, Math1(i2).K1, Error0, MaxLoop)
        Else
            y0 = Run_Function.RandShuffInv(Math1(i1).K1, Math1(i2).K1, Error0, MaxLoop)
        End If
        ' The result's row count is taken from the returned array itself, so its shape may differ
        ' from obj.
        i2 = MathIndex(Names(0))
        Math1(i2).K1 = y0
        Math1(i2).m = y0.GetLength(0)

        显示矩阵(y0, Math1(i2).m, i2)
    End Sub

End Class
