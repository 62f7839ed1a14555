' Fits the parameters of a user-supplied expression to a data matrix by filling a script template
' (the GA or PSO variant) and running it through RunCode. The method first rewrites the expression
' so each parameter name becomes a(k) and each variable name becomes x(j,k). It then collects a
' start value, lower bound and upper bound for every parameter, each with two components. These
' are written, together with the data and a per-row matrix, to a temporary file that the template
' reads through the @PF placeholder. Results come back as a semicolon-separated string and are
' stored into the matrices named in the shared Names array.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Printing
Imports System.Text
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The var arguments are, in order: the expression, parameter names, variable names, p0, the
    ''' data matrix, then optional start values, lower bounds, upper bounds, population size, stall
    ''' generations and tolerance. TYpe_ 0 selects the GA template and 1 selects the PSO template.
    ''' </summary>
    Private Sub nlinFitPlural(ByVal var() As String, ByRef TYpe_ As Short)'非线性拟合
        Dim p() As String
        Dim xPam(,) As Double = New Double(0, 0) {}
        Dim Upper(,) As Double = New Double(0, 0) {}
        Dim Lower(,) As Double = New Double(0, 0) {}
        Dim x(,) As Double = New Double(0, 0) {}
        Dim Y(,) As Double = New Double(0, 0) {}
        Dim M_path, SM_path As String
        Dim i, j, ii, jj, np, Length_, mc, MaxStallGenerations, Index As Integer
        Dim s, file, Fun, Paras, Content As String
        ' Seeded from the tick count; it is used only to draw default start values when var(5) is
        ' absent.
        Dim myrnd As New Random(System.Environment.TickCount)
        Dim Value, number As Double
        Dim stringbuf() As String = New String() {}
        Dim stringbuf1() As String = New String() {}
        ' Any TYpe_ other than 0 or 1 leaves M_path unassigned.
        If TYpe_ = 0 Then
            M_path = ApplicationDirectoryName & "nlinFitPluralGA.sym"
        ElseIf TYpe_ = 1 Then
            M_path = ApplicationDirectoryName & "nlinFitPluralPSO.sym"
        End If
        If Not My.Computer.FileSystem.FileExists(M_path) Then
            DispContant("文件丢失:" & M_path)
            Exit Sub
        End If
        ' The text of Plural.sym is appended to the generated script after the template
        ' placeholders are filled.
        SM_path = ApplicationDirectoryName & "Plural.sym"
        If Not My.Computer.FileSystem.FileExists(SM_path) Then
            DispContant("文件丢失:" & SM_path)
            Exit Sub
        End If
        ' The expression may be given directly or as the name of a stored symbol, whose text is
        ' then used instead.
        j = GetSymIndex(var(0))
        If j <> -1 Then
            s = SymsMath(1, j)
        Else
            s = var(0)
        End If
        'nlinFit nlinFitPluralGA("sin('a*x2+b*x+c')-simFunctionP(j,0)",[N1,D1,E1;N2,D2,E2;.....Nm,Dm,Em],x2[1,2,...Nm]);
        'nlinFit nlinFitPluralPSO("sin('a*x2+b*x+c')-simFunctionP(j,0)",[N1,D1,E1;N2,D2,E2;.....Nm,Dm,Em],x2[1,2,...Nm]);
        j = GetSymIndex(var(1))
        If j <> -1 Then
            var(1) = SymsMath(1, j)
        End If
        Dim Vba As String = var(1)
        Dim delimStr As String = ","
        Dim delimiter As Char() = delimStr.ToCharArray()
        stringbuf = Vba.Split(delimiter) '使用分隔符类

        j = GetSymIndex(var(2))
        If j <> -1 Then
            var(2) = SymsMath(1, j)
        End If
        Vba = var(2)
        stringbuf1 = Vba.Split(delimiter) '使用分隔符类
        ' Names are first turned into # and & placeholders rather than a and x directly, so that a
        ' later whole-word replacement cannot match an a or x inserted by an earlier one, for
        ' example a parameter literally named x.
        For j = 0 To stringbuf.Length - 1 '变为#(j)的形态
            s = RegReplace(s, "\b" & stringbuf(j) & "\b", "#(" & j.ToString() & ")")
        Next
        For j = 0 To stringbuf1.Length - 1 '变为&(ii,j)的形态
            s = RegReplace(s, "\b" & stringbuf1(j) & "\b", "&(j," & j.ToString() & ")")
        Next
        ' Example: parameters "p,q", variable "t" and expression "p*t+q" become "#(0)*&(j,0)+#(1)"
        ' and then "a(0)*x(j,0)+a(1)".
        s = s.Replace("#", "a").Replace("&", "x")
        ' Subtracting column N (the count of variables) makes the script minimise expression minus
        ' that column. With one variable this appends "-x(j,1)".
        s = Run_Function.GetShortFunctionExpress(s) & "-x(j," & stringbuf1.Length.ToString & ")"
        ' p0 is either a number (Index = 1) or a stored matrix (Index = 0). K1.Length / m is the
        ' column count, so 3 or more columns exceeds 2.5 and is rejected.
        j = GetMathIndex(var(3))'p0
        If j = -1 Then
            Try
                Value = CDbl(var(3))
            Catch ex As Exception
                DispContant("第4个参数有误")
                Exit Sub
            End Try
            Index = 1
        Else
            If Math1(j).K1.Length / Math1(j).m > 2.5 Then
                DispContant("第4个矩阵列数不能大于2")
                Exit Sub
            End If
            xPam = Math1(j).K1
            Index = 0
        End If
        j = GetMathIndex(var(4))'x2Points
        If j = -1 Then
            DispContant("第5个参数有误")
            Exit Sub
        End If
        ' The data matrix must have exactly twice as many columns as there are variables; one
        ' variable requires 2 columns.
        If Math1(j).K1.Length \ Math1(j).m <> stringbuf1.Length * 2 Then
            DispContant("第5个参数与第3个参数不对应")
            Exit Sub
        End If
        x = Math1(j).K1
        ' Length_ is the last data-row index, and xPam is shaped to match it.
        Length_ = Math1(j).m - 1
        If Index = 0 Then
            ' A one-row p0 is broadcast to every data row, with the second column set to 0 when p0
            ' has only one column. Any other row count must equal the data row count.
            If xPam.GetLength(0) = 1 Then
                Value = xPam(0, 0)
                If xPam.Length = 2 Then
                    number = xPam(0, 1)
                Else
                    number = 0
                End If
                ReDim xPam(Length_, 1)
                For j = 0 To Length_
                    xPam(j, 0) = Value
                    xPam(j, 1) = number
                Next
            ElseIf xPam.GetLength(0) <> Length_ + 1 Then
                DispContant("第4、5个矩阵变量维数不对应")
                Exit Sub
            End If
            
        Else
            ' A numeric p0 becomes a single-column matrix holding that value in every row.
            ReDim xPam(Length_, 0)
            For j = 0 To Length_
                xPam(j, 0) = Value
            Next
        End If
        ' mc is the last parameter index. Lower, Upper and Y each hold two components per
        ' parameter, matching the pairs read back at the end.
        mc = stringbuf.Length - 1
        ReDim Lower(mc, 1), Upper(mc, 1), Y(mc, 1)
        ' var(5) fills Lower, which the clamping loop below treats as the starting point, not a
        ' bound. A number or one-row matrix is broadcast to all parameters, and a single-column
        ' matrix leaves the second component at 0.
        If var.Length >= 6 Then
            j = GetMathIndex(var(5))
            If j = -1 Then
                Try
                    Value = CDbl(var(5))
                Catch ex As Exception
                    DispContant("第6个变量有误")
                    Exit Sub
                End Try
                For ii = 0 To mc
                    Lower(ii, 0) = Value
                Next
            ElseIf Math1(j).m = 1 Then
                Value = Math1(j).K1(0, 0)
                If Math1(j).K1.Length = 2 Then
                    number = Math1(j).K1(0, 1)
                ElseIf Math1(j).K1.Length > 2 Then
                    DispContant("第6个矩阵变量列数不能超过2")
                    Exit Sub
                Else
                    number = 0
                End If
                For ii = 0 To mc
                    Lower(ii, 0) = Value
                    Lower(ii, 1) = number
                Next
            Else
                If Math1(j).m <> mc + 1 Then
                    DispContant("第2、6个变量不对应")
                    Exit Sub
                End If
                If Math1(j).m = Math1(j).K1.Length Then
                    For i = 0 To mc
                        Lower(i, 0) = Math1(j).K1(i, 0)
                    Next
                ElseIf Math1(j).m * 2 = Math1(j).K1.Length Then
                    For i = 0 To mc
                        Lower(i, 0) = Math1(j).K1(i, 0)
                        Lower(i, 1) = Math1(j).K1(i, 1)
                    Next
                Else
                    DispContant("第6个矩阵变量列数不能超过2")
                    Exit Sub
                End If
            End If
        Else
            ' Without var(5), the first component starts at a random value in [-10, 10) and the
            ' second stays 0 from the ReDim.
            For j = 0 To mc
                Lower(j, 0) = (myrnd.NextDouble - 0.5) * 20
            Next
        End If
        ' var(6) fills Upper, which serves as the lower bound. A single-column matrix gives -100
        ' as the second component, and the default is -512 for both components.
        If var.Length >= 7 Then
            j = GetMathIndex(var(6))
            If j = -1 Then
                Try
                    Value = CDbl(var(6))
                Catch ex As Exception
                    DispContant("第7个变量有误")
                    Exit Sub
                End Try
                For ii = 0 To mc
                    Upper(ii, 0) = Value
                Next
            ElseIf Math1(j).m = 1 Then
                Value = Math1(j).K1(0, 0)
                If Math1(j).K1.Length = 2 Then
                    number = Math1(j).K1(0, 1)
                ElseIf Math1(j).K1.Length > 2 Then
                    DispContant("第7个矩阵变量列数不能超过2")
                    Exit Sub
                Else
                    number = 0
                End If
                For ii = 0 To mc
                    Upper(ii, 0) = Value
                    Upper(ii, 1) = number
                Next
            Else
                If Math1(j).m <> mc + 1 Then
                    DispContant("第2、7个变量不对应")
                    Exit Sub
                End If
                If Math1(j).m = Math1(j).K1.Length Then
                    For i = 0 To mc
                        Upper(i, 0) = Math1(j).K1(i, 0)
                        Upper(i, 1) = -100
                    Next
                ElseIf Math1(j).m * 2 = Math1(j).K1.Length Then
                    For i = 0 To mc
                        Upper(i, 0) = Math1(j).K1(i, 0)
                        Upper(i, 1) = Math1(j).K1(i, 1)
                    Next
                Else
                    DispContant("第7个矩阵变量列数不能超过2")
                    Exit Sub
                End If
            End If
        Else
            For j = 0 To mc
                Upper(j, 0) = -512
                Upper(j, 1) = -512
            Next
        End If
        ' var(7) fills Y, which serves as the upper bound; it defaults to 512 for both components.
        If var.Length >= 8 Then
            j = GetMathIndex(var(7))'ub
            If j = -1 Then
                Try
                    Value = CDbl(var(7))
                Catch ex As Exception
                    DispContant("第8个变量有误")
                    Exit Sub
                End Try
                For ii = 0 To mc
                    Y(ii, 0) = Value
                Next
            ElseIf Math1(j).m = 1 Then
                Value = Math1(j).K1(0, 0)
                If Math1(j).K1.Length = 2 Then
                    number = Math1(j).K1(0, 1)
                ElseIf Math1(j).K1.Length > 2 Then
                    DispContant("第8个矩阵变量列数不能超过2")
                    Exit Sub
                Else
                    number = 0
                End If
                For ii = 0 To mc
                    Y(ii, 0) = Value
                    Y(ii, 1) = number
                Next
            Else
                If Math1(j).m <> mc + 1 Then
                    DispContant("第2、8个变量不对应")
                    Exit Sub
                End If
                ' Mirroring the lower bound, a single column gets 100 as the imaginary part.
                If Math1(j).m = Math1(j).K1.Length Then
                    For i = 0 To mc
                        Y(i, 0) = Math1(j).K1(i, 0)
                        Y(i, 1) = 100
                    Next
                ElseIf Math1(j).m * 2 = Math1(j).K1.Length Then
                    For i = 0 To mc
                        Y(i, 0) = Math1(j).K1(i, 0)
                        Y(i, 1) = Math1(j).K1(i, 1)
                    Next
                Else
                    DispContant("第8个矩阵变量列数不能超过2")
                    Exit Sub
                End If
            End If
        Else
            For j = 0 To mc
                Y(j, 0) = 512
                Y(j, 1) = 512
            Next
        End If
        ' For each component, the two bounds are swapped if reversed and the start value is
        ' clamped into them. Example: Upper = 5, Y = -3 swap to -3 and 5, then a start value of 8
        ' becomes 5.
        For j = 0 To mc
            If Y(j, 0) < Upper(j, 0) Then
                Value = Y(j, 0)
                Y(j, 0) = Upper(j, 0)
                Upper(j, 0) = Value
            End If
            If Lower(j, 0) > Y(j, 0) Then
                Lower(j, 0) = Y(j, 0)
            ElseIf Lower(j, 0) < Upper(j, 0) Then
                Lower(j, 0) = Upper(j, 0)
            End If
            If Y(j, 1) < Upper(j, 1) Then
                Value = Y(j, 1)
                Y(j, 1) = Upper(j, 1)
                Upper(j, 1) = Value
            End If
            If Lower(j, 1) > Y(j, 1) Then
                Lower(j, 1) = Y(j, 1)
            ElseIf Lower(j, 1) < Upper(j, 1) Then
                Lower(j, 1) = Upper(j, 1)
            End If
        Next
        ' Population size defaults to 200, including when it is unreadable or below 1.
        If var.Length >= 9 Then
            Try
                np = CInt(GetSymMatrix(var(8)))
                If np < 1 Then np = 200
            Catch ex As Exception
                np = 200
            End Try
        Else
            np = 200
        End If
        ' The stall limit defaults to 3000 when it is absent or unreadable, but a zero or negative
        ' value is passed on unchanged.
        If var.Length >= 10 Then
            Try
                MaxStallGenerations = CInt(GetSymMatrix(var(9)))
            Catch ex As Exception
                MaxStallGenerations = 3000
            End Try
        Else
            MaxStallGenerations = 3000
        End If
        ' number is reused here as the tolerance, overwriting its earlier use for bound
        ' components.
        If var.Length >= 11 Then
            Try
                number = CDbl(GetSymMatrix(var(10)))
            Catch ex As Exception
                number = 1.0E-12
            End Try
        Else
            number = 1.0E-12
        End If
        Paras = Run_Function.GetTempFilePath()
        'x0[n1,n2,m]  记录了初设的解变量6个
        'Lower lower[n1,n2,m]
        'Upper upper[n1,n2,m]
        'x2Points x2Points(maxstationidnumber,0)
        'xPam(M,2)
        'p0([n1,n2,m] 
        Content = ""
        ' The first block holds six comma-terminated rows separated by ";": start, lower bound and
        ' upper bound, each with its first and then second component. A "|" closes the block.
        mc = stringbuf.Length - 1
        For ii = 0 To mc
            Content = Content & Lower(ii, 0).ToString & ","
        Next
        Content = Content & ";"
        For ii = 0 To mc
            Content = Content & Lower(ii, 1).ToString & ","
        Next
        Content = Content & ";"
        For ii = 0 To mc
            Content = Content & Upper(ii, 0).ToString & ","
        Next
        Content = Content & ";"
        For ii = 0 To mc
            Content = Content & Upper(ii, 1).ToString & ","
        Next
        Content = Content & ";"
        For ii = 0 To mc
            Content = Content & Y(ii, 0).ToString & ","
        Next
        Content = Content & ";"
        For ii = 0 To mc
            Content = Content & Y(ii, 1).ToString & ","
        Next
        Content = Content & "|"
        System.IO.File.AppendAllText(Paras, Content, Encoding.UTF8)
        Content = ""
        ' Length_ and mc are recomputed from the data matrix as the last row index and the last
        ' column index.
        Length_ = x.GetLength(0)
        mc = (x.Length \ Length_) - 1
        Length_ = Length_ - 1
        Index = 0
        ' Data is written column by column, with ";" after each column. Index counts values across
        ' all loops and flushes Content to the file every 512 values, so the string never grows
        ' with the full data size.
        For jj = 0 To mc
            For i = 0 To Length_
                Content = Content & x(i, jj).ToString & ","
                Index = Index + 1
                If Index >= 512 Then
                    Index = 0
                    System.IO.File.AppendAllText(Paras, Content, Encoding.UTF8)
                    Content = ""
                End If
            Next
            Content = Content & ";"
        Next
        For i = 0 To Length_
            Content = Content & xPam(i, 0).ToString & ","
            Index = Index + 1
            If Index >= 512 Then
                Index = 0
                System.IO.File.AppendAllText(Paras, Content, Encoding.UTF8)
                Content = ""
            End If
        Next
        ' Length differing from the row count means xPam has a second column, which is written as
        ' one more ";"-separated row.
        If xPam.Length <> xPam.GetLength(0) Then '有2行
            Content = Content & ";"
            For i = 0 To Length_
                Content = Content & xPam(i, 1).ToString & ","
                Index = Index + 1
                If Index >= 512 Then
                    Index = 0
                    System.IO.File.AppendAllText(Paras, Content, Encoding.UTF8)
                    Content = ""
                End If
            Next
        End If
        ' This flushes whatever stayed below the 512-value threshold.
        System.IO.File.AppendAllText(Paras, Content, Encoding.UTF8)
        file = My.Computer.FileSystem.ReadAllText(M_path, Encoding.UTF8)
        SM_path = My.Computer.FileSystem.ReadAllText(SM_path, Encoding.UTF8)
        ' The template's placeholders receive population size, stall limit, tolerance,
        ' parameter-file path and the rewritten expression.
        file = RegReplace(file, "@NB", np.ToString)
        file = RegReplace(file, "@LS", MaxStallGenerations.ToString)
        file = RegReplace(file, "@ER", number.ToString)
        file = RegReplace(file, "@PF", Paras)
        file = RegReplace(file, "@F", s)
        file = file & vbCrLf & SM_path

        Dim OptionsValue_ As Boolean = False
        ' RunCode returns the script's output text. An empty string is treated as failure.
        file = RunCode(file, OptionsValue_)
        ' The temporary file is deleted before the result is checked, so it is removed on both the
        ' success path and the empty-result path.
        System.IO.File.Delete(Paras)
        If file = "" Then
            DispContant("函数执行命令出错,请检查输入参数是否有误")
            Exit Sub
        End If

        s = file
        ' Field 1 of the output holds the fitted parameters, and field 0 holds the extra scalar
        ' results.
        stringbuf1 = s.Split(";")
        Fun = stringbuf1(1)
        p = Fun.Split(",")

        mc = stringbuf.Length - 1
        ' Names(0) receives an (mc+1) by 2 matrix filled from consecutive pairs. For two
        ' parameters, "1,2,3,4" gives rows (1,2) and (3,4).
        j = MathIndex(Names(0))
        ReDim Math1(j).K1(mc, 1)
        Index = 0
        For i = 0 To mc
            Math1(j).K1(i, 0) = CDbl(p(Index))
            Index = Index + 1
            Math1(j).K1(i, 1) = CDbl(p(Index))
            Index = Index + 1
        Next
        Math1(j).m = mc + 1
        显示矩阵(Math1(j).K1, mc + 1, j)
        ' Names(1) and Names(2), if present, each receive a 1-row result taken from the first and
        ' second values of field 0.
        If Names.Length > 1 Then
            Fun = stringbuf1(0)
            p = Fun.Split(",")
            j = MathIndex(Names(1))
            Math1(j).m = 1
            Math1(j).K1(0, 0) = CDbl(p(0))
            显示矩阵(Math1(j).K1, 1, j)
            If Names.Length > 2 Then
                j = MathIndex(Names(2))
                Math1(j).m = 1
                Math1(j).K1(0, 0) = CDbl(p(1))
                显示矩阵(Math1(j).K1, 1, j)
            End If
        End If
    End Sub
End Class
