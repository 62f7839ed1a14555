' Holds two numeric commands that work on the form's symbol and matrix tables: integer and
' mixed-integer nonlinear programming, and row filtering of a matrix by one column. nlinProgInt
' reads its arguments from those tables or as literals and rewrites the objective and constraints
' into script text. It fills a solver template file with that text, runs it through RunCode and
' writes the results back into the matrices named in Names. FindInCol marks the matching rows of a
' matrix, copies them into a new array and stores it under Names(0). Both report bad input through
' DispContant and then stop.
Partial Public Class FormNumber
    Inherits Form

    ''' <summary>
    ''' Validates and normalises every argument into per-variable arrays: v0 (start values), Vmin,
    ''' Vmax and MaxM (True means an integer variable). It then builds declaration text (SZ), a
    ''' rewritten objective (Minf) and a penalty script (SF), fills the template with them and
    ''' parses the ";"-separated output of RunCode. Type_ selects the template: 1 for the GA file, 0
    ''' for the PSO file.
    ''' </summary>
    Private Sub nlinProgInt(ByVal Minf As String, ByVal Condition As String, ByVal Var As String, ByVal Var0 As String, ByVal Var_Min As String, ByVal Var_Max As String, ByVal Var_Type As String, ByVal ks As String, ByVal Nbird0 As String, ByVal LoopSum0 As String, ByRef Type_ As Short)

        'Type_=1 nlinProgIntGA
        'Type_=0 nlinProgIntPSO
        'nlinProgIntGA(Minf,Condition,Var,Var0,Var_Min,Var_Max,Var_Type,K,Nbird,LoopSum)

        '非线性规划求解(综合遗传(模拟退火)-粒子群算法组合求解)
        'ks:罚因子
        '余下两个参数默认 Nbird0=200,LoopSum0=3000
        'Nbird0种群最大数=200
        'LoopSum0算法最大循环次数=3000

        Dim v0(0) As Double, Vmin(0), Vmax(0) As Double
        Dim s As String, conditions(0) As String, SF, SZ As String
        Dim t, k, j, n, m As Integer, v As Double, nbird As Integer, LoopSum As Integer
        Dim MaxM(0) As Boolean
        Dim a1, a2 As Integer, a3 As Integer, c As Integer
        ' Seeded from the tick count, so random start values differ from run to run.
        Dim rm As New System.Random(CInt(Environment.TickCount))
        Dim Vars0(0) As String, x As Double

        If Type_ = 1 Then
            s = "nlinProgIntGA.sym"
        ElseIf Type_ = 0 Then
            s = "nlinProgIntPSO.sym"
        Else
            ' Any Type_ other than 0 or 1 leaves only the directory path, which FileExists reports
            ' as missing, so the sub stops with the "file missing" message.
            s = ""
        End If
        s = ApplicationDirectoryName & s
        If My.Computer.FileSystem.FileExists(s) = False Then
            DispContant("文件丢失:" & s)
            Exit Sub
        End If

        '----------------------------------------------------------------------
        k = GetSymIndex(Minf)
        If k <> -1 Then
            Minf = SymsMath(1, k)
        End If
        k = GetSymIndex(Condition)
        If k <> -1 Then
            Condition = SymsMath(1, k)
        End If
        k = GetSymIndex(Var)
        If k <> -1 Then
            Var = SymsMath(1, k)
        End If
        Vars0 = Var.Split(",")
        ' n is the last variable index, and the four arrays are sized to it. Later arguments must
        ' supply either one value or exactly n+1 values.
        n = Vars0.Length - 1
        ReDim v0(n), Vmin(n), Vmax(n), MaxM(n)
        '----------------------------------------------------------------------
        If Var0 = "" Then
            For k = 0 To n
                ' With no start vector, each variable starts at a random value in [-10, 10).
                v0(k) = 20 * (rm.NextDouble() - 0.5)
            Next
        Else
            ' A result of -1 means Var0 is not a matrix variable, so it is read as a number. If
            ' parsing fails, the start values fall back to random and GoTo skips the fill loop
            ' below.
            k = GetMathIndex(Var0)
            If k = -1 Then
                Try
                    x = CDbl(Var0)
                Catch ex As Exception
                    For k = 0 To n
                        v0(k) = 20 * (rm.NextDouble() - 0.5)
                    Next
                    GoTo 55
                End Try
                For k = 0 To n
                    v0(k) = x
                Next
            Else
                ' A 1x1 matrix is copied to every variable.
                If Math1(k).K1.Length = 1 Then
                    x = Math1(k).K1(0, 0)
                    For k = 0 To n
                        v0(k) = x
                    Next
                Else
                    If Math1(k).K1.Length <> n + 1 Then
                        DispContant("第4个参数与第3个参数不对应")
                        Exit Sub
                    Else
                        m = 0
                        ' a1 is the last row and a2 the last column. The matrix is read row by
                        ' row, so [[1,2],[3,4]] gives v0 = 1,2,3,4.
                        a1 = Math1(k).m - 1
                        a2 = Math1(k).K1.Length \ (a1 + 1) - 1
                        For a3 = 0 To a1
                            For c = 0 To a2
                                v0(m) = Math1(k).K1(a3, c)
                                m = m + 1
                            Next
                        Next

                    End If
                End If
            End If
        End If
55:     '----------------------------------------------------------------------
        If Var_Min = "" Then
            For k = 0 To n
                ' The default lower bound is -1024; the Var_Max block below defaults to 1024. Both
                ' blocks use the same number, matrix and fallback rules as Var0.
                Vmin(k) = -1024
            Next
        Else
            k = GetMathIndex(Var_Min)
            If k = -1 Then
                Try
                    x = CDbl(Var_Min)
                Catch ex As Exception
                    For k = 0 To n
                        Vmin(k) = -1024
                    Next
                    GoTo 56
                End Try
                For k = 0 To n
                    Vmin(k) = x
                Next
            Else
                If Math1(k).K1.Length = 1 Then
                    x = Math1(k).K1(0, 0)
                    For k = 0 To n
                        Vmin(k) = x
                    Next
                Else
                    If Math1(k).K1.Length <> n + 1 Then
                        DispContant("第5个参数与第3个参数不对应")
                        Exit Sub
                    Else
                        m = 0
                        a1 = Math1(k).m - 1
                        a2 = Math1(k).K1.Length \ (a1 + 1) - 1
                        For a3 = 0 To a1
                            For c = 0 To a2
                                Vmin(m) = Math1(k).K1(a3, c)
                                m = m + 1
                            Next
                        Next
                    End If
                End If
            End If
        End If
56:     '----------------------------------------------------------------------
        If Var_Max = "" Then
            For k = 0 To n
                Vmax(k) = 1024
            Next
        Else
            k = GetMathIndex(Var_Max)
            If k = -1 Then
                Try
                    x = CDbl(Var_Max)
                Catch ex As Exception
                    For k = 0 To n
                        Vmax(k) = 1024
                    Next
                    GoTo 57
                End Try
                For k = 0 To n
                    Vmax(k) = x
                Next
            Else
                If Math1(k).K1.Length = 1 Then
                    x = Math1(k).K1(0, 0)
                    For k = 0 To n
                        Vmax(k) = x
                    Next
                Else
                    If Math1(k).K1.Length <> n + 1 Then
                        DispContant("第6个参数与第3个参数不对应")
                        Exit Sub
                    Else
                        m = 0
                        a1 = Math1(k).m - 1
                        a2 = Math1(k).K1.Length \ (a1 + 1) - 1
                        For a3 = 0 To a1
                            For c = 0 To a2
                                Vmax(m) = Math1(k).K1(a3, c)
                                m = m + 1
                            Next
                        Next
                    End If
                End If
            End If
        End If
57:     '----------------------------------------------------------------------
        ' Var_Type gives the integer flag: any nonzero value marks a variable as integer, and 0
        ' marks it as continuous. When the argument is empty or not a number, every variable is
        ' integer.
        If Var_Type = "" Then
            For k = 0 To n
                MaxM(k) = True
            Next
        Else
            k = GetMathIndex(Var_Type)
            If k = -1 Then
                Try
                    t = CInt(Var_Type)
                Catch ex As Exception
                    For k = 0 To n
                        MaxM(k) = True
                    Next
                    GoTo 58
                End Try
                For k = 0 To n
                    MaxM(k) = (0 <> t)
                Next
            Else
                If Math1(k).K1.Length = 1 Then
                    t = CInt(Math1(k).K1(0, 0))
                    For k = 0 To n
                        MaxM(k) = (0 <> t)
                    Next
                Else
                    If Math1(k).K1.Length <> n + 1 Then
                        DispContant("第7个参数与第3个参数不对应")
                        Exit Sub
                    Else
                        m = 0
                        a1 = Math1(k).m - 1
                        a2 = Math1(k).K1.Length \ (a1 + 1) - 1
                        For a3 = 0 To a1
                            For c = 0 To a2
                                MaxM(m) = (0 <> CInt(Math1(k).K1(a3, c)))
                                m = m + 1
                            Next
                        Next
                    End If
                End If
            End If
        End If


58:     '--------------------------------------------------------------------------------
        '处理罚因子
        If ks = "" Then
            ' The penalty factor defaults to 1000 and is later written into the template at @K.
            v = 1000
        Else
            ks = GetSymMatrix(ks)
            Try
                v = CDbl(ks)
            Catch ex As Exception
                v = 1000
            End Try
        End If
        '--------------------------------------------------------------------------------
        '处理个数
        If Nbird0 = "" Then
            nbird = 200
        Else
            Nbird0 = GetSymMatrix(Nbird0)
            Try
                nbird = CInt(Nbird0)
                ' A population below 1, or one that cannot be parsed, falls back to 200.
                If nbird < 1 Then
                    nbird = 200
                End If
            Catch ex As Exception
                nbird = 200
            End Try
        End If
        '--------------------------------------------------------------------------------
        '处理最大循环次数
        If LoopSum0 = "" Then
            LoopSum = 3000
        Else
            LoopSum0 = GetSymMatrix(LoopSum0)
            Try
                LoopSum = CInt(LoopSum0)
            Catch ex As Exception
                ' An iteration count that cannot be parsed falls back to 3000.
                LoopSum = 3000
            End Try
        End If
        '--------------------------------------------------------------------------------
        a1 = 0
        a2 = 0
        Var = ""
        For k = 0 To n
            ' Reversed bounds are swapped, so Vmin(k) <= Vmax(k) from here on.
            If Vmin(k) > Vmax(k) Then
                x = Vmax(k)
                Vmax(k) = Vmin(k)
                Vmin(k) = x
            End If
            If MaxM(k) Then
                a1 = a1 + 1
                ' CInt rounds to the nearest integer. Stepping back by 1 when it went up turns the
                ' result into a floor: Vmax 3.7 gives 4, then 3. The Vmin step below makes a
                ' ceiling: 1.2 gives 1, then 2. The bounds then enclose only the integers inside
                ' the range.
                t = CInt(Vmax(k))
                If t > Vmax(k) Then
                    t = t - 1
                End If
                Vmax(k) = t

                t = CInt(Vmin(k))
                If t < Vmin(k) Then
                    t = t + 1
                End If
                Vmin(k) = t
                t = CInt(v0(k))
                v0(k) = t
            Else
                a2 = a2 + 1
            End If
            ' Clamping comes after rounding, so an integer start value always lies within the
            ' adjusted integer bounds.
            If v0(k) > Vmax(k) Then
                v0(k) = Vmax(k)
            ElseIf v0(k) < Vmin(k) Then
                v0(k) = Vmin(k)
            End If
            If MaxM(k) Then
                ' For the second integer variable with start 5 and bounds [0,9], this emits
                ' "y0(2)=5", "y_Max(2)=9" and "y_Min(2)=0".
                Var = Var & "y0(" & a1.ToString() & ")=" & v0(k).ToString() & vbCrLf
                Var = Var & "y_Max(" & a1.ToString() & ")=" & Vmax(k).ToString() & vbCrLf
                Var = Var & "y_Min(" & a1.ToString() & ")=" & Vmin(k).ToString() & vbCrLf
                ' Names are first replaced with "#(i)" or "&(i)" rather than "y(i)" or "x(i)".
                ' This keeps a later variable named y or x from matching the text already
                ' inserted. The markers become y and x after the loop.
                Condition = RegReplace(Condition, "\b" & Vars0(k) & "\b", "#(" & a1.ToString() & ")")
                Minf = RegReplace(Minf, "\b" & Vars0(k) & "\b", "#(" & a1.ToString() & ")")
            Else
                Var = Var & "x0(" & a2.ToString() & ")=" & v0(k).ToString() & vbCrLf
                Var = Var & "x_Max(" & a2.ToString() & ")=" & Vmax(k).ToString() & vbCrLf
                Var = Var & "x_Min(" & a2.ToString() & ")=" & Vmin(k).ToString() & vbCrLf
                Condition = RegReplace(Condition, "\b" & Vars0(k) & "\b", "&(" & a2.ToString() & ")")
                Minf = RegReplace(Minf, "\b" & Vars0(k) & "\b", "&(" & a2.ToString() & ")")
            End If
        Next
        SZ = Var
        Minf = Minf.Replace("#", "y").Replace("&", "x")
        Condition = Condition.Replace("#", "y").Replace("&", "x")
        SF = ""
        ' Non-strict and strict comparisons are folded into a single ">" or "<". Each is then
        ' handled as a >= or <= penalty constraint.
        Condition = Condition.Replace(">=", ">").Replace("=>", ">").Replace("<=", "<").Replace("=<", "<")
        Condition = Condition.Replace("≥", ">").Replace(">>", ">").Replace("≤", "<").Replace("<<", "<")
        conditions = Condition.Split(",")
        n = conditions.Length - 1
        For k = 0 To n
            ' A ">" is searched for first, then "<", then "=". A constraint is classified by the
            ' first of these operators it contains.
            j = conditions(k).IndexOf(">")
            If j = -1 Then
                GoTo lb3
            Else
                ' An operator at the start or end leaves one side empty, which is rejected.
                If j + 1 = conditions(k).Length Or j = 0 Then
                    DispContant("第2个参数表达式有误")
                    Exit Sub
                Else
                    ' Mid is 1-based. For "a+b>3", j = 3, so Var = "a+b" and Condition = "3".
                    Var = Mid(conditions(k), 1, j)
                    Condition = Mid(conditions(k), j + 2, conditions(k).Length - j - 1)
                End If
            End If
lb2:
            ' This builds z = left-(right), which is negative only when left >= right is violated.
            ' In that case the script adds z^2 to f0. For "a+b>3" this gives z=a+b-(3).
            Var = "z=" & Var & "-(" & Condition & ")"
lb1:        Var = Run_Function.GetShortFunctionExpress(Var)
            SF = SF & Var & vbCrLf & "If z<0" & vbCrLf & "f0+=z^2" & vbCrLf & "End If" & vbCrLf
            GoTo lb4

lb3:
            j = conditions(k).IndexOf("<")
            If j <> -1 Then
                If j + 1 = conditions(k).Length Or j = 0 Then
                    DispContant("第2个参数表达式有误")
                    Exit Sub
                Else
                    ' For "<" the sides are swapped before jumping to lb2, so z = right-(left) and
                    ' a violation again shows up as z < 0.
                    Condition = Mid(conditions(k), 1, j)
                    Var = Mid(conditions(k), j + 2, conditions(k).Length - j - 1)
                End If
                GoTo lb2
            Else
                j = conditions(k).IndexOf("=")
                If j <> -1 Then
                    Var = Mid(conditions(k), 1, j)
                    Condition = Mid(conditions(k), j + 2, conditions(k).Length - j - 1)
                    Var = "z=" & Var & "-(" & Condition & ")"
                    Var = Run_Function.GetShortFunctionExpress(Var)
                    ' An equality constraint adds z^2 with no sign test, so any deviation from
                    ' equality is penalised.
                    SF = SF & Var & vbCrLf & "f0+=z^2" & vbCrLf
                Else
                    ' A bare expression with no operator is treated as expr >= 0.
                    Var = "z=" & conditions(k)
                    GoTo lb1
                End If
            End If
lb4:
        Next

        '-----------------------------------------------------------------------
        s = My.Computer.FileSystem.ReadAllText(s, System.Text.Encoding.UTF8)
        s = RegReplace(s, "@K", v.ToString())
        s = RegReplace(s, "@Ny", a1.ToString)
        s = RegReplace(s, "@Nx", a2.ToString)
        s = RegReplace(s, "@NB", nbird.ToString)
        s = RegReplace(s, "@LS", LoopSum.ToString)
        s = RegReplace(s, "@Z", SZ)
        s = RegReplace(s, "@F1", Minf)
        s = RegReplace(s, "@F2", SF)

        SF = RunCode(s, False)
        ' An empty result from RunCode is taken as a failure of the run.
        If SF = "" Then
            DispContant("请检查输入参数是否有误")
        Else
            ' The output is split at ";". In its first part, field 1 goes to Names(0) and field 0
            ' to Names(2). The second part holds the variable values.
            conditions = SF.Split(";")
            Vars0 = conditions(0).Split(",")
            k = MathIndex(Names(0))
            Math1(k).m = 1
            Math1(k).K1(0, 0) = CDbl(Vars0(1))
            显示矩阵(Math1(k).K1, 1, k)
            If Names.Length > 1 Then
                Vars0 = conditions(1).Split(",")
                ' n is recomputed from v0 because the constraint loop reused it for the constraint
                ' count.
                n = v0.Length - 1
                '-------------------------------------------------------------
                k = MathIndex(Names(1))
                Math1(k).m = 1
                ReDim Math1(k).K1(0, n)
                a1 = 0
                c = 0
                ' In the value list the a2 continuous values come first, followed by the integer
                ' ones. The values are placed back in the order of the original variable list, and
                ' integer ones are converted with CInt.
                For m = 0 To n
                    If MaxM(m) Then
                        Math1(k).K1(0, m) = CInt(Vars0(c + a2))
                        c = c + 1
                    Else
                        Math1(k).K1(0, m) = CDbl(Vars0(a1))
                        a1 = a1 + 1
                    End If
                Next
                显示矩阵(Math1(k).K1, 1, k)
                If Names.Length > 2 Then
                    Vars0 = conditions(0).Split(",")
                    k = MathIndex(Names(2))
                    Math1(k).m = 1
                    Math1(k).K1(0, 0) = CDbl(Vars0(0))
                    显示矩阵(Math1(k).K1, 1, k)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the rows of matrix a whose value in the 1-based column ColN satisfies the comparison
    ''' with values. The result is stored under Names(0) with the row order unchanged.
    ''' </summary>
    Private Sub FindInCol(ByVal a As String, ByVal ColN As String, ByVal condition As String, ByVal values As String)
        '例如:x=FindInCol(Z,2,=,2)
        '将矩阵第2列的值=2筛选出来
        'x=FindInCol(Z,2,>=,2)

        Dim Vm1 As Integer = GetMathIndex(a)
        If Vm1 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
        Else

            Dim M1 As Matrix = Math1(Vm1)

            '--------------------------------------
            ColN = GetSymMatrix(ColN)
            Dim n1, n2, t1, k As Integer
            Dim tp1 As Short
            Dim v1 As Double

            Try
                t1 = CInt(ColN)
                ' t1 * m exceeds the element count exactly when t1 is larger than the number of
                ' columns. For a 3x2 matrix, column 3 gives 9 > 6 and is rejected.
                If t1 < 1 Or t1 * M1.m > M1.K1.Length Then
                    DispContant("第2个参数索引超出范围")
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("第2个参数有误")
                Exit Sub
            End Try
            '---------------------------------------
            k = GetSymIndex(condition)
            If k <> -1 Then
                condition = SymsMath(1, k)
            End If
            ' The operator text, which may also come from a symbol, is coded as 0 for =, ±1 for
            ' strict > or <, and ±2 for >= or <=. ">>", "<<", "≥" and "≤" are accepted as the
            ' non-strict forms.
            If condition = "=" Then
                tp1 = 0   '=
            ElseIf condition = ">" Then
                tp1 = 1   '>
            ElseIf condition = ">=" Or condition = "=>" Or condition = ">>" Or condition = "≥" Then
                tp1 = 2   '>=
            ElseIf condition = "<" Then
                tp1 = -1   '<
            ElseIf condition = "<=" Or condition = "=<" Or condition = "<<" Or condition = "≤" Then
                tp1 = -2   '<=
            Else
                DispContant("第3个参数有误")
                Exit Sub
            End If
            '-----------------------------------------------------------
            values = GetSymMatrix(values)
            Try
                v1 = CDbl(values)
            Catch ex As Exception
                DispContant("第4个参数有误")
                Exit Sub
            End Try
            '-----------------------------------------------------------
            n1 = M1.m - 1
            n2 = M1.K1.Length \ M1.m - 1
            t1 = t1 - 1
            Dim M2() As Boolean
            ReDim M2(n1)
            Dim TT As Integer = 0
            ' This first pass only marks the matching rows in M2 and counts them in TT, so the
            ' result array can be sized exactly.
            If tp1 = 0 Then
                For k = 0 To n1
                    If M1.K1(k, t1) = v1 Then
                        M2(k) = True
                        TT = TT + 1
                    End If
                Next
            ElseIf tp1 = 1 Then
                For k = 0 To n1
                    If M1.K1(k, t1) > v1 Then
                        M2(k) = True
                        TT = TT + 1
                    End If
                Next
            ElseIf tp1 = 2 Then
                For k = 0 To n1
                    If M1.K1(k, t1) >= v1 Then
                        M2(k) = True
                        TT = TT + 1
                    End If
                Next
            ElseIf tp1 = -1 Then
                For k = 0 To n1
                    If M1.K1(k, t1) < v1 Then
                        M2(k) = True
                        TT = TT + 1
                    End If
                Next
            ElseIf tp1 = -2 Then
                For k = 0 To n1
                    If M1.K1(k, t1) <= v1 Then
                        M2(k) = True
                        TT = TT + 1
                    End If
                Next
            End If

            '---------------------------------------------------------
            If TT = 0 Then
                DispContant("没有找到符合条件的数据")
                Exit Sub
            Else
                TT = TT - 1
                Dim ar(TT, n2) As Double

                TT = 0
                ' The marked rows are copied in their original order. For [[1,2],[3,2],[5,7]] with
                ' column 2 "=" 2, the result is [[1,2],[3,2]] and m = 2.
                For n1 = 0 To M1.m - 1
                    If M2(n1) Then
                        For i As Integer = 0 To n2
                            ar(TT, i) = M1.K1(n1, i)
                        Next
                        TT = TT + 1
                    End If
                Next
                Vm1 = MathIndex(Names(0))
                Math1(Vm1).m = TT
                Math1(Vm1).K1 = ar
                显示矩阵(ar, TT, Vm1)

            End If

        End If
    End Sub

End Class
