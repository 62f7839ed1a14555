' Solves a constrained minimization by filling a script template, read from one of two .sym files
' chosen by Type_, and running it through RunCode. Variable names, start point and bounds come
' either as literal text or as stored symbols and matrices. Each constraint becomes a
' squared-penalty term added to the objective. The start point and bounds are written to a
' temporary file whose path goes into the template. The script's comma-separated output is then
' stored in the matrices listed in Names. With an empty constraint list the work is handed to
' nlinSolvePSO3 instead.
Imports System.IO
Imports System.Math
Imports System.Text

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Private Sub nlinProgGA(ByVal Minf As String, _
    ByVal Limit As String, _
    ByVal x_Name As String, _
    ByVal x0 As String, _
    ByVal NBird0 As String, _
    ByVal LoopSum0 As String, _
    ByVal MaxA As String, _
    ByVal MinA As String, _
    ByVal p0 As String, _
    ByRef Type_ As Int16)

        Dim s As Double
        Dim FName As String
        Dim vs, Lssym As String
        Dim va() As String
        Dim NameSplit() As String
        Dim lsplit, Solve_dim, RNDSeed, LoopSum, MathID, i As Int32
        Dim Lloop As Double
        ' k holds the start point and min/max hold the per-variable bounds; all three are resized
        ' below to one slot per variable name.
        Dim k(0) As Double
        Dim min(), max() As Double

        ReDim max(0), min(0)

        FName = ApplicationDirectoryName

        If Type_ = 0 Then
            FName = FName & "nlinProgGA.sym"
        ElseIf Type_ = 1 Then
            FName = FName & "nlinProgPSO.sym"
        End If
        If My.Computer.FileSystem.FileExists(FName) = False Then
            DispContant("文件丢失:" & FName)
            Exit Sub
        End If
        ' From here FName holds the template text rather than its path.
        FName = My.Computer.FileSystem.ReadAllText(FName, Encoding.UTF8)
        ' If Limit names a stored symbol, that symbol's text replaces it; the same lookup is
        ' applied to Minf and x_Name below.
        MathID = GetSymIndex(Limit)
        If MathID <> -1 Then
            Limit = SymsMath(1, MathID)
        End If


        ' With no constraints the problem is passed on to nlinSolvePSO3 with fixed literal
        ' settings, and the routine returns.
        If Limit = "" Then
            Call Me.nlinSolvePSO3(Minf, _
                     x_Name, _
                      x0, _
                  NBird0, _
                        LoopSum0, _
                        "1e-16", "2", "2", "1", _
                           "", "10", "-10", _
                           MaxA, MinA, 2, Names(0))
            Exit Sub
        End If


        MathID = GetSymIndex(Minf)
        If MathID <> -1 Then
            Minf = SymsMath(1, MathID)
        End If

        MathID = GetSymIndex(x_Name)

        If MathID <> -1 Then
            x_Name = SymsMath(1, MathID)
        End If
        ' Repeated commas collapse and one leading or trailing comma is dropped, e.g. ",x,,y,"
        ' becomes ",x,y," then ",x,y" then "x,y".
        x_Name = RegReplace(x_Name, ",+", ",")

        If x_Name.EndsWith(",") Then
            x_Name = Mid(x_Name, 1, x_Name.Length - 1)
        End If

        If x_Name.StartsWith(",") And x_Name.Length > 1 Then
            x_Name = Mid(x_Name, 2, x_Name.Length - 1)
        End If
        NameSplit = x_Name.Split(",")

        FName = FName & vbCrLf & Me.SymFunction(Minf, NameSplit, "")

        NameSplit = x_Name.Split(",")
        ' Solve_dim is the last variable index, so "x,y" gives 1.
        Solve_dim = NameSplit.Length - 1
        MathID = 0
        ReDim k(Solve_dim)
        ReDim max(Solve_dim)
        ReDim min(Solve_dim)

        ' x0 is either a scalar copied to every variable or a stored matrix whose element count
        ' must equal the variable count. An empty x0 leaves k at zero, and k is randomized further
        ' down.
        MathID = GetMathIndex(x0)
        If MathID = -1 Then
            If x0 <> "" Then
                Try
                    s = CDbl(x0)
                Catch ex As Exception
                    DispContant("第4个参数有误")
                    Exit Sub
                End Try
                For MathID = 0 To Solve_dim
                    k(MathID) = s
                Next
            End If

        Else
            With Math1(MathID)
                If .K1.Length <> NameSplit.Length Then
                    DispContant("第3、4个参数不对应")
                    Exit Sub
                End If
                Solve_dim = 0
                For MathID = 0 To .m - 1
                    ' .K1.Length \ .m is the column count, so matrix elements are copied row by
                    ' row into consecutive slots.
                    For i = 0 To .K1.Length \ .m - 1
                        k(Solve_dim) = .K1(MathID, i)
                        Solve_dim += 1
                    Next
                Next


            End With
        End If

        ' MaxA and MinA follow the same scalar-or-matrix scheme as x0, but here an empty string
        ' fails CDbl and ends the routine with an error message.
        MathID = GetMathIndex(MaxA)
        If MathID = -1 Then
            Try
                s = CDbl(MaxA)
            Catch ex As Exception
                DispContant("第8个参数有误")
                Exit Sub
            End Try
            For MathID = 0 To NameSplit.Length - 1
                max(MathID) = s
            Next
        Else
            With Math1(MathID)
                If .K1.Length <> NameSplit.Length Then
                    DispContant("第3、8个参数不对应")
                    Exit Sub
                End If
                Solve_dim = 0
                For MathID = 0 To .m - 1
                    For i = 0 To .K1.Length \ .m - 1
                        max(Solve_dim) = .K1(MathID, i)
                        Solve_dim += 1
                    Next
                Next

            End With
        End If

        MathID = GetMathIndex(MinA)
        If MathID = -1 Then
            Try
                s = CDbl(MinA)
            Catch ex As Exception
                DispContant("第9个参数有误")
                Exit Sub
            End Try
            For MathID = 0 To NameSplit.Length - 1
                min(MathID) = s
            Next
        Else
            With Math1(MathID)
                If .K1.Length <> NameSplit.Length Then
                    DispContant("第3、9个参数不对应")
                    Exit Sub
                End If
                Solve_dim = 0
                For MathID = 0 To .m - 1
                    For i = 0 To .K1.Length \ .m - 1
                        min(Solve_dim) = .K1(MathID, i)
                        Solve_dim += 1
                    Next
                Next

            End With

        End If

        ' Bounds given in reverse order are swapped, so min(i) <= max(i) holds for every variable
        ' from here on.
        For MathID = 0 To NameSplit.Length - 1
            If max(MathID) < min(MathID) Then
                s = max(MathID)
                max(MathID) = min(MathID)
                min(MathID) = s
            End If
        Next

        Dim r As New Random(Environment.TickCount)

        If x0 = "" Then
            For MathID = 0 To NameSplit.Length - 1
                ' The random start lies within the central 80% of the range. For example, min 0,
                ' max 10 and NextDouble 0.75 give 10*0.25*0.8+5 = 7.
                k(MathID) = (max(MathID) - min(MathID)) * (r.NextDouble() - 0.5) * 0.8 + (max(MathID) + min(MathID)) / 2
            Next
        Else
            ' Any given start value outside its bounds is replaced by a random one in the same
            ' way.
            For MathID = 0 To NameSplit.Length - 1
                If k(MathID) < min(MathID) Or k(MathID) > max(MathID) Then
                    k(MathID) = (max(MathID) - min(MathID)) * (r.NextDouble() - 0.5) * 0.8 + (max(MathID) + min(MathID)) / 2
                End If
            Next
        End If

        NBird0 = GetSymMatrix(NBird0)
        LoopSum0 = GetSymMatrix(LoopSum0)
        p0 = GetSymMatrix(p0)


        ' Each setting uses its absolute value and falls back to 200, 3000 or 1000 when the text
        ' cannot be parsed; s becomes the penalty weight.
        Try
            RNDSeed = Math.Abs(CInt(NBird0))
        Catch ex As Exception
            RNDSeed = 200
        End Try

        Try
            LoopSum = Math.Abs(CInt(LoopSum0))
        Catch ex As Exception
            LoopSum = 3000
        End Try

        Try
            s = Math.Abs(CDbl(p0))
        Catch ex As Exception
            s = 1000
        End Try
        ' All relational operators are reduced to single-character forms, so ">=" and ">" are
        ' handled the same.
        Limit = Limit.Replace(">=", ">").Replace("=>", ">").Replace("<=", "<").Replace("=<", "<").Replace("≥", ">").Replace("≤", "<")

        Limit = RegReplace(Limit, ",+", ",")
        If Limit.EndsWith(",") Then
            Limit = Mid(Limit, 1, Limit.Length - 1)
        End If

        If Limit.Length > 1 And Limit.StartsWith(",") Then
            Limit = Mid(Limit, 2, Limit.Length - 1)
        End If
        Solve_dim = NameSplit.Length - 1
        For MathID = 0 To Solve_dim
            ' Names are first replaced by a ChrW(1) marker and only later by "x". This stops a
            ' later name such as x from matching inside an earlier "x(0)" substitution.
            Limit = RegReplace(Limit, "\b" & NameSplit(MathID) & "\b", "#" & ChrW(1) & "(" & MathID.ToString & ")")
            Minf = RegReplace(Minf, "\b" & NameSplit(MathID) & "\b", ChrW(1) & "(" & MathID.ToString & ")")

        Next

        Minf = Minf.Replace(ChrW(1), "x"c)
        Minf = Me.Run_Function.GetShortFunctionExpress(Minf)
        Limit = Limit.Replace("#", "").Replace(ChrW(1), "x"c)
        va = Limit.Split(",")

        Limit = ""

        ' Each constraint is split at its operator. For "a>b" and "a<b", temp is built so that a
        ' negative value means a violation. For "a=b" any nonzero temp is penalized. A bare
        ' expression is treated as expr>0. An operator in the first or last position is rejected.
        Solve_dim = va.Length - 1
        For MathID = 0 To Solve_dim
            i = va(MathID).IndexOf(">")
            If i = -1 Then
                i = va(MathID).IndexOf("<")
                If i = -1 Then
                    i = va(MathID).IndexOf("=")
                    If i = 0 Or i = va(MathID).Length - 1 Then
                        DispContant("第2个参数有误")
                        Exit Sub
                    End If
                    If i = -1 Then
                        vs = va(MathID)
                        Lssym = "0"
                        i = 0
                    Else
                        Lssym = Mid(va(MathID), 1, i)
                        vs = Mid(va(MathID), i + 2, va(MathID).Length - i - 1)
                        i = 1
                    End If
                Else
                    If i = 0 Or i = va(MathID).Length - 1 Then
                        DispContant("第2个参数有误")
                        Exit Sub
                    End If
                    Lssym = Mid(va(MathID), 1, i)
                    vs = Mid(va(MathID), i + 2, va(MathID).Length - i - 1)
                    i = 0
                End If
            Else
                If i = 0 Or i = va(MathID).Length - 1 Then
                    DispContant("第2个参数有误")
                    Exit Sub
                End If
                vs = Mid(va(MathID), 1, i)
                Lssym = Mid(va(MathID), i + 2, va(MathID).Length - i - 1)
                i = 0
            End If

            ' For example, "x(0)+x(1)<4" becomes temp=4-(x(0)+x(1)), and temp*temp is added to ret
            ' only when temp<0.
            Limit = Limit & "temp=" & vs & "-(" & Lssym & ")" & vbCrLf
            If i = 0 Then
                Limit = Limit & "If temp<0" & vbCrLf
                Limit = Limit & "ret+=temp*temp" & vbCrLf
                Limit = Limit & "End If" & vbCrLf
            Else
                Limit = Limit & "ret+=temp*temp" & vbCrLf

            End If
        Next

        Limit = Limit & "minf=" & Me.Run_Function.GetShortFunctionExpress(Minf) & vbCrLf
        ' The script's result is the objective plus the weight times the summed squared
        ' violations, e.g. weight 1000 and one violation of 0.1 add 10.
        Limit = Limit & "ret=minf+ret*" & s.ToString

        ' Placeholders are matched case-insensitively; @PH is filled only after the data file has
        ' been written.
        FName = RegReplace(FName, "(?i)@NB", RNDSeed.ToString)
        FName = RegReplace(FName, "(?i)@LS", LoopSum.ToString)
        FName = RegReplace(FName, "(?i)@F", Limit)

        ' Minf is reused as the temporary file path. The file receives
        ' "start,...,;max,...,;min,...," in that order.
        Minf = Me.Run_Function.GetTempFilePath
        Limit = ""
        Solve_dim = max.Length - 1
        i = 0
        For MathID = 0 To Solve_dim
            Limit = Limit & k(MathID).ToString & ","
            i += 1
            ' Text is flushed to the file after every 513 values. The counter i runs on across all
            ' three lists, so a flush can fall in the middle of any list.
            If i > 512 Then
                i = 0
                File.AppendAllText(Minf, Limit, Encoding.UTF8)
                Limit = ""

            End If
        Next
        Limit = Limit & ";"

        For MathID = 0 To Solve_dim
            Limit = Limit & max(MathID).ToString & ","
            i += 1

            If i > 512 Then
                i = 0
                File.AppendAllText(Minf, Limit, Encoding.UTF8)
                Limit = ""

            End If
        Next
        Limit = Limit & ";"

        For MathID = 0 To Solve_dim
            Limit = Limit & min(MathID).ToString & ","
            i += 1

            If i > 512 Then
                i = 0
                File.AppendAllText(Minf, Limit, Encoding.UTF8)
                Limit = ""

            End If
        Next
        File.AppendAllText(Minf, Limit, Encoding.UTF8)
        FName = RegReplace(FName, "(?i)@PH", Minf)

        ' RunCode returns "1" when no feasible point was found and "" on failure. Otherwise it
        ' returns comma-separated values: the n variable values, then the objective at index n,
        ' then one more value at index n+1.
        FName = Me.RunCode(FName, False)
        If FName = "1" Then
            DispContant("抱歉程序没有找到一个满足限制条件的解,请尝试放宽限制条件或者给一个满足限制条件的初始值")
            Exit Sub
        ElseIf FName = "" Then
            DispContant("运行失败,请检查参数表达式是否有误")
            Exit Sub
        End If


        va = FName.Split(",")

        Solve_dim = NameSplit.Length
        lsplit = MathIndex(Names(0))

        ' Names(0) receives the objective value as a 1×1 matrix.
        With Math1(lsplit)
            .m = 1
            .K1(0, 0) = CDbl(va(Solve_dim))
            Call 显示矩阵(.K1, 1, lsplit)
        End With

        If Names.Length > 1 Then
            Lloop = Math1(lsplit).K1(0, 0)
            lsplit = MathIndex(Names(1))
            With Math1(lsplit)
                .m = 1
                ' Names(1) is resized to a 1×n row holding the solution values in variable order.
                ReDim .K1(0, Solve_dim - 1)
                For RNDSeed = 0 To Solve_dim - 1
                    .K1(0, RNDSeed) = CDbl(va(RNDSeed))
                Next
                Call 显示矩阵(.K1, 1, lsplit)
            End With
            If Names.Length > 2 Then
                lsplit = MathIndex(Names(2))
                With Math1(lsplit)
                    .m = 1
                    ' Names(2) receives the value after the objective minus the objective, using
                    ' the copy saved in Lloop.
                    .K1(0, 0) = CDbl(va(Solve_dim + 1)) - Lloop
                    Call 显示矩阵(.K1, 1, lsplit)
                End With
            End If
        End If

    End Sub

End Class
