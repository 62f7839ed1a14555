' Extends the FormNumber form with commands that take scalar literals or named matrices from the
' shared Math1 store, compute on them and write the result back under a name the caller gives.
' GetMathIndex returns -1 for an unknown name, and the text is then parsed as a number. Matrices
' are read with GetK with their row count taken from m, and results are written through MathIndex,
' m and SetK, then shown by 显示矩阵. Beta applies one of eleven distribution or special-function
' formulas element by element, CoorTransf rotates coordinate matrices, and GeometryLine intersects
' two 3D lines, measures their angle or finds their distance. Each problem reported through
' DispContant ends the command before anything is stored.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resolves a and b as scalars and x_ as a scalar or named matrix, replaces every element with
    ''' the function chosen by IsType_ (1 to 11), and stores the matrix under name_. Any other
    ''' IsType_ stores the input values unchanged.
    ''' </summary>
    Private Sub Beta(ByVal a_ As String, ByVal b_ As String, ByVal x_ As String, ByVal name_ As String, ByVal IsType_ As Integer)
        Dim a, b As Double '第一个参数,第二个参数
        Dim N, m As Integer
        Dim blErr As Boolean
        Dim k As Double
        Dim dblX As Double
        Dim z(0, 0) As Double '矩阵参数
        Dim MR, MC, MC_ As Integer '矩阵的行、列数和索引值
        ' Both parameters pass through GetSymMatrix before CDbl; text that CDbl cannot parse ends
        ' the command with a message and nothing is stored.
        a_ = GetSymMatrix(a_)
        Try
            a = CDbl(a_)
        Catch ex As Exception
            DispContant("错误的数字变量:" & a_)
            Exit Sub
        End Try
        b_ = GetSymMatrix(b_)
        Try
            b = CDbl(b_)
        Catch ex As Exception
            DispContant("错误的数字变量:" & b_)
            Exit Sub
        End Try
        ' A name unknown to GetMathIndex is parsed as a literal; z then stays 1x1 and MR and MC
        ' keep their default 0, so every loop below runs once.
        N = GetMathIndex(x_)
        If N = -1 Then
            Try
                z(0, 0) = CDbl(x_)
            Catch ex As Exception
                DispContant("无法识别的数字或者矩阵变量:" & x_)
                Exit Sub
            End Try
        Else
            MR = Math1(N).m
            Math1(N).GetK(z)
            ' MR and MC become the last row and column index, not counts: a 2x3 matrix has Length
            ' 6 and m 2, giving MC = 6 \ 2 - 1 = 2 and MR = 1.
            MC = z.Length \ MR - 1
            MR = MR - 1
        End If
        ' Each branch overwrites z in place; since storing happens only after the branches, an
        ' Exit Sub inside a loop discards the elements already converted.
        If IsType_ = 1 Then
            '求Euler积分
            If (a < 0) Or (b < 0) Then '关于参数的检查
                DispContant("前2个参数的值不能小于0")
                Exit Sub
            End If
            For N = 0 To MR
                For m = 0 To MC
                    ' A blErr of False from Beta2 is treated as failure and stops the whole
                    ' command.
                    k = Run_Function.Beta2(a, b, z(N, m), blErr)
                    If blErr = False Then
                        DispContant("执行命令beta(" & a.ToString & "," & b.ToString & "," & z(N, m).ToString & ")出错")
                        Exit Sub
                    End If
                    z(N, m) = k
                Next
            Next
        ElseIf IsType_ = 2 Then
            '求不完全Euler积分
            If (a < 0) Or (b < 0) Or (a > 341) Or (b > 341) Or (a + b > 341) Then '关于参数的检查
                DispContant("前2个参数的值不能小于0,且不能大于340")
                Exit Sub
            End If
            ' Parameters are rounded and halved, and each x maps to x/(x + b/a), which equals
            ' a·x/(a·x + b) for the rounded inputs. Example: a=4, b=6 give halves 2 and 3, k=1.5,
            ' and x=3 maps to 3/4.5 ≈ 0.667.
            a = CInt(a) / 2
            b = CInt(b) / 2
            k = b / a
            For N = 0 To MR
                For m = 0 To MC
                    z(N, m) = Run_Function.Beta2(a, b, z(N, m) / (z(N, m) + k), True)
                Next
            Next
        ElseIf IsType_ = 3 Then
            '求logistic概率密度分布
            If b <= 0 Then
                DispContant("尺度参数必须大于0:" & b_)
                Exit Sub
            End If
            For N = 0 To MR
                For m = 0 To MC
                    ' x is shifted by a and scaled by b, then half the exponential of minus its
                    ' distance gives a value in (0,1) that is 0.5 at x = a and rises with x.
                    ' Example: a=0, b=1, x=1 gives 1 - e^-1/2 ≈ 0.816.
                    z(N, m) = z(N, m) - a
                    If z(N, m) < 0 Then
                        z(N, m) = z(N, m) / b
                        z(N, m) = Math.Exp(z(N, m)) / 2
                    Else
                        z(N, m) = z(N, m) / b
                        z(N, m) = Math.Exp(-z(N, m)) / 2
                        z(N, m) = 1 - z(N, m)
                    End If
                Next
            Next
        ElseIf IsType_ = 4 Then
            '求正态分布概率密度
            For N = 0 To MR
                For m = 0 To MC
                    ' Beyond ±7.6 the result is fixed at 1 or 0, and near zero at 0.5, so Gamma is
                    ' only called for moderate non-zero inputs.
                    If z(N, m) > 7.6 Then
                        z(N, m) = 1
                    ElseIf z(N, m) < -7.6 Then
                        z(N, m) = 0
                    ElseIf Math.Abs(z(N, m)) < 0.0001 Then
                        z(N, m) = 0.5
                    Else
                        ' The input is saved because z(N, m) is overwritten with x²/2 before its
                        ' sign decides which side of 0.5 the result falls on.
                        dblX = z(N, m)
                        z(N, m) = (z(N, m) * z(N, m)) / 2
                        k = Run_Function.Gamma(0.5, z(N, m), blErr)
                        If blErr = False Then
                            DispContant("执行函数Gamma(0.5," & z(N, m).ToString & ")出错")
                            Exit Sub
                        End If
                        ' Halving the value and adding it to or subtracting it from 0.5 follows
                        ' Φ(x) = 0.5 ± P(1/2, x²/2)/2 with P the regularized lower incomplete
                        ' gamma; for x = 1 that is 0.5 + 0.6827/2 ≈ 0.841.
                        k = k / 2
                        If dblX >= 0 Then
                            z(N, m) = k + 0.5
                        Else
                            z(N, m) = 0.5 - k
                        End If
                    End If
                Next
            Next
        ElseIf IsType_ = 5 Then
            '求正态分布的分位数
            For N = 0 To MR
                For m = 0 To MC
                    ' Unlike the chi-square branch, one p outside [0,1] aborts the whole command.
                    If z(N, m) < 0 Or z(N, m) > 1 Then
                        DispContant("概率p值必须在[0,1]之间,而数据" & z(N, m).ToString & "超出了范围")
                        Exit Sub
                    Else
                        z(N, m) = Run_Function.NorDisp(z(N, m))
                    End If
                Next
            Next
        ElseIf IsType_ = 6 Then
            '求卡方分布的分位数
            a = CInt(a)
            ' CInt rounds half to even, so 2.5 degrees of freedom becomes 2; anything that rounds
            ' below 1 is rejected.
            If a < 1 Then
                DispContant("第二个参数(自由度)必须大于0:" & a_)
                Exit Sub
            End If
            For N = 0 To MR
                For m = 0 To MC
                    If z(N, m) < 0 Or z(N, m) > 1 Then
                        ' Out-of-range probabilities are marked -1 instead of aborting, so the
                        ' remaining elements are still computed.
                        z(N, m) = -1
                    Else
                        z(N, m) = Run_Function.X2disp(z(N, m), a)
                    End If
                Next
            Next
        ElseIf IsType_ = 7 Then
            '求T分布的分位数
            a = CInt(a)
            If a < 1 Then
                DispContant("第二个参数(自由度)必须大于0:" & a_)
                Exit Sub
            End If
            For N = 0 To MR
                For m = 0 To MC
                    If z(N, m) < 0 Or z(N, m) > 1 Then
                        DispContant("概率p值必须在[0,1]之间,而数据" & z(N, m).ToString & "超出了范围")
                        Exit Sub
                    End If
                    z(N, m) = Run_Function.Tdisp(z(N, m), a)
                Next
            Next
        ElseIf IsType_ = 8 Then
            '求F分布的分位数
            a = CInt(a)
            If a < 1 Then
                DispContant("第二个参数(自由度)必须大于0:" & a_)
                Exit Sub
            End If
            b = CInt(b)
            If b < 1 Then
                DispContant("第三个参数(自由度)必须大于0:" & b_)
                Exit Sub
            End If
            For N = 0 To MR
                For m = 0 To MC
                    If z(N, m) < 0 Or z(N, m) > 1 Then
                        DispContant("概率p值必须在[0,1]之间,而数据" & z(N, m).ToString & "超出了范围")
                        Exit Sub
                    End If
                    z(N, m) = Run_Function.FdisP(z(N, m), a, b)
                Next
            Next
        ElseIf IsType_ = 9 Then
            '求r分布的密度
            For N = 0 To MR
                For m = 0 To MC
                    ' No parameter or range checks are made here; the values go straight to
                    ' BetaDis3.
                    z(N, m) = Run_Function.BetaDis3(z(N, m), a, b)
                Next
            Next
        ElseIf IsType_ = 10 Then
            '求二项分布值
            a = CInt(a)
            ' a is the trial count, rounded to an integer, and b the success probability; Binomial
            ' takes the element first, then b, then a.
            If a < 1 Then
                DispContant("第二个参数必须是大于0的正整数")
                Exit Sub
            End If
            If b < 0 Or b > 1 Then
                DispContant("第三个参数必须介于0与1之间")
                Exit Sub
            End If
            For N = 0 To MR '求组合数
                For m = 0 To MC
                    z(N, m) = Run_Function.Binomial(z(N, m), b, a)
                Next
            Next
        ElseIf IsType_ = 11 Then
            '求反Beta函数值
            If a < 0 Then
                DispContant("第二个参数必须是大于0的正整数")
                Exit Sub
            End If
            If b < 0 Then
                DispContant("第三个参数必须是大于0的正整数")
                Exit Sub
            End If
            For N = 0 To MR
                For m = 0 To MC
                    z(N, m) = Run_Function.InverseBeta(a, b, z(N, m))
                    ' A zero result from InverseBeta is treated as a failed computation.
                    If z(N, m) = 0 Then
                        DispContant("当中计算有误")
                        Exit Sub
                    End If
                Next
            Next
        End If
        '显示结果
        MR = MR + 1
        ' MR has just gone back from last index to row count so it can be stored as m; MathIndex
        ' supplies the slot for name_.
        MC_ = MathIndex(name_)
        Math1(MC_).m = MR
        Math1(MC_).SetK(z)
        显示矩阵(z, MR, MC_)
    End Sub

    ''' <summary>
    ''' Repeats the digit sum until one character remains: "987" sums to 24, then to 6. An empty
    ''' string comes back as is, a single character comes back unparsed, and a non-digit among
    ''' several characters makes CInt throw, giving "".
    ''' </summary>
    Function NumberRoot(ByVal str As String) As String
        '返回数字的各个数位之和
        Dim i As Integer
        Dim m As Integer
        i = str.Length
        m = 0
        Try
            ' The inner loop reads characters right to left with 1-based Mid; the outer loop
            ' restarts on the new sum while it still has more than one digit.
            Do While i > 1
                Do While i > 0
                    m = m + CInt(Mid(str, i, 1))
                    i = i - 1
                Loop
                str = m.ToString
                i = str.Length
                m = 0
            Loop
            Return str
        Catch
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Builds a digit string of exactly i characters by appending non-negative Random.Next values
    ''' and truncating; i below 1 gives an empty string.
    ''' </summary>
    Private Function BgRand(ByVal i As Integer) As String
        '随机产生位数为i的随机数
        Dim a As System.Random
        Dim N As Integer
        If i < 1 Then Return ""
        ' Seeding with the tick count means calls within the same tick produce the same digits.
        a = New System.Random(My.Computer.Clock.TickCount)
        N = i '随机数总的位数
        BgRand = ""
        i = 0
        Do While i < N
            BgRand = BgRand & a.Next.ToString
            i = BgRand.Length
        Loop
        ' Example: for i = 12, if the first two values had 10 and 9 digits, the loop stops at 19
        ' characters and Mid keeps the first 12.
        BgRand = Mid(BgRand, 1, N)
    End Function

    ''' <summary>
    ''' Rotates up to three coordinate matrices (x, y, z as names or literals) by angles in degrees
    ''' in the xy, zx and yz planes and stores each supplied axis under name_ followed by x, y or z.
    ''' </summary>
    Private Sub CoorTransf(ByVal x As String, ByVal y As String, ByVal z As String, ByVal xy As String, ByVal yz As String, ByVal zx As String, ByVal name_ As String)
        '对所指定的直角坐标进行坐标旋转,获得旋转后得坐标数列
        Dim n, m As Integer
        Dim s2 As Integer
        Dim cos1, sin1 As Double
        Dim Ma(0, 0) As Double
        Dim Mr1 As Integer
        Dim Mb(0, 0) As Double
        Dim Mr2 As Integer
        Dim Mc(0, 0) As Double
        Dim Mr3 As Integer
        Dim dblTemp As Double
        Dim c1, c2, c3 As Double
        '错误检查
        If x = "" Then
            ' At least two axes are required: without x both y and z are needed, with x at least
            ' one of y and z.
            If y = "" Or z = "" Then
                DispContant("缺少坐标数据")
                Exit Sub
            End If
        Else
            If y = "" And z = "" Then
                DispContant("缺少坐标数据")
                Exit Sub
            End If
        End If
        ' An empty angle means 0; a non-empty angle that CDbl rejects stops the command.
        Try
            c1 = CDbl(xy)
        Catch ex As Exception
            If xy <> "" Then
                DispContant("无法识别的变量:" & xy)
                Exit Sub
            Else
                c1 = 0
            End If
        End Try
        Try
            c2 = CDbl(yz)
        Catch ex As Exception
            If yz <> "" Then
                DispContant("无法识别的变量:" & yz)
                Exit Sub
            Else
                c2 = 0
            End If
        End Try
        Try
            c3 = CDbl(zx)
        Catch ex As Exception
            If zx <> "" Then
                DispContant("无法识别的变量:" & zx)
                Exit Sub
            Else
                c3 = 0
            End If
        End Try
        '获得x,y,z坐标
        If x <> "" Then
            n = GetMathIndex(x)
            If n = -1 Then
                Try
                    Ma(0, 0) = CDbl(x)
                Catch ex As Exception
                    DispContant("无法识别的变量:" & x)
                    Exit Sub
                End Try
                ' Mr1, Mr2 and Mr3 also act as presence flags: they stay 0 for an omitted axis,
                ' which skips its rotations and its storage.
                Mr1 = 1
            Else
                Mr1 = Math1(n).m
                Math1(n).GetK(Ma)
            End If
        End If
        If y <> "" Then
            n = GetMathIndex(y)
            If n = -1 Then
                Try
                    Mb(0, 0) = CDbl(y)
                Catch ex As Exception
                    DispContant("无法识别的变量:" & y)
                    Exit Sub
                End Try
                Mr2 = 1
            Else
                Mr2 = Math1(n).m
                Math1(n).GetK(Mb)
            End If
        End If
        If z <> "" Then
            n = GetMathIndex(z)
            If n = -1 Then
                Try
                    Mc(0, 0) = CDbl(z)
                Catch ex As Exception
                    DispContant("无法识别的变量:" & z)
                    Exit Sub
                End Try
                Mr3 = 1
            Else
                Mr3 = Math1(n).m
                Math1(n).GetK(Mc)
            End If
        End If
        '将angle变成弧度
        c2 = c2 * Math.PI / 180
        ' Angle pairing: c1 turns x with y, c3 turns z with x, c2 turns y with z.
        c1 = c1 * Math.PI / 180
        c3 = c3 * Math.PI / 180
        '进行坐标旋转
        If Mr1 > 0 Then
            ' Rotations run in the order xy, zx, yz, each on coordinates already changed by the
            ' previous one; plane rotations do not commute, so reordering them changes the result.
            If Mr2 > 0 Then
                If (Mr2 <> Mr1) Or (Ma.Length <> Mb.Length) Then
                    DispContant("x,y坐标矩阵维数不对应:" & x & "、" & y)
                    Exit Sub
                End If
                sin1 = Math.Sin(c1)
                cos1 = Math.Cos(c1)
                s2 = Ma.Length \ Mr1 - 1
                For n = 0 To Mr1 - 1
                    For m = 0 To s2
                        ' dblTemp holds the new x so the old x is still available for y. Example:
                        ' 90° turns (x, y) = (1, 0) into (0, -1).
                        dblTemp = cos1 * Ma(n, m) + sin1 * Mb(n, m)
                        Mb(n, m) = cos1 * Mb(n, m) - sin1 * Ma(n, m)
                        Ma(n, m) = dblTemp
                    Next
                Next
            End If
            If Mr3 > 0 Then
                If (Mr3 <> Mr1) Or (Ma.Length <> Mc.Length) Then
                    DispContant("x,z坐标矩阵维数不对应:" & x & "、" & z)
                    Exit Sub
                End If
                sin1 = Math.Sin(c3)
                cos1 = Math.Cos(c3)
                s2 = Ma.Length \ Mr1 - 1
                For n = 0 To Mr1 - 1
                    For m = 0 To s2
                        ' Same pattern in the zx plane: z' = cos·z + sin·x and x' = cos·x - sin·z.
                        dblTemp = cos1 * Mc(n, m) + sin1 * Ma(n, m)
                        Ma(n, m) = cos1 * Ma(n, m) - sin1 * Mc(n, m)
                        Mc(n, m) = dblTemp
                    Next
                Next
            End If
        End If
        ' The yz rotation does not involve x, so it runs even when x was omitted.
        If Mr2 > 0 And Mr3 > 0 Then
            If (Mb.Length <> Mc.Length) Or (Mr2 <> Mr3) Then
                DispContant("y,z坐标矩阵维数不对应:" & y & "、" & z)
                Exit Sub
            End If
            sin1 = Math.Sin(c2)
            cos1 = Math.Cos(c2)
            s2 = Mb.Length \ Mr2 - 1
            For n = 0 To Mr2 - 1
                For m = 0 To s2
                    dblTemp = cos1 * Mb(n, m) + sin1 * Mc(n, m)
                    Mc(n, m) = cos1 * Mc(n, m) - sin1 * Mb(n, m)
                    Mb(n, m) = dblTemp
                Next
            Next
        End If
        '显示结果
        If Mr1 > 0 Then
            ' Only supplied axes are stored, each under name_ with x, y or z appended.
            n = MathIndex(name_ & "x")
            Math1(n).m = Mr1
            Math1(n).SetK(Ma)
            显示矩阵(Ma, Mr1, n)
        End If
        If Mr2 > 0 Then
            n = MathIndex(name_ & "y")
            Math1(n).m = Mr2
            Math1(n).SetK(Mb)
            显示矩阵(Mb, Mr2, n)
        End If
        If Mr3 > 0 Then
            n = MathIndex(name_ & "z")
            Math1(n).m = Mr3
            Math1(n).SetK(Mc)
            显示矩阵(Mc, Mr3, n)
        End If
    End Sub

    ''' <summary>
    ''' Shows the character count of the current selection in RichTextBox_math1 in a message box.
    ''' </summary>
    Private Sub ToolStripMenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        MessageBox.Show(RichTextBox_math1.SelectionLength.ToString, "选区文本长度", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    'IsType:1'求2直线的交点坐标
    'IsType:2'求2直线的夹角
    'IsType:3'求2直线的距离
    'Name:保留结果的矩阵名称
    Private Sub GeometryLine(ByVal par1 As String, ByVal par2 As String, ByVal par3 As String, ByVal par4 As String, ByVal IsType As Integer, ByVal name_ As String)
        Dim n As Integer
        Dim XY1(0, 0) As Double
        Dim XY2(0, 0) As Double
        Dim XY3(0, 0) As Double
        Dim XY(0, 0) As Double
        Dim R As Double(,)
        Dim P As Double(,)
        Dim S As Double
        Dim H1 As Double()

        ' Validation is a nested chain; a failure puts the offending name in par1 and jumps to
        ' error1, and a par1 that is not a 1x3 matrix falls through to error1 under its own name.
        n = GetMathIndex(par1)
        If n <> -1 Then
            Math1(n).GetK(XY1)
            If XY1.Length = 3 And Math1(n).m = 1 Then
                n = GetMathIndex(par2)
                If n = -1 Then
                    par1 = par2
                    GoTo error1
                Else
                    Math1(n).GetK(XY2)
                    If XY2.Length = 3 And Math1(n).m = 1 Then
                        If par3 IsNot Nothing Then
                            n = GetMathIndex(par3)
                            If n = -1 Then
                                par1 = par3
                                GoTo error1
                            End If
                            Math1(n).GetK(XY3)
                            If XY3.Length = 3 And Math1(n).m = 1 Then
                                If par4 IsNot Nothing Then
                                    n = GetMathIndex(par4)
                                    If n = -1 Then
                                        par1 = par4
                                        GoTo error1
                                    End If
                                    Math1(n).GetK(XY)
                                    If XY.Length = 3 And Math1(n).m = 1 Then
                                    Else
                                        par1 = par4
                                        GoTo error1
                                    End If
                                Else
                                    ReDim XY(0, 2)
                                End If
                            Else
                                par1 = par3
                                GoTo error1
                            End If
                        Else
                            ' Without par3, XY2 and XY become the origin and par2's point moves to
                            ' XY3, so both lines pass through the origin.
                            ReDim XY(0, 2)
                            XY2(0, 0) = 0
                            XY2(0, 1) = 0
                            XY2(0, 2) = 0
                            ' n still indexes par2 here, so XY3 receives par2's point.
                            Math1(n).GetK(XY3)
                        End If
                        If IsType = 1 Then
                            '求2直线的交点
                            '求出两个直线的方向数
                            For n = 0 To 2
                                XY3(0, n) = XY3(0, n) - XY(0, n)
                                XY1(0, n) = XY1(0, n) - XY2(0, n)
                            Next
                            ' P's columns are d1, -d2 and XY2 - XY. Rank 3 means the lines are
                            ' skew and rank 1 that they coincide; rank 2 covers both intersecting
                            ' and parallel distinct lines, which are separated below.
                            ReDim P(2, 2)
                            For n = 0 To 2
                                P(n, 0) = XY1(0, n)
                                P(n, 1) = -XY3(0, n)
                                P(n, 2) = XY2(0, n) - XY(0, n)
                            Next
                            '求P的rank
                            n = Run_Function.Math_Matrix_Rank(P, 10)
                            '分析类型
                            If n = 3 Then
                                '3个矩阵都是线性无关
                                par1 = "2直线没有交点"
                                GoTo error2
                            ElseIf n = 1 Then
                                '3个矩阵都是线性相关
                                par1 = "2直线已经重合"
                                GoTo error2
                            End If
                            '求广义逆A+
                            ReDim XY1(2, 0)
                            ' The system [d1, -d2]·(t, s) = XY - XY2 expresses XY2 + t·d1 = XY +
                            ' s·d2.
                            ReDim XY2(2, 1)
                            For n = 0 To 2
                                XY2(n, 0) = P(n, 0)
                                XY2(n, 1) = P(n, 1)
                                XY1(n, 0) = -P(n, 2)
                            Next
                            ' Parallel but distinct lines also give rank 2 above; their two direction
                            ' columns have rank 1.
                            If Run_Function.Math_Matrix_Rank(XY2, 10) = 1 Then
                                par1 = "2直线没有交点"
                                GoTo error2
                            End If
                            Run_Function.Math_Matrix_Pinv(XY2, P)
                            Run_Function.Math_Matrix_Mul(P, XY1, 3, XY2)
                            ReDim XY1(0, 2)
                            For n = 0 To 2
                                XY1(0, n) = XY(0, n) + XY3(0, n) * XY2(1, 0)
                            Next
                        ElseIf IsType = 2 Then
                            '求2条直线的夹角:直线1=XY1t+XY2,直线2:XY3t+XY(a*n=|a||n|cos(a,n))
                            '先求2条直线的方向数
                            For n = 0 To 2
                                ' Directions are formed first; XY then collects the products of
                                ' their elements and XY1 and XY3 their squares, summed below into
                                ' element 0.
                                XY3(0, n) = XY3(0, n) - XY(0, n)
                                XY1(0, n) = XY1(0, n) - XY2(0, n)
                                XY(0, n) = XY3(0, n) * XY1(0, n)
                                XY1(0, n) = XY1(0, n) * XY1(0, n)
                                XY3(0, n) = XY3(0, n) * XY3(0, n)
                            Next
                            XY1(0, 0) = XY1(0, 0) + (XY1(0, 1) + XY1(0, 2))
                            XY3(0, 0) = XY3(0, 0) + (XY3(0, 1) + XY3(0, 2))
                            XY(0, 0) = XY(0, 0) + (XY(0, 1) + XY(0, 2))
                            If XY1(0, 0) = 0 Or XY3(0, 0) = 0 Then
                                par1 = "提供的直线数据有问题.因为在夹角的运算中产生了0向量"
                                GoTo error2
                            End If
                            ' Using the absolute dot product keeps the angle in [0, π/2]. Example:
                            ' d1=(1,0,0), d2=(1,1,0) give cos = 1/√2 and about 0.785 radians.
                            XY2(0, 0) = (Math.Abs(XY(0, 0)) / ((Math.Sqrt(XY1(0, 0)) * Math.Sqrt(XY3(0, 0)))))
                            ReDim XY1(0, 0)
                            XY1(0, 0) = Math.Acos(XY2(0, 0))
                        ElseIf IsType = 3 Then
                            '求2直线的方向数
                            For n = 0 To 2
                                ' From here XY1 holds a = d1 and XY3 holds b = d2.
                                XY3(0, n) = XY3(0, n) - XY(0, n)
                                XY1(0, n) = XY1(0, n) - XY2(0, n)
                            Next
                            '求出2直线方向数不为0
                            If XY3(0, 0) = 0 And XY3(0, 1) = 0 And XY3(0, 2) = 0 Then
                                par1 = "提供的直线坐标数据有误."
                                GoTo error2
                            End If
                            If XY1(0, 0) = 0 And XY1(0, 1) = 0 And XY1(0, 2) = 0 Then
                                par1 = "提供的直线坐标数据有误."
                                GoTo error2
                            End If
                            ' R holds the two normal equations R(i,0)·t + R(i,1)·s + R(i,2) = 0
                            ' for minimizing |XY2 + t·a - XY - s·b|², row 0 from the derivative by
                            ' t and row 1 from the derivative by s.
                            ReDim R(1, 2)
                            For n = 0 To 2
                                'a^2
                                R(0, 0) = R(0, 0) - XY1(0, n) * XY1(0, n)
                                'a*b
                                R(0, 1) = R(0, 1) + XY1(0, n) * XY3(0, n)
                                R(0, 2) = R(0, 2) + XY1(0, n) * (XY(0, n) - XY2(0, n))
                                'a*b
                                R(1, 0) = R(1, 0) - XY3(0, n) * XY1(0, n)
                                'b2
                                R(1, 1) = R(1, 1) + XY3(0, n) * XY3(0, n)
                                R(1, 2) = R(1, 2) + XY3(0, n) * (XY(0, n) - XY2(0, n))
                            Next n
                            ' S keeps the unscaled -a². Each row is multiplied by the other row's
                            ' t coefficient, so both t coefficients become a²·(a·b) and
                            ' subtracting the rows removes t.
                            S = R(0, 0)
                            R(0, 0) = R(0, 0) * R(1, 0)
                            R(0, 1) = R(0, 1) * R(1, 0)
                            R(0, 2) = R(0, 2) * R(1, 0)
                            R(1, 0) = R(1, 0) * S
                            R(1, 1) = R(1, 1) * S
                            R(1, 2) = R(1, 2) * S
                            ReDim H1(1)
                            ' After elimination H1(0)·s = H1(1), so s = H1(1)/H1(0). Both are zero
                            ' for parallel a and b, and the distance is then taken from a point to
                            ' a line.
                            H1(0) = R(0, 1) - R(1, 1)
                            H1(1) = R(1, 2) - R(0, 2)
                            If H1(0) = 0 And H1(1) = 0 Then
                                R(0, 0) = XY3(0, 0) * XY3(0, 0) + XY3(0, 1) * XY3(0, 1) + XY3(0, 2) * XY3(0, 2)
                                R(0, 1) = (XY(0, 0) - XY2(0, 0)) * XY3(0, 0) + (XY(0, 1) - XY2(0, 1)) * XY3(0, 1) + (XY(0, 2) - XY2(0, 2)) * XY3(0, 2)
                                If R(0, 0) <> 0 Then
                                    H1(0) = R(0, 1) / R(0, 0)
                                    R(0, 0) = 0
                                    For n = 0 To 2
                                        XY(0, n) = XY(0, n) - XY3(0, n) * H1(0)
                                        R(0, 0) = R(0, 0) + (XY2(0, n) - XY(0, n)) ^ 2
                                    Next
                                End If
                            Else
                                ' t is then recovered from the scaled row 0 once s is known.
                                If H1(0) <> 0 Then H1(1) = H1(1) / H1(0)
                                If R(0, 0) <> 0 Then
                                    H1(0) = (-R(0, 2) - R(0, 1) * H1(1)) / R(0, 0)
                                ElseIf R(1, 0) <> 0 Then
                                    H1(0) = (-R(1, 2) - R(1, 1) * H1(1)) / R(0, 0)
                                Else
                                    ' Perpendicular directions (a·b = 0) scaled both leading coefficients to
                                    ' zero, so row 0 is solved unscaled: t = a·(XY−XY2)/a², with S = -a².
                                    H1(0) = -((XY(0, 0) - XY2(0, 0)) * XY1(0, 0) + (XY(0, 1) - XY2(0, 1)) * XY1(0, 1) + (XY(0, 2) - XY2(0, 2)) * XY1(0, 2)) / S
                                End If
                                ' Both closest points are built and their squared distance summed.
                                ' Example: a=(1,0,0) through (0,0,0) and b=(1,1,0) through (0,0,2)
                                ' give s = t = 0 and a distance of 2.
                                R(0, 0) = 0
                                For n = 0 To 2
                                    XY1(0, n) = XY2(0, n) + XY1(0, n) * H1(0)
                                    XY3(0, n) = XY(0, n) + XY3(0, n) * H1(1)
                                    R(0, 0) = R(0, 0) + (XY1(0, n) - XY3(0, n)) ^ 2
                                Next n
                            End If
                            ReDim XY1(0, 0)
                            XY1(0, 0) = Math.Sqrt(R(0, 0))
                        End If
                        ' Every successful type stores a single-row matrix: a 1x3 point for type
                        ' 1, a 1x1 value for the others.
                        n = MathIndex(name_)
                        Math1(n).m = 1
                        Math1(n).SetK(XY1)
                        显示矩阵(XY1, 1, n)
                        Exit Sub
                    Else
                        par1 = par2
                    End If
                End If
            End If
        End If
' error1 puts an invalid-variable prefix before the offending name held in par1.
error1:
        par1 = "错误的变量:" & par1
' Messages set before GoTo error2 are shown as they are, without the prefix.
error2:
        DispContant(par1)
    End Sub
End Class
