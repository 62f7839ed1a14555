' Backs a form that runs numeric solvers from text arguments, and it also keeps an arrow label
' lined up with the end of a rich text box as it scrolls. Each solver procedure follows the same
' path. Arguments that name stored symbol variables (SymsMath) or matrix variables (Math1) are
' swapped for their stored content, and numeric arguments are converted and range-checked. Any bad
' value is reported through DispContant and ends the procedure. A Run_Function routine then does
' the work and returns a string, where an empty string means failure. A non-empty result is either
' written back into a matrix or symbol variable and displayed, or shown directly through
' DispError.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Private Sub RichTextBox_math1_VScroll(sender As Object, e As EventArgs) Handles RichTextBox_math1.VScroll
        ' The arrow goes to the vertical position just past the last character, plus the ArrowTop
        ' offset, so it follows the end of the text as the box scrolls.
        Label_Jiantou.Top = RichTextBox_math1.GetPositionFromCharIndex(RichTextBox_math1.TextLength).Y + ArrowTop
        ' When the end of the text scrolls above the view, the arrow is held at the top edge of
        ' RichTextBox3 instead of moving further up.
        If Label_Jiantou.Top < RichTextBox3.Top Then
            Label_Jiantou.Top = RichTextBox3.Top
        End If
    End Sub

#Region "非线性方程组的简单求解和优化求解"
    ''' <summary>
    ''' Minimises the expression f1 over the comma-separated unknowns x1 with
    ''' Run_Function.Rosenbrock. It needs an amplification factor above 1, a reduction factor in
    ''' (-1,0), a tolerance and an iteration limit, and it stores the resulting point as a row
    ''' matrix named name_.
    ''' </summary>
    Private Sub RosenbrockLimit(f1 As String, x1 As String, x01 As String, a1 As String, b1 As String, erro1 As String, loop1 As String, name_ As String)
        Dim i, WuSuo As Integer

        ' If f1 or x1 names a stored symbol variable, its stored text replaces the argument;
        ' otherwise the argument text is used as written.
        i = GetSymIndex(x1)
        If i > -1 Then x1 = SymsMath(1, i)
        i = GetSymIndex(f1)
        If i > -1 Then f1 = SymsMath(1, i)

        ' Spaces are stripped so "x, y" splits into "x" and "y"; WuSuo is the index of the last
        ' unknown.
        x1 = x1.Replace(" ", "") : Dim x_syms() As String = x1.Split(",")
        WuSuo = x_syms.Length - 1
        Dim ji As Double
        Dim x0(WuSuo) As Double
        ' Every unknown starts at the same fixed default, and only the values supplied through x01
        ' overwrite it.
        For i = 0 To WuSuo
            x0(i) = 1.57496328
        Next
        i = GetSymIndex(x01)
        ' When the lookup fails, x01 is treated as a number for the first unknown only. If it
        ' cannot be converted, ji keeps its default of 0, so x0(0) becomes 0.
        If i = -1 Then
            Try
                ji = x01
            Catch ex As Exception
            End Try
            x0(0) = ji
        Else
            With Math1(i)
                Dim r, c1, k As Integer
                ' c1 is the last column index. The copy runs row by row and stops once every
                ' unknown has a value, so with a 2×2 matrix and three unknowns x0 gets K1(0,0),
                ' K1(0,1), K1(1,0). A smaller matrix leaves the remaining unknowns at the default.
                r = .m - 1 : c1 = .K1.Length \ (r + 1) - 1
                k = 0
                For i1 As Integer = 0 To r
                    For j1 As Integer = 0 To c1
                        x0(k) = .K1(i1, j1) : k += 1
                        If k > WuSuo Then GoTo Next1
                    Next j1
                Next i1
            End With
        End If
Next1:
        ' ji is reused for the amplification factor. Text that cannot convert raises an exception,
        ' and the catch reports it the same way as a value of 1 or less.
        Try
            ji = a1
            If ji <= 1.0 Then DispContant("第四个参数(放大因子)必须是大于1的数据") : Exit Sub
        Catch ex As Exception
            DispContant("第四个参数(放大因子)必须是大于1的数据") : Exit Sub
        End Try
        Dim bs As Double
        Try
            bs = b1
            ' The bounds are exclusive: -0.5 is accepted, while -1 and 0 are both rejected.
            If bs <= -1 Or bs >= 0 Then
                DispContant("第五个参数(缩减因子)必须是介于(-1,0)之间的数据")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("第五个参数(缩减因子)必须是介于(-1,0)之间的数据")
            Exit Sub
        End Try
        Dim erro As Double
        Try
            erro = erro1
            If erro < 0 Then DispContant("第六个参数(误差控制参数)必须是大于0的数据") : Exit Sub
        Catch ex As Exception
            DispContant("第六个参数(缩减因子)必须是大于0的数据") : Exit Sub
        End Try
        ' A tolerance of exactly zero is replaced by 1e-8, so the solver always gets a positive
        ' stopping threshold.
        If erro = 0 Then erro = 0.00000001
        Try
            ' i is reused to hold the iteration limit passed to the solver.
            i = loop1
            If i <= 0 Then DispContant("第七个参数(最大循环次数)必须是大于0的数据") : Exit Sub
        Catch ex As Exception
            DispContant("第七个参数(最大循环次数)必须是大于0的数据") : Exit Sub
        End Try
        ' An empty return means failure. Otherwise the result is the comma-separated values of the
        ' unknowns followed by the minimum value, which is not kept.
        f1 = Run_Function.Rosenbrock(f1, x_syms, x0, ji, bs, erro, i)
        If f1 = "" Then
            DispContant("函数执行失败,请检查你的表达式是否有误!或者请更换迭代初值,因为当中出现除0的时候也是会运行失败的.") : Exit Sub
        End If
        ReDim x_syms(0)
        ' WuSuo is set to length minus 2, so the trailing minimum value is left out of the stored
        ' row.
        x_syms = f1.Split(",") : WuSuo = x_syms.Length - 2
        ' Stored as a 1×N row matrix under name_. For example, "1.5,2,0.1" becomes [1.5 2].
        Dim x_k(0, WuSuo) As Double
        For i = 0 To WuSuo
            x_k(0, i) = x_syms(i)
        Next
        ' MathIndex gives the matrix slot for name_. Setting m to 1 before SetK makes the result a
        ' single row.
        i = MathIndex(name_)
        With Math1(i)
            .m = 1 : .SetK(x_k)
            显示矩阵(x_k, 1, i)
        End With
    End Sub

#End Region
#Region "NewtonRapsonFit"
    ''' <summary>
    ''' Fits parameters b1 of the expression f1 to observations using Run_Function.NewtonRapsonFit.
    ''' The observations are the rows of matrix x01 for the variables x1 and the values in matrix
    ''' y01. Starting values come from b01, per-parameter values from d1, and the tolerance and
    ''' iteration limit from erro1 and loopn1. The result text is shown, not stored.
    ''' </summary>
    Private Sub NewtonRapsonFit(f1 As String, b1 As String, x1 As String, y01 As String, x01 As String, b01 As String,
                               d1 As String, erro1 As String, loopn1 As String, name_ As String)
        Dim x_syms(), b_syms() As String, x0(), y0() As Double, dian As Double, i As Integer = GetSymIndex(f1)
        Dim i1, yWushu, j1, xwushu As Integer
        If i > -1 Then f1 = SymsMath(1, i)
        ReDim x_syms(0), b_syms(0)
        i = GetSymIndex(x1) : If i > -1 Then x1 = SymsMath(1, i)
        ' x_syms holds the independent variable names, one per column of the observation matrix.
        x_syms = x1.Split(",")
        i = GetMathIndex(x01)
        If i = -1 Then
            DispContant("第5个参数有误,必须是矩阵变量") : Exit Sub
        End If
        Dim x02(0, 0), y02(0) As Double
        ReDim x0(0), y0(0)
        With Math1(i)
            ' The row count of x01 is the number of observations, and its column count must equal
            ' the number of variables. For example, a 5×2 matrix with "x,y" gives five points.
            xwushu = .m
            .GetK(x02)
            yWushu = x02.Length \ xwushu : If yWushu <> x_syms.Length Then DispContant("第3、5个参数不对应") : Exit Sub
        End With
        i = GetMathIndex(y01)
        If i = -1 Then
            DispContant("第4个参数有误,必须是矩阵变量") : Exit Sub
        End If
        With Math1(i)
            ' y01 must hold exactly one value per observation. A single row is read across;
            ' otherwise the values are read down the first column. xwushu becomes the last
            ' observation index.
            If .m = 1 Then
                If .K1.Length <> xwushu Then DispContant("第4、5个矩阵变量的维数不对应") : Exit Sub
                xwushu -= 1 : ReDim y02(xwushu)
                For j1 = 0 To xwushu
                    y02(j1) = .K1(0, j1)
                Next
            Else
                If .K1.Length <> xwushu Then DispContant("第4、5个矩阵变量的维数不对应") : Exit Sub
                xwushu -= 1 : ReDim y02(xwushu)
                For j1 = 0 To xwushu
                    y02(j1) = .K1(j1, 0)
                Next
            End If
        End With
        i = GetSymIndex(b1)
        If i > -1 Then b1 = SymsMath(1, i)
        ' b_syms holds the parameter names to be fitted, and x0 and y0 are sized to one slot per
        ' parameter.
        b_syms = b1.Split(",")
        i = GetMathIndex(b01)
        yWushu = b_syms.Length - 1
        ReDim x0(yWushu), y0(yWushu)
        ' Each parameter starts at a fixed default. A scalar b01 replaces only the first one, and
        ' a failed conversion silently keeps the default.
        For j1 = 0 To yWushu
            x0(j1) = 1.3459786
        Next
        If i = -1 Then
            Try
                x0(0) = b01
            Catch ex As Exception
                '忽略这个提示
            End Try
        Else
            ' The matrix is copied row by row. The exit test comes after each write, so the copy
            ' stops right after the last parameter slot is filled, and extra matrix elements are
            ' ignored.
            i1 = 0 : yWushu = (Math1(i).K1.Length \ Math1(i).m) - 1
            With Math1(i)
                For j1 = 0 To .m - 1
                    For j2 As Integer = 0 To yWushu
                        x0(i1) = .K1(j1, j2)
                        If i1 >= x0.Length - 1 Then GoTo SPl1
                        i1 += 1
                    Next
                Next
            End With
        End If
SPl1:
        i = GetMathIndex(d1)
        ' The failure message below calls these per-parameter d1 values the damping factor. A
        ' scalar d1 fills every slot, with 0 if it cannot be converted, and a matrix is copied row
        ' by row until y0 is full.
        If i = -1 Then
            Try
                dian = d1
            Catch ex As Exception
                dian = 0
            End Try
            For j1 = 0 To y0.Length - 1
                y0(j1) = dian
            Next
        Else
            yWushu = (Math1(i).K1.Length \ Math1(i).m) - 1
            i1 = 0
            For j1 = 0 To Math1(i).m - 1
                For j2 As Integer = 0 To yWushu
                    y0(i1) = Math1(i).K1(j1, j2) : i1 += 1
                    If i1 >= y0.Length Then GoTo SPl2
                Next
            Next
        End If
SPl2:
        ' Only a negative tolerance is rejected, so 0 passes through to the solver.
        erro1 = GetSymMatrix(erro1)
        Try
            dian = erro1
            If dian < 0 Then DispContant("误差控制参数" & erro1 & "必须大于0") : Exit Sub
        Catch ex As Exception
            DispContant("误差控制参数有误:" & erro1) : Exit Sub
        End Try
        loopn1 = GetSymMatrix(loopn1)
        Try
            ' i1 is reused for the iteration limit, which must be at least 1.
            i1 = loopn1
            If i1 < 1 Then DispContant("循环次数控制参数" & loopn1 & "必须是大于0的整数") : Exit Sub
        Catch ex As Exception
            DispContant("循环次数控制参数有误:" & loopn1) : Exit Sub
        End Try
        ' dian carries the tolerance, i1 the iteration limit, x0 the starting parameters and y0
        ' the d1 values.
        f1 = Run_Function.NewtonRapsonFit(f1, x_syms, x02, y02, b_syms, x0, dian, i1, y0)
        If f1 = "" Then
            DispContant("函数运行失败,请检查你的表达式是否有误,或者重新设置下初始迭代值或者阻尼因子,因为当计算中出现除0的情况也会运行出错.") : Exit Sub
        Else
            DispError(f1)
        End If
    End Sub
#End Region

#Region "非线性最小二乘数据拟合算法"
    ''' <summary>
    ''' Solves the system of equations held in symbol f1 for the unknowns in symbol x1, using the
    ''' solver selected by Type_. x01 and d0 give two initial vectors, v1 an amplification factor,
    ''' and erro1 and loop1 the tolerance and iteration limit.
    ''' </summary>
    Private Sub NonlinArryLM(f1 As String, x1 As String, x01 As String, d0 As String, erro1 As String, loop1 As String,
                             v1 As String, name_ As String, Type_ As Integer)
        v1 = GetSymMatrix(v1)
        Dim adjacent As Double
        Try
            ' An amplification factor of 0 falls back to 2.5, while text that cannot convert
            ' aborts.
            adjacent = v1 : If adjacent = 0 Then adjacent = 2.5
        Catch ex As Exception
            DispContant("放大因子有误") : Exit Sub
        End Try
        Dim i As Integer = GetSymIndex(f1), cancha As Double, x__0(), x0() As Double
        If i = -1 Then
            DispContant("第1个参数必须是符号变量,而" & f1 & "变量无法识别") : Exit Sub
        End If
        f1 = SymsMath(1, i) : i = GetSymIndex(x1)
        If i = -1 Then
            DispContant("第2个参数必须是符号变量,而" & x1 & "变量无法识别") : Exit Sub
        End If
        x1 = SymsMath(1, i)
        ' x_syms holds the equations from f1 and x_f the unknown names from x1. After the
        ' increment, WuSuo is the number of unknowns.
        Dim x_syms() As String = f1.Split(",")
        Dim x_f() As String = x1.Split(",")
        Dim WuSuo As Integer = x_f.Length - 1
        ReDim x__0(WuSuo), x0(WuSuo) : WuSuo += 1
        '第3个参数有误
        i = GetMathIndex(x01) : Dim xjie, yjie As Integer
        If i > -1 Then '数据合法
            ' A matrix is accepted only if it has one element per unknown and is a single row or a
            ' single column. yjie is its last column index: for three unknowns a 1×3 row gives 2
            ' and a 3×1 column gives 0.
            If Math1(i).K1.Length = WuSuo AndAlso (Math1(i).m = 1 Or Math1(i).m = WuSuo) Then
                yjie = WuSuo \ Math1(i).m - 1
                For m As Integer = 0 To Math1(i).m - 1
                    For n As Integer = 0 To yjie
                        x__0(xjie) = Math1(i).K1(m, n) : xjie += 1
                    Next
                Next
            Else
                DispContant("第3个参数的维数与第2个参数不对应") : Exit Sub
            End If
        Else
            ' An empty x01 gives each unknown a random start in [-1, 0.999] in steps of 0.001,
            ' seeded from TickCount so runs differ.
            If x01 = "" Then '直接采用随机数为初值
                Dim rand As New System.Random(System.Environment.TickCount)
                WuSuo -= 1
                For i = 0 To WuSuo
                    x__0(i) = rand.Next(-1000, 1000) * 0.001
                Next
            Else
                Try
                    cancha = x01
                Catch ex As Exception
                    DispContant("第3个参数有误") : Exit Sub
                End Try
                ' WuSuo is dropped to the last index for the loop and restored afterwards, so the
                ' d0 shape check below still compares against the unknown count.
                WuSuo -= 1
                For i = 0 To WuSuo
                    x__0(i) = cancha
                Next
            End If
            WuSuo += 1
        End If
        '第4个参数有误
        i = GetMathIndex(d0)
        If i > -1 Then '数据合法
            If Math1(i).K1.Length = WuSuo AndAlso (Math1(i).m = 1 Or Math1(i).m = WuSuo) Then
                xjie = 0 : yjie = WuSuo \ Math1(i).m - 1
                For m As Integer = 0 To Math1(i).m - 1
                    For n As Integer = 0 To yjie
                        x0(xjie) = Math1(i).K1(m, n) : xjie += 1
                    Next
                Next
            Else
                DispContant("第4个参数的维数与第2个参数不对应") : Exit Sub
            End If
        Else
            ' A numeric d0 fills every slot. Text that cannot convert falls back to random values
            ' in [0.001, 0.999], so x0 is then always positive.
            Try
                cancha = d0
                WuSuo -= 1
                For i = 0 To WuSuo
                    x0(i) = cancha
                Next
            Catch ex As Exception
                Dim rand As New System.Random(System.Environment.TickCount)
                WuSuo -= 1
                For i = 0 To WuSuo
                    x0(i) = rand.Next(1, 1000) * 0.001
                Next
            End Try
        End If
        erro1 = GetSymMatrix(erro1)
        Try
            ' The tolerance's sign is dropped, and a value that cannot convert becomes 1e-14.
            cancha = erro1 : If cancha < 0 Then cancha = -cancha
        Catch ex As Exception
            cancha = 0.00000000000001
        End Try
        loop1 = GetSymMatrix(loop1)
        Try
            ' xjie is reused for the iteration limit, which is clamped to at least 1; a conversion
            ' failure also gives 1.
            xjie = loop1 : If xjie < 1 Then xjie = 1
        Catch ex As Exception
            xjie = 1
        End Try
        ' Type_ 0 passes both initial vectors. Types 1, 2 and -1 pass only x__0, with a mode
        ' argument of 0, 1 and -1 respectively. Type -2 passes the vectors in the opposite order
        ' together with the amplification factor.
        If Type_ = 0 Then
            '默认的非线性问题是采用东北人的这种,因为这种方法的阻尼因子是自动计算的.
            f1 = Run_Function.nonlin_LM(x_syms, x_f, x__0, x0, cancha, xjie)
        ElseIf Type_ = 1 Then
            f1 = Run_Function.nonlin_BFS_BSM(x_syms, x_f, x__0, cancha, xjie, 0)
        ElseIf Type_ = 2 Then '这是MATLAB的非线性解的方法.
            f1 = Run_Function.nonlin_BFS_BSM(x_syms, x_f, x__0, cancha, xjie, 1)
        ElseIf Type_ = -1 Then
            '这种是非线性最小二乘的新的采用DSM校正算法的非线性问题的解.
            f1 = Run_Function.nonlin_BFS_BSM(x_syms, x_f, x__0, cancha, xjie, -1)
        ElseIf Type_ = -2 Then
            '这种方法是采用东北人的这种,因为这种方法的阻尼因子是自动计算的.但是不同之处是运行每次迭代的时候,
            '其中的函数值有输出的.
            f1 = Run_Function.NonLinerSolve_LM(x_syms, x_f, x0, x__0, adjacent, cancha, xjie, False)
        ElseIf Type_ = 3 Then
            '这种方法是采用rosenbrockLmit,进而将原方程改成的非线性解方程.
            f1 = "0"
            '方法原理建立一个函数
            For i = 0 To x_syms.Length - 1
                ' Empty entries, such as one left by a trailing comma, are skipped. Equations
                ' "x+y-3" and "x-y-1" give "0+(x+y-3)^2+(x-y-1)^2", whose minimum of zero lies at
                ' a root of the system.
                If x_syms(i) <> "" Then
                    f1 &= "+(" & x_syms(i) & ")^2"
                End If
            Next
            ' The first d0 value becomes the reduction factor and is forced into (-1,0). For
            ' example, 0.5 and -1.2 both become -0.1, while -0.4 is kept.
            If adjacent < 1.0 Then adjacent = 3.56 '必须大于1
            If x0(0) >= 0.0 Then
                x0(0) = -0.1
            ElseIf x0(0) <= -1 Then
                x0(0) = -0.1
            End If
            f1 = Run_Function.Rosenbrock(f1, x_f, x__0, adjacent, x0(0), cancha, xjie)
        End If
        ' A Type_ outside the listed values leaves f1 holding the equation list text, which is
        ' then displayed as the result.
        If f1 = "" Then
            DispContant("求解失败,请确认你输入的函数没有错误,如果确定没有错误,请尝试更改迭代初值或者更改阻尼因子,因为当计算当中出现除0的情形,程序也会运行失败!")
        Else
            DispError(f1)
        End If
    End Sub
#End Region
#Region "罚函数Rosenbrock_PenaltyFunction"
    ''' <summary>
    ''' Minimises f1 subject to the constraints in g1 over the variables in x1 with
    ''' Run_Function.PenaltyFunction. M1, c1, erro1 and Loop1 give the penalty factor, its growth
    ''' coefficient, a tolerance and a loop limit. a1, b1, erro2 and Loop2 give the amplification
    ''' factor, reduction factor, tolerance and loop limit of the second group. The minimum and the
    ''' optimal point are written to the matrices named in Names.
    ''' </summary>
    Private Sub PenaltyFunction(f1 As String, g1 As String, x1 As String, x01 As String, M1 As String, c1 As String, erro1 As String, Loop1 As String,
                               a1 As String, b1 As String, erro2 As String, Loop2 As String, name_ As String)
        Dim erro As Double, dian() As String = {}, dian2() As String = {}, WuSuo, i, DxWusuo, i1, i2 As Integer, x0() As Double = {}
        Dim Loop1N, Loop2N As Integer, ErroN, Erro2N, a, b, c As Double
        i = GetSymIndex(f1)
        If i > -1 Then f1 = SymsMath(1, i)
        i = GetSymIndex(g1)
        ' A g1 that is not a stored symbol is taken as the text of a single constraint; otherwise
        ' the stored text is split at commas.
        If i = -1 Then
            ReDim dian(0) : dian(0) = g1
        Else
            dian = SymsMath(1, i).Split(",")
        End If
        i = GetSymIndex(x1)
        If i = -1 Then
            ReDim dian2(0) : dian2(0) = x1
        Else
            dian2 = SymsMath(1, i).Split(",")
        End If
        ReDim x0(dian2.Length - 1)
        i = GetMathIndex(x01)
        ' A scalar x01 starts every variable at that value, and text that cannot convert aborts.
        If i = -1 Then
            Try
                ErroN = x01
            Catch ex As Exception
                DispContant("无法识别的初始参数:" & x01) : Exit Sub
            End Try
            For i1 = 0 To dian2.Length - 1
                x0(i1) = ErroN
            Next
        Else
            With Math1(i)
                ' The matrix is read row by row until every variable has a value, and a shorter
                ' matrix is padded with a fixed constant. For example, a 1×2 matrix for three
                ' variables fills two slots and pads the third.
                DxWusuo = .m : WuSuo = .K1.Length \ DxWusuo - 1 : DxWusuo -= 1 : i1 = 0 : i2 = dian2.Length
                For j As Integer = 0 To DxWusuo
                    For j1 As Integer = 0 To WuSuo
                        x0(i1) = .K1(j, j1) : i1 += 1 : If i1 = i2 Then GoTo PadRest
                    Next
                Next
PadRest:
                Do While i1 < i2
                    x0(i1) = 0.12328352385255 : i1 += 1
                Loop
            End With
        End If
        M1 = GetSymMatrix(M1)
        Try
            ' ErroN is reused to hold the penalty factor, which must be strictly positive.
            ErroN = M1
        Catch ex As Exception
            DispContant("错误的罚因子参数:" & M1) : Exit Sub
        End Try
        If ErroN <= 0 Then
            DispContant(M1 & "罚因子参数必须大于0") : Exit Sub
        End If
        c1 = GetSymMatrix(c1)
        Try
            ' erro holds the penalty growth coefficient, which must exceed 1.
            erro = c1
        Catch ex As Exception
            DispContant("错误的罚因子参数的递增系数:" & c1) : Exit Sub
        End Try
        If erro <= 1.0 Then
            DispContant(c1 & "罚因子参数的递增系数必须大于1") : Exit Sub
        End If
        erro1 = GetSymMatrix(erro1)
        Try
            a = erro1
        Catch ex As Exception
            DispContant("错误的误差控制参数:" & erro1) : Exit Sub
        End Try
        If a < 0 Then
            DispContant(erro1 & "误差控制参数必须是非负数") : Exit Sub
        End If
        Loop1 = GetSymMatrix(Loop1)
        Try
            ' Only the conversion of Loop1 is checked, and no range limit is applied.
            Loop1N = Loop1
        Catch ex As Exception
            DispContant("错误的循环次数控制参数:" & Loop1) : Exit Sub
        End Try
        erro2 = GetSymMatrix(erro2)
        Try
            Erro2N = erro2
        Catch ex As Exception
            DispContant("错误的误差控制参数:" & erro2) : Exit Sub
        End Try
        If Erro2N < 0 Then
            DispContant(erro2 & "误差控制参数必须是非负数") : Exit Sub
        End If
        Loop2 = GetSymMatrix(Loop2)
        Try
            Loop2N = Loop2
        Catch ex As Exception
            DispContant("错误的循环次数控制参数:" & Loop2) : Exit Sub
        End Try
        a1 = GetSymMatrix(a1)
        Try
            b = a1
        Catch ex As Exception
            DispContant("错误的放大因子参数:" & a1) : Exit Sub
        End Try
        ' Only values below 1 are rejected, so an amplification factor of exactly 1 passes.
        If b < 1.0 Then
            DispContant(a1 & "放大因子参数必须大于1") : Exit Sub
        End If
        b1 = GetSymMatrix(b1)
        Try
            c = b1
        Catch ex As Exception
            DispContant("错误的缩减因子参数:" & b1) : Exit Sub
        End Try
        If c <= -1.0 Or c >= 0 Then
            DispContant(b1 & "缩减因子参数应该所在范围为(-1,0)") : Exit Sub
        End If
        ' b, c, Erro2N and Loop2N are passed as one group, then ErroN, erro, Loop1N and a, with
        ' the variable names first and the constraint list last.
        f1 = Run_Function.PenaltyFunction(f1, dian2, x0, b, c, Erro2N, Loop2N, ErroN, erro, Loop1N, a, dian)
        If f1 = "" Then
            DispContant("函数求解失败,请仔细检查你输入的参数是否有误。如果确保无误,请尝试更改初始迭代值,因为当程序中出现除0的情况时也会求解失败. ")
        Else
            ' The last value of the result becomes a 1×1 matrix under Names(0). If a second name
            ' exists, the earlier values form a row under Names(1). For example, "1.2,3.4,5.6"
            ' gives 5.6 and [1.2 3.4].
            dian2 = f1.Split(",")
            i = MathIndex(Names(0))
            With Math1(i)
                .m = 1
                .K1(0, 0) = dian2(dian2.Length - 1)
                显示矩阵(.K1, 1, i)
            End With
            If Names.Length > 1 Then
                i = MathIndex(Names(1))
                ' Loop1N is reused as an index that counts down from the last point coordinate to
                ' 0.
                Loop1N = dian2.Length - 2
                ReDim Math1(i).K1(0, Loop1N)
                Do While Loop1N >= 0
                    Math1(i).K1(0, Loop1N) = dian2(Loop1N) : Loop1N -= 1
                Loop
                Math1(i).m = 1 : 显示矩阵(Math1(i).K1, 1, i)
            End If
        End If
    End Sub
#End Region
#Region "FillNumberGame填数游戏"
    ''' <summary>
    ''' Runs one of the number-filling solvers on the values of a one-row matrix, with a numeric
    ''' target equ, tolerance erro1 and positive integer type1. The resulting text is stored in
    ''' symbol variable name_.
    ''' </summary>
    Private Sub FillNumberGame(data As String, equ As String, type1 As String, erro1 As String, name_ As String, IsType As Integer)
        Dim i As Integer = GetMathIndex(data), d, ff As Double
        If i = -1 Then
            DispContant("第1个参数必须是行数为1的矩阵变量") : Exit Sub
        End If
        With Math1(i)
            If .m <> 1 Then
                DispContant("第1个参数必须是行数为1的矩阵变量") : Exit Sub
            End If
            ' The row is copied into a plain array so the solvers get a one-dimensional input.
            Dim data__(.K1.Length - 1) As Double, i1 As Integer
            For i1 = 0 To .K1.Length - 1
                data__(i1) = .K1(0, i1)
            Next
            Try
                ' d holds the target value, ff the non-negative tolerance and i1 the positive
                ' integer from type1.
                d = equ
            Catch ex As Exception
                DispContant("第2个参数必须是数据变量") : Exit Sub
            End Try
            Try
                ff = erro1
            Catch ex As Exception
                DispContant("第3个参数必须是数据变量") : Exit Sub
            End Try
            If ff < 0 Then DispContant("第3个误差参数必须不小于0") : Exit Sub
            Try
                i1 = type1
            Catch ex As Exception
                DispContant("第4个参数必须是正整数") : Exit Sub
            End Try
            If i1 < 1 Then
                DispContant("第4个参数必须是正整数") : Exit Sub
            End If
            ' IsType 1 calls FillNumberGame, 2 calls FillNumberGame4, and -1 and -2 call
            ' FillNumberGame2Or8 with its flag False and True.
            If IsType = 1 Then
                equ = Run_Function.FillNumberGame(True, data__, "", 0, d, i1, ff)
            ElseIf IsType = 2 Then
                ' du is a zero-filled array of the same length as the data, passed alongside it.
                Dim du(data__.Length - 1) As Double
                equ = Run_Function.FillNumberGame4(data__, du, i1, ff, d, 0)
            ElseIf IsType = -1 Then
                equ = Run_Function.FillNumberGame2Or8(data__, d, i1, ff, False)
            ElseIf IsType = -2 Then
                equ = Run_Function.FillNumberGame2Or8(data__, d, i1, ff, True)
            End If
            If equ = "" Then
                DispContant("本算式无解") : Exit Sub
            End If
        End With
        ' The solution text is saved as a symbol variable rather than a matrix, then displayed.
        i = SymIndex(name_)
        SymsMath(1, i) = equ
        DispSyms(i)
    End Sub

#End Region
End Class
