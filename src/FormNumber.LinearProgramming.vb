' Parses text linear programs into coefficient arrays and passes them to Run_Function simplex
' routines, and also solves complex-valued linear systems by rewriting them as real ones. LineProg
' resolves symbolic arguments, rewrites each variable as "#index", reads every constraint into a
' row of coefficients plus a right-hand constant, and shifts variables by their lower bounds. For
' modes other than 2 it then builds a tableau with slack columns and bound rows, and calls the
' solver chosen by IsIntType. LinProgAssign passes a square matrix to Run_Function.LinProgAssign.
' PluralSolveEquation builds a doubled real system from one- or two-column matrices. All of them
' read inputs from Math1 and store results in the Math1 entries for the names in Names, showing
' each with 显示矩阵.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Imports System.Math

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    '***************************************************************************
    '子程序名 : 线性规划
    '描述    :用单纯型法求解线性规划问题
    '/////////////////////////////////////////////////////////////////////////
    '函数输入:
    '*f           :将要求最大值的表达式，以线性函数式输入
    '*c           :由线性约束方程的系数和常数项组成的向量。 
    '下列符号（空格）=、<=、>=、+、-、*
    '*x           :变量名串行，作为线性约束方程的变量。 
    '*x_down      :自变量x的下限
    '*x_up        :自变量x的上限 
    '*x_int       :确定各个自变量是 (1) 取整(0) 小数
    '*f_min       :f必须大于 f_min
    '/////////////////////////////////////////////////////////////////////////
    Sub LineProg(ByVal f As String, ByVal c As String, ByVal x As String, ByVal x_down As String, ByVal x_up As String, ByVal x_int As String, _
                ByVal f_min As String, ByRef IsIntType As Int16)

        Dim strf As String
        Dim m, m1, m2, i, j, g, u, max As Integer
        Dim f1, f2, max0 As Double
        Dim index() As Integer
        Dim low_down1(0) As Double, up_down(0) As Double
        Dim c1() As String
        Dim f_int As Double, f_int1() As Double
        Dim boolint(0), boolInf(0) As Boolean
        Dim boolEq() As Boolean
        Dim x1() As String
        Dim c0(), c_x1(), c4(,) As Double
        Dim str As String, Mathx As Matrix, mc, mx As Integer
        Dim index_m As Integer
        ' f, c and x may name symbolic variables; when GetSymIndex finds one, its stored text
        ' replaces the argument before parsing.
        index_m = GetSymIndex(f)
        If index_m <> -1 Then f = SymsMath(1, index_m)
        index_m = GetSymIndex(c)
        If index_m <> -1 Then c = SymsMath(1, index_m)
        index_m = GetSymIndex(x)
        If index_m <> -1 Then x = SymsMath(1, index_m)

        ' Runs of commas collapse to one, so splitting does not produce empty constraints or
        ' names.
        c = RegReplace(c, ",+", ",")
        x = RegReplace(x, ",+", ",")

        ' Every relation is reduced to the single character >, < or =, so the parsing loop can
        ' locate it with IndexOf and skip exactly one character after it.
        c = c.Replace(">=", ">").Replace("=>", ">").Replace("≥", ">")
        c = c.Replace("<=", "<").Replace("=<", "<").Replace("≤", "<")
        If c.Length = 1 Then DispContant("第2个参数有误")
        If c.StartsWith(",") Then c = Mid(c, 2, c.Length - 1)
        If c.EndsWith(",") Then c = Mid(c, 1, c.Length - 1)
        ' A variable list that is just a lone comma falls back to the single name x.
        If x.StartsWith(",") Then
            If x.Length = 1 Then
                x = "x"
            Else
                x = Mid(x, 2, x.Length - 1)
            End If
        End If

        If x.EndsWith(",") Then x = Mid(x, 1, x.Length - 1)
        x1 = x.Split(",")
        g = x1.Length - 1
        ' Matches a product of two factors with an optional leading minus, such as 3*#1 or -#1*3;
        ' operators, relations and commas cannot appear inside a factor.
        Dim xSearch As New Regex("-*[^-\+\*\=<>,]+\*[^-\+\*\=<>,]+")
        ' Turning every minus into +- lets a later Split on + yield signed terms, e.g. #0-2
        ' becomes the terms #0 and -2.
        c = c.Replace("-", "+-")
        f = f.Replace("-", "+-")
        ' Each whole-word variable name becomes # followed by its position, so the order of names
        ' in x fixes the column index used everywhere below.
        For i = 0 To g
            c = RegReplace(c, "\b" & x1(i) & "\b", "#" & i.ToString)
            f = RegReplace(f, "\b" & x1(i) & "\b", "#" & i.ToString)
        Next

        ' LinProgCall rewrites every product as #index*coefficient, so the parsers can take the
        ' index from between # and * and the coefficient from after *.
        c = xSearch.Replace(c, AddressOf LinProgCall)
        f = xSearch.Replace(f, AddressOf LinProgCall)

        c1 = c.Split(",")
        ' max is the index of the last constraint; c2 holds one row of variable coefficients per
        ' constraint, c3 its right-hand constant, and c_x the objective coefficients.
        max = c1.Length - 1
        ReDim boolEq(max)
        Dim c2(max, g), c3(max), c_x(g) As Double
        Try

            For i = 0 To max
                c = c1(i)
                ' Each constraint is stored as (variables of strf minus variables of str) <= or =
                ' (constant of str minus constant of strf). For > the left side goes into str, so
                ' a>b is handled as b<a; with no relation, the whole text is read as expression <=
                ' 0.
                m1 = c.IndexOf(">")
                If m1 <> -1 Then
                    boolEq(i) = False
                    str = Mid(c, 1, m1)
                    strf = Mid(c, m1 + 2, c.Length - m1 - 1)
                Else
                    m1 = c.IndexOf("<")
                    If m1 <> -1 Then
                        boolEq(i) = False
                        strf = Mid(c, 1, m1)
                        str = Mid(c, m1 + 2, c.Length - m1 - 1)
                    Else
                        m1 = c.IndexOf("=")
                        If m1 <> -1 Then
                            boolEq(i) = True
                            strf = Mid(c, 1, m1)
                            str = Mid(c, m1 + 2, c.Length - m1 - 1)
                        Else
                            strf = c
                            str = "0"
                            boolEq(i) = False
                        End If
                    End If
                End If
                ' A leading + left by the minus rewrite would make an empty first term after
                ' splitting, so it is removed.
                If strf.StartsWith("+") Then strf = Mid(strf, 2, strf.Length - 1)
                If str.StartsWith("+") Then str = Mid(str, 2, str.Length - 1)
                x1 = strf.Split("+")
                For m1 = 0 To x1.Length - 1
                    c = x1(m1)
                    ' Terms in strf add their coefficients and subtract their constants from c3;
                    ' the loop over str does the opposite. Example: #0+#1*2<4 gives c2(i,0)=1,
                    ' c2(i,1)=2 and c3(i)=4.
                    m2 = c.IndexOf("*")
                    If m2 = -1 Then
                        If c.StartsWith("-#") Then
                            ' With Option Strict Off, the digits after # convert implicitly to the
                            ' column index, so a bare -#2 subtracts 1 from column 2.
                            c2(i, Mid(c, 3, c.Length - 2)) -= 1
                        ElseIf c.StartsWith("#") Then
                            c2(i, Mid(c, 2, c.Length - 1)) += 1

                        Else
                            ' A term without # is a constant and moves to the right-hand side with
                            ' its sign flipped.
                            c3(i) -= CDbl(c)
                        End If
                    Else
                        ' Mid(c, 2, m2 - 1) is the index between # and *, and the text after * is
                        ' the coefficient; #1*-3 adds -3 to column 1.
                        c2(i, Mid(c, 2, m2 - 1)) += CDbl(Mid(c, m2 + 2, c.Length - m2 - 1))
                    End If
                Next
                x1 = str.Split("+")
                For m1 = 0 To x1.Length - 1
                    c = x1(m1)
                    m2 = c.IndexOf("*")
                    If m2 = -1 Then
                        If c.StartsWith("-#") Then
                            c2(i, Mid(c, 3, c.Length - 2)) += 1
                        ElseIf c.StartsWith("#") Then
                            c2(i, Mid(c, 2, c.Length - 1)) -= 1
                        Else
                            c3(i) += CDbl(c)
                        End If
                    Else


                        c2(i, Mid(c, 2, m2 - 1)) -= CDbl(Mid(c, m2 + 2, c.Length - m2 - 1))
                    End If
                Next
            Next
            ' The objective is parsed the same way; its constant terms build up in f2, which is
            ' added back to the optimum at the end.
            If f.StartsWith("+") Then f = Mid(f, 2, f.Length - 1)
            f2 = 0
            x1 = f.Split("+")
            For m1 = 0 To x1.Length - 1
                c = x1(m1)
                m2 = c.IndexOf("*")
                If m2 = -1 Then
                    If c.StartsWith("-#") Then
                        c_x(Mid(c, 3, c.Length - 2)) -= 1
                    ElseIf c.StartsWith("#") Then
                        c_x(Mid(c, 2, c.Length - 1)) += 1
                    Else
                        f2 += CDbl(c)
                    End If
                Else
                    c_x(Mid(x1(m1), 2, m2 - 1)) += CDbl(Mid(x1(m1), m2 + 2, x1(m1).Length - m2 - 1))
                End If
            Next

        Catch ex As Exception
            ' A bad index or a non-numeric coefficient in the constraints or objective ends the
            ' routine here, showing the exception text.
            DispContant("变量参数有误:" & ex.Message)
            Exit Sub
        End Try
        ' mc is the last column index: g+1 variable columns followed by one slack column per
        ' constraint, so columns run from 0 to g+max+1.
        mc = g + 1 + max
        ReDim up_down(mc)
        ReDim low_down1(g)
        ReDim boolInf(mc)

        ' The lower bound is either one number applied to every variable or a matrix variable with
        ' exactly g+1 elements, read row by row.
        i = GetMathIndex(x_down)
        If i = -1 Then
            Try
                f1 = CDbl(x_down)
            Catch ex As Exception
                DispContant("第4个参数有误")
                Exit Sub
            End Try
            For m1 = 0 To g
                low_down1(m1) = f1
            Next
        Else
            Mathx = Math1(i)
            If Mathx.K1.Length <> g + 1 Then DispContant("第4个参数元素个数与第3个参数不对应") : Exit Sub
            u = 0
            For m = 0 To Mathx.m - 1
                For m1 = 0 To Mathx.K1.Length \ Mathx.m - 1
                    low_down1(u) = Mathx.K1(m, m1) : u += 1
                Next
            Next
        End If
        ' boolInf marks columns with no upper bound. The text inf makes every variable unbounded;
        ' in a matrix, +Infinity marks single unbounded entries and -Infinity is rejected.
        If x_up = "inf" Then
            For m1 = 0 To g
                boolInf(m1) = True
            Next
        Else
            i = GetMathIndex(x_up)
            If i = -1 Then
                Try
                    f1 = CDbl(x_up)
                Catch ex As Exception
                    DispContant("第5个参数有误")
                    Exit Sub
                End Try
                For m1 = 0 To g
                    up_down(m1) = f1
                Next
            Else
                Mathx = Math1(i)
                If Mathx.K1.Length <> g + 1 Then DispContant("第5个参数元素个数与第3个参数不对应") : Exit Sub
                u = 0
                For m = 0 To Mathx.m - 1
                    For m1 = 0 To Mathx.K1.Length \ Mathx.m - 1
                        If System.Double.IsPositiveInfinity(Mathx.K1(m, m1)) Then
                            boolInf(u) = True
                        ElseIf System.Double.IsNegativeInfinity(Mathx.K1(m, m1)) Then
                            DispContant("第5个参数里有负无穷大数据")
                            Exit Sub
                        Else
                            up_down(u) = Mathx.K1(m, m1)
                        End If
                        u += 1
                    Next
                Next
            End If
        End If

        For m1 = 0 To g
            If boolInf(m1) = False Then
                If low_down1(m1) > up_down(m1) Then
                    DispContant("第4、5个参数里数据矛盾")
                    Exit Sub
                End If
            End If
        Next
        ' Substituting x = x' + lower moves every lower bound to zero: each constraint constant
        ' loses lower*coefficient, a finite upper bound becomes the range width, and the objective
        ' constant gains lower*c_x. For a 2-to-5 bound with row coefficient 3, c3 drops by 6 and
        ' the upper value becomes 3.
        For m1 = 0 To g
            If low_down1(m1) <> 0 Then
                For m = 0 To max
                    c3(m) -= low_down1(m1) * c2(m, m1)
                Next
                If boolInf(m1) = False Then up_down(m1) -= low_down1(m1)
                f2 += low_down1(m1) * c_x(m1)
            End If
            ' Widths within 1e-10 of zero snap to exactly 0, so the later nonzero tests add no
            ' bound row for them.
            If Abs(up_down(m1)) < 0.0000000001 Then up_down(m1) = 0

        Next
        ' Integer flags and an objective floor are read only when IsIntType is nonzero; a scalar
        ' x_int of 1 marks every variable integer, and a non-numeric one defaults to 1.
        If IsIntType <> 0 Then
            ReDim boolint(mc)
            m = GetMathIndex(x_int)
            If m = -1 Then
                Try
                    f_int = CInt(x_int)
                Catch ex As Exception
                    f_int = 1
                End Try
                For m1 = 0 To g
                    boolint(m1) = f_int = 1
                Next
            Else
                Mathx = Math1(m)
                If Mathx.K1.Length <> g + 1 Then DispContant("第6个参数与第3个参数不对应") : Exit Sub
                u = 0
                For m = 0 To Mathx.m - 1
                    For m1 = 0 To Mathx.K1.Length \ Mathx.m - 1
                        boolint(u) = 1 = CInt(Mathx.K1(m, m1)) : u += 1
                    Next
                Next
            End If
            ' f_min sets the floor for the objective: -inf means no floor, and text that does not
            ' convert falls back to -2.0E+200.
            f_min = GetSymMatrix(f_min)
            If f_min = "-inf" Then
                f_int = Double.NegativeInfinity
            Else
                Try
                    f_int = CDbl(f_min)
                Catch ex As Exception
                    f_int = -2.0E+200
                End Try
            End If
        End If
        ' mx counts variables with a finite, nonzero upper width; each gets its own row x_j + s =
        ' width and its own slack column, so rows and columns both grow by mx.
        mx = 0
        For i = 0 To g
            If boolInf(i) = False And up_down(i) <> 0 Then mx += 1
        Next
        If mx <> 0 Then
            mc = mc + mx
            ReDim Preserve boolInf(mc), up_down(mc), boolint(mc)
        End If
        ReDim c4(max + mx, mc), c_x1(mc), f_int1(mc)
        ReDim c0(max + mx), index(max + mx)
        ' Mode 2 flips rows so that every right-hand constant is nonnegative and counts the
        ' columns holding a negative coefficient; it builds no tableau.
        If IsIntType = 2 Then
            For i = 0 To max
                If c3(i) < 0 Then
                    c3(i) = -c3(i)
                    For j = 0 To g
                        c2(i, j) = -c2(i, j)
                    Next
                End If
            Next
            mx = 0
            For j = 0 To g
                For i = 0 To max
                    If c2(i, j) < 0 Then
                        mx += 1 : Exit For
                    End If
                Next
            Next
        Else
            ' Each constraint row copies its coefficients and gets a slack column with coefficient
            ' 1, which starts as the basic variable holding the row constant. Inequality slacks
            ' are unbounded; an equality slack keeps boolInf False and an upper value of 0, which
            ' holds it at zero.
            u = g
            For i = 0 To max
                For j = 0 To g
                    c4(i, j) = c2(i, j)
                Next
                u += 1
                If boolEq(i) = False Then boolInf(u) = True
                c4(i, u) = 1
                index(i) = u
                c0(i) = c3(i)
            Next

            ' Bound rows follow the constraint rows. Once a bound becomes a row, both the variable
            ' and its new slack are marked unbounded, so only the row carries that bound.
            i = max
            For j = 0 To g
                If boolInf(j) = False And up_down(j) <> 0 Then
                    i += 1 : u += 1
                    c4(i, u) = 1 : c4(i, j) = 1
                    index(i) = u : c0(i) = up_down(j) : boolInf(j) = True : boolInf(u) = True
                End If
            Next
            ' Only the original variables carry objective coefficients; slack columns stay 0.
            For j = 0 To g
                c_x1(j) = c_x(j)
            Next
        End If
        ' max0 passes the objective floor minus f2, because the solver sees the objective without
        ' its constant. A result of -1 means infeasible and 1 means unbounded, as the messages
        ' below show.
        If IsIntType = 1 Then
            max0 = f_int - f2
            i = Run_Function.LinProgRegInt(c_x1, c4, c0, f_int1, boolint, boolInf, up_down, index, max0, c0.Length - 1, c_x1.Length - 1)

        ElseIf IsIntType = 0 Then
            i = Run_Function.LinProgReg(c_x1, c4, c0, f_int1, boolInf, up_down, index, max0, c0.Length - 1, c_x1.Length - 1)

        ElseIf IsIntType = 3 Then
            ' Mode 3 passes the untableaued c_x, c2, c3 and boolEq to LinProgSK and maps its
            ' Boolean result to 0 or -1.
            If Run_Function.LinProgSK(c_x, c2, c3, boolEq, f_int1, max0) = True Then
                i = 0
            Else
                i = -1
            End If
        End If
        If i = -1 Then DispContant("此规划无解") : Exit Sub
        If i = 1 Then DispContant("此规划无界,即在此限制条件下的最大值为无穷大") : Exit Sub
        ' Adding f2 back restores both the objective's own constant and the lower-bound shift. For
        ' objective x+1 with x from 2 to 6, f2 = 1+2 = 3, so a solver optimum of 4 for x' is
        ' reported as 7.
        max0 = max0 + f2
        i = MathIndex(Names(0))
        Math1(i).K1(0, 0) = max0
        Math1(i).m = 1
        显示矩阵(Math1(i).K1, 1, i)

        If Names.Length > 1 Then

            ' The optional second output gets the first g+1 solution entries with their lower
            ' bounds added back, which undoes the shift.
            i = MathIndex(Names(1))
            ReDim Math1(i).K1(0, g)
            For u = 0 To g
                Math1(i).K1(0, u) = f_int1(u) + low_down1(u)
            Next
            Math1(i).m = 1
            显示矩阵(Math1(i).K1, 1, i)
        End If
    End Sub

    ''' <summary>
    ''' Called once for each product matched by xSearch: -#2*3 becomes #2*-3, 3*#2 becomes #2*3,
    ''' -3*#2 becomes #2*-3, and a product already starting with # is returned unchanged. Mid is
    ''' 1-based while IndexOf is 0-based, so position m+2 is the first character after *.
    ''' </summary>
    Private Function LinProgCall(ByVal temp As Match) As String
        Dim m As Integer
        LinProgCall = temp.Value

        If LinProgCall.StartsWith("-#") Then
            m = LinProgCall.IndexOf("*")
            Return Mid(LinProgCall, 2, m) & "-" & Mid(LinProgCall, m + 2, LinProgCall.Length - m - 1)
        ElseIf LinProgCall.StartsWith("#") Then
            Return LinProgCall
        End If
        m = LinProgCall.IndexOf("*")
        Return Mid(LinProgCall, m + 2, LinProgCall.Length - m - 1) + "*" & Mid(LinProgCall, 1, m)
    End Function

    ''' <summary>
    ''' Takes one square matrix variable (element count equal to rows squared), lets
    ''' Run_Function.LinProgAssign fill a 1×n row, and stores that row in the first output and the
    ''' function's return value in the optional second output.
    ''' </summary>
    Private Sub LinProgAssign(ByVal c As String)

        Dim arry(,) As Double
        Dim i As Integer
        i = GetMathIndex(c)
        If i = -1 Then DispContant("参数必须为矩阵变量") : Exit Sub
        If Math1(i).K1.Length <> Pow(Math1(i).m, 2) Then DispContant("接收的参数必须为方阵") : Exit Sub
        ReDim arry(0, Math1(i).m - 1)
        Dim ret As Double
        ret = Run_Function.LinProgAssign(Math1(i).K1, arry)

        i = MathIndex(Names(0))

        Math1(i).m = 1
        Math1(i).K1 = arry
        显示矩阵(arry, 1, i)
        If Names.Length > 1 Then

            i = MathIndex(Names(1))
            Math1(i).m = 1
            Math1(i).K1(0, 0) = ret
            显示矩阵(Math1(i).K1, 1, i)
        End If
    End Sub

    ''' <summary>
    ''' Coefficient matrices and the right-hand side are given as one column (real) or two columns
    ''' (real, imaginary). var lists the coefficient matrix names, then the right-hand side, then
    ''' optionally a type argument saying which unknowns are complex.
    ''' </summary>
    Private Sub PluralSolveEquation(ByRef var() As String)
        Dim coef(,), rhs(,) As Double
        Dim idx As Integer
        Dim hasPlural As Boolean
        Dim i1, col, cnt, colMax As Integer
        Dim mats() As Matrix
        Dim matB As Matrix
        Dim boolPlural(0) As Boolean
        ' The last argument is read as a type argument when var has other than two entries and
        ' that argument is either not a matrix or a single-row matrix.
        cnt = var.Length - 1
        idx = GetMathIndex(var(cnt))
        Dim sol(,), result(,) As Double
        Dim sumSq As Double
        Dim fit(,), pair(,) As Double
        If cnt <> 1 AndAlso (idx = -1 OrElse Math1(idx).m = 1) Then
            If idx = -1 Then
                ReDim boolPlural(cnt - 2)
                ' A non-matrix type argument of 1 makes every unknown complex; any other text
                ' leaves all of them real.
                If var(cnt) = "1" Then
                    For i1 = 0 To cnt - 2
                        boolPlural(i1) = True
                    Next
                End If
            ElseIf Math1(idx).K1.Length = 1 Then
                ReDim boolPlural(cnt - 2)
                If Math1(idx).K1(0, 0) = 1 Then
                    For i1 = 0 To cnt - 2
                        boolPlural(i1) = True
                    Next
                End If
            ElseIf Math1(idx).K1.Length <> cnt - 1 Then
                DispContant("最后1个指定变量类型的数据有误") : Exit Sub
            Else
                ReDim boolPlural(cnt - 2)
                For i1 = 0 To cnt - 2
                    boolPlural(i1) = 1 = Math1(idx).K1(0, i1)
                Next
            End If
            cnt -= 1
            idx = GetMathIndex(var(cnt))
        Else
            ' Without a type argument, every unknown is treated as complex.
            ReDim boolPlural(cnt - 1)
            For i1 = 0 To cnt - 1
                boolPlural(i1) = True
            Next
        End If
        If idx = -1 Then DispContant("等式右边常数项必须为矩阵变量") : Exit Sub
        ' cnt becomes the index of the last coefficient matrix; matB is the right-hand side.
        cnt -= 1
        ReDim mats(cnt)
        hasPlural = False
        matB = Math1(idx)
        ' K1.Length equal to m means one column, and 2m means two columns; anything wider is
        ' rejected.
        If Not (matB.K1.Length = matB.m) And Not (matB.K1.Length = matB.m + matB.m) Then DispContant("等式右边常数项矩阵列数不能超过2") : Exit Sub
        hasPlural = Not (matB.K1.Length = matB.m)
        For i1 = 0 To cnt
            idx = GetMathIndex(var(i1))
            If idx = -1 Then DispContant("第" & (i1 + 1).ToString & "个参数必须为矩阵变量") : Exit Sub
            mats(i1) = Math1(idx)
            If mats(i1).m <> matB.m Then DispContant("第" & (i1 + 1).ToString & "个参数和等式右边常数项矩阵的行数不一致") : Exit Sub
            If Not (mats(i1).K1.Length = matB.m) And Not (mats(i1).K1.Length = matB.m + matB.m) Then DispContant("第" & (i1 + 1).ToString & "个参数矩阵列数不能超过2") : Exit Sub
            If Not hasPlural Then hasPlural = Not (mats(i1).K1.Length = matB.m)
        Next
        If Not hasPlural Then DispContant("请使用实数函数进行求解") : Exit Sub
        ' colMax is the last unknown column: two columns per complex unknown (real and imaginary
        ' part) and one per real unknown, so one complex and one real unknown give columns 0 to 2.
        colMax = -1
        For i1 = 0 To cnt
            If boolPlural(i1) Then
                colMax += 2
            Else
                colMax += 1
            End If
        Next
        ' The real system has 2m rows: rows 0 to m-1 hold the imaginary part of each equation and
        ' rows m to 2m-1 the real part.
        ReDim coef(matB.m + matB.m - 1, colMax)
        ReDim rhs(matB.m + matB.m - 1, 0)
        ReDim sol(0, 0)
        ReDim result(cnt, 1)
        col = 0
        ' For a*z with a = ar + i*ai and z = zr + i*zi, the real part is ar*zr - ai*zi and the
        ' imaginary part is ai*zr + ar*zi. So the zr column gets ai in the imaginary rows and ar
        ' in the real rows, and the zi column gets ar and -ai.
        For i1 = 0 To cnt
            If mats(i1).K1.Length = matB.m + matB.m Then
                For idx = 0 To matB.m - 1
                    coef(idx, col) = mats(i1).K1(idx, 1)
                Next
            End If
            For idx = 0 To matB.m - 1
                coef(idx + matB.m, col) = mats(i1).K1(idx, 0)
            Next
            If boolPlural(i1) Then
                col += 1
                For idx = 0 To matB.m - 1
                    coef(idx, col) = mats(i1).K1(idx, 0)
                Next
                If mats(i1).K1.Length = matB.m + matB.m Then
                    For idx = 0 To matB.m - 1
                        coef(idx + matB.m, col) = -mats(i1).K1(idx, 1)
                    Next
                End If
            End If
            col += 1
        Next
        ' The right-hand side uses the same layout, imaginary part on top and real part below; a
        ' real right-hand side leaves the top half at 0.
        If matB.m <> matB.K1.Length Then
            For idx = 0 To matB.m - 1
                rhs(idx, 0) = matB.K1(idx, 1)
            Next
        End If
        For idx = 0 To matB.m - 1
            rhs(idx + matB.m, 0) = matB.K1(idx, 0)
        Next
        sol = Run_Function.Math_Matrix_Div_Gauss(coef, rhs, False)
        If sol Is Nothing Then DispContant("求解失败，请仔细检查矩阵是否有误") : Exit Sub
        ' result has one row per unknown, with the real part in column 0 and the imaginary part in
        ' column 1, which stays 0 for real unknowns; i1 walks through sol, skipping an extra entry
        ' after each complex unknown.
        i1 = 0
        For idx = 0 To cnt
            result(idx, 0) = sol(i1, 0)
            If boolPlural(idx) Then
                i1 += 1
                result(idx, 1) = sol(i1, 0)
            End If
            i1 += 1
        Next
        cnt += 1
        idx = MathIndex(Names(0))
        Math1(idx).m = cnt
        Math1(idx).K1 = result
        显示矩阵(result, cnt, idx)
        ' The optional outputs measure the fit. coef*sol is compared with rhs: DataPearson gets
        ' the fitted and given values as two columns, element (1,0) of its result goes to the
        ' second output, and the sum of squared residuals goes to the third.
        If Names.Length > 1 Then
            ReDim fit(matB.m + matB.m - 1, 0)
            ReDim pair(matB.m + matB.m - 1, 1)
            Run_Function.Math_Matrix_Mul(coef, sol, sol.Length, fit)
            sumSq = 0
            For idx = 0 To matB.m + matB.m - 1
                pair(idx, 0) = fit(idx, 0)
                pair(idx, 1) = rhs(idx, 0)
                sumSq += Pow(fit(idx, 0) - rhs(idx, 0), 2)
            Next
            sol = Run_Function.DataPearson(pair, matB.m + matB.m - 1, 1)
            idx = MathIndex(Names(1))
            Math1(idx).m = 1
            Math1(idx).K1(0, 0) = sol(1, 0)
            显示矩阵(Math1(idx).K1, 1, idx)
            If Names.Length > 2 Then
                idx = MathIndex(Names(2))
                Math1(idx).m = 1
                Math1(idx).K1(0, 0) = sumSq
                显示矩阵(Math1(idx).K1, 1, idx)
            End If
        End If
    End Sub

End Class
