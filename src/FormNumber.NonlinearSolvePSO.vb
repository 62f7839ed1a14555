' Sets up and runs a generated particle-swarm solver for systems of equations or for minimization,
' and fits Gaussian-type models to paired data. nlinSolvePSO3 turns its string arguments into
' start values, speed limits, parameter bounds and swarm settings; each argument is either a
' literal or the name of a stored matrix or symbol. It writes those values to a temporary file,
' fills a template script chosen by Type_ with the settings and with code built from the
' expressions, and passes the result to RunCode. GaussFit flattens two stored matrices into
' columns, passes them with optional range limits to Run_Function.GaussionFit, and stores the
' coefficients back as matrices. Both report bad input through DispContant and return early.
Imports System.Text
Imports System.Text.RegularExpressions
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '定义矩阵
    '符号初始化
    Private Sub nlinSolvePSO3(ByVal f As String, ByVal x_Name As String, ByVal x0 As String, ByVal NBird As String, ByVal LoopSum As String, ByVal ErrorAbs As String, ByVal c1 As String, ByVal c2 As String, ByVal weight As String, ByVal Accelerate_A As String, ByVal MaxSpeed As String, ByVal MinSpeed As String, ByVal MaxA As String, ByVal MinA As String, ByRef Type_ As Short, ByRef Name_ As String)
        Dim LoopSum_ As Integer, bird_ As Integer
        Dim Bound_, c1_, c2_, ErrorAbs_ As Double
        Dim A0() As Double  '初始值 
        '----------------------------------
        Dim V1 As Double '加速度
        Dim W_Function_ As String
        Dim len1, i1, k1, j As Integer
        Dim temp As Double
        Dim temp1() As String
        Dim ParamMax() As Double '参数上限
        Dim ParamMin() As Double '参数下限
        Dim Py_ As Integer
        Dim r1_ As System.Random
        Dim vmax1() As Double '速度上限
        Dim vmin1() As Double '速度下限
        Dim name_1() As String
        Dim shai As Integer
        ' When x_Name is a symbol name, its stored text replaces it, so the list of unknowns can
        ' come from a symbol as well as be typed in directly.
        shai = GetSymIndex(x_Name)
        If Not shai = -1 Then
            x_Name = SymsMath(1, shai)
        End If

        '函数名称
        name_1 = x_Name.Split(",")
        Dim k_ As Integer = name_1.Length - 1
        Dim s_Name(k_) As String
        For Py_ = 0 To k_
            s_Name(Py_) = name_1(Py_)
        Next Py_
        ' The code produced here is appended after the filled template when everything is sent to
        ' RunCode.
        W_Function_ = SymFunction(f, s_Name, "")
        ReDim A0(0)
        ReDim vmax1(0)
        ReDim vmin1(0)
        ReDim ParamMax(0)
        ReDim ParamMin(0)
        r1_ = New System.Random(System.Environment.TickCount)
        ' With no start value, each unknown gets a random value in [0, 100). It is redrawn later
        ' if it falls outside the parameter bounds.
        If x0 = "" Then '如果不输入变量,随机取值
            len1 = name_1.Length - 1
            ReDim A0(len1)
            For k1 = 0 To len1
                A0(k1) = r1_.NextDouble() * 100
            Next
        Else
            ' x0 is either a single number, which is copied to every unknown, or a stored matrix
            ' whose element count must equal the number of unknowns.
            shai = GetMathIndex(x0)
            If shai = -1 Then
                Try
                    temp = x0
                Catch ex As Exception
                    DispContant("第3个参数有误")
                    Return
                End Try
                len1 = name_1.Length - 1
                ReDim A0(len1)
                For k1 = 0 To len1
                    A0(k1) = temp
                Next
            Else
                If Not Math1(shai).K1.Length = name_1.Length Then
                    DispContant("第2、3个参数不对应")
                    Return
                End If

                len1 = name_1.Length - 1
                ReDim A0(len1)
                ' Elements are read row by row, so a 2x3 matrix fills A0(0..2) from row 0 and
                ' A0(3..5) from row 1.
                i1 = Math1(shai).m - 1 : k1 = Math1(shai).K1.Length \ (i1 + 1) - 1
                len1 = 0
                For Py_ = 0 To i1
                    For j = 0 To k1
                        A0(len1) = Math1(shai).K1(Py_, j)
                        len1 += 1
                    Next j
                Next Py_
            End If
        End If

        '-----------------------------------------------------------------------------
        NBird = GetSymMatrix(NBird)
        Try
            bird_ = CInt(CDbl(NBird)) '种群数量
            ' A swarm size below 1, or one that fails to parse, falls back to 50.
            If NBird < 1 Then bird_ = 50
        Catch ex As Exception
            bird_ = 50
        End Try
        LoopSum = GetSymMatrix(LoopSum)
        Try
            ' A loop count that fails to parse leaves LoopSum_ at its initial 0.
            LoopSum_ = CInt(CDbl(LoopSum)) '迭代次数 
        Catch ex As Exception

        End Try
        ErrorAbs = GetSymMatrix(ErrorAbs)
        Try
            ' A negative tolerance is made positive. One that fails to parse becomes 1e-16.
            ErrorAbs_ = Math.Abs(CDbl(ErrorAbs)) '容许误差
        Catch ex As Exception
            ErrorAbs_ = 0.0000000000000001
        End Try

        c1 = GetSymMatrix(c1)

        Try
            ' c1 and c2 each fall back to 2 when their text is not numeric.
            c1_ = c1
        Catch ex As Exception
            c1_ = 2
        End Try
        c2 = GetSymMatrix(c2)

        Try
            c2_ = c2
        Catch ex As Exception
            c2_ = 2
        End Try
        ' With no factor given, it is derived from phi = c1 + c2. If phi <= 4 the factor is 1;
        ' otherwise it is 2 / |2 - phi - sqrt(phi(phi - 4))|. For c1 = c2 = 2.05, phi = 4.1, the
        ' root is sqrt(0.41) ≈ 0.640, and the factor is 2 / 2.740 ≈ 0.730. The defaults 2 and 2
        ' give phi = 4 exactly, so the factor is 1.
        If Accelerate_A = "" Then '常量因子 
            V1 = c1_ + c2_
            If V1 <= 4 Then
                V1 = 1
            Else
                V1 = 2 - V1 - Math.Sqrt(V1 * (V1 - 4))
                V1 = 2 / Math.Abs(V1)
            End If
        Else
            Accelerate_A = GetSymMatrix(Accelerate_A)

            Try
                V1 = Accelerate_A
            Catch ex As Exception
                V1 = 1
            End Try
        End If
        '---------------------------------------------
        len1 = A0.Length - 1
        ' The four limit arrays get one entry per unknown and are filled by four blocks with the
        ' same pattern. A plain value fills every entry. A stored matrix must have exactly as many
        ' elements as there are unknowns, and is copied row by row.
        ReDim vmax1(len1) '速度上限
        ReDim vmin1(len1) '速度下限
        ReDim ParamMax(len1) '参数上限
        ReDim ParamMin(len1) '参数下限

        shai = GetMathIndex(MaxSpeed)
        If shai = -1 Then
            Try
                ' Bound_ carries every scalar bound in turn. A speed limit that fails to parse
                ' keeps whatever the previous block stored, which is 0 for the first block.
                Bound_ = MaxSpeed
            Catch ex As Exception

            End Try

            Try
                For k1 = 0 To len1
                    vmax1(k1) = Bound_
                Next
            Catch ex As Exception
                DispContant("第11个参数有误")
                Return
            End Try

        Else
            If Not Math1(shai).K1.Length = A0.Length Then
                DispContant("第11个参数有误")
                Return
            End If

            ' Py_ * (k1 + 1) + j is the row-major flat position. In a 2x2 matrix, element (1, 0)
            ' goes to entry 2.
            i1 = Math1(shai).m : k1 = Math1(shai).K1.Length \ i1 - 1 : i1 -= 1
            For Py_ = 0 To i1
                For j = 0 To k1
                    vmax1(Py_ * (k1 + 1) + j) = Math1(shai).K1(Py_, j)
                Next j
            Next Py_
        End If
        shai = GetMathIndex(MinSpeed)
        '---------------------------------------------------------------
        If shai = -1 Then
            Try
                Bound_ = MinSpeed
            Catch ex As Exception
            End Try

            Try
                For k1 = 0 To len1
                    vmin1(k1) = Bound_
                Next
            Catch ex As Exception
                DispContant("第12个参数有误")
                Return
            End Try

        Else
            If Not Math1(shai).K1.Length = A0.Length Then
                DispContant("第12个参数有误")
                Return
            End If

            i1 = Math1(shai).m : k1 = Math1(shai).K1.Length \ i1 - 1 : i1 -= 1
            For Py_ = 0 To i1
                For j = 0 To k1
                    vmin1(Py_ * (k1 + 1) + j) = Math1(shai).K1(Py_, j)
                Next j
            Next Py_

        End If
        '-----------------------------------------------------------------------------
        shai = GetMathIndex(MaxA)
        If shai = -1 Then
            Try
                ' Unlike the speed limits, a parameter bound that cannot be read stops the method
                ' with a message.
                Bound_ = MaxA
            Catch ex As Exception
                DispContant("参数上限值有误")
                Return
            End Try

            Try
                For k1 = 0 To len1
                    ParamMax(k1) = Bound_
                Next
            Catch ex As Exception
                DispContant("参数上限值有误")
                Return
            End Try

        Else
            If Not Math1(shai).K1.Length = A0.Length Then
                DispContant("参数上限值有误")
                Return
            End If

            i1 = Math1(shai).m : k1 = Math1(shai).K1.Length \ i1 - 1 : i1 -= 1
            For Py_ = 0 To i1
                For j = 0 To k1
                    ParamMax(Py_ * (k1 + 1) + j) = Math1(shai).K1(Py_, j)
                Next j
            Next Py_
        End If
        '---------------------------------------------------
        shai = GetMathIndex(MinA)
        If shai = -1 Then
            Try
                Bound_ = MinA
            Catch ex As Exception
                DispContant("参数下限值有误")
                Return
            End Try

            Try
                For k1 = 0 To len1
                    ParamMin(k1) = Bound_
                Next
            Catch ex As Exception
                DispContant("参数下限值有误")
                Return
            End Try

        Else
            If Not Math1(shai).K1.Length = A0.Length Then
                DispContant("参数下限值有误")
                Return
            End If
            i1 = Math1(shai).m : k1 = Math1(shai).K1.Length \ i1 - 1 : i1 -= 1
            For Py_ = 0 To i1
                For j = 0 To k1
                    ParamMin(Py_ * (k1 + 1) + j) = Math1(shai).K1(Py_, j)
                Next j
            Next Py_
        End If

        '上限下限对调,保证上限大于下限
        len1 = A0.Length - 1
        ' Limits given in the wrong order are swapped per unknown, so max 0 and min 10 become max
        ' 10 and min 0. Any start value outside [min, max] is then redrawn uniformly inside that
        ' range, which also applies to random start values.
        For k1 = 0 To len1
            If vmax1(k1) < vmin1(k1) Then
                temp = vmax1(k1)
                vmax1(k1) = vmin1(k1)
                vmin1(k1) = temp
            End If

            If ParamMax(k1) < ParamMin(k1) Then
                temp = ParamMax(k1)
                ParamMax(k1) = ParamMin(k1)
                ParamMin(k1) = temp
            End If
            If A0(k1) > ParamMax(k1) Or A0(k1) < ParamMin(k1) Then
                A0(k1) = (ParamMax(k1) - ParamMin(k1)) * r1_.NextDouble() + ParamMin(k1)
            End If
        Next
        weight = GetSymMatrix(weight)

        Try
            ' A weight that fails to parse becomes 1. temp is not reassigned before the @W
            ' replacement, so it still holds the weight there.
            temp = weight  '权重因子 
        Catch ex As Exception
            temp = 1
        End Try
        Dim temp_stra2 As String = ""
        ' File layout: one comma-separated line each for start values, then (Type_ 0 only) max
        ' speeds and min speeds, then upper bounds and lower bounds. The last line has no trailing
        ' newline.
        Dim TempFilex As String = Run_Function.GetTempFilePath
        '------------------------------------------------------------
        shai = 0 : len1 = A0.Length - 1
        ' Values are collected in temp_stra2 and appended to the file each time 512 values have
        ' gathered. shai keeps counting across all lines, so a flush can fall mid-line; the file's
        ' final content does not depend on where flushes fall.
        For k1 = 0 To len1 - 1
            temp_stra2 = temp_stra2 + A0(k1).ToString + ","
            shai += 1
            If shai >= 512 Then
                shai = 0
                System.IO.File.AppendAllText(TempFilex, temp_stra2, System.Text.Encoding.UTF8)
                temp_stra2 = ""
            End If
        Next k1
        '一般速度及加速度是多少，用户是不知道的
        temp_stra2 = temp_stra2 + A0(len1).ToString + vbNewLine

        ' i1 stops one short of the last index, so the last value of each line ends with a newline
        ' instead of a comma.
        i1 = len1 - 1
        ' Only the Type_ 0 template receives the two speed-limit lines.
        If Type_ = 0 Then '多了上下限
            For k1 = 0 To i1
                temp_stra2 = temp_stra2 + vmax1(k1).ToString + ","
                shai += 1
                If shai >= 512 Then
                    shai = 0
                    System.IO.File.AppendAllText(TempFilex, temp_stra2, System.Text.Encoding.UTF8)
                    temp_stra2 = ""
                End If
            Next
            temp_stra2 = temp_stra2 + vmax1(len1).ToString + vbNewLine
            For k1 = 0 To i1
                temp_stra2 = temp_stra2 + vmin1(k1).ToString + ","
                shai += 1
                If shai >= 512 Then
                    shai = 0
                    System.IO.File.AppendAllText(TempFilex, temp_stra2, System.Text.Encoding.UTF8)
                    temp_stra2 = ""
                End If
            Next k1
            temp_stra2 = temp_stra2 + vmin1(len1).ToString + vbNewLine
        End If
        '参数上限与下限
        For k1 = 0 To i1
            temp_stra2 = temp_stra2 + ParamMax(k1).ToString + ","
            shai += 1
            If shai >= 512 Then
                shai = 0
                System.IO.File.AppendAllText(TempFilex, temp_stra2, System.Text.Encoding.UTF8)
                temp_stra2 = ""
            End If
        Next
        temp_stra2 = temp_stra2 + ParamMax(len1).ToString + vbNewLine
        For k1 = 0 To i1
            temp_stra2 = temp_stra2 + ParamMin(k1).ToString + ","
            shai += 1
            If shai >= 512 Then
                shai = 0
                System.IO.File.AppendAllText(TempFilex, temp_stra2, System.Text.Encoding.UTF8)
                temp_stra2 = ""
            End If
        Next k1
        temp_stra2 = temp_stra2 + ParamMin(len1).ToString
        ' This final append writes whatever is left in the buffer, including the unterminated last
        ' line.
        System.IO.File.AppendAllText(TempFilex, temp_stra2, System.Text.Encoding.UTF8)

        '-------------------------------------------------------------------------
        temp_stra2 = ApplicationDirectoryName
        ' Any other Type_ leaves a directory path, which fails the existence check below.
        If Type_ = 0 Then
            temp_stra2 += "nlinSolvePSO3.sym"
        ElseIf Type_ = 1 Then
            temp_stra2 += "nlinSolve.sym"
        ElseIf Type_ = 2 Then
            temp_stra2 += "nlinSolveMinGA.sym"
        ElseIf Type_ = 3 Then
            temp_stra2 += "nlinSolveMinPSO.sym"
        ElseIf Type_ = 4 Then
            temp_stra2 += "nlinSolve2.sym"
        End If

        If Not My.Computer.FileSystem.FileExists(temp_stra2) Then
            DispContant("文件丢失:" + temp_stra2)
            Return
        End If
        temp_stra2 = My.Computer.FileSystem.ReadAllText(temp_stra2, System.Text.Encoding.Default)
        ' IntergalIndex and IntegralCodeReturn are reset before the integral replacement, so only
        ' integral code from this call's expressions is appended further down.
        IntergalIndex = 0 : IntegralCodeReturn = ""
        temp1 = IntergalArry(f) : len1 = name_1.Length - 1 : j = temp1.Length
        While j > 0
            j -= 1
            ' Each element of IntergalArry(f) is handled in turn: integrals are rewritten through
            ' IntegralFunctionReplace, and then each unknown's whole-word name becomes its slot
            ' reference.
            temp1(j) = Reg_Integral_0.Replace(temp1(j), AddressOf IntegralFunctionReplace)
            For k1 = 0 To len1
                ' The "&" placeholder stops an already substituted reference from matching a later
                ' name. With names a,x, a becomes &(0) and x becomes &(1), giving x(0) and x(1).
                ' Writing x(0) directly would let the name x match inside it.
                temp1(j) = RegReplace(temp1(j), "\b" + name_1(k1) + "\b", "&(" + k1.ToString + ")")
            Next
            temp1(j) = temp1(j).Replace("&", "x")
        End While
        ' From here on name_1 holds the rewritten expressions, not the variable names, so len1
        ' counts expressions.
        name_1 = temp1
        len1 = name_1.Length - 1
        ' For Type_ 0 the objective is a separate function f(x) returning the sum of squares of
        ' all expressions, so a root of the system gives 0. For expressions 2*x(0)-4 and x(1)+1 at
        ' x = (3, 0), it returns 4 + 1 = 5.
        If Type_ = 0 Then
            f = "f(x)"
            x_Name = "Public Function f(ByRef x() As Double)As Double"
            x_Name += vbNewLine + "Dim j As Integer"
            x_Name += vbNewLine + "Dim temp,temp2 As Double"
            For k1 = 0 To len1
                x_Name = x_Name + vbNewLine + "temp=" + Run_Function.GetShortFunctionExpress(name_1(k1))
                x_Name += vbNewLine + "temp2+=temp*temp"
            Next
            ' An infinite or NaN objective is mapped to 1e200, so such points rank as very poor
            ' instead of spoiling comparisons.
            x_Name += vbNewLine + "If Double.IsInfinity(temp2) Or Double.IsNaN(temp2) Then" + vbNewLine + "temp2=1e200" + vbNewLine + "End If"
            x_Name += vbNewLine + "Return temp2"
            x_Name += vbNewLine + "End Function"
            temp_stra2 = temp_stra2.Replace("@C1", c1_.ToString).Replace("@C2", c2_.ToString).Replace("@A", V1.ToString)
            temp_stra2 = temp_stra2.Replace("@W", temp.ToString).Replace("@LoopSum", LoopSum_.ToString).Replace("@Error", ErrorAbs_.ToString)
            ' "@FilePath" must be replaced before "@F", because "@F" is its prefix and would
            ' otherwise break it.
            temp_stra2 = temp_stra2.Replace("@PN", bird_.ToString).Replace("@FilePath", TempFilex).Replace("@F", f)
            temp_stra2 = temp_stra2 + vbNewLine + x_Name
        Else
            ' Types 2 and 3 minimize the first expression itself, while types 1 and 4 minimize the
            ' sum of squares. Both are inline fragments assigning ret and placed at @F, not a
            ' separate function.
            If Type_ = 2 Or Type_ = 3 Then
                f = "ret=" + Run_Function.GetShortFunctionExpress(name_1(0)) + vbNewLine
            ElseIf Type_ = 1 Or Type_ = 4 Then
                f = ""
                For k1 = 0 To len1
                    f = f + "temp=" + Run_Function.GetShortFunctionExpress(name_1(k1))
                    f += vbNewLine + "ret+=temp*temp" + vbNewLine
                Next
            End If
            f = f + "If Double.IsInfinity(ret) Or Double.IsNaN(ret) Then" + vbNewLine + "ret=1e200" + vbNewLine + "End If" + vbNewLine
            temp_stra2 = temp_stra2.Replace("@LS", LoopSum_.ToString()).Replace("@EA", ErrorAbs_.ToString())
            temp_stra2 = temp_stra2.Replace("@BN", bird_.ToString).Replace("@PH", TempFilex).Replace("@F", f)

        End If
        If IntergalIndex <> 0 Then
            temp_stra2 += vbNewLine + IntegralCodeReturn
        End If
        ' The symbol code and any integral code are appended to the template so the compiled code
        ' can use them. An empty result from RunCode is treated as failure; any other result is
        ' passed to DispError.
        f = RunCode(temp_stra2 + vbNewLine + W_Function_ + vbNewLine, False)
        If f = "" Then
            DispContant("请检查表达式是否有误")
            Return
        End If
        DispError(f)
    End Sub
    ''' <summary>
    ''' x and y must name stored matrices with the same row count and element count. Both are
    ''' flattened row by row into one-column arrays and passed to GaussionFit with y first. An empty
    ''' type_ selects fit type 1 with no limits. Otherwise type 2 is used, and type_ may name a
    ''' matrix of range pairs.
    ''' </summary>
    Private Sub GaussFit(ByVal x As String, ByVal y As String, ByVal type_ As String, ByVal name_ As String)
        Dim shai, shai1, shai2, k1, k2, k3, k4, type1 As Integer
        Dim group_A(,), group_B(,) As Double '共有几个变量
        Dim tempSum(,), tempSum2(,) As Double  '共有多少组值
        Dim A_(,) As Double  '数据
        tempSum = New Double(0, 0) {}
        tempSum2 = New Double(0, 0) {}

        shai1 = GetMathIndex(x) '读入x数组
        If shai1 = -1 Then
            DispContant("第1个参数有误")
            Return
        End If

        shai2 = GetMathIndex(y) '读入y数组
        If shai2 = -1 Then
            DispContant("第2个参数有误")
            Return
        End If

        k3 = Math1(shai1).m
        If Not Math1(shai2).m = k3 Or Not Math1(shai1).K1.Length = Math1(shai2).K1.Length Then
            DispContant("第1、2个矩阵参数维数不对应")
            Return
        End If
        If type_ = "" Then '不是6元函数,5个数据组成一组
            type1 = 1
        Else '6元函数,6个数据组成一组
            type1 = 2
        End If

        ' k4 is the last column index and shai the last flat index. A 3x2 matrix gives k4 = 1 and
        ' six rows in each column array.
        shai = Math1(shai1).K1.Length : k4 = shai \ k3 - 1 : shai -= 1 : k3 -= 1
        ReDim tempSum(shai, 0)
        ReDim tempSum2(shai, 0) '常量B 
        shai = 0
        For k2 = 0 To k3
            For k1 = 0 To k4
                tempSum(shai, 0) = Math1(shai1).K1(k2, k1)
                tempSum2(shai, 0) = Math1(shai2).K1(k2, k1)
                shai += 1
            Next k1
        Next k2

        '---------------------------------------------------------------
        ReDim A_(0, 0)
        If type1 = 1 Then

            k1 = Run_Function.GaussionFit(tempSum2, tempSum, A_, Nothing, Nothing, type1)
        Else

            shai1 = GetMathIndex(type_)
            ReDim group_A(3, 0), group_B(3, 0) '常量数据
            If Not shai1 = -1 Then
                ' Each of the four rows is a pair of limits. The larger value goes into group_A
                ' and the smaller into group_B, with A_(0,0) used as scratch for the swap. If
                ' type_ is not a stored matrix, both arrays stay 4x1 zeros.
                If Not Math1(shai1).m = 4 Or Not Math1(shai1).K1.Length = 2 + 2 + 2 + 2 Then
                    DispContant("第3个参数必须是行为4列为2的矩阵变量")
                    Return
                End If
                For k1 = 0 To 3
                    group_A(k1, 0) = Math1(shai1).K1(k1, 0)
                    group_B(k1, 0) = Math1(shai1).K1(k1, 1) '常量数据 
                    If group_A(k1, 0) < group_B(k1, 0) Then
                        A_(0, 0) = group_A(k1, 0)
                        group_A(k1, 0) = group_B(k1, 0)
                        group_B(k1, 0) = A_(0, 0)
                    End If
                Next
            End If
            k1 = Run_Function.GaussionFit(tempSum2, tempSum, A_, group_A, group_B, type1)
        End If
        ' A result of 0 means success. Every coefficient except the last goes into name_ as a
        ' one-row matrix. When Names has a second entry, the last coefficient goes into that
        ' matrix; with four coefficients, three go to name_ and the fourth to Names(1).
        If k1 = 0 Then
            k1 = MathIndex(name_)
            Math1(k1).m = 1
            ' A_ is read as a single row, so only its column index varies.
            ReDim Math1(k1).K1(0, A_.Length - 2)
            For k2 = 0 To A_.Length - 2
                Math1(k1).K1(0, k2) = A_(0, k2)
            Next
            显示矩阵(Math1(k1).K1, 1, k1)
            If Names.Length > 1 Then
                k1 = MathIndex(Names(1))
                Math1(k1).m = 1
                Math1(k1).K1(0, 0) = A_(0, A_.Length - 1)
                显示矩阵(Math1(k1).K1, 1, k1)
            End If
        Else
            DispContant("请检查数据是否有误")
        End If

    End Sub
End Class
