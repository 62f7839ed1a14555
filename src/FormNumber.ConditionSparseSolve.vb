' Evaluates condition text to "1" or "0" and runs sparse-matrix routines on matrix variables held
' in Math1. RunProgramCode_Call_3 first lets Reg_Judge rewrite nested groups by calling back into
' itself through Reg_Judge_Call. It then splits the remaining text on "&" or "|" and passes each
' side of each comparison to Judge_Matrix, which turns a name, an indexed element or a number into
' a Matrix plus a position. SparseMaxEig and SparseSolve each require a three-column variable and
' load it into a ClassSparse through GetValue. They then call its eigenvalue or equation-solver
' methods and write the results into Math1 slots found by MathIndex, under the names in Names or
' Name_.
Imports System.Text.RegularExpressions
Imports System.Security

Partial Public Class FormNumber
    Inherits Form

            '--------------------------逻辑运算-------------------------------------
    Private Function RunProgramCode_Call_3(ByVal f As String) As String
        '判断数值式是否成立,是则返回"1",否则"0"

        Dim temp1 As String
        ' Each match of Reg_Judge goes through Reg_Judge_Call, which evaluates the inner text with
        ' this same method, so nested groups are already reduced to "1" or "0" before the
        ' connectives below are split.
        temp1 = Reg_Judge.Replace(f, AddressOf Reg_Judge_Call)

        Dim StrArr() As String = {""}, StrArr1() As String = {"", ""}
        ' Only one kind of connective is split per call. If any "&" is present, the text is split
        ' on "&" alone and every part must hold; otherwise it is split on "|" and one true part is
        ' enough. For example, "x>0|y>0" gives two OR parts.
        Dim Index3 As Integer = temp1.IndexOf("&") '是且关系
        Dim IfJudge As Boolean
        If Index3 = -1 Then
            IfJudge = False
            StrArr = temp1.Split("|")
        Else
            IfJudge = True '有一个不成立则结果为0
            StrArr = temp1.Split("&")
        End If

        Dim Index4 As Integer
        Dim i As Integer
        Dim m2, n2 As Integer
        ' In AND mode the loop returns "0" at the first failing part, and in OR mode it returns
        ' "1" at the first passing part; a part that settles nothing falls through to the next
        ' one.
        For i = 0 To StrArr.Length - 1
            temp1 = StrArr(i)

            Dim m, n As Integer
            Dim lIf As Boolean
            ' Two-character operators are tested before the single ">", "<" and "=", so "x>=3" is
            ' not caught by ">". Index4 then records the test: 4 is >=, -4 is <=, 16 is not-equal,
            ' 2 is >, -2 is <, 0 is =, and 10 is a bare truth value.
            Index3 = temp1.IndexOf(">=")
            If Index3 <> -1 Then
                Index4 = 4
                ' Because every "=" is stripped, "x>=3", "x=>3" and "x>==3" all become "x>3" and
                ' split into "x" and "3"; code 4 makes the later test inclusive.
                StrArr1 = temp1.Replace("=", "").Split(">") '注:"=>",">=",">=="统一形式为">=",考虑到数字简易性,实际是">"
            Else
                Index3 = temp1.IndexOf("=>")
                If Index3 <> -1 Then
                    Index4 = 4
                    StrArr1 = temp1.Replace("=", "").Split(">")
                Else
                    Index3 = temp1.IndexOf("<=")
                    If Index3 <> -1 Then
                        Index4 = -4
                        ' Mirrors the ">=" case: "x<=3" and "x=<3" both become "x<3" before the
                        ' split on "<".
                        StrArr1 = temp1.Replace("=", "").Split("<")
                    Else
                        Index3 = temp1.IndexOf("=<")
                        If Index3 <> -1 Then
                            Index4 = -4
                            StrArr1 = temp1.Replace("=", "").Split("<")
                        Else
                            Index3 = temp1.IndexOf("<>") 'Not Equal
                            If Index3 <> -1 Then
                                Index4 = 16
                                ' "<>" and "><" both drop every ">" first, so "a<>b" becomes "a<b"
                                ' and splits into "a" and "b".
                                StrArr1 = temp1.Replace(">", "").Split("<")
                            Else
                                Index3 = temp1.IndexOf("><") 'Not Equal
                                If Index3 <> -1 Then
                                    Index4 = 16
                                    StrArr1 = temp1.Replace(">", "").Split("<")
                                Else
                                    Index3 = temp1.IndexOf(">")
                                    If Index3 <> -1 Then
                                        Index4 = 2
                                        StrArr1 = temp1.Split(">")
                                    Else
                                        Index3 = temp1.IndexOf("<")
                                        If Index3 <> -1 Then
                                            Index4 = -2
                                            StrArr1 = temp1.Split("<")
                                        Else
                                            Index3 = temp1.IndexOf("=")
                                            If Index3 <> -1 Then
                                                Index4 = 0
                                                StrArr1 = temp1.Split("=")
                                            Else
                                                Index4 = 10 '作为布尔值的判断
                                                ' With no operator the whole part is judged as a
                                                ' truth value, so only StrArr1(0) is filled.
                                                StrArr1(0) = temp1
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Judge_Matrix fills m and n with the element position, or sets m to -1 when the left
            ' side names a whole variable.
            Dim Math0 As Matrix = Judge_Matrix(StrArr1(0), m, n)
            If Index4 = 10 Then
                ' A bare value counts as false when its magnitude is below 1e-10 and as true
                ' otherwise. A whole matrix (m = -1) is true only when every element is.
                If If(m = -1, Math0.K1.Cast(Of Double)().Min(Function(v) Math.Abs(v)), Math.Abs(Math0.K1(m, n))) < 0.0000000001 Then
                    ' A false bare value settles AND mode at "0" at once. In OR mode the loop
                    ' moves on, and "0" is returned only when this was the last part.
                    If IfJudge Then
                        Return "0"
                    ElseIf i < StrArr.Length - 1 Then
                        Continue For
                    Else
                        Return "0"
                    End If
                Else
                    ' A true bare value settles OR mode at "1". In AND mode it only allows the
                    ' next part, with "1" returned after the last one.
                    If IfJudge Then
                        If i < StrArr.Length - 1 Then
                            Continue For
                        Else
                            Return "1"
                        End If
                    Else
                        Return "1"
                    End If
                End If
            End If
            ' lIf tracks whether this part holds. In OR mode a failing element only clears it so
            ' the scan can finish, and the part counts as true only if lIf is still set
            ' afterwards.
            lIf = True
            ' This local Math1 hides the form-level Math1 for the rest of the loop body, while
            ' Judge_Matrix still reads the form-level one. The branches below cover four shapes:
            ' matrix with matrix, matrix with single value, single value with matrix, and two
            ' single values.
            Dim Math1 As Matrix = Judge_Matrix(StrArr1(1), m2, n2)
            If m = -1 Then
                Dim row, col As Integer
                row = Math0.m
                ' The column index comes from the element total divided by the row count. For
                ' example, 12 elements in 3 rows give col = 3, which is four columns. Both
                ' operands are walked over the left matrix's shape.
                col = Math0.K1.Length \ row - 1
                row = row - 1
                If m2 = -1 Then
                    ' Code 4 requires every left element to be at least the matching right
                    ' element; a single smaller one fails the part.
                    If Index4 = 4 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If Math0.K1(jm, jn) < Math1.K1(jm, jn) Then
                                    lIf = False
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                End If
                            Next
                        Next
                        ' In OR mode a part whose elements all passed returns "1". In AND mode,
                        ' passing falls through to the next part.
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = -4 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If Math0.K1(jm, jn) > Math1.K1(jm, jn) Then
                                    lIf = False
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = 2 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If Math0.K1(jm, jn) <= Math1.K1(jm, jn) Then
                                    lIf = False
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = -2 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If Math0.K1(jm, jn) >= Math1.K1(jm, jn) Then
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                    lIf = False
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = 16 Then
                        ' Not-equal between matrices holds as soon as one element differs. The
                        ' first difference jumps to f2 with lIf still True.
                        For jm = 0 To row
                            For jn = 0 To col
                                If Not Math0.K1(jm, jn) = Math1.K1(jm, jn) Then
                                    GoTo f2
                                End If
                            Next
                        Next
                        ' Reached only when every element matched, so not-equal fails: "0" in AND
                        ' mode, or a cleared lIf in OR mode.
                        If IfJudge = True Then
                            Return "0"
                        End If
                        lIf = False
f2:                     If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    Else
                        ' Code 0 (=) requires every element pair to be equal.
                        For jm = 0 To row
                            For jn = 0 To col
                                If Not Math0.K1(jm, jn) = Math1.K1(jm, jn) Then
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                    lIf = False
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    End If
                Else
                    ' The right side is one element, and every left element is compared with it.
                    ' For example, x = [1 2; 3 4] in "x>0" passes because all four entries exceed
                    ' 0.
                    Dim AA As Double = Math1.K1(m2, n2)
                    If Index4 = 4 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If Math0.K1(jm, jn) < AA Then
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                    lIf = False
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = -4 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If Math0.K1(jm, jn) > AA Then
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                    lIf = False
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = 2 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If Math0.K1(jm, jn) <= AA Then
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                    lIf = False
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = -2 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If Math0.K1(jm, jn) >= AA Then
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                    lIf = False
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = 16 Then
                        ' As with two matrices, one left element that differs from AA is enough
                        ' for not-equal to hold.
                        For jm = 0 To row
                            For jn = 0 To col
                                If Not Math0.K1(jm, jn) = AA Then
                                    GoTo f22
                                End If
                            Next
                        Next
                        If IfJudge = True Then
                            Return "0"
                        End If
                        lIf = False
f22:                    If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    Else
                        For jm = 0 To row
                            For jn = 0 To col
                                If Not Math0.K1(jm, jn) = AA Then
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                    lIf = False
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    End If
                End If
            Else
                ' Here the left side is a single element, compared with every element of the right
                ' side, whose shape sets row and col.
                Dim AA As Double = Math0.K1(m, n)
                Dim row, col As Integer
                row = Math1.m
                col = Math1.K1.Length \ row - 1
                row = row - 1
                If m2 = -1 Then
                    If Index4 = 4 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If AA < Math1.K1(jm, jn) Then
                                    lIf = False
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = -4 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If AA > Math1.K1(jm, jn) Then
                                    lIf = False
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = 2 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If AA <= Math1.K1(jm, jn) Then
                                    lIf = False
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = -2 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If AA >= Math1.K1(jm, jn) Then
                                    lIf = False
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = 16 Then
                        For jm = 0 To row
                            For jn = 0 To col
                                If Not AA = Math1.K1(jm, jn) Then
                                    GoTo f222
                                End If
                            Next
                        Next
                        If IfJudge = True Then
                            Return "0"
                        End If
                        lIf = False
f222:                   If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    Else
                        For jm = 0 To row
                            For jn = 0 To col
                                If Not AA = Math1.K1(jm, jn) Then
                                    If IfJudge = True Then
                                        Return "0"
                                    End If
                                    lIf = False
                                End If
                            Next
                        Next
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    End If
                Else
                    ' Both sides are single elements, so each code is one comparison.
                    If Index4 = 4 Then
                        If AA < Math1.K1(m2, n2) Then
                            If IfJudge = True Then
                                Return "0"
                            End If
                            lIf = False
                        End If
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = -4 Then
                        If AA > Math1.K1(m2, n2) Then
                            If IfJudge = True Then
                                Return "0"
                            End If
                            lIf = False
                        End If
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = 2 Then
                        If AA <= Math1.K1(m2, n2) Then
                            If IfJudge = True Then
                                Return "0"
                            End If
                            lIf = False
                        End If
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = -2 Then
                        If AA >= Math1.K1(m2, n2) Then
                            If IfJudge = True Then
                                Return "0"
                            End If
                            lIf = False
                        End If
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    ElseIf Index4 = 16 Then
                        ' For code 16, equality is the failing case.
                        If AA = Math1.K1(m2, n2) Then
                            If IfJudge = True Then
                                Return "0"
                            End If
                            lIf = False
                        End If
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    Else
                        ' Any Index4 not matched above is 0, the plain equality test.
                        If Math1.K1(m2, n2) <> AA Then
                            If IfJudge = True Then
                                Return "0"
                            End If
                            lIf = False
                        End If
                        If lIf And Not IfJudge Then
                            Return "1"
                        End If
                    End If
                End If
            End If
        Next
        ' Reaching here without a return means AND mode found every part true ("1"), or OR mode
        ' found none true ("0").
        If IfJudge Then
            Return "1"
        Else
            Return "0"
        End If
    End Function
    ''' <summary>
    ''' Turns one operand into a Matrix plus a position. "Name(r,c)" and "Name(k)" give an element
    ''' with zero-based i and j, a bare variable name gives the whole matrix with i = -1, and
    ''' anything else is parsed as a number in a new 1x1 matrix at (0,0).
    ''' </summary>
    Private Function Judge_Matrix(ByVal a As String, ByRef i As Integer, ByRef j As Integer) As Matrix
        Dim ix As Integer
        Dim Math0 As Matrix
        ix = a.IndexOf("(") '如果有 Name(m,n) 形式下面解析 
        If ix <> -1 Then
            ' Mid is one-based while ix is zero-based. For "A(2,3)", ix = 1, so ix1 becomes "2,3"
            ' (the closing bracket is dropped) and a becomes "A".
            Dim ix1 As String = Mid(a, ix + 2, a.Length - ix - 2)
            a = Mid(a, 1, ix)
            Dim ix2 As Integer = GetMathIndex(a)
            If ix2 = -1 Then
                ' An unknown name, or a subscript out of range further down, returns Nothing.
                Return Nothing
            End If
            Math0 = Math1(ix2)
            ix2 = ix1.IndexOf(",")
            '单下标
            If ix2 = -1 Then
                Dim n As Integer, k As Integer
                ' A single subscript counts from 1 row by row. In a 2x3 matrix, index 4 gives k =
                ' 3, i = 1, j = 1, then j = 0: second row, first column. Index 3 gives j = 0,
                ' which is corrected to i = 0, j = 2.
                ix2 = CInt(ix1)
                ' The single subscript must lie between 1 and the total element count.
                If ix2 < 1 Or ix2 > Math0.K1.Length Then
                    Return Nothing
                End If
                n = Math0.m
                k = Math0.K1.Length \ n
                i = ix2 \ k
                j = ix2 - k * i
                If j = 0 Then
                    j = k - 1
                    i = i - 1
                Else
                    j = j - 1
                End If
                Return Math0
            End If
            ' The text before the comma is the row subscript and the text after it is the column
            ' subscript.
            a = Mid(ix1, 1, ix2)
            ix1 = Mid(ix1, ix2 + 2, ix1.Length - ix2 - 1)
            Dim m1, n1 As Integer 'm1,n1符合人们看矩阵的习惯,实际下标还需要减1
            ' Despite the comment above, n1 holds the row count and m1 the column count, so the
            ' row is bounded by n1.
            n1 = Math0.m
            m1 = Math0.K1.Length \ n1
            i = CInt(a)
            j = CInt(ix1)
            If i < 1 Or i > n1 Or j < 1 Or j > m1 Then
                Return Nothing
            End If
            ' Converts the checked one-based subscripts into array indices.
            i = i - 1
            j = j - 1
            Return Math0
        End If
        Dim index_ As Integer = GetMathIndex(a)
        Dim Math2 As Matrix
        If index_ = -1 Then
            ' A name that is not a variable must be numeric text; otherwise CDbl throws.
            Dim ji As Double = CDbl(a)
            i = 0 : j = 0
            Math2 = New Matrix : Math2.m = 1
            Math2.K1(0, 0) = ji
            Return Math2
        End If
        Math2 = Math1(index_)
        ' i = -1 tells the caller the whole matrix is meant; j is left as it was.
        i = -1
        Return Math2
    End Function
            ''' <summary>
            ''' Drops the first and last characters of the match and evaluates the rest as a
            ''' condition; the returned "1" or "0" replaces the whole match, outer characters
            ''' included.
            ''' </summary>
            Private Function Reg_Judge_Call(ByVal temp As Match) As String '替换函数,不能有ByRef变量参数
        Return RunProgramCode_Call_3(Mid(temp.Value, 2, temp.Length - 2))
    End Function
    ''' <summary>
    ''' Returns the matched text with "$" added on both sides, so "abc" becomes "$abc$".
    ''' </summary>
    Private Function RunProgramCode_Call_2(ByVal temp As Match) As String '替代函数,不能有ByRef变量参数
        Return "$" & temp.Value & "$"
    End Function
    ''' <summary>
    ''' Computes an eigenvalue result from a sparse matrix stored as a three-column variable. The
    ''' matrix must have m * 3 elements in total. LoopN and Error_ are resolved through
    ''' GetSymMatrix, made non-negative with Math.Abs, and replaced by 1000 and 1e-8 when they
    ''' cannot be converted.
    ''' </summary>
    Private Sub SparseMaxEig(ByVal a As String, ByVal LoopN As String, ByVal Error_ As String)
        Dim i As Integer
        i = GetMathIndex(a)
        If i = -1 Then
            DispContant("第1个参数必须是列数为3的矩阵变量")
            Exit Sub
        Else
            If Math1(i).m * 3 <> Math1(i).K1.Length Then
                DispContant("第1个参数必须是列数为3的矩阵变量")
                Exit Sub
            End If
        End If
        LoopN = GetSymMatrix(LoopN)
        Error_ = GetSymMatrix(Error_)
        Dim im As Integer, EigV, E1 As Double
        Try
            im = Math.Abs(CInt(LoopN))
        Catch ex As Exception
            im = 1000
        End Try
        Try
            E1 = Math.Abs(CDbl(Error_))
        Catch ex As Exception
            E1 = 0.00000001
        End Try
        Dim A1(,) As Double = New Double(0, 0) {}
        Dim b As New ClassSparse
        ' GetValue returning 1 means the triplet data was accepted; any other value is reported as
        ' bad data.
        i = b.GetValue(Math1(i).K1)
        If i = 1 Then
            ' The loaded matrix must be square before the eigen routine runs.
            If b.m <> b.n Then
                DispContant("第1个参数必须为方阵数据")
                Exit Sub
            End If
            ' The outputs go to the names in Names in order: EigV to Names(0) and A1 to Names(1),
            ' taking its row count from A1.GetLength(0). The values left in E1 and im go to
            ' Names(2) and Names(3). The method stops as soon as Names runs out.
            b.GetMaxEigtorEigValue(im, E1, A1, EigV)
            ' Names(0) is read with no length check, so at least one output name must be present.
            i = MathIndex(Names(0))
            Math1(i).m = 1 : Math1(i).K1(0, 0) = EigV
            显示矩阵(Math1(i).K1, 1, i)
            If Names.Length <= 1 Then Exit Sub
            i = MathIndex(Names(1))
            Math1(i).m = A1.GetLength(0) : Math1(i).K1 = A1
            显示矩阵(A1, Math1(i).m, i)
            If Names.Length <= 2 Then Exit Sub
            i = MathIndex(Names(2))
            Math1(i).m = 1 : Math1(i).K1(0, 0) = E1
            显示矩阵(Math1(i).K1, 1, i)
            If Names.Length <= 3 Then Exit Sub
            i = MathIndex(Names(3))
            Math1(i).m = 1 : Math1(i).K1(0, 0) = im
            显示矩阵(Math1(i).K1, 1, i)
        Else
            DispContant("第1个矩阵变量数据有误")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Solves A x = B with the solver chosen by Type_, from 0 to 17. A is a three-column sparse
    ''' variable and B is a single column. The result goes to Name_, and a row of [error, loops,
    ''' count] goes to Names(1) when it is present.
    ''' </summary>
    Private Sub SparseSolve(ByRef A As String, ByRef B As String, ByRef Loop0 As String, ByRef Error_0 As String, ByRef D0 As String, ByRef w0 As String, ByRef x0 As String, ByRef Name_ As String, ByRef Type_ As Integer)
        'Type_=0 CGNR,1 CGNE,2 BICG
        Dim n1, n2 As Integer
        Dim b1() As Double = New Double(0) {}
        Dim b2() As Double = New Double(0) {}
        Dim error_, w, D_ As Double
        n1 = GetMathIndex(A)
        If n1 = -1 Then
            DispContant("第1个参数必须为矩阵变量")
            Exit Sub
        Else
            If Math1(n1).K1.Length <> Math1(n1).m * 3 Then
                DispContant("第1个参数必须为列数为3的矩阵变量")
                Exit Sub
            End If
        End If
        n2 = GetMathIndex(B)
        If n2 = -1 Then
            DispContant("第2个参数必须为矩阵变量")
            Exit Sub
        Else
            ' B must have one column, which means its element total equals its row count.
            If Math1(n2).K1.Length <> Math1(n2).m Then
                DispContant("第2个参数必须为列数为1的矩阵变量")
                Exit Sub
            End If
        End If
        Dim Loop_ As Integer
        Try
            ' Unlike w0 and D0, Loop0 is not passed through GetSymMatrix and is not made
            ' non-negative. Unconvertible text falls back to 1000, and the tolerance falls back to
            ' 1e-16.
            Loop_ = CInt(Loop0)
        Catch ex As Exception
            Loop_ = 1000
        End Try
        Try
            error_ = Math.Abs(CDbl(Error_0))
        Catch ex As Exception
            error_ = 0.0000000000000001
        End Try

        ' T1 is B's highest row index. b1 holds the starting guess and later the solution, and b2
        ' holds the right-hand side.
        Dim T1 As Integer = Math1(n2).m - 1
        ReDim b1(T1) : ReDim b2(T1)
        Dim i, j, k As Integer
        If x0 = "" Then
            ' With no x0, the starting guess is random, with each entry in [-50, 50).
            Dim ji As New Random(System.Environment.TickCount)
            For i = 0 To T1
                b1(i) = (ji.NextDouble - 0.5) * 100
            Next
        Else
            k = GetMathIndex(x0)
            If k = -1 Then
                Dim temp_ As Double
                Try
                    ' Unconvertible text is swallowed here, so temp_ stays at 0 and every entry
                    ' starts at 0.
                    temp_ = CDbl(x0)
                Catch ex As Exception
                End Try
                For i = 0 To T1
                    b1(i) = temp_
                Next
            Else
                ' A variable x0 of any shape is accepted if its element total equals B's row
                ' count; it is copied row by row.
                If Math1(k).K1.Length <> T1 + 1 Then
                    DispContant("第3个参数维数有误")
                    Exit Sub
                End If
                Dim row_, col_ As Integer
                row_ = Math1(k).m - 1
                col_ = Math1(k).K1.Length \ (row_ + 1) - 1
                i = 0
                For j1 = 0 To row_
                    For k1 = 0 To col_
                        b1(i) = Math1(k).K1(j1, k1)
                        i = i + 1
                    Next
                Next
            End If
        End If
        For i = 0 To T1
            b2(i) = Math1(n2).K1(i, 0)
        Next
        '------------参数

        w0 = GetSymMatrix(w0)
        Try
            w = CDbl(w0)
        Catch ex As Exception
            w = 1.5
        End Try
        ' Both w and D_ default to 1.5. Because these parameters are ByRef, the caller sees w0 and
        ' D0 replaced by their GetSymMatrix forms.
        D0 = GetSymMatrix(D0)
        Try
            D_ = CDbl(D0)
        Catch ex As Exception
            D_ = 1.5
        End Try
        Dim cs As New ClassSparse
        n2 = cs.GetValue(Math1(n1).K1)
        If n2 = 1 Then
            ' The loaded matrix must be square with cs.m equal to T1. For example, a B of 5 rows
            ' gives T1 = 4, so cs.m must be 4.
            If cs.m <> cs.n Or cs.m <> T1 Then
                DispContant("第1、2个参数不对应")
                Exit Sub
            Else
                k = 0
                ' n2 keeps the requested loop limit for the report below, and k starts at 0 before
                ' being handed to the solvers.
                n2 = Loop_
                If Type_ = 0 Then
                    cs.SolveLineEquation_CGNR(b2, error_, Loop_, b1, k)
                ElseIf Type_ = 1 Then
                    cs.SolveLineEquation_CGNE(b2, error_, Loop_, b1, k)
                ElseIf Type_ = 2 Then
                    cs.SolveLineEquation_BICG(b2, error_, Loop_, b1, k)
                ElseIf Type_ = 3 Then
                    cs.SolveLineEquation_BICGS(b2, error_, Loop_, b1, k)
                ElseIf Type_ = 4 Then
                    cs.SolveLineEquation_CGS(b2, b1, Loop_, error_, k)
                ElseIf Type_ = 5 Then
                    ' The LDL path's return codes are: -2 for wrong dimensions, -1 for a
                    ' non-symmetric matrix and 0 for a matrix that is not positive definite; any
                    ' other value continues.
                    n1 = cs.SolveLineEquationLDL(b2, b1, error_)
                    If n1 = -2 Then
                        DispContant("输入的数据矩阵维数不正确")
                        Exit Sub
                    End If
                    If n1 = -1 Then
                        DispContant("矩阵不对称")
                        Exit Sub
                    End If
                    If n1 = 0 Then
                        DispContant("矩阵不正定")
                        Exit Sub
                    End If
                    ' Loop_ = -1 marks a direct solve, so no iteration report is written.
                    Loop_ = -1
                ElseIf Type_ = 6 Then
                    If cs.SolveLineEquation_CG(b2, error_, Loop_, b1, k) = -1 Then
                        DispContant("矩阵不对称")
                        Exit Sub
                    End If
                ElseIf Type_ = 7 Then
                    cs.SolveLineEquation_BICGS2(b2, b1, Loop_, error_, k)
                ElseIf Type_ = 8 Then
                    cs.SolveLineEquation_SOR(b2, b1, w, Loop_, error_, k)
                ElseIf Type_ = 9 Then
                    cs.SolveLineEquation_RNSD(b2, b1, Loop_, error_, k)
                ElseIf Type_ = 10 Then
                    ' CInt rounds halves to even, so the defaults of 1.5 both become 2; negative
                    ' values are replaced by 1.
                    i = CInt(D_)
                    n1 = CInt(w)
                    If i < 0 Then i = 1
                    If n1 < 0 Then n1 = 1
                    cs.SolveLineEquation_GPBICG(b2, b1, i, n1, error_, Loop_, k)
                ElseIf Type_ = 11 Then
                    ' D_ - 1 with the default 1.5 gives CInt(0.5) = 0, and negatives are clamped
                    ' to 0.
                    i = CInt(D_ - 1)
                    If i < 0 Then i = 0
                    cs.SolveLineEquation_FOM(b2, b1, i, Loop_, error_, k)
                ElseIf Type_ = 12 Then
                    cs.SolveLineEquation_TFQMR(b2, b1, error_, Loop_, k)
                ElseIf Type_ = 13 Then
                    cs.SolveLineEquation_NESOR(b2, b1, w, error_, Loop_, k)
                ElseIf Type_ = 14 Then
                    cs.SolveLineEquation_NRSOR(b2, b1, w, error_, Loop_, k)
                ElseIf Type_ = 15 Then
                    i = CInt(D_ - 1)
                    If i < 0 Then i = 0
                    cs.SolveLineEquation_GMRES(b2, b1, i, Loop_, error_, k)
                ElseIf Type_ = 16 Then
                    i = CInt(D_ - 1)
                    ' Unlike types 11 and 15, this value is not clamped.
                    cs.SolveLineEquation_GCR(b2, b1, i, Loop_, error_, k)
                ElseIf Type_ = 17 Then
                    ' A Type_ outside 0 to 17 runs no solver, and b1 is still written out as the
                    ' result.
                    cs.SolveLineEquation_BCG(b2, b1, Loop_, error_, k)
                End If
            End If
        Else
            DispContant("第1个矩阵变量有误")
            Exit Sub
        End If
        n1 = MathIndex(Name_)
        T1 = b1.Length - 1
        ' The result replaces Name_'s data as a column of T1 + 1 rows.
        ReDim Math1(n1).K1(T1, 0)
        Math1(n1).m = T1 + 1
        For j1 = 0 To T1
            Math1(n1).K1(j1, 0) = b1(j1)
        Next
        显示矩阵(Math1(n1).K1, T1 + 1, n1)
        ' If Loop_ comes back below the limit saved in n2, that value becomes k; otherwise a k
        ' still at 0 is raised to 1. Names(1), when present, receives the row [error_, Loop_, k].
        If Loop_ <> -1 Then
            If Loop_ < n2 Then
                k = Loop_
            ElseIf k = 0 Then
                k = 1
            End If
            If Names.Length > 1 Then
                n1 = MathIndex(Names(1))
                Math1(n1).m = 1
                ReDim Math1(n1).K1(0, 2)
                Math1(n1).K1(0, 0) = error_ : Math1(n1).K1(0, 1) = Loop_ : Math1(n1).K1(0, 2) = k
                显示矩阵(Math1(n1).K1, 1, n1)
            End If
        End If
    End Sub

End Class
