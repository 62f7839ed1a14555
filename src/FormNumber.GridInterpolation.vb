' Turns string arguments into matrix results for five FormNumber commands: an evenly spaced grid,
' repeated smoothing, scattered-data interpolation in many variables or in two variables, and a
' symmetric centre-weighted square kernel. Each routine resolves its arguments through
' GetSymMatrix or GetMathIndex and converts them with CDbl or CInt. It then either reports a bad
' argument through DispContant and returns, or fills in a default for a blank or out-of-range
' value. Numeric work for smoothing and interpolation is passed to Run_Function. On success each
' routine stores its result array in the Math1 entry found by MathIndex(Names(0)), then calls 显示矩阵
' with that array, a count and the index.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class FormNumber
	Inherits System.Windows.Forms.Form
#Region "MeshGrid2函数处理"


    '---------------------------------------------------------------------------
    'DESCRIPTION:   生成格点
    'PARAMETERS:    Min：  第1个参数
    '               Max：  第2个参数
    '               n0：   第3个参数
    '               m0：   第4个参数
    'RETURN:        无
    '---------------------------------------------------------------------------
    Private Sub MeshGrid2(ByVal Min As String, ByVal Max As String, ByVal n0 As String, ByVal m0 As String)
        ' Min and Max are the end values and n0 and m0 are the sizes of the second and first
        ' dimensions; blank sizes default to 10 along the second dimension and the same count
        ' along the first.
        Dim Min0, Max0, step0 As Double
        Dim n, m As Integer
        Dim i, j As Integer
        Dim S_Show(,) As Double
        Dim index As Integer


        '处理第1个参数
        '-----------------------------------------------------------------------
        Min = GetSymMatrix(Min)
        ' Both end values pass through GetSymMatrix before CDbl, so a failed conversion of either
        ' one is reported as that argument and nothing is stored.
        Max = GetSymMatrix(Max)

        Try
            '获取第1个参数Min的数值
            Min0 = CDbl(Min)
        Catch ex As Exception
            DispContant("第1个参数有误")
            Exit Sub
        End Try

        Try
            '获取第2个参数Max的数值
            Max0 = CDbl(Max)
        Catch ex As Exception
            DispContant("第2个参数有误")
            Exit Sub
        End Try

        ' A blank n0 means 10 points; an explicit value must convert and be at least 1, otherwise
        ' the sub stops with a message.
        If n0 = "" Then
            n = 10
        Else
            n0 = GetSymMatrix(n0)
            Try
                n = CInt(n0)
                If n < 1 Then
                    DispContant("第3个参数必须大于0")
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("第3个参数有误")
                Exit Sub
            End Try
        End If

        '获取第4个参数m的数值(要求为正整数)
        '-----------------------------------------------------------------------
        If m0 = "" Then
            ' A blank m0 copies n, which gives a square grid.
            m = n
        Else
            m0 = GetSymMatrix(m0)
            Try
                m = CInt(m0)
                If m < 1 Then
                    DispContant("第4个参数必须大于0")
                    Exit Sub
                End If
            Catch ex As Exception
                DispContant("第4个参数有误")
                Exit Sub
            End Try
        End If


        ' n and m become the highest indices, and the span is divided into n equal intervals.
        ' Example: Min 0, Max 1, n0 5 gives n = 4 and step0 = 0.25.
        n = n - 1
        m = m - 1
        ' With a single point (n0 = 1) n is 0 and step0 stays 0. The fill loop then does not run,
        ' and every element comes from the Max0 loop.
        If n > 0 Then
            step0 = (Max0 - Min0) / n
        End If
        ReDim S_Show(m, n)


        '赋值
        '-----------------------------------------------------------------------
        For i = 0 To n - 1
            ' Every column below the last holds the running value Min0 in all rows. In the
            ' example, columns 0 to 3 receive 0, 0.25, 0.5 and 0.75.
            For j = 0 To m
                S_Show(j, i) = Min0
            Next j
            Min0 = Min0 + step0
        Next i

        ' The last column is written from Max0 directly instead of Min0 plus n steps, so it equals
        ' Max exactly, whatever rounding the repeated additions produced.
        For j = 0 To m
            S_Show(j, n) = Max0
        Next j

        ' m goes back from the highest index to the first-dimension length of S_Show before it is
        ' stored and passed on.
        m = m + 1

        '赋值给结构体数组
        '-----------------------------------------------------------------------
        index = MathIndex(Names(0))
        Math1(index).m = m
        Math1(index).K1 = S_Show

        '显示矩阵
        '-----------------------------------------------------------------------
        显示矩阵(S_Show, m, index)

    End Sub
#End Region
#Region "SmoothGrid函数处理"


    '---------------------------------------------------------------------------
    'DESCRIPTION:   曲线或曲面平滑
    'PARAMETERS:    obj：         第1个参数
    '               Type_：0-Savitzky-Golay, 1-loess,2-moving average
    '                      3-Box moving average, 4-Gaussian, 5-moving median
    '               n0：          第2个参数，平滑次数
    'RETURN:        无
    '---------------------------------------------------------------------------
    Private Sub SmoothGrid(ByVal obj As String, ByVal n0 As String, ByRef Type_ As Short)
        Dim index As Integer
        Dim S_Show(,) As Double
        Dim n As Integer

        ReDim S_Show(0, 0)

        ' obj must name an existing matrix variable; its K1 array is what Run_Function.SmoothData
        ' receives.
        index = GetMathIndex(obj)
        If index = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If

        ' The repeat count falls back to 1 both when n0 fails to convert and when it is below 1,
        ' so this argument never produces an error message.
        n0 = GetSymMatrix(n0)
        Try
            n = CInt(n0)
            If n < 1 Then
                n = 1
            End If
        Catch ex As Exception
            n = 1
        End Try


        '计算数据平滑
        S_Show = Run_Function.SmoothData(Math1(index).K1, n, Type_)

        '赋值给结构体数组
        '-----------------------------------------------------------------------
        index = MathIndex(Names(0))
        ' The result replaces the entry for Names(0), which is looked up after smoothing. m is
        ' taken from the first dimension of the returned array, not from obj.
        Math1(index).K1 = S_Show
        Math1(index).m = S_Show.GetLength(0)

        '显示矩阵
        '-----------------------------------------------------------------------
        显示矩阵(S_Show, Math1(index).m, index)

    End Sub
#End Region
#Region "InterpolationMultivariable函数处理"


    '---------------------------------------------------------------------------
    'DESCRIPTION:   多变量样条插值
    'PARAMETERS:    x0：      第1个参数
    '               y0：      第2个参数
    '               x：       第3个参数
    '               var1：    第4个参数，细分份数
    '               var2：    第5个参数，0<var2<1,默认值0.5
    '               var3：    第6个参数，1-10阶导样条函数，默认为0
    '               a：       第7个参数，一个元素个数和第1个参数的行数一样
    '               Type_：   最后一个隐藏参数，0—Wilson- Fisher spline；
    '                         1—linear splint；2—radial basis function
    'RETURN:        无
    '---------------------------------------------------------------------------
    Public Sub InterpolationMultivariable(ByVal x0 As String, ByVal y0 As String, ByVal x As String, ByVal var1 As String, ByVal var2 As String, ByVal var3 As String, ByVal a As String, ByRef Type_ As Short)

        Dim i, j, index, n As Integer
        Dim [step] As Integer
        Dim y As Double
        Dim C_index, R_index As Integer
        Dim X0_var, Y0_var, X_var As Matrix
        Dim S_Show(,) As Double
        Dim x0_dou() As Double

        ReDim S_Show(0, 0)
        ReDim x0_dou(0)
        '处理第1个参数
        '-----------------------------------------------------------------------
        index = GetMathIndex(x0)
        If index = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        X0_var = Math1(index)

        '处理第2个参数
        '-----------------------------------------------------------------------
        index = GetMathIndex(y0)
        If index = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        Y0_var = Math1(index)

        ' y0 passes only when K1.Length equals its own m. The next check then requires the same m
        ' as x0.
        If Y0_var.K1.Length <> Y0_var.m Then
            DispContant("第2个参数必须是列数为1的矩阵变量")
            Exit Sub
        End If

        If Y0_var.m <> X0_var.m Then
            DispContant("第1、2个矩阵变量行数不一致")
            Exit Sub
        End If

        '处理第3个参数
        '-----------------------------------------------------------------------
        index = GetMathIndex(x)
        If index = -1 Then
            DispContant("第3个参数必须为矩阵变量")
            Exit Sub
        End If
        X_var = Math1(index)
        ' x and x0 must give the same K1.Length \ m ratio; their m values may differ.
        If X_var.K1.Length \ X_var.m <> X0_var.K1.Length \ X0_var.m Then
            DispContant("第1、3个矩阵变量列数不一致")
            Exit Sub
        End If

        ' n is only a multiplier for the default step here: 4 for type 0 and 2 for any other type.
        ' Example: a ratio of 3 under type 0 gives a default step of 12.
        If Type_ = 0 Then
            n = 4
        Else
            n = 2
        End If

        '处理第4个参数
        '-----------------------------------------------------------------------
        If var1 = "" Then
            [step] = (X0_var.K1.Length \ X0_var.m) * n
        Else
            var1 = GetSymMatrix(var1)
            Try
                [step] = CInt(var1)
                ' A step below 1, or one that fails to convert, silently takes the default instead
                ' of raising an error.
                If [step] < 1 Then
                    [step] = (X0_var.K1.Length \ X0_var.m) * n
                End If
            Catch ex As Exception
                [step] = (X0_var.K1.Length \ X0_var.m) * n
            End Try
        End If

        '处理第6个参数
        '-----------------------------------------------------------------------
        '创建一个数组来存储x0的一个元素值
        n = X0_var.K1.Length \ X0_var.m - 1
        ' x0_dou gets one slot per unit of the x0 ratio. When a is blank or not a matrix variable,
        ' every slot is set to 1.0 and control jumps past the copying to loop1.
        ReDim x0_dou(n)

        If a = "" Then
            Do While n >= 0
                x0_dou(n) = 1.0#
                n = n - 1
            Loop
            GoTo loop1
        End If

        index = GetMathIndex(a)
        If index = -1 Then
            Do While n >= 0
                x0_dou(n) = 1.0#
                n = n - 1
            Loop
            GoTo loop1
        End If

        ' A supplied a must hold exactly as many elements as x0_dou. Its elements are copied in
        ' row-by-row order, and any negative element stops the sub.
        If Math1(index).K1.Length = x0_dou.Length Then
            i = Math1(index).m - 1
            j = Math1(index).K1.Length \ Math1(index).m - 1
            n = 0
            For C_index = 0 To i
                For R_index = 0 To j
                    If Math1(index).K1(C_index, R_index) < 0 Then
                        DispContant("第6个参数里的数据不能小于0")
                        Exit Sub
                    End If
                    x0_dou(n) = Math1(index).K1(C_index, R_index)
                    n = n + 1
                Next R_index
            Next C_index
        Else
            DispContant("第6个参数有误")
            Exit Sub
        End If
loop1:
        '处理第7个参数
        '-----------------------------------------------------------------------
        ' 线性样条(type 1)是WF的1阶, 即核 r
        If Type_ = 0 Or Type_ = 1 Then
            If var3 = "" Or Type_ = 1 Then
                n = 0
            Else
                var3 = GetSymMatrix(var3)
                Try
                    n = CInt(var3)
                    If n < 1 Or n > 6 Then
                        n = 0
                        GoTo loop2
                    End If
                    n = n - 1
                Catch ex As Exception
                    n = 0
                End Try
            End If
loop2:
            ' Only n = 2 (var3 = 3) limits var2 to the open interval (0,1), with 0.5 as default.
            ' Every other order accepts any converted value and defaults to 1.0. An unparsable
            ' var2 takes the default instead of an error.
            If var2 = "" Then
                If n = 2 Then
                    y = 0.5
                Else
                    y = 1.0#
                End If
            Else
                var2 = GetSymMatrix(var2)
                Try
                    y = CDbl(var2)
                    If n = 2 Then
                        If y <= 0.0# Or y >= 1.0# Then
                            DispContant("第5个参数取值范围为(0,1)")
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    If n = 2 Then
                        y = 0.5
                    Else
                        y = 1.0#
                    End If
                End Try
            End If
            '计算WF方法下的样条插值
            S_Show = Run_Function.InterpolationWF(X0_var.K1, Y0_var.K1, X_var.K1, [step], y, n, x0_dou)

        ElseIf Type_ = 2 Then
            ' For type 2, var2 defaults to 16, and a non-positive or unparsable value also becomes
            ' 16.
            If var2 = "" Then
                y = 16.0#
            Else
                var2 = GetSymMatrix(var2)
                Try
                    y = CDbl(var2)
                    If y <= 0.0# Then
                        y = 16.0#
                    End If
                Catch ex As Exception
                    y = 16.0#
                End Try
            End If

            ' var3 from 1 to 19 maps to 0 to 18. Blank, unparsable or out-of-range input gives 4,
            ' the same value an explicit 5 produces.
            If var3 = "" Then
                n = 4
            Else
                var3 = GetSymMatrix(var3)
                Try
                    n = CInt(var3)
                    If n < 1 Or n > 19 Then
                        n = 4
                        GoTo loop3
                    End If
                    n = n - 1
                Catch ex As Exception
                    n = 4
                End Try
            End If
loop3:
            ' 计算ck的值
            S_Show = Run_Function.InterpolationRBF(X0_var.K1, Y0_var.K1, X_var.K1, [step], y, n, x0_dou)
        End If
        '赋值给结构体数组
        '-----------------------------------------------------------------------
        index = MathIndex(Names(0))
        ' m is set to S_Show.Length, the total element count of the returned array, and the same
        ' count goes to 显示矩阵. For a Type_ outside 0 to 2, S_Show is still the 1×1 array from the
        ' start.
        Math1(index).m = S_Show.Length
        Math1(index).K1 = S_Show

        '显示矩阵
        '-----------------------------------------------------------------------
        显示矩阵(S_Show, S_Show.Length, index)
    End Sub
#End Region
#Region "Interpolation2D函数处理"


    '---------------------------------------------------------------------------
    'DESCRIPTION:   二维插值
    'PARAMETERS:    x0：        第1个参数
    '               y0：        第2个参数
    '               f0：        第3个参数
    '               x:          第4个参数
    '               y:          第5个参数
    '               n0:         第6个参数
    '               var1:       第7个参数，0<var2<1,默认值0.5
    '               var2:       第8个参数，1:1阶导样条函数，默认为0
    '               a：         第9个参数，一个元素个数和第1个参数的行数一样
    '               Type_：     最后一个隐藏参数，0—Wilson- Fisher spline；
    '                           1—linear splint；2—radial basis function
    'RETURN:        无
    '---------------------------------------------------------------------------
    Public Sub Interpolation2D(ByVal x0 As String, ByVal y0 As String, ByVal f0 As String, ByVal x As String, ByVal y As String, ByVal n0 As String, ByVal var1 As String, ByVal var2 As String, ByVal a As String, ByRef Type_ As Short)
        Dim index, C, R As Integer
        Dim X0_var, Y0_var, F0_var, X_var, Y_var As Matrix
        Dim x_dou() As Double
        Dim i, j, n As Integer
        Dim data(,) As Double
        Dim x3, x4 As Double
        Dim S_Show(,), S_Show2(,), OBJX(,), Data_Matrix1(,) As Double

        ReDim data(0, 0)
        ReDim S_Show(0, 0)
        ReDim S_Show2(0, 0)
        ReDim OBJX(0, 0)
        ReDim x_dou(1)

        '处理第1个参数
        '-----------------------------------------------------------------------
        index = GetMathIndex(x0)
        If index = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        X0_var = Math1(index)

        '处理第2个参数
        '-----------------------------------------------------------------------
        index = GetMathIndex(y0)
        If index = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        Y0_var = Math1(index)
        ' x0, y0 and f0 must agree in m and in K1.Length, so each position in x0 pairs with the
        ' same position in y0 and f0.
        If X0_var.m <> Y0_var.m Or Y0_var.K1.Length <> X0_var.K1.Length Then
            DispContant("第1、2个矩阵变量维数不一致")
            Exit Sub
        End If

        '处理第3个参数
        '-----------------------------------------------------------------------
        index = GetMathIndex(f0)
        If index = -1 Then
            DispContant("第3个参数必须为矩阵变量")
            Exit Sub
        End If
        F0_var = Math1(index)
        If X0_var.m <> F0_var.m Or F0_var.K1.Length <> X0_var.K1.Length Then
            DispContant("第2、3个矩阵变量维数不一致")
            Exit Sub
        End If

        '处理第4个参数
        '-----------------------------------------------------------------------
        index = GetMathIndex(x)
        ' When x does not name a matrix variable, it is read as a single number and placed in a
        ' new Matrix with m = 1.
        If index = -1 Then
            Try
                x3 = CDbl(x)
            Catch ex As Exception
                DispContant("第4个参数有误")
                Exit Sub
            End Try
            X_var = New Matrix
            X_var.m = 1
            X_var.K1(0, 0) = x3
        Else
            X_var = Math1(index)
        End If

        '处理第5个参数
        '-----------------------------------------------------------------------
        index = GetMathIndex(y)
        ' A plain-number y is accepted only when x has exactly one element. A matrix y must match
        ' x in m and K1.Length.
        If index = -1 Then
            If X_var.K1.Length <> 1 Then
                DispContant("第4、5个参数不对应")
                Exit Sub
            End If
            Try
                x3 = CDbl(y)
            Catch ex As Exception
                DispContant("第5个参数有误")
                Exit Sub
            End Try
            Y_var = New Matrix
            Y_var.m = 1
            Y_var.K1(0, 0) = x3
        Else
            Y_var = Math1(index)
            If Y_var.m <> X_var.m Or Y_var.K1.Length <> X_var.K1.Length Then
                DispContant("第4、5个变量维数不一致")
                Exit Sub
            End If
        End If

        '创建一个2xn的二维数组,用于存储f0中x0,y0确定点处的值
        n = X0_var.K1.Length - 1
        ' data holds one (x0, y0) pair per row and Data_Matrix1 the matching f0 value. n counts
        ' down, so the first source element lands in the last row. Example: four source elements
        ' fill rows 3, 2, 1, 0 in that order.
        ReDim data(n, 1)
        ReDim Data_Matrix1(n, 0)
        i = X0_var.m - 1
        j = X0_var.K1.Length \ X0_var.m - 1
        For C = 0 To i
            For R = 0 To j
                data(n, 0) = X0_var.K1(C, R)
                data(n, 1) = Y0_var.K1(C, R)
                Data_Matrix1(n, 0) = F0_var.K1(C, R)
                n = n - 1
            Next R
        Next C

        '处理第9个参数
        '-----------------------------------------------------------------------
        '创建一个数组来存储需要插值x的一个元素值
        If a = "" Then
            ' Both weights default to 1.0 when a is blank or does not name a matrix variable;
            ' control then skips to loop1.
            x_dou(0) = 1.0#
            x_dou(1) = 1.0#
            GoTo loop1
        End If

        index = GetMathIndex(a)
        If index = -1 Then
            x_dou(0) = 1.0#
            x_dou(1) = 1.0#
            GoTo loop1
        End If
        ' A supplied a must hold exactly two elements, both non-negative, copied in row order into
        ' x_dou(0) and x_dou(1).
        If Math1(index).K1.Length <> 2 Then
            DispContant("第8个参数元素个数必须为2")
            Exit Sub
        End If
        n = 0
        For i = 0 To Math1(index).m - 1
            For j = 0 To Math1(index).K1.Length \ Math1(index).m - 1
                If Math1(index).K1(i, j) < 0 Then
                    DispContant("第8个矩阵变量里的数据不能小于0")
                    Exit Sub
                End If
                x_dou(n) = Math1(index).K1(i, j)
                n = n + 1
            Next j
        Next i

loop1:
        ' 创建一个2xn的二维数组,用于存储x, y
        n = X_var.K1.Length - 1
        ' Target points are laid out in forward row-by-row order, unlike data. So row k of OBJX,
        ' and of the returned S_Show2, belongs to the k-th element of x read row by row.
        ReDim OBJX(n, 1)
        ReDim S_Show2(n, 0)
        n = 0
        For i = 0 To X_var.m - 1
            For j = 0 To X_var.K1.Length \ X_var.m - 1
                OBJX(n, 0) = X_var.K1(i, j)
                OBJX(n, 1) = Y_var.K1(i, j)
                n = n + 1
            Next j
        Next i
        '计算WF方法下的插值; 线性样条(type 1)是其中的1阶, 即核 r
        If Type_ = 0 Or Type_ = 1 Then
            ' The sixth argument becomes j, passed in the same position as the step in
            ' InterpolationMultivariable. It defaults to 8 here and to 4 for type 2, and in both
            ' branches a value below 2 is raised to 2.
            If n0 = "" Then
                j = 8
            Else
                n0 = GetSymMatrix(n0)
                Try
                    j = CInt(n0)
                    If j < 2 Then
                        j = 2
                    End If
                Catch ex As Exception
                    j = 8
                End Try
            End If

            ' The order n from var2 uses the same mapping as in InterpolationMultivariable: 1 to 6
            ' maps to 0 to 5, anything else gives 0, and type 1 forces 0.
            If var2 = "" Or Type_ = 1 Then
                n = 0
            Else
                var2 = GetSymMatrix(var2)
                Try
                    n = CInt(var2)
                    If n < 1 Or n > 6 Then
                        n = 0
                        GoTo loop2
                    End If
                    n = n - 1
                Catch ex As Exception
                    n = 0
                End Try
            End If
loop2:
            ' var1 is limited to (0,1) only when n = 2, with 0.5 as default. Otherwise it defaults
            ' to 1.0, and an unparsable value takes the default.
            If var1 = "" Then
                If n = 2 Then
                    x4 = 0.5
                Else
                    x4 = 1.0#
                End If
            Else
                var1 = GetSymMatrix(var1)
                Try
                    x4 = CDbl(var1)
                    If n = 2 Then
                        If x4 <= 0.0# Or x4 >= 1.0# Then
                            DispContant("第7个参数取值范围只能为(0,1)")
                            Exit Sub
                        End If
                    End If
                Catch ex As Exception
                    If n = 2 Then
                        x4 = 0.5
                    Else
                        x4 = 1.0#
                    End If
                End Try
            End If

            '计算样条插值
            '-----------------------------------------------------------------------
            S_Show2 = Run_Function.InterpolationWF(data, Data_Matrix1, OBJX, j, x4, n, x_dou)

        ElseIf Type_ = 2 Then
            If n0 = "" Then
                j = 4
            Else
                n0 = GetSymMatrix(n0)
                Try
                    j = CInt(n0)
                    If j < 2 Then
                        j = 2
                    End If
                Catch ex As Exception
                    j = 4
                End Try
            End If

            ' For type 2, var1 defaults to 16, and non-positive or unparsable values become 16.
            ' var2 then maps 1 to 19 onto 0 to 18, and anything else gives 4.
            If var1 = "" Then
                x4 = 16.0
            Else
                var1 = GetSymMatrix(var1)
                Try
                    x4 = CDbl(var1)
                    If x4 <= 0.0# Then
                        x4 = 16.0#
                    End If
                Catch ex As Exception
                    x4 = 16.0#
                End Try
            End If

            If var2 = "" Then
                n = 4
            Else
                var2 = GetSymMatrix(var2)
                Try
                    n = CInt(var2)
                    If n < 1 Or n > 19 Then
                        n = 4
                        GoTo loop3
                    End If
                    n = n - 1
                Catch ex As Exception
                    n = 4
                End Try
            End If
            ' 计算ck的值
loop3:
            S_Show2 = Run_Function.InterpolationRBF(data, Data_Matrix1, OBJX, j, x4, n, x_dou)
        End If

        '赋值给结构体数组
        '-----------------------------------------------------------------------
        n = X_var.m - 1
        j = X_var.K1.Length \ X_var.m - 1
        ' The single-column result is put back into x's layout, row by row. Example: with m = 2
        ' and a ratio of 3, six results arrive and S_Show(1, 2) takes S_Show2(5, 0).
        ReDim S_Show(n, j)
        i = 0
        For C = 0 To n
            For R = 0 To j
                S_Show(C, R) = S_Show2(i, 0)
                i = i + 1
            Next R
        Next C

        ' n returns from the highest index to X_var.m, so the stored m matches x.
        n = n + 1
        index = MathIndex(Names(0))
        Math1(index).m = n
        Math1(index).K1 = S_Show

        '显示矩阵
        '-----------------------------------------------------------------------
        显示矩阵(S_Show, n, index)

    End Sub

#End Region
#Region "ImageFilterMatrix函数处理"

    '---------------------------------------------------------------------------
    'DESCRIPTION:   提供用于图像处理时的中心加权矩阵
    'PARAMETERS:    
    '               n0:         第1个参数
    '               MaxR0:      第2个参数
    '               b0:         第3个参数
    '               Ks0:        第4个参数
    '               IsOver0:    第5个参数
    '               Type0:      第6个参数
    'RETURN:        无
    '---------------------------------------------------------------------------
    Public Sub ImageFilterMatrix(ByVal n0 As String, ByVal MaxR0 As String, ByVal b0 As String, ByVal Ks0 As String, ByVal IsOver0 As String, ByVal Type0 As String)

        Dim a As Double
        Dim BL As Double
        Dim N1 As Integer

        ' Every argument passes through GetSymMatrix first. After that, a failed conversion never
        ' stops the sub; each one falls back to a default.
        n0 = GetSymMatrix(n0)
        MaxR0 = GetSymMatrix(MaxR0)
        b0 = GetSymMatrix(b0)
        Type0 = GetSymMatrix(Type0)
        IsOver0 = GetSymMatrix(IsOver0)
        Ks0 = GetSymMatrix(Ks0)

        '处理第1个参数
        '------------------------------------------------------------------------------
        Dim m, n, n2, n3 As Integer
        Dim MaxR, sq, MaxSq As Double
        Dim index, qd As Integer
        Dim BL2, Ks As Double
        Dim PV_Result(,) As Double

        ' The size is forced odd and at least 3, so a single centre cell exists: 2 becomes 3, 4
        ' becomes 5, and 5 stays 5.
        Try
            n2 = CInt(n0)
            If n2 < 3 Then
                n2 = 3
            Else
                n2 = (n2 \ 2) * 2 + 1
            End If
        Catch ex As Exception
            n2 = 3
        End Try

        '处理第2个参数
        '------------------------------------------------------------------------------
        Try
            ' MaxR is clamped to the range 0 to 1, with 0.81 when it fails to convert.
            MaxR = CDbl(MaxR0)
            If MaxR > 1.0# Then
                MaxR = 1.0#
            Else
                If MaxR < 0.0# Then MaxR = 0.0#
            End If
        Catch ex As Exception
            MaxR = 0.81
        End Try

        '处理第3个参数
        '------------------------------------------------------------------------------
        Try
            BL2 = CDbl(b0)
        Catch ex As Exception
            BL2 = 1.0#
        End Try

        '处理第6个参数
        '------------------------------------------------------------------------------
        Try
            ' qd selects one of the five weight formulas below; any value outside 1 to 5, or an
            ' unparsable one, selects formula 1.
            qd = CInt(Type0)
            If qd < 1 Or qd > 5 Then
                qd = 1
            End If
        Catch ex As Exception
            qd = 1
        End Try

        '处理第5个参数
        '------------------------------------------------------------------------------
        Try
            ' N1 = 1, also the default, scales the centre by Ks. Any other integer switches to the
            ' zero-sum centre further down.
            N1 = CInt(IsOver0)
        Catch ex As Exception
            N1 = 1
        End Try

        '处理第4个参数
        '------------------------------------------------------------------------------
        Try
            Ks = CDbl(Ks0)
        Catch ex As Exception
            Ks = 1.0#
        End Try

        ' Formula 2 divides by BL2 and by 1 − BL2, so BL2 must lie strictly between 0 and 1. At sq
        ' = BL2 both of its branches give 0.1.
        If qd = 2 Then
            If BL2 <= 0.0# Or BL2 >= 1.0# Then
                DispContant("选择此种类型时第3个参数取值范围为(0,1)")
                Exit Sub
            End If
        End If

        '定义矩阵
        '-----------------------------------------------------------------------
        n = n2 - 1
        ReDim PV_Result(n, n)
        n2 = n2 \ 2

        MaxSq = n2 * n2
        ' MaxR is rescaled so that a corner cell, at squared distance 2·n2², maps to the original
        ' MaxR. Example: size 5 gives a scale of 0.81 / 8 = 0.10125, so a corner has sq = 0.81 and
        ' no cell exceeds it.
        MaxR = MaxR / (MaxSq + MaxSq)

        '计算矩阵的值
        '-----------------------------------------------------------------------
        For m = 0 To n2
            n3 = n2
            ' Only the triangle m ≤ index ≤ n2 is computed. The eight writes reflect each value
            ' across both centre lines and both diagonals, which fills the whole square because
            ' the weight depends only on squared distance from the centre.
            For index = m To n3
                sq = (m - n2) ^ 2 + (index - n2) ^ 2
                sq = sq * MaxR
                If sq > 1.0# Then sq = 1.0#
                ' Example with qd = 1, BL2 = 1 and size 5: the corner gets 1 − 0.81 = 0.19, and
                ' the centre, where sq is 0, gets 1.
                If qd = 1 Then      '基本的二次函数
                    BL = (1.0# - sq) ^ BL2
                ElseIf qd = 2 Then  '反抛物线函数
                    If sq < BL2 Then
                        BL = 1 + (-0.9 * sq / BL2)
                    Else
                        BL = 0.1 * (1 - sq) / (1 - BL2)
                    End If
                ElseIf qd = 3 Then  '指数函数
                    BL = 4 / (3 - Math.Exp(1 - sq ^ BL2))
                ElseIf qd = 4 Then  '正弦函数
                    BL = Math.Sin((1 - sq) ^ BL2)
                ElseIf qd = 5 Then
                    BL = Math.Sin(1 - sq) ^ BL2
                End If
                PV_Result(m, index) = BL
                PV_Result(index, m) = BL
                PV_Result(n - m, index) = BL
                PV_Result(index, n - m) = BL
                PV_Result(m, n - index) = BL
                PV_Result(n - index, m) = BL
                PV_Result(n - m, n - index) = BL
                PV_Result(n - index, n - m) = BL
            Next index
        Next m

        '计算中心点的值
        '-----------------------------------------------------------------------
        If N1 = 1 Then 'Over
            PV_Result(n2, n2) = PV_Result(n2, n2) * Ks
        Else
            ' In zero-sum mode the centre is cleared, all other cells are summed, and the centre
            ' is set to −Ks times that sum. With Ks = 1 the whole matrix then adds up to 0.
            PV_Result(n2, n2) = 0#
            a = 0.0#
            For m = 0 To n
                For n3 = 0 To n
                    a = a + PV_Result(m, n3)
                Next n3
            Next m
            PV_Result(n2, n2) = -Ks * a
        End If

        '赋值给结构体数组
        '-----------------------------------------------------------------------
        n = n + 1
        ' n is back to the side length of the square before it is stored as m and passed to 显示矩阵.
        index = MathIndex(Names(0))
        Math1(index).m = n
        Math1(index).K1 = PV_Result

        '显示矩阵
        '-----------------------------------------------------------------------
        显示矩阵(PV_Result, n, index)
    End Sub

#End Region
End Class
