' Builds special matrices (grids, magic squares, Hankel, Vandermonde, Cauchy, Hadamard), finds
' smallest prime factors, and evaluates stored expressions after substituting values or other
' expressions. Most builders fill a ByRef 2-D array, and the caller passes the row count
' separately because columns are derived from Length. Meshgrid, SymReplaceValue and DispError
' store their result in the math1 entry found by name and show it with 显示矩阵, while SymReplaceSym
' writes into SymsMath. The two substitution routines generate VB source containing a Function
' Main, hand it to RunCode, and parse the returned text. Magic picks one of three builders,
' Magic_2 calls Magic_1 four times, and Hadamard checks the order before the recursive
' Hadamard_Call.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Builds a square grid in which every row is the same sequence start, start+step, ..., so each
    ''' column is constant. An empty comment gives -5 to 5 by 1, "a:b" uses step (b-a)/10, and
    ''' "a:s:b" uses step s. The result is stored as matrix name_.
    ''' </summary>
    Private Sub Meshgrid(ByVal comment As String, ByVal name_ As String)

        Dim start_, end_, steps As Double
        Dim total As Integer
        Dim i, j As Integer
        Dim temp(,) As Double

        If comment = "" Then
            start_ = -5
            end_ = 5
            steps = 1
            GoTo L1
        End If

        Dim str() As String = comment.Split(":")
        Try
            If str.Length = 2 Then
                start_ = GetSymMatrix(str(0))
                end_ = GetSymMatrix(str(1))
                ' With two parts the range is split into ten steps, giving 11 points. When a
                ' equals b the step is 0, which is rejected at L1.
                steps = (end_ - start_) / 10
            ElseIf str.Length = 3 Then
                start_ = GetSymMatrix(str(0))
                steps = GetSymMatrix(str(1))
                end_ = GetSymMatrix(str(2))
                ' The step must point from start toward end, so 0:-1:5 is rejected while 5:-1:0 is
                ' accepted.
                If Sign(steps) <> Sign(end_ - start_) Then DispContant("错误的数字参数") : Exit Sub
            Else
                DispContant("错误的参数")
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("错误的非数字参数") : Exit Sub
        End Try
L1:
        If steps = 0 Then DispContant("步长不能为0") : Exit Sub

        ' Assigning the Double quotient to an Integer rounds to the nearest value under Option
        ' Strict Off. With the defaults, (5-(-5))/1 = 10, which gives an 11x11 matrix.
        total = (end_ - start_) / steps

        ReDim temp(total, total)

        ' The outer loop walks columns and start_ advances after each one, so column j holds
        ' start+j*steps in every row.
        For j = 0 To total
            For i = 0 To total
                temp(i, j) = start_
            Next
            start_ = start_ + steps
        Next

        i = MathIndex(name_)

        ' m holds the row count, total+1, and is set before SetK.
        math1(i).m = total + 1
        math1(i).SetK(temp)

        显示矩阵(temp, total + 1, i)
    End Sub


    ''' <summary>
    ''' Sizes k to n x n and chooses a construction for multiples of 4, other even orders, or odd
    ''' orders. The values run from start to start+n*n-1.
    ''' </summary>
    Private Sub Magic(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        ReDim k(n - 1, n - 1)

        If n Mod 4 = 0 Then
            Magic_4(n, start, k)
        ElseIf n Mod 2 = 0 Then
            Magic_2(n, start, k)
        Else
            Magic_1(n, start, k)
        End If
    End Sub

    ''' <summary>
    ''' Fills an odd-order square that the caller has already sized. The first value goes in the top
    ''' middle, and each next value goes one row up and one column right, with wraparound. If that
    ''' cell is taken, the value goes one row below the previous cell instead. For n=3 and start=1
    ''' the rows are 8 1 6, 3 5 7, 4 9 2.
    ''' </summary>
    Private Sub Magic_1(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        n = n - 1 '2*m+1=n
        Dim a, b, c As Integer
        b = n \ 2 : k(0, b) = start : a = 0 '中间上面一行的数填入中间位置

        ' k.Length is n squared, so this places every value after the first.
        For c = 1 To k.Length - 1
            b = b + 1 : a = a - 1 '上一行、右一列

            '当它跑出规定的区域时，让它回到应有的位置
            If a < 0 Then a = n
            If b > n Then b = 0
            ' A taken cell is recognised by a value above zero, which relies on the zeros ReDim
            ' leaves in cells not yet filled.
            If k(a, b) > 0 Then
                ' Because a has already moved up, a+2 is the row below the previous cell. If a=n,
                ' the previous row was 0, so the row below is 1. b moves back one column in the
                ' same wrapping way.
                If a = n Then '当它要填入的位置已有数字时，它便不按你预定的路线走了
                    a = 1
                Else
                    a = a + 2
                    If a > n Then a = 0
                End If
                If b = 0 Then
                    b = n
                Else
                    b = b - 1
                    If b < 0 Then b = n
                End If
            End If
            k(a, b) = c + start
        Next
    End Sub

    ''' <summary>
    ''' Builds an order n = 2(2m+1) square from four odd squares of order h = n/2. They hold values
    ''' from start, start+h², start+2h² and start+3h², placed top-left, bottom-right, top-right and
    ''' bottom-left. Columns are then swapped between pairs of quadrants.
    ''' </summary>
    Private Sub Magic_2(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        ' From here n is the last index inside a quadrant, which is 2m.
        n = n \ 2 - 1 '2*(2*m+1)=n

        Dim k1(n, n), k2(n, n), k3(n, n), k4(n, n) As Double
        Dim i, j, t As Integer
        Dim sum As Double = (n + 1) * (n + 1)

        Magic_1(n + 1, start, k1)
        start = start + sum
        Magic_1(n + 1, start, k2)
        start = start + sum
        Magic_1(n + 1, start, k3)
        start = start + sum
        Magic_1(n + 1, start, k4)
        start = start + sum

        ' n is even here, so t is exactly m.
        t = n / 2
        ' k1 and k4 swap the first m columns of every row except the middle one. The middle row
        ' swaps the m columns that start at its centre column. For n=6 this means column 0 in rows
        ' 0 and 2, and column 1 in row 1.
        For j = 0 To n
            If j <> t Then
                For i = 0 To t - 1
                    sum = k1(j, i) : k1(j, i) = k4(j, i) : k4(j, i) = sum 'K1右边的数与k4的交换
                Next
            Else
                '第t列数与K1同列的数及之下面的数与k4的交换
                For i = j To j + t - 1
                    sum = k1(j, i) : k1(j, i) = k4(j, i) : k4(j, i) = sum '第t列数与K1,K4
                Next
            End If
        Next

        '交换K2左边的数
        t = n - t + 2
        ' t is now m+2, so k2 and k3 swap their last m-1 columns. For n=6 this range is empty.
        For j = 0 To n
            For i = t To n
                sum = k2(j, i) : k2(j, i) = k3(j, i) : k3(j, i) = sum
            Next
        Next

        ' Quadrants are offset by h = n+1: k1 top-left, k3 top-right, k4 bottom-left, k2
        ' bottom-right.
        For j = 0 To n
            For i = 0 To n
                k(j, i) = k1(j, i)
                k(j, i + n + 1) = k3(j, i)
                k(j + n + 1, i) = k4(j, i)
                k(j + n + 1, i + n + 1) = k2(j, i)
            Next
        Next
    End Sub


    ''' <summary>
    ''' Fills start+0 to start+N²-1 row by row, then swaps chosen cells with their point mirror
    ''' (n-i, n-j). For N=4 and start=1 the swapped cells are the two diagonals, so the first row
    ''' becomes 16 2 3 13.
    ''' </summary>
    Private Sub Magic_4(ByVal n As Integer, ByVal start As Double, ByRef k(,) As Double)
        Dim sum As Double
        n = n - 1 '4*m=n
        Dim i, j, t As Integer

        For i = 0 To n
            t = i * (n + 1) '每行开头的值
            For j = 0 To n
                k(i, j) = t + j + start '产生自然排列的魔方表。
            Next
        Next

        ' t is N/2-1, the last index of the top half. Only the top half is visited, because each
        ' swap also moves the mirrored bottom cell.
        t = n \ 2
        ' In the top-left quadrant cells with even i+j are swapped. In the top-right quadrant
        ' cells with odd i+j are swapped.
        For i = 0 To t
            For j = 0 To t
                If (i + j) Mod 2 = 0 Then sum = k(i, j) : k(i, j) = k(n - i, n - j) : k(n - i, n - j) = sum
            Next
        Next

        For i = 0 To t
            For j = t + 1 To n
                If (i + j) Mod 2 = 1 Then sum = k(i, j) : k(i, j) = k(n - i, n - j) : k(n - i, n - j) = sum
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds an L x L matrix, where L is the element count of k. k is read column by column into
    ''' the first column, and each later column is the previous one shifted up by one, with zeros
    ''' below the anti-diagonal. For k = [1 2 3] the rows are 1 2 3, 2 3 0, 3 0 0.
    ''' </summary>
    Private Sub Hankel(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        Dim i, j, hk_x, hk_y As Integer
        hk_y = ((k.Length \ m) - 1)
        m = m - 1
        hk_x = k.Length - 1

        ReDim ret(hk_x, hk_x)
        hk_x = 0
        For j = 0 To hk_y
            For i = 0 To m
                ret(hk_x, 0) = k(i, j)
                hk_x = hk_x + 1
            Next
        Next
        ' The inner loop stops one row short, so the last row stays zero after column 0.
        hk_x = hk_x - 1
        For j = 1 To hk_x
            For i = 0 To hk_x - 1
                ret(i, j) = ret(i + 1, j - 1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds an L x L matrix whose columns are the elements of k read row by row, unlike Hankel's
    ''' column order. Row p holds each element raised to the power p. For k = [1 2 3] the rows are 1
    ''' 1 1, 1 2 3, 1 4 9.
    ''' </summary>
    Private Sub Vandermonde(ByVal k(,) As Double, ByVal m As Integer, ByRef ret(,) As Double)
        Dim i, j, hk_y As Integer
        hk_y = (k.Length / m - 1)
        Dim hk_x As Integer = k.Length - 1
        Dim hk_t() As Double
        m = m - 1
        ReDim ret(hk_x, hk_x)
        ReDim hk_t(hk_x)
        For i = 0 To hk_x
            ret(0, i) = 1
        Next
        hk_x = 0
        For j = 0 To m
            For i = 0 To hk_y
                hk_t(hk_x) = k(j, i)
                hk_x = hk_x + 1
            Next
        Next
        hk_x = hk_x - 1
        For i = 0 To hk_x
            ret(1, i) = hk_t(i)
        Next

        ' i is the row and j the exponent, and they advance together so j always equals i.
        i = 2
        j = 1
        While i <= hk_x
            j = j + 1
            For hk_y = 0 To hk_x
                ret(i, hk_y) = hk_t(hk_y) ^ j
            Next
            i = i + 1
        End While
    End Sub
    ''' <summary>
    ''' Flattens x and y row by row and sets ret(i,j) = 1/(x_i - y_j), with one row per x element
    ''' and one column per y element. It returns 0 at the first zero difference, leaving ret partly
    ''' filled; otherwise it returns the row count. For x = [1 2] and y = [0] the result is the
    ''' column 1, 0.5.
    ''' </summary>
    Private Function Cauchy(ByVal x(,) As Double, ByVal y(,) As Double, ByVal x_m As Integer, ByVal y_m As Integer, ByRef ret(,) As Double) As Integer
        Dim i, j, k As Integer
        Dim t_x, t_y As Integer
        Dim px() As Double
        Dim py() As Double

        t_x = (x.Length \ x_m) - 1 : t_y = (y.Length \ y_m) - 1
        ReDim px(x.Length - 1)
        ReDim py(y.Length - 1)
        x_m = x_m - 1 : y_m = y_m - 1

        k = 0
        For i = 0 To x_m
            For j = 0 To t_x
                px(k) = x(i, j)
                k = k + 1
            Next
        Next

        k = 0
        For i = 0 To y_m
            For j = 0 To t_y
                py(k) = y(i, j)
                k = k + 1
            Next
        Next

        x_m = x.Length - 1
        y_m = y.Length - 1
        ReDim ret(x_m, y_m)
        For i = 0 To x_m
            For j = 0 To y_m
                ret(i, j) = px(i) - py(j)
                If ret(i, j) = 0 Then Return 0
                ret(i, j) = 1 / ret(i, j)
            Next
        Next
        Return x_m + 1
    End Function

    ''' <summary>
    ''' Accepts n = 2^a, 12·2^a or 20·2^a. Otherwise it returns 0 and leaves k untouched; on success
    ''' it sizes k to n x n and returns n. The test for 12 runs first, so 24 and 40 reduce to 2 and
    ''' pass, while 60 reduces to 5 and fails.
    ''' </summary>
    Private Function Hadamard(ByVal n As Integer, ByRef k(,) As Double) As Integer
        Dim t As Integer
        If n Mod 12 = 0 Then
            t = n \ 12
        ElseIf n Mod 20 = 0 Then
            t = n \ 20
        Else
            t = n
        End If
        While t > 1
            If t Mod 2 = 1 Then Return 0
            t = t \ 2
        End While

        ReDim k(n - 1, n - 1)
        Hadamard_Call(n, k)
        Return n
    End Function
    ''' <summary>
    ''' Orders 1, 12 and 20 are written directly. Any other order is built from a matrix of half its
    ''' size as [H H; H -H].
    ''' </summary>
    Private Sub Hadamard_Call(ByVal n As Integer, ByRef k(,) As Double)
        Dim i, j, t_x As Integer

        If n = 1 Then
            k(0, 0) = 1
            Exit Sub
        End If

        ' For order 12, the first row and first column are 1 and the rest of the diagonal is -1.
        ' Above the diagonal, each entry depends only on d = j-i: it is +1 for d in 1, 3, 4, 5, 9
        ' (the nonzero squares mod 11) and -1 otherwise. The mirrored cell below the diagonal gets
        ' the opposite sign.
        If n = 12 Then
            For i = 0 To 11
                k(i, 0) = 1
                k(0, i) = 1
            Next

            For i = 1 To 11
                k(i, i) = -1
            Next

            For i = 2 To 11
                k(i, i - 1) = -1
                k(i - 1, i) = 1
            Next

            For i = 3 To 11
                k(i, i - 2) = 1
                k(i - 2, i) = -1
            Next


            For i = 4 To 11
                k(i, i - 3) = -1
                k(i - 3, i) = 1
            Next

            For i = 5 To 11
                k(i, i - 4) = -1
                k(i - 4, i) = 1
            Next

            For i = 6 To 11
                k(i, i - 5) = -1
                k(i - 5, i) = 1
            Next

            For i = 7 To 11
                k(i, i - 6) = 1
                k(i - 6, i) = -1
            Next

            For i = 8 To 11
                k(i, i - 7) = 1
                k(i - 7, i) = -1
            Next

            For i = 9 To 11
                k(i, i - 8) = 1
                k(i - 8, i) = -1
            Next

            ' These six cells complete distances 9 and 10, which the band loops do not reach.
            k(10, 1) = -1
            k(1, 10) = 1


            k(11, 1) = 1 : k(1, 11) = -1
            k(11, 2) = -1 : k(2, 11) = 1
            Exit Sub
        End If
        '花了40页纸才得出999的那个行与列，汗哪!
        If n = 20 Then
            ' For order 20, the first row and first column are 1. For rows and columns 1 to 19,
            ' each entry depends only on (i+j) mod 19. It is +1 for remainders 1, 4, 5, 10, 12,
            ' 14, 15, 16 and 17, and -1 otherwise. Each loop writes one anti-diagonal, starting
            ' with sums 2 and 3 set directly.
            For i = 0 To 19
                k(i, 0) = 1
                k(0, i) = 1
            Next

            k(1, 1) = -1
            k(1, 2) = -1
            k(2, 1) = -1

            For i = 3 To 1 Step -1
                k(i, 4 - i) = 1
            Next

            For i = 4 To 1 Step -1
                k(i, 5 - i) = 1
            Next

            For i = 5 To 1 Step -1
                k(i, 6 - i) = -1
            Next


            For i = 6 To 1 Step -1
                k(i, 7 - i) = -1
            Next

            For i = 7 To 1 Step -1
                k(i, 8 - i) = -1
            Next

            For i = 8 To 1 Step -1
                k(i, 9 - i) = -1
            Next

            For i = 9 To 1 Step -1
                k(i, 10 - i) = 1
            Next

            For i = 10 To 1 Step -1
                k(i, 11 - i) = -1
            Next

            For i = 11 To 1 Step -1
                k(i, 12 - i) = 1
            Next

            For i = 12 To 1 Step -1
                k(i, 13 - i) = -1
            Next

            For i = 13 To 1 Step -1
                k(i, 14 - i) = 1
            Next

            For i = 14 To 1 Step -1
                k(i, 15 - i) = 1
            Next

            For i = 15 To 1 Step -1
                k(i, 16 - i) = 1
            Next

            For i = 16 To 1 Step -1
                k(i, 17 - i) = 1
            Next

            For i = 17 To 1 Step -1
                k(i, 18 - i) = -1
            Next
            For i = 18 To 1 Step -1
                k(i, 19 - i) = -1
            Next

            ' These loops write anti-diagonals with sums 20 through 36. The last three cells close
            ' sums 37 and 38.
            For i = 1 To 19
                k(20 - i, i) = 1
            Next


            For i = 2 To 19
                k(21 - i, i) = -1
            Next


            For i = 3 To 19
                k(22 - i, i) = -1
            Next


            For i = 4 To 19
                k(23 - i, i) = 1
            Next


            For i = 5 To 19
                k(24 - i, i) = 1
            Next

            For i = 6 To 19
                k(25 - i, i) = -1
            Next


            For i = 7 To 19
                k(26 - i, i) = -1
            Next

            For i = 8 To 19
                k(27 - i, i) = -1
            Next


            For i = 9 To 19
                k(28 - i, i) = -1
            Next


            For i = 10 To 19
                k(29 - i, i) = 1
            Next

            For i = 11 To 19
                k(30 - i, i) = -1
            Next

            For i = 12 To 19
                k(31 - i, i) = 1
            Next

            For i = 13 To 19
                k(32 - i, i) = -1
            Next


            For i = 14 To 19
                k(33 - i, i) = 1
            Next

            For i = 15 To 19
                k(34 - i, i) = 1
            Next


            For i = 16 To 19
                k(35 - i, i) = 1
            Next


            For i = 17 To 19
                k(36 - i, i) = 1
            Next

            k(18, 19) = -1
            k(19, 18) = -1
            k(19, 19) = -1
        Else
            ' Builds the half-size matrix recursively and copies it into all four quadrants,
            ' negated in the bottom-right. For n=2 the result is 1 1, 1 -1.
            i = n / 2
            j = i - 1
            Dim k1(j, j) As Double
            Hadamard_Call(i, k1)

            For i = 0 To j
                For t_x = 0 To j
                    k(i, t_x) = k1(i, t_x)
                    k(i + j + 1, t_x) = k1(i, t_x)
                    k(i, t_x + j + 1) = k1(i, t_x)
                    k(i + j + 1, t_x + j + 1) = -k1(i, t_x)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns a same-shaped matrix of codes: 0 for a prime and the smallest prime factor for a
    ''' composite. It gives -1 for a value more than 0.01 from an integer, a value below 2, or one
    ''' that fails conversion to Long. For example, 2 gives 0, 9 gives 3, 10 gives 2, and both 1 and
    ''' 2.5 give -1.
    ''' </summary>
    Private Function IsPrimeNumber(ByVal A0(,) As Double) As Double(,)
        Dim result(,) As Double
        Dim n, m, i, _i, j, t_x, t_y As Integer
        Dim temp As Long
        Dim Nums(0) As Boolean

        t_x = A0.GetLength(0)
        t_y = A0.Length \ t_x - 1 : t_x = t_x - 1
        ReDim result(t_x, t_y)
        For m = 0 To t_x
            For n = 0 To t_y
                Try
                    ' The Double is rounded into a Long, and the difference check rejects
                    ' non-integers, so 2.005 still counts as 2.
                    temp = A0(m, n)
                    If Abs(temp - A0(m, n)) >= 0.01 Then
                        result(m, n) = -1
                        Continue For
                    End If
                    If temp < 2 Then
                        result(m, n) = -1
                        Continue For
                    ElseIf temp = 2 Then
                        ' Leaving the default 0 marks 2 as prime.
                        Continue For
                    ElseIf temp Mod 2 = 0 Then
                        result(m, n) = 2
                        Continue For
                    End If

                    ' Rounding the square root never gives less than its floor, so every divisor
                    ' up to the root is tried. Below 3 no odd divisor is possible and the code
                    ' stays 0; for example, 5 gives 2.
                    j = temp ^ 0.5
                    If j < 3 Then Continue For

                    ' Nums is a sieve over 3..j. Even entries are struck out, and each odd prime
                    ' that does not divide temp strikes out its multiples, so only primes are
                    ' tried.
                    ReDim Nums(j)
                    i = 1 : _i = 3
                    For i = 3 To j
                        Nums(i) = True 'from 3 to sqrt(n)
                    Next

                    For i = 4 To j Step 2
                        Nums(i) = False
                    Next
                    GoTo L1
' L0 moves to the next odd candidate, and past j the element stays 0, meaning prime. L1 skips
' struck-out candidates and stops at the first divisor. Continue For resumes the loop over n.
L0:
                    _i += 2
                    If _i > j Then Continue For
L1:
                    If Not Nums(_i) Then GoTo L0
                    If temp Mod _i = 0 Then result(m, n) = _i : Continue For
                    For i = _i + _i To j Step _i
                        Nums(i) = False
                    Next
                    GoTo L0
                Catch ex As Exception
                    result(m, n) = -1
                End Try

            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' Evaluates expression f, or the stored symbol named f, with variables bound from a. The first
    ''' half of a lists names; the second half gives numbers or matrix names. Each element is
    ''' evaluated through generated code and the result is stored as matrix Name_. For example, f =
    ''' x^2+y with a = x,y,2,3 yields the 1x1 matrix 7.
    ''' </summary>
    Private Sub SymReplaceValue(ByVal f As String, ByVal a As String, ByVal Name_ As String)
        Dim letters() As String = a.Split(",")
        Dim t_x As Integer = letters.Length
        If t_x Mod 2 = 1 Then DispContant("symvalue参数个数有问题") : Exit Sub
        t_x = GetSymIndex(f)
        If t_x > -1 Then f = SymsMath(1, t_x)

        Dim k(,) As Double = {{0}}, k1(,) As Double = {{0}}
        Dim letters_num As Integer = 0
        t_x = letters.Length \ 2
        ' Only the names are checked for duplicates, each against all earlier ones, so x,x,1,2 is
        ' rejected.
        Dim i As Integer = t_x - 1 '变量名去除重复
        Dim j As Integer
        While i > 0
            j = i - 1
            While j >= 0
                If letters(i) = letters(j) Then DispContant("重复替换的符号变量:" + letters(i)) : Exit Sub
                j = j - 1
            End While
            i = i - 1
        End While

        ' Finds the first value that names a matrix; i stays -1 if every value is a plain number.
        While t_x < letters.Length
            i = GetMathIndex(letters(t_x))
            If i <> -1 Then Exit While
            t_x = t_x + 1
        End While
        t_x = letters.Length \ 2
        Dim m, rows, cols, count As Integer

        ' When all values are numbers, k has one row per name and one column. Assigning the text
        ' converts it to Double, and text that cannot convert ends with the parameter message.
        If i = -1 Then
            ReDim k(t_x - 1, 0)
            Try
                While t_x < letters.Length
                    k(letters_num, 0) = letters(t_x)
                    letters_num = letters_num + 1
                    t_x = t_x + 1
                End While
            Catch ex As Exception : DispContant("symvalue参数有问题:" + letters(t_x)) : Exit Sub
            End Try
            m = 0
            cols = 1
        Else

            ' The first matrix found sets rows, cols and count. Every name then gets a row of
            ' count values.
            math1(i).GetK(k1)
            count = k1.Length
            rows = math1(i).m
            cols = count \ rows

            ReDim k(t_x - 1, count - 1)
            While t_x < letters.Length
                i = GetMathIndex(letters(t_x))

                If i = -1 Then
                    Try
                        k(letters_num, 0) = letters(t_x)
                    Catch ex As Exception : DispContant("symvalue参数有问题:" + letters(t_x)) : Exit Sub
                    End Try
                    ' A scalar is copied into every column so that it combines element by element
                    ' with the matrices.
                    m = 1
                    While m < count
                        k(letters_num, m) = k(letters_num, 0)
                        m = m + 1
                    End While
                Else
                    ' Each matrix must match the first one in row count and element count. It is
                    ' flattened row by row.
                    If math1(i).m <> rows Then DispContant("矩阵参数的维数不对应:" + letters(t_x)) : Exit Sub
                    math1(i).GetK(k1)
                    If k1.Length <> count Then DispContant("矩阵参数的维数不对应:" + letters(t_x)) : Exit Sub
                    m = 0
                    For i = 0 To rows - 1
                        For j = 0 To cols - 1
                            k(letters_num, m) = k1(i, j)
                            m = m + 1
                        Next
                    Next
                End If
                t_x = t_x + 1
                letters_num = letters_num + 1
            End While
            m = count - 1
        End If

        j = letters_num - 1
        t_x = letters.Length \ 2 - 1

        ' The generated code has one Double array per name, holding its values plus a trailing 0
        ' that closes the list, with a line break after every 26 values. Each whole-word use of a
        ' name in f becomes name(sk1).
        a = "Function Main()As String"
        For i = 0 To t_x
            a += vbCrLf + "Dim " + letters(i) + "()As Double={"
            letters_num = 0
            For j = 0 To m
                a += k(i, j).ToString + ","
                letters_num = letters_num + 1
                If letters_num > 25 AndAlso j < m Then
                    letters_num = 0
                    a = a + " _" + vbCrLf
                End If
            Next
            a = a + "0}" + vbCrLf
            f = RegReplace(f, "\b" + letters(i) + "\b", letters(i) + "(sk1)")
        Next

        ' letters(0) is reused as a buffer because the names are no longer needed. Lines are cut
        ' just after the last of * / ^ ( ) , or a space at or before index 79. If none is found,
        ' the rest stays on one line.
        letters(0) = f
        i = f.Length : f = ""

        While i > 80
            j = letters(0).LastIndexOfAny("*/^(), ".ToCharArray(), 79) + 1
            If j < 1 Then Exit While
            i = i - j
            f += Mid(letters(0), 1, j) + " _" + vbCrLf
            letters(0) = Mid(letters(0), j + 1, i)
        End While
        f += letters(0)

        a = a + "dim sk1 as integer"
        a = a + vbCrLf + "dim sk2 as string"
        a = a + vbCrLf + "dim sk3 as double"

        ' The generated loop evaluates f for sk1 = 0 to m and collects each result followed by a
        ' comma.
        a = a + vbCrLf + "For sk1=0 To " + m.ToString
        a = a + vbCrLf + "sk3=" + f
        a = a + vbCrLf + "sk2+=sk3.Tostring+"","""
        a = a + vbCrLf + "Next"
        a = a + vbCrLf + "return sk2"
        a = a + vbCrLf + "end Function"

        f = RunCode(a, False)
        ' If RunCode returns empty text, Name_ is left unchanged. Otherwise the trailing comma is
        ' dropped and the values are laid out row by row in cols columns, taking the shape of the
        ' matrix arguments.
        If f <> "" Then
            f = Mid(f, 1, f.Length - 1)
            letters = f.Split(",")
            j = letters.Length \ cols - 1
            cols = cols - 1
            letters_num = 0

            ReDim k(j, cols)
            For t_x = 0 To j
                For i = 0 To cols
                    k(t_x, i) = letters(letters_num)
                    letters_num = letters_num + 1
                Next
            Next

            t_x = MathIndex(Name_)
            math1(t_x).m = j + 1
            math1(t_x).SetK(k)
            显示矩阵(k, math1(t_x).m, t_x)
        End If
    End Sub
    ''' <summary>
    ''' Replaces names in f, or in the stored symbol named f, with other expressions, applying the
    ''' pairs in order. A later pair also rewrites text inserted by an earlier one, so x,y,y,2 turns
    ''' x+y into 2+2. If RunCode then yields a number it is stored; otherwise the substituted text
    ''' is stored in symbol name_.
    ''' </summary>
    Private Sub SymReplaceSym(ByVal f As String, ByVal a As String, ByVal name_ As String)
        Dim i, j As Integer
        Dim letters() As String
        i = GetSymIndex(f)
        If i > -1 Then f = SymsMath(1, i)
        Dim f_temp As String = f
        letters = a.Split(",")
        j = letters.Length
        If j Mod 2 = 0 Then
            j = j \ 2
            For i = 0 To j - 1
                f = RegReplace(f, "\b" + letters(i) + "\b", letters(i + j))
            Next
            f_temp = f
            i = f.Length

            a = f : f = ""
            ' The expression is cut every 80 characters with a line continuation, regardless of
            ' token boundaries.
            While i > 80
                f += Mid(a, 1, 80) + " _" + vbCrLf
                i = i - 80
                a = Mid(a, 81, i)
            End While
            f += a
            a = "Function Main() As string"
            a = a + vbCrLf + "Dim temp As Double=" + f
            a = a + vbCrLf + "Return temp.ToString" + vbCrLf + "End Function"
            a = RunCode(a, False)
            If a <> "" Then f = a Else f = f_temp
            i = SymIndex(name_)
            SymsMath(1, i) = f
            DispSyms(i)
        Else
            DispContant("参数个数不符合要求")
        End If
    End Sub
    ''' <summary>
    ''' Runs Aitken_Call on the stored expression named f with the other arguments as text. A
    ''' non-empty result goes to DispError and the routine returns. If f is not a stored symbol, or
    ''' the result is empty, the error message is shown instead.
    ''' </summary>
    Private Sub Aitken(ByVal f As String, ByVal x As String, ByVal x0 As String, ByVal ero As String, ByVal n As String, ByVal retname As String)
        Dim i As Integer = GetSymIndex(f)
        If i <> -1 Then
            f = SymsMath(1, i)
            f = Aitken_Call(f, x, x0, ero, n)
            If f <> "" Then DispError(f) : Exit Sub
        End If
        DispContant("函数执行出错。请查看参数是否设置错误" & vbCrLf)
    End Sub

    ''' <summary>
    ''' Splits f on commas, or on spaces when there is no comma. All parts but the last become a
    ''' 1-row matrix stored under Names(0), and the last part goes to Names(1) if that name exists.
    ''' For "a,b,c", Names(0) gets a b and Names(1) gets c.
    ''' </summary>
    Private Sub DispError(ByVal f As String)
        Dim x() As String = {""}
        Dim i, j, col As Integer

        If f.IndexOf(",") <> -1 Then
            x = f.Split(",")
        Else
            x = f.Split(" ")
        End If

        j = x.Length - 1
        i = MathIndex(Names(0))

        With math1(i)
            .m = 1
            ReDim .K1(0, j - 1)
            For col = 0 To j - 1
                .K1(0, col) = x(col)
            Next
            显示矩阵(.K1, 1, i)
        End With
        If Names.Length > 1 Then
            i = MathIndex(Names(1))
            With math1(i)
                ' Sets m to 1 and writes only K1(0,0), keeping the existing size of that entry's
                ' K1.
                .m = 1 : .K1(0, 0) = x(j)
                显示矩阵(.K1, 1, i)
            End With
        End If
    End Sub


End Class
