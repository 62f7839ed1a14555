' Runs fitting, wavelet, convolution, plotting and statistics commands, each through one
' Run_Function routine, with argument checking before the call and storage of the result after it.
' Each routine resolves matrix arguments with GetMathIndex, where -1 means the name is not a
' matrix variable, and resolves scalar arguments with GetSymMatrix followed by implicit string
' conversion, falling back to defaults when conversion throws. A Math1 entry holds a row count m
' and a 2-D array K1, so the column count is always derived as K1.Length \ m. Any failed check
' shows a message through DispContant and exits before Math1 is touched. Results are written to
' the entry returned by MathIndex for the target name and then shown with 显示矩阵.
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    Private Sub nlinFitDE(ByRef f As String, ByRef aname As String, ByRef xname As String, ByRef y As String, ByRef x As String, ByRef a0 As String, ByRef NGroup As String, ByRef LoopSum As String, ByRef Error_ As String, ByRef Zoon As String, ByRef Maxa As String, ByRef Mina As String, ByRef Name_ As String)
        Dim NumberD, sign_, m, n, i, j, GroupCount, jj As Integer, xx0() As Double, yy0(,) As Double, A1() As Double, AbsErr, Zoon0, Value0 As Double, aMax() As Double, Min_a() As Double
        Dim s() As String, t() As String, a_fni As Integer
        ' A symbol that GetSymIndex knows is replaced by its SymsMath(1, …) text before splitting,
        ' so a stored list such as "a,b,c" can stand for the parameter names.
        a_fni = GetSymIndex(aname)
        If a_fni <> -1 Then aname = SymsMath(1, a_fni)
        a_fni = GetSymIndex(xname)
        If a_fni <> -1 Then xname = SymsMath(1, a_fni)
        ReDim s(0)
        ReDim t(0)
        ' s holds the parameter names and t the variable names, and their counts drive every size
        ' check below.
        s = aname.Split(",")
        t = xname.Split(",")
        ReDim A1(0), yy0(0, 0), xx0(0), aMax(0), Min_a(0)
        ' The fourth argument is flattened row by row into A1; for a 3x2 matrix, m=3, n=6\3-1=1,
        ' and A1 gets (0,0),(0,1),(1,0),… in six slots.
        sign_ = GetMathIndex(y)
        If sign_ = -1 Then
            DispContant("第4个参数必须是矩阵变量")
            Exit Sub
        End If
        m = Math1(sign_).m
        n = Math1(sign_).K1.Length \ m - 1
        m = m - 1
        NumberD = Math1(sign_).K1.Length - 1
        ReDim A1(NumberD)
        NumberD = 0
        For i = 0 To m
            For j = 0 To n
                A1(NumberD) = Math1(sign_).K1(i, j)
                NumberD = NumberD + 1
            Next j
        Next i
        sign_ = GetMathIndex(x)
        If sign_ = -1 Then
            DispContant("第5个参数必须是矩阵变量")
            Exit Sub
        End If
        m = Math1(sign_).m
        n = t.Length
        ' The fifth argument must have one row per value in A1 and exactly one column per name in
        ' t; with five y values and xname "u,v" it must be 5x2.
        If m <> A1.Length Then
            DispContant("第4、5个参数的行必须一致")
            Exit Sub
        End If
        If m * n <> Math1(sign_).K1.Length Then
            DispContant("第3、5个参数不一致")
            Exit Sub
        End If
        ' yy0 receives the variable matrix unflattened, while A1 keeps the target values; both go
        ' to Run_Function.nlinFitDE in that order.
        yy0 = Math1(sign_).K1
        NGroup = GetSymMatrix(NGroup)
        ' Unparseable settings fall back to 100 groups, 3000 loops and error 1e-16, and Abs keeps
        ' these three non-negative; Zoon falls back to 2 without Abs.
        Try
            GroupCount = Math.Abs(CInt(NGroup))
        Catch ex As Exception
            GroupCount = 100
        End Try
        LoopSum = GetSymMatrix(LoopSum)
        Try
            jj = Math.Abs(CInt(LoopSum))
        Catch ex As Exception
            jj = 3000
        End Try
        Error_ = GetSymMatrix(Error_)
        Try
            AbsErr = Math.Abs(CDbl(Error_))
        Catch ex As Exception
            AbsErr = 0.0000000000000001
        End Try
        Zoon = GetSymMatrix(Zoon)
        Try
            Zoon0 = Zoon
        Catch ex As Exception
            Zoon0 = 2
        End Try
        NumberD = s.Length - 1
        ' Bounds and start values are sized to the parameter count, one slot per name in s.
        ReDim aMax(NumberD), xx0(NumberD), Min_a(NumberD)
        sign_ = GetMathIndex(Maxa)
        ' The upper bound is either a matrix with exactly one element per parameter, copied row by
        ' row, or a scalar given to every parameter, 10000 when it cannot be converted.
        If sign_ <> -1 Then
            If Math1(sign_).K1.Length <> s.Length Then
                Me.DispContant("第2、11个参数不对应")
                Exit Sub
            End If
            m = Math1(sign_).m
            n = Math1(sign_).K1.Length \ m - 1
            m = m - 1
            NumberD = 0
            For i = 0 To m
                For j = 0 To n
                    aMax(NumberD) = Math1(sign_).K1(i, j)
                    NumberD = NumberD + 1
                Next j
            Next i
        Else
            Try
                Value0 = Maxa
            Catch ex As Exception
                Value0 = 10000
            End Try
            For i = 0 To aMax.Length - 1
                aMax(i) = Value0
            Next i
        End If
        sign_ = GetMathIndex(Mina)
        If sign_ <> -1 Then
            If Math1(sign_).K1.Length <> s.Length Then
                Me.DispContant("第2、12个参数不对应")
                Exit Sub
            End If
            m = Math1(sign_).m
            n = Math1(sign_).K1.Length \ m - 1
            m = m - 1
            NumberD = 0
            For i = 0 To m
                For j = 0 To n
                    Min_a(NumberD) = Math1(sign_).K1(i, j)
                    NumberD = NumberD + 1
                Next j
            Next i
        Else
            Try
                Value0 = Mina
            Catch ex As Exception
                Value0 = -10000
            End Try
            ' aMax and Min_a were sized together, so aMax.Length is also the right bound for
            ' Min_a.
            For i = 0 To aMax.Length - 1
                Min_a(i) = Value0
            Next i
        End If
        sign_ = GetMathIndex(a0)
        If sign_ <> -1 Then
            If Math1(sign_).K1.Length <> s.Length Then
                Me.DispContant("第2、6个参数不对应")
                Exit Sub
            End If
            m = Math1(sign_).m
            n = Math1(sign_).K1.Length \ m - 1
            m = m - 1
            NumberD = 0
            For i = 0 To m
                For j = 0 To n
                    xx0(NumberD) = Math1(sign_).K1(i, j)
                    NumberD = NumberD + 1
                Next j
            Next i
        Else
            ' A scalar start value is given to every parameter; when a0 cannot be converted, each
            ' start is drawn uniformly from its bounds, so with -10000 and 10000 a draw of 0.25
            ' gives -5000.
            Try
                Value0 = a0
                For i = 0 To aMax.Length - 1
                    xx0(i) = Value0
                Next i
            Catch exa As Exception
                Dim rd As New Random(Environment.TickCount)
                For i = 0 To aMax.Length - 1
                    xx0(i) = (aMax(i) - Min_a(i)) * rd.NextDouble() + Min_a(i)
                Next i
            End Try
        End If
        ' f is overwritten with the routine's status: an empty string means failure, "1" means
        ' success, and any other text is shown as the error message.
        f = Run_Function.nlinFitDE(f, t, s, xx0, yy0, A1, Zoon0, jj, AbsErr, GroupCount, aMax, Min_a)
        If f = "" Then
            Me.DispContant("执行出错,请检查你的表达式是否有误")
        ElseIf f <> "1" Then
            Me.DispError(f)
        End If
    End Sub
    ''' <summary>
    ''' Type_ below zero selects the one-dimensional transform on the flattened matrix; any other
    ''' value passes K1 unchanged to the two-dimensional transform.
    ''' </summary>
    Private Sub WaveletTransform(ByVal x As String, ByVal nGroup As String, ByRef Type_ As Short)
        Dim LL As Integer, n_X As Integer, n As Integer, m As Integer, m_X As Integer, X1() As Double
        Dim LL0(,) As Double, HL0(,) As Double, UL0(,) As Double, HH0(,) As Double, i As Integer
        Dim j_n As Integer
        n = GetMathIndex(x)
        If n = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        nGroup = GetSymMatrix(nGroup)
        Try
            ' The level count comes from implicit conversion, and an unconvertible value stops the
            ' command before any transform runs.
            j_n = nGroup
        Catch ex As Exception
            DispContant("第2个参数无法识别")
            Exit Sub
        End Try
        If Type_ < 0 Then
            ' The matrix is flattened row by row, so a 2x3 input becomes a six-element signal.
            LL = Math1(n).K1.Length - 1
            ReDim X1(LL)
            ReDim LL0(0, 0), HL0(0, 0)
            LL = 0
            n_X = Math1(n).m - 1
            m_X = Math1(n).K1.Length \ Math1(n).m - 1
            For i = 0 To n_X
                For m = 0 To m_X
                    X1(LL) = Math1(n).K1(i, m)
                    LL = LL + 1
                Next m
            Next i
            If Run_Function.WaveletTransformOneDimensional(X1, j_n, Type_, LL0, HL0) = True Then
                ' Output names come from Names, which must hold at least one entry; the second
                ' output is stored only when a second name exists, and each result is kept as a
                ' single-row matrix.
                n = MathIndex(Names(0))
                Math1(n).m = 1
                Math1(n).K1 = LL0
                Me.显示矩阵(LL0, 1, n)
                If Names.Length > 1 Then
                    n = MathIndex(Names(1))
                    Math1(n).m = 1
                    Math1(n).K1 = HL0
                    Me.显示矩阵(HL0, 1, n)
                End If
            Else
                Me.DispContant("请检查第2个参数是否有误")
            End If
        Else
            ReDim UL0(0, 0), LL0(0, 0), HL0(0, 0), HH0(0, 0)
            If Run_Function.WaveletTransformTwoDimensional(Math1(n).K1, j_n, Type_, LL0, UL0, HL0, HH0) = True Then
                m = MathIndex(Names(0))
                ' All four outputs are stored with the row count of LL0, so they are assumed to
                ' share its first dimension.
                n_X = LL0.GetLength(0)
                Math1(m).m = n_X
                Math1(m).K1 = LL0
                Me.显示矩阵(LL0, n_X, m)
                If Names.Length > 1 Then
                    m = MathIndex(Names(1))
                    Math1(m).m = n_X
                    Math1(m).K1 = UL0
                    Me.显示矩阵(UL0, n_X, m)
                    If Names.Length > 2 Then
                        m = MathIndex(Names(2))
                        Math1(m).m = n_X
                        Math1(m).K1 = HL0
                        Me.显示矩阵(HL0, n_X, m)
                        If Names.Length > 3 Then
                            m = MathIndex(Names(3))
                            Math1(m).m = n_X
                            Math1(m).K1 = HH0
                            Me.显示矩阵(HH0, n_X, m)
                        End If
                    End If
                End If
            Else
                Me.DispContant("请检查第2个参数是否有误")
            End If
        End If
    End Sub
    Private Sub WaveletTransformInv1(ByRef CA As String, ByRef CD As String, ByRef Type_ As Short, ByRef name_ As String)
        Dim i As Integer, j As Integer, k As Integer, n As Integer, m As Integer, n_X As Integer, m_X As Integer, a() As Double, b() As Double, c0(,) As Double
        n = GetMathIndex(CA)
        If n = -1 Then
            DispContant("第1个参数有误")
            Exit Sub
        End If
        m = GetMathIndex(CD)
        If m = -1 Then
            DispContant("第2个参数有误")
            Exit Sub
        End If
        ' Both coefficient matrices must agree in row count and element count, because they are
        ' flattened in step into a and b.
        n_X = Math1(n).m
        m_X = Math1(n).K1.Length
        If n_X <> Math1(m).m Or m_X <> Math1(m).K1.Length Then
            DispContant("第1、2个矩阵参数维数不对应")
            Exit Sub
        End If
        ' j is the last column index; for 2x4 inputs, j=8\2-1=3 and a and b get eight values each.
        j = m_X \ n_X - 1
        n_X = n_X - 1
        m_X = m_X - 1
        ReDim a(m_X), b(m_X), c0(0, 0)
        m_X = 0
        For i = 0 To n_X
            For k = 0 To j
                a(m_X) = Math1(n).K1(i, k)
                b(m_X) = Math1(m).K1(i, k)
                m_X = m_X + 1
            Next k
        Next i
        ' The reconstructed signal is stored as a single-row matrix under name_, replacing
        ' whatever that entry held.
        c0 = Run_Function.WaveletTransformOneDimensional_Inv(a, b, Type_)
        i = MathIndex(name_)
        Math1(i).m = 1
        Math1(i).K1 = c0
        Me.显示矩阵(c0, 1, i)
    End Sub
    Private Sub WaveletTransformInv2(ByRef LL0 As String, ByRef LH0 As String, ByRef HL0 As String, ByRef HH0 As String, ByRef Type_ As Short, ByRef name_ As String)
        Dim n1 As Integer, n2 As Integer, n3 As Integer, n4 As Integer, a(,) As Double
        n1 = GetMathIndex(LL0)
        If n1 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        n2 = GetMathIndex(LH0)
        If n2 = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        ' Each of the four inputs is checked against the first for row count and total size before
        ' the inverse is attempted.
        If Math1(n1).m <> Math1(n2).m Or Math1(n1).K1.Length <> Math1(n2).K1.Length Then
            DispContant("第1、2个矩阵变量维数不一致")
            Exit Sub
        End If
        n3 = GetMathIndex(HL0)
        If n3 = -1 Then
            DispContant("第3个参数必须为矩阵变量")
            Exit Sub
        End If
        If Math1(n1).m <> Math1(n3).m Or Math1(n1).K1.Length <> Math1(n3).K1.Length Then
            DispContant("第1、3个矩阵变量维数不一致")
            Exit Sub
        End If
        n4 = GetMathIndex(HH0)
        If n4 = -1 Then
            DispContant("第4个参数必须为矩阵变量")
            Exit Sub
        End If
        If Math1(n1).m <> Math1(n4).m Or Math1(n1).K1.Length <> Math1(n4).K1.Length Then
            DispContant("第1、4个矩阵变量维数不一致")
            Exit Sub
        End If
        ReDim a(0, 0)
        a = Run_Function.WaveletTransformTwoDimensional_Inv(Math1(n1).K1, Math1(n2).K1, Math1(n3).K1, Math1(n4).K1, Type_)
        n4 = MathIndex(name_)
        ' The row count of the result is taken from its first dimension rather than from the
        ' inputs.
        n3 = a.GetLength(0)
        Math1(n4).m = n3
        Math1(n4).K1 = a
        Me.显示矩阵(a, n3, n4)
    End Sub
    Private Sub Convolution(ByRef a As String, ByRef b As String, ByRef name_ As String)
        Dim i As Integer, n As Integer, m As Integer, a0(,) As Double, b0(,) As Double
        ReDim a0(0, 0), b0(0, 0)
        n = GetMathIndex(a)
        If n = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        ' Length equal to twice the row count means two columns, and the matrix is used as is.
        If Math1(n).m + Math1(n).m = Math1(n).K1.Length Then
            a0 = Math1(n).K1
        ElseIf Math1(n).m = Math1(n).K1.Length Then
            ReDim a0(Math1(n).m - 1, 1)
            For i = 0 To Math1(n).m - 1
                a0(i, 0) = Math1(n).K1(i, 0)
            Next i
        Else
            DispContant("第1个参数必须为列数为1或2的矩阵变量")
            Exit Sub
        End If
        m = GetMathIndex(b)
        If m = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        If Math1(m).m + Math1(m).m = Math1(m).K1.Length Then
            b0 = Math1(m).K1
        ElseIf Math1(m).m = Math1(m).K1.Length Then
            ReDim b0(Math1(m).m - 1, 1)
            For i = 0 To Math1(m).m - 1
                b0(i, 0) = Math1(m).K1(i, 0)
            Next i
        Else
            DispContant("第2个参数必须为列数为1或2的矩阵变量")
            Exit Sub
        End If
        ' a0 is reused for the result, whose row count comes from its own first dimension.
        a0 = Run_Function.Convolution(a0, b0)
        i = MathIndex(name_)
        n = a0.GetLength(0)
        Math1(i).m = n
        Math1(i).K1 = a0
        Me.显示矩阵(a0, n, i)
    End Sub
    Private Sub PlotDoubleY(ByRef a() As String, ByRef type_ As Short)
        Dim NumberD As Integer, i, j, m, n, sign_, sign_2 As Integer, objs() As ClassDraw, curve As ClassDraw, rand As New Random(Environment.TickCount), 重复点 As Integer
        Dim plott As FormDrawNew
        Dim Tt As Timer
        NumberD = a.Length
        ' Arguments come in pairs, first a matrix of x values and then one of y values, so an odd
        ' count is rejected.
        j = NumberD \ 2
        If j + j < NumberD Then
            DispContant("参数个数有误")
            Exit Sub
        End If
        j = j - 1
        ReDim objs(j)
        NumberD = 0
        For i = 0 To j
            sign_ = GetMathIndex(a(NumberD))
            NumberD = NumberD + 1
            If sign_ = -1 Then
                ' NumberD has already been advanced, so the message reports the argument's 1-based
                ' position.
                DispContant("第" & NumberD.ToString & "非矩阵变量")
                Exit Sub
            End If
            sign_2 = GetMathIndex(a(NumberD))
            NumberD = NumberD + 1
            If sign_2 = -1 Then
                DispContant("第" & NumberD.ToString & "非矩阵变量")
                Exit Sub
            End If
            If Math1(sign_).m <> Math1(sign_2).m Or Math1(sign_).K1.Length <> Math1(sign_2).K1.Length Then
                DispContant("第" & (NumberD - 1).ToString & "、" & NumberD.ToString & "矩阵变量维数不对应")
                Exit Sub
            End If
            ' Each pair must match in shape and hold more than one element.
            If Math1(sign_).K1.Length = 1 Then
                DispContant("第" & (NumberD - 1).ToString & "、" & NumberD.ToString & "矩阵变量元素不能为1")
                Exit Sub
            End If
            curve = New ClassDraw
            curve.x = Run_Function.CopyArry2DTo1D(Math1(sign_).K1)
            curve.y = Run_Function.CopyArry2DTo1D(Math1(sign_2).K1)
            ' Curves with more than 3000 points are thinned in place to about a thousand, keeping
            ' index 0 and spreading the remaining points over the remaining slots.
            If curve.x.Length > 3000 Then
                重复点 = curve.x.Length
                m = 0
                For n = 1 To 1000
                    ' The step is the points left divided by the slots left; for 5000 points the
                    ' first step is 5000\1000=5, so x(1) takes x(5).
                    sign_ = 重复点 \ (1001 - n)
                    If sign_ = 0 Then sign_ = 1
                    m = m + sign_
                    If m >= curve.x.Length Then Exit For
                    curve.x(n) = curve.x(m)
                    curve.y(n) = curve.y(m)
                    重复点 = 重复点 - sign_
                    ' Once the remaining count reaches zero, n moves one past the last sample so
                    ' the final point below does not overwrite it.
                    If 重复点 < 1 Then
                        n = n + 1
                        Exit For
                    End If
                Next n
                ' The last original point is always placed at slot n, then both arrays are
                ' truncated to n+1 elements.
                curve.x(n) = curve.x(curve.x.Length - 1)
                curve.y(n) = curve.y(curve.x.Length - 1)
                ReDim Preserve curve.x(n)
                ReDim Preserve curve.y(n)
            End If
            curve.IsShowLine = True
            curve.IsShowPoint = False
            curve.IsLeftAxis = True
            ' Colours are random on each call, so the same data gives different line and point
            ' colours.
            curve.LineColor = New Pen(New SolidBrush(Color.FromArgb(rand.Next(0, 255), rand.Next(0, 255), rand.Next(0, 255))), 2)
            curve.LineType = 1
            curve.PointType = rand.Next(0, 6)
            If rand.NextDouble() > 0.5 Then
                curve.PointIsFill = True
            Else
                curve.PointIsFill = False
            End If
            curve.Name = "曲线" & i.ToString
            curve.PointBrush = New SolidBrush(Color.FromArgb(rand.Next(0, 255), rand.Next(0, 255), rand.Next(0, 255)))
            curve.PointPen = New Pen(curve.PointBrush, 1)
            curve.PointSize = 8
            curve.PointSpace = 24
            curve.PointType = 1
            objs(i) = curve
        Next i
        ' With type_ 1 and at least two curves, only the last curve moves to the right axis.
        If j > 0 And type_ = 1 Then objs(j).IsLeftAxis = False
        plott = New FormDrawNew
        plott.AxisXName = "x"
        ' A single pair or type_ 0 gets one y axis label; otherwise the left and right axes are
        ' labelled y1 and y2.
        If type_ = 0 Or a.Length = 2 Then
            plott.AxisLeftName = "y"
        Else
            plott.AxisLeftName = "y1"
            plott.AxisRightName = "y2"
        End If
        plott.Obj = objs
        ' The plot form is not shown here but stored in ObjForma, and a 24 ms timer hands control
        ' to TimerTick.
        ObjForma = plott
        Tt = New Timer
        Tt.Interval = 24
        AddHandler Tt.Tick, AddressOf TimerTick
        Tt.Enabled = True
    End Sub
    Private Sub nlinFitAutoMatch(ByRef y0 As String, ByRef x0 As String, ByRef loopn0 As String, ByRef e As KeyEventArgs)
        Dim i As Integer, y As Matrix, x As Matrix, color_ As Color
        i = GetMathIndex(y0)
        If i = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        y = Math1(i)
        i = GetMathIndex(x0)
        If i = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        x = Math1(i)
        ' x and y must share a row count, and y must be a single column (element count equal to
        ' row count).
        If y.m <> x.m Then
            Me.DispContant("第1、2个矩阵变量行数不一致")
            Exit Sub
        End If
        If y.K1.Length <> y.m Then
            Me.DispContant("第1个参数必须为列数为1的矩阵变量")
            Exit Sub
        End If
        Try
            ' The loop count defaults to 3 when the third argument cannot be converted.
            i = loopn0
        Catch ex As Exception
            i = 3
        End Try
        ' The window and its buttons turn red while nlinFitAutoFind runs, and the saved colour is
        ' restored after it returns.
        color_ = MatrixBack
        MatrixBack = Color.Red
        BackColor = MatrixBack
        Button_Close.BackColor = BackColor
        Button_Min.BackColor = BackColor
        Button_Express.BackColor = BackColor
        Button_Matrix.BackColor = BackColor
        Button_topan.BackColor = BackColor
        Button_Close.BackColor = BackColor
        Button_Max.BackColor = BackColor
        Run_Function.nlinFitAutoFind(y, x, i, e)
        MatrixBack = color_
        BackColor = MatrixBack
        Button_Close.BackColor = BackColor
        Button_Min.BackColor = BackColor
        Button_Express.BackColor = BackColor
        Button_Matrix.BackColor = BackColor
        Button_topan.BackColor = BackColor
        Button_Close.BackColor = BackColor
        Button_Max.BackColor = BackColor
    End Sub
    Private Sub Test(ByVal y1 As String, ByVal y2 As String, ByRef Type_ As Short, ByRef name_ As String)
        Dim n1 As Integer, n2 As Integer, res(,) As Double
        ReDim res(0, 0)
        n1 = GetMathIndex(y1)
        If n1 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        n2 = GetMathIndex(y2)
        If n2 = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        ' Type_ selects the routine: 0 to 2 and 5 give a 1x1 statistic, and 3 and 4 return whole
        ' matrices from the first input only. Any other value stores the 1x1 zero result.
        If Type_ = 0 Then
            res(0, 0) = Run_Function.Test_T(Math1(n1).K1, Math1(n2).K1)
        ElseIf Type_ = 1 Then
            res(0, 0) = Run_Function.Test_F(Math1(n1).K1, Math1(n2).K1)
        ElseIf Type_ = 2 Then
            ' Only Test_X2 requires the two matrices to have the same shape.
            If Math1(n1).m <> Math1(n2).m Or Math1(n1).K1.Length <> Math1(n2).K1.Length Then
                DispContant("两个矩阵变量维数不对应")
                Exit Sub
            End If
            res(0, 0) = Run_Function.Test_X2(Math1(n1).K1, Math1(n2).K1)
        ElseIf Type_ = 3 Then
            res = Run_Function.SumAdd(Math1(n1).K1)
        ElseIf Type_ = 4 Then
            res = Run_Function.SumSub(Math1(n1).K1)
        ElseIf Type_ = 5 Then
            res(0, 0) = Run_Function.Test_Z(Math1(n1).K1, Math1(n2).K1)
        End If
        n1 = MathIndex(name_)
        Math1(n1).K1 = res
        ' The stored row count follows the result's first dimension, so 1x1 statistics and larger
        ' SumAdd or SumSub results are both recorded correctly.
        Math1(n1).m = res.GetLength(0)
        Me.显示矩阵(res, Math1(n1).m, n1)
    End Sub
    Private Sub GrayForecast(ByVal y As String, ByVal name_ As String)
        Dim i As Integer, res(,) As Double
        ReDim res(0, 0)
        i = GetMathIndex(y)
        If i = -1 Then
            DispContant("参数必须是矩阵变量")
            Exit Sub
        End If
        ' The forecast is stored as a single-row matrix under name_.
        res = Run_Function.GrayForecast(Math1(i).K1)
        i = MathIndex(name_)
        Math1(i).m = 1
        Math1(i).K1 = res
        Me.显示矩阵(res, 1, i)
    End Sub
    Private Sub WeibullFit(ByVal y0 As String, ByVal x0 As String, ByRef MaxK0 As String, ByRef MaxR0 As String, ByRef MaxX00 As String, ByRef MinX00 As String, ByRef MaxY00 As String, ByRef MinY00 As String, ByRef NG0 As String, ByRef LoopSum0 As String, ByRef AbsError0 As String, ByRef Name_ As String)
        Dim m As Integer, n As Integer, maxk As Double, maxr As Double, MaxX0 As Double, MaxY0 As Double, MinX0 As Double, MinY0 As Double, LoopSum As Integer, AbsError As Double, NG As Integer, K0(,) As Double, x1 As Double
        m = GetMathIndex(y0)
        If m = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        End If
        n = GetMathIndex(x0)
        If n = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        End If
        ' y and x must have identical shapes before any setting is parsed.
        If Math1(m).m <> Math1(n).m Or Math1(m).K1.Length <> Math1(n).K1.Length Then
            DispContant("第1、2个矩阵变量维数不对应")
            Exit Sub
        End If
        ReDim K0(0, 0)
        MaxK0 = GetSymMatrix(MaxK0)
        MaxR0 = GetSymMatrix(MaxR0)
        LoopSum0 = GetSymMatrix(LoopSum0)
        AbsError0 = GetSymMatrix(AbsError0)
        MaxX00 = GetSymMatrix(MaxX00)
        MaxY00 = GetSymMatrix(MaxY00)
        MinX00 = GetSymMatrix(MinX00)
        MinY00 = GetSymMatrix(MinY00)
        NG0 = GetSymMatrix(NG0)
        ' maxk falls back to 10 only when negative or unconvertible, so zero is kept, whereas maxr
        ' also rejects zero.
        Try
            maxk = MaxK0
            If maxk < 0 Then maxk = 10
        Catch ex As Exception
            maxk = 10
        End Try
        Try
            maxr = MaxR0
            If maxr <= 0 Then maxr = 10
        Catch ex As Exception
            maxr = 10
        End Try
        Try
            MinX0 = MinX00
        Catch ex As Exception
            MinX0 = 0
        End Try
        Try
            MaxX0 = MaxX00
        Catch ex As Exception
            MaxX0 = 10000
        End Try
        Try
            MinY0 = MinY00
        Catch ex As Exception
            MinY0 = 0
        End Try
        Try
            MaxY0 = MaxY00
        Catch ex As Exception
            MaxY0 = 10000
        End Try
        ' Reversed ranges are swapped, so MinX 50 with MaxX 5 becomes 5 to 50; defaults are 0 to
        ' 10000 for both axes.
        If MaxX0 < MinX0 Then
            x1 = MaxX0
            MaxX0 = MinX0
            MinX0 = x1
        End If
        If MaxY0 < MinY0 Then
            x1 = MaxY0
            MaxY0 = MinY0
            MinY0 = x1
        End If
        ' When conversion fails, LoopSum and AbsError stay at zero, since their Catch blocks set
        ' nothing.
        Try
            LoopSum = LoopSum0
        Catch ex As Exception
        End Try
        Try
            AbsError = Math.Abs(CDbl(AbsError0))
        Catch ex As Exception
        End Try
        ' The group count falls back to 200 when it is not positive or cannot be converted.
        Try
            NG = NG0
            If NG <= 0 Then NG = 200
        Catch ex As Exception
            NG = 200
        End Try
        ' The x matrix is passed before the y matrix, which is the reverse of the argument order.
        K0 = Run_Function.WeibullFit(Math1(n).K1, Math1(m).K1, maxk, maxr, MinX0, MaxX0, MinY0, MaxY0, NG, LoopSum, AbsError)
        n = MathIndex(Name_)
        Math1(n).m = 1
        Math1(n).K1 = K0
        Me.显示矩阵(K0, 1, n)
    End Sub

End Class
