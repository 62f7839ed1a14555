' Evaluates one complex-valued function call typed as text, such as abs(x) or besselj(n,z), and
' stores the outcome as a two-column matrix variable. PluralRun cleans the text and splits it into
' a function name and comma-separated pieces. Each piece is the imaginary unit i, a literal
' number, or a variable held in the shared Math1 array. A first pass fixes one common row count; a
' second pass loads every piece into a per-row table of real and imaginary parts, repeating single
' values on every row. The name then picks a Plural routine, first by initial letter and then in
' full, which runs row by row; the results go to the Math1 slot for the target name and are
' displayed, while any bad name, piece or argument count is reported through DispContant and the
' method returns before anything is stored.
Partial Public Class FormNumber
    Inherits Form

#Region "复数函数"

    ''' <summary>
    ''' 运行所有复数函数
    ''' </summary>
    ''' <param name="sf">表达式</param>
    ''' <param name="name_">变量名字</param>
    ''' <remarks></remarks>
    Public Sub PluralRun(ByRef sf As String, ByRef name_ As String)
        '用来存储函数的名字
        Dim b As String
        ' j has three jobs in turn: the Math1 index returned by GetMathIndex while pieces are
        ' checked, the row counter of every For loop that follows, and finally the Math1 slot that
        ' receives the result. Each job must be finished before the next one starts.
        Dim j As Integer
        ' k holds the row count m of the matrix variable checked in the first pass, so the shape
        ' test can compare it against the total element count of that variable's K1.
        Dim k As Integer
        ' A leading double quote is dropped by keeping the text from its second character on.
        ' Because sf is passed ByRef, this and every later reassignment of sf also change the
        ' caller's variable.
        If sf.StartsWith("""") = True Then
            ' Mid is 1-based: starting at position 2 and taking Length - 1 characters keeps
            ' everything after the first character, so a quote followed by abs(x) becomes just
            ' abs(x) plus whatever followed it.
            sf = Mid(sf, 2, sf.Length - 1)
        End If
        ' The trailing double quote is removed only when the text is longer than two characters.
        ' For example, abs(x) followed by a quote is seven characters long, passes the test, and
        ' leaves as abs(x).
        If sf.Length > 2 And sf.EndsWith("""") = True Then
            ' Taking Length - 1 characters from position 1 keeps everything except the last
            ' character.
            sf = Mid(sf, 1, sf.Length - 1)
        End If
        '在解矩阵的时候，索引所涉及到的数据一定是刚刚找过的数据
        '但是如果表达式中有多个索引矩阵，那么解矩阵的时候
        '仅返回第一个矩阵的索引位--n(i, ji)
        '在解其它矩阵n(i, jj)的时候，返回的索引位将不是xxx
        '那么，处理方法是:将所有的索引位一律换为符号"xxx"
        '这样不影响考虑求解矩阵的值
        sf = Me.GetSymMatrix(sf)

        '解析函数名和参数
        Dim ii As Integer
        '函数的参数
        Dim a() As String
        ' The function name is the text before the first opening parenthesis, and IndexOf returns
        ' its 0-based position, or -1 when there is none.
        ii = sf.IndexOf("(")
        ' Both tests must hold: the parenthesis must not be the first character, so a name exists,
        ' and at least one character must lie between it and the end. The text f() fails the
        ' second test because 1 + 2 is not less than 3, so it falls to the nameless path with its
        ' full text.
        If ii > 0 And ii + 2 < sf.Length Then
            ' Because IndexOf is 0-based and Mid is 1-based, taking ii characters from position 1
            ' yields exactly the name: for abs(x), ii is 3 and b becomes abs.
            b = Mid(sf, 1, ii)
            ' Adding 2 turns the 0-based parenthesis position into the 1-based position of the
            ' first character after it: for abs(x), 3 becomes 5, the x.
            ii += 2
            ' Taking Length - ii characters cuts both the name with its parenthesis and the final
            ' character, which is taken to be the closing one. For abs(x), Mid from position 5 for
            ' 6 - 5 = 1 character yields x; for add(x,2), position 5 for 8 - 5 = 3 characters
            ' yields x,2.
            sf = Mid(sf, ii, sf.Length - ii)
        Else
            ' With no usable parenthesis, b stays empty and sf is left whole, so a bare variable
            ' or number such as x is split below into a single piece and copied through unchanged.
            b = ""
        End If

        ' Every comma splits, so each piece must be i, a number or a variable name. a.Length is
        ' the argument count that each function branch tests.
        a = sf.Split(New Char() {","c})
        ' len is the last piece index, one less than the argument count; it also sizes the first
        ' dimension of lc.
        Dim len As Integer = a.Length - 1
        ' rl is the shared row count during the first pass: 0 means no piece has fixed it yet, 1
        ' means every piece seen so far is a single value, and a larger value is the row count of
        ' a multi-row variable.
        Dim rl As Integer = 0 '行数
        ' mx remembers the variable that fixed rl, so a later row-count mismatch can name both
        ' variables in its message.
        Dim mx As String = Nothing
        '找出矩阵的行数
        For ii = 0 To len
            ' sf is reused for each piece in turn; its earlier content is no longer needed once
            ' the pieces are in a.
            sf = a(ii)
            ' The literal i stands for the imaginary unit and is matched before any variable
            ' lookup.
            If sf <> "i" Then
                '矩阵变量或者数
                j = Me.GetMathIndex(sf)
                ' GetMathIndex returning -1 means the piece is not a known variable, so it must
                ' parse as a number or the whole call is abandoned.
                If j = -1 Then
                    ' The conversion here only tests that the piece is numeric; the value itself
                    ' is read again in the second pass.
                    Try
                        Dim rr As Double = CDbl(sf)
                    Catch ex As Exception
                        ' The message names the piece that is neither a variable nor a number, and
                        ' the method returns before any result is stored.
                        Me.DispContant("无法识别的变量:" & sf)
                        Exit Sub
                    End Try
                    ' A number counts as one row but never lowers a count already set by a
                    ' variable: with add(x,2) and x of three rows, rl stays 3 whichever order the
                    ' pieces come in.
                    If rl = 0 Then
                        rl = 1
                    End If
                Else
                    ' A K1 with a single element is a real scalar and, like a number, contributes
                    ' one row.
                    If Math1(j).K1.Length = 1 Then
                        If rl = 0 Then
                            rl = 1
                        End If
                    Else
                        ' Valid shapes are m rows by one column, real values only, or m rows by
                        ' two columns, real and imaginary. With m = 3, a K1 of 3 or 6 elements
                        ' passes, while 9 elements, a 3 by 3 matrix, is reported and the method
                        ' returns.
                        k = Math1(j).m
                        If k <> Math1(j).K1.Length And k + k <> Math1(j).K1.Length Then
                            Me.DispContant("矩阵变量【" & sf & "】的列数必须为1或2")
                            Exit Sub
                        ElseIf k = 1 Then
                            If rl = 0 Then
                                rl = 1
                                mx = sf
                            End If
                        Else
                            ' A multi-row variable replaces a count of 0 or 1, whether that count
                            ' came from a number, i or a one-row variable. After that, every other
                            ' multi-row variable must have exactly the same number of rows.
                            If rl < 2 Then
                                rl = k
                                mx = sf
                            ElseIf rl <> k Then
                                ' For example, x with 3 rows followed by y with 4 rows leaves rl =
                                ' 3 and mx = x at the second test, so the message names x and y
                                ' and the method returns.
                                Me.DispContant("矩阵变量【" & mx & "、" & sf & "】的维数不对应")
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Else
                '参数i
                If rl = 0 Then
                    ' The imaginary unit is one value and, like a number, only fixes rl when it is
                    ' still 0.
                    rl = 1
                End If
            End If
        Next
        ' From here on rl is an upper bound rather than a count: 3 rows become 2, matching the
        ' 0-based row loops and array bounds below.
        rl -= 1
        ' lc holds every piece for every row: the first index is the piece, the second the row,
        ' the third 0 for the real part and 1 for the imaginary part. New Double arrays start at
        ' zero, so any part not written below stays 0.
        Dim lc(len, rl, 1) As Double
        ' The second pass classifies each piece the same way as the first, now copying values;
        ' every shape met here was already accepted, so no further checks are made.
        For ii = 0 To len
            sf = a(ii)
            ' The imaginary unit gives real 0, left at the array's initial value, and imaginary 1
            ' in every row.
            If sf = "i" Then
                For j = 0 To rl
                    lc(ii, j, 1) = 1
                Next
            Else
                '矩阵变量或者数
                Dim v As Double
                ' From here j is the variable index, but the For j loops below reuse it as the row
                ' counter. Anything that reads Math1(j) must do so before a loop starts.
                j = Me.GetMathIndex(sf)
                ' The first pass already converted this same text with CDbl, so this conversion
                ' repeats one that succeeded.
                If j = -1 Then
                    v = CDbl(sf)
                    For j = 0 To rl
                        ' The number is copied into the real part of every row, which lets a
                        ' constant combine with a multi-row variable: add(x,2) with x = (1, 2, 3)
                        ' adds 2 on each of the three rows.
                        lc(ii, j, 0) = v
                    Next
                ElseIf Math1(j).K1.Length = 1 Then
                    ' A real scalar variable is read once and repeated on every row, with its
                    ' imaginary part left at 0.
                    v = Math1(j).K1(0, 0)
                    For j = 0 To rl
                        lc(ii, j, 0) = v
                    Next
                ElseIf Math1(j).K1.Length = 2 And Math1(j).m = 1 Then
                    ' A one-row, two-column variable is a complex scalar: its two elements become
                    ' the real and imaginary parts repeated on every row. derta keeps hold of the
                    ' Matrix because the row loop below overwrites j.
                    Dim derta As Matrix = Math1(j)
                    For j = 0 To rl
                        lc(ii, j, 0) = derta.K1(0, 0)
                        lc(ii, j, 1) = derta.K1(0, 1)
                    Next
                Else
                    ' A multi-row variable supplies its own row j on each row. The first pass made
                    ' its row count equal rl + 1, so K1(j, 0) stays in range.
                    Dim derta As Matrix = Math1(j)
                    For j = 0 To rl
                        lc(ii, j, 0) = derta.K1(j, 0)
                    Next
                    ' m differs from the element count only when the variable has a second column,
                    ' so imaginary parts are copied just for two-column variables; one-column
                    ' variables keep imaginary 0.
                    If derta.m <> derta.K1.Length Then
                        For j = 0 To rl
                            lc(ii, j, 1) = derta.K1(j, 1)
                        Next
                    End If
                End If
            End If
        Next

        ' ka is the result, one row per input row, with the real part in column 0 and the
        ' imaginary part in column 1. Functions that produce a real number, such as abs, arg, real
        ' and imag, fill only column 0 and leave column 1 at 0.
        Dim ka(rl, 1) As Double
        ' Without a function name the text must be a single piece (len = 0), such as "x". The
        ' result rows are copied from its real and imaginary parts. Any other piece count is
        ' reported as bad input.
        If b = "" Then
            If len = 0 Then
                For j = 0 To rl
                    ' Without a function the single piece is passed through unchanged, so typing a
                    ' bare variable name copies it, as two columns, into the target name.
                    ka(j, 0) = lc(0, j, 0)
                    ka(j, 1) = lc(0, j, 1)
                Next
            Else
                Me.DispContant("输入参数有误")
                Exit Sub
            End If
        Else
            '解析函数
            sf = Mid(b, 1, 1)
            ' At this point sf holds only the first letter of the name. Branches are grouped by
            ' that letter and then matched on the full name, exactly as typed, against lowercase
            ' names. p, d, s and v hold the first to fourth pieces of the current row and tt the
            ' result; they are created once and refilled from lc at the start of every row.
            Dim d As New Plural
            Dim p As New Plural
            Dim s As New Plural
            Dim v As New Plural
            Dim tt As New Plural
            ' Each branch checks a.Length against the argument counts it accepts. A wrong count is
            ' reported with the function's name and the method returns before storing anything, so
            ' Math1 keeps its previous value for the target.
            If sf = "a" Then
                If b = "abs" Then
                    '复数求模
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ' When one part is zero the absolute value of the other is the modulus
                            ' directly; otherwise the square root of the sum of squares is used.
                            ' So (3, 4) gives 5, (0, -2) gives 2 and (-7, 0) gives 7, all in the
                            ' real column only.
                            If lc(0, j, 1) = 0 Then
                                ka(j, 0) = Math.Abs(lc(0, j, 0))
                            ElseIf lc(0, j, 0) = 0 Then
                                ka(j, 0) = Math.Abs(lc(0, j, 1))
                            Else
                                ka(j, 0) = Math.Sqrt(lc(0, j, 0) * lc(0, j, 0) + lc(0, j, 1) * lc(0, j, 1))
                            End If
                        Next
                    Else
                        Me.DispContant("Abs只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "add" Then
                    '加法
                    If a.Length = 2 Then
                        ' add, like div, mul, sub and pow, combines the first two pieces row by
                        ' row through the Plural operators. add(x, i) with x = (1, 2, 3) yields
                        ' 1+i, 2+i and 3+i.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = p + d
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Add只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "acos" Then
                    '反余弦cos^-1
                    If a.Length = 1 Then
                        ' Each one-argument function follows the same steps: load row j into p,
                        ' call the Plural routine through tt, and write both parts of the returned
                        ' value to row j of ka. acos passes True as the routine's second argument.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAcos(p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Acos只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "asin" Then
                    '反正弦sin^-1
                    If a.Length = 1 Then
                        ' asin passes True to PluralAsin; asin2 further on calls the same routine
                        ' with False, so the two names differ only in that flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAsin(p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Asin只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "asin2" Then
                    '反正弦sin^-1
                    If a.Length = 1 Then
                        ' Same steps as asin except for the False flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAsin(p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Asin2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "asinh" Then
                    '反双曲正弦sin^-1
                    If a.Length = 1 Then
                        ' asinh passes True to PluralAsinh; asinh2 next differs only by passing
                        ' False.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAsinh(p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Asinh只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "asinh2" Then
                    '反双曲正弦sin^-1
                    If a.Length = 1 Then
                        ' Same as asinh except for the False flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAsinh(p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Asinh2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "atan" Then
                    '反正切tan^-1
                    If a.Length = 1 Then
                        ' atan passes True to PluralAtan and takes a single argument.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAtan(p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Atan只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "atan2" Then
                    '反正切tan^-1
                    If a.Length = 1 Then
                        ' atan2 here takes one argument and calls PluralAtan with False. It is not
                        ' the two-argument Math.Atan2 form; that one is used by the arg branch
                        ' instead.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAtan(p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Atan2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "atanh" Then
                    '反双曲正切tanh^-1
                    If a.Length = 1 Then
                        ' atanh passes True to PluralAtanh; atanh2 next differs only by passing
                        ' False.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAtanh(p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Atanh只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "atanh2" Then
                    '反双曲正切tanh^-1
                    If a.Length = 1 Then
                        ' Same as atanh except for the False flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAtanh(p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Atanh2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acos2" Then
                    '反余弦cos^-1
                    If a.Length = 1 Then
                        ' acos2 calls PluralAcos with False, the one difference from acos.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAcos(p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Acos2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acosh" Then
                    '反双曲余弦cosh^-1 .
                    If a.Length = 1 Then
                        ' acosh passes True to PluralAcosh; acosh2 next differs only by passing
                        ' False.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAcosh(p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Acosh只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acosh2" Then
                    '反双曲余弦cosh^-1 .
                    If a.Length = 1 Then
                        ' Same as acosh except for the False flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAcosh(p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Acosh2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acot" Then
                    '反余切cot^-1
                    If a.Length = 1 Then
                        ' acot is evaluated as atan of the reciprocal, 1 / p, with the True flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' A zero input skips the reciprocal and writes π/2, 1.5707963267949,
                            ' as the real part, leaving the imaginary part 0.
                            If p.Real = 0 And p.Imag = 0 Then
                                ka(j, 0) = 1.5707963267949
                            Else
                                tt = tt.PluralAtan(1 / p, True)
                                ka(j, 0) = tt.Real
                                ka(j, 1) = tt.Imag
                            End If
                        Next
                    Else
                        Me.DispContant("Acot只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acot2" Then
                    '反余切cot^-1
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' acot2 writes the same π/2 for zero input and passes False otherwise.
                            If p.Real = 0 And p.Imag = 0 Then
                                ka(j, 0) = 1.5707963267949
                            Else
                                tt = tt.PluralAtan(1 / p, False)
                                ka(j, 0) = tt.Real
                                ka(j, 1) = tt.Imag
                            End If
                        Next
                    Else
                        Me.DispContant("Acot2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acoth" Then
                    '反双曲余切coth^-1
                    If a.Length = 1 Then
                        ' acoth is evaluated as atanh of the reciprocal, 1 / p, with the True
                        ' flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' For zero input acoth writes +π/2 as the real part and leaves the
                            ' imaginary part 0.
                            If p.Real = 0 And p.Imag = 0 Then
                                ka(j, 0) = 1.5707963267949
                            Else
                                tt = tt.PluralAtanh(1 / p, True)
                                ka(j, 0) = tt.Real
                                ka(j, 1) = tt.Imag
                            End If
                        Next
                    Else
                        Me.DispContant("Acoth只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acoth2" Then
                    '反双曲余切coth^-1
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' acoth2 writes -π/2 for zero input, the opposite sign from acoth, and
                            ' uses the False flag otherwise.
                            If p.Real = 0 And p.Imag = 0 Then
                                ka(j, 0) = -1.5707963267949
                            Else
                                tt = tt.PluralAtanh(1 / p, False)
                                ka(j, 0) = tt.Real
                                ka(j, 1) = tt.Imag
                            End If
                        Next
                    Else
                        Me.DispContant("Acoth2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "asec" Then
                    '反正割sec^-1
                    If a.Length = 1 Then
                        ' asec is acos of the reciprocal, 1 / p, with the True flag; asec2 next
                        ' uses False.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAcos(1 / p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Asec只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "asec2" Then
                    '反正割sec^-1
                    If a.Length = 1 Then
                        ' Same as asec except for the False flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAcos(1 / p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Asec2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "asech" Then
                    '反双曲正割sech^-1 
                    If a.Length = 1 Then
                        ' asech is acosh of the reciprocal, 1 / p, with the True flag; asech2 next
                        ' uses False.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAcosh(1 / p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Asech只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "asech2" Then
                    '反双曲正割sech^-1 
                    If a.Length = 1 Then
                        ' Same as asech except for the False flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAcosh(1 / p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Asech2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acsc" Then
                    '反余割csc^-1 
                    If a.Length = 1 Then
                        ' acsc is asin of the reciprocal, 1 / p, with the True flag; acsc2 next
                        ' uses False.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAsin(1 / p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Acsc只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acsc2" Then
                    '反余割csc^-1 
                    If a.Length = 1 Then
                        ' Same as acsc except for the False flag passed to PluralAsin.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAsin(1 / p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Acsc只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acsch" Then
                    '反双曲余割csch^-1
                    If a.Length = 1 Then
                        ' acsch is asinh of the reciprocal, 1 / p, with the True flag; acsch2 next
                        ' uses False.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAsinh(1 / p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Acsch只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "acsch2" Then
                    '反双曲余割csch^-1
                    If a.Length = 1 Then
                        ' Same as acsch except for the False flag.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAsinh(1 / p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Acsch2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "arg" Then
                    '幅角
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ' arg uses Math.Atan2 with the imaginary part first, giving an angle
                            ' from -π to π: (-1, 0) gives π and (0, -1) gives -π/2. Only the real
                            ' column of ka is set.
                            ka(j, 0) = Math.Atan2(lc(0, j, 1), lc(0, j, 0))
                        Next
                    Else
                        Me.DispContant("Arg只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "airyai" Then
                    '艾里函数
                    If a.Length = 1 Then
                        ' The Airy branches each pass the row's single value to their own Plural
                        ' routine and copy both parts of the result.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAiryAi(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("AiryAi只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "airybi" Then
                    ' airybi follows the same one-argument steps as airyai with PluralAiryBi.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAiryBi(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("AiryBi只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "airyaiderivative" Then
                    ' The derivative forms also take a single argument and call their own Plural
                    ' routine.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAiryAiDerivative(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("AiryAiDerivative只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "airybiderivative" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralAiryBiDerivative(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("AiryBiDerivative只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "angere" Then
                    ' angere accepts two or three pieces. With two, the third argument is filled
                    ' with the fixed value 1000 + 0i on every row; with three, the user's third
                    ' piece is used instead, so the two paths differ only in where s comes from.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = 1000
                            s.Imag = 0
                            tt = tt.PluralAngerE(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralAngerE(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("AngerE只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "angerj" Then
                    ' angerj follows the angere pattern, but its default third argument is 8000 +
                    ' 0i.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = 8000
                            s.Imag = 0
                            tt = tt.PluralAngerJ(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralAngerJ(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("AngerJ只接收2-3个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with a that matches none of the branches above ends here,
                    ' and nothing is stored.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "b" Then
                ' All four Bessel branches share one pattern: two required pieces and an optional
                ' third argument that defaults to 2000 + 0i when only two pieces are given.
                ' besseli calls PluralBesselI.
                If b = "besseli" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = 2000
                            s.Imag = 0
                            tt = tt.PluralBesselI(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralBesselI(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("BesselI只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "besselj" Then
                    ' besselj follows the besseli pattern with PluralBesselJ and the same 2000 +
                    ' 0i default.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = 2000
                            s.Imag = 0
                            tt = tt.PluralBesselJ(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralBesselJ(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("BesselJ只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "besselk" Then
                    ' besselk follows the besseli pattern with PluralBesselK and the same default.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = 2000
                            s.Imag = 0
                            tt = tt.PluralBesselK(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralBesselK(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("BesselK只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "bessely" Then
                    ' bessely follows the besseli pattern with PluralBesselY and the same default.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = 2000
                            s.Imag = 0
                            tt = tt.PluralBesselY(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralBesselY(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("BesselY只接收2-3个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with b that matches none of the Bessel branches ends
                    ' here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "c" Then
                ' conj keeps the real part and negates the imaginary part without any Plural call,
                ' so (3, 4) becomes (3, -4) and a real input is left as it is.
                If b = "conj" Then
                    '共轭
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ka(j, 0) = lc(0, j, 0)
                            ka(j, 1) = -lc(0, j, 1)
                        Next
                    Else
                        Me.DispContant("Conj只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "cos" Then
                    '余弦
                    If a.Length = 1 Then
                        ' cos passes the row's value to PluralCos.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralCos(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Cos只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "cot" Then
                    '余切cot(z)
                    If a.Length = 1 Then
                        ' cot, coth, csc, csch, sec and sech are each computed as 1 divided by the
                        ' matching Plural routine; these branches rely on Plural allowing a real
                        ' number on the left of the / operator. cot uses PluralTan.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = 1 / tt.PluralTan(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Cot只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "coth" Then
                    '双曲余切coth(z)
                    If a.Length = 1 Then
                        ' coth is 1 divided by PluralTanh of the row's value.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = 1 / tt.PluralTanh(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Coth只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "cosh" Then
                    '双曲余弦cosh(z)
                    If a.Length = 1 Then
                        ' cosh passes the row's value to PluralCosh.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralCosh(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Cosh只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "csc" Then
                    '余割csc(z)=1/sin(z)
                    If a.Length = 1 Then
                        ' csc is 1 divided by PluralSin of the row's value.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = 1 / tt.PluralSin(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Csc只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "csch" Then
                    '双曲余割csch(z)=1/sinh(z)
                    If a.Length = 1 Then
                        ' csch is 1 divided by PluralSinh of the row's value.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = 1 / tt.PluralSinh(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Csch只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "cosineintegral" Then
                    '余弦积分函数 Ci(z)
                    If a.Length = 1 Then
                        ' cosineintegral maps to PluralCi.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralCi(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("CosineIntegral只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "coulombwavef" Then
                    ' coulombwavef takes three or four pieces. With three, Nothing is passed as
                    ' the fourth argument, so PluralCoulombWaveF decides what a missing fourth
                    ' value means.
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralCoulombWaveF(p, d, s, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 4 Then
                        ' With four pieces, v carries the fourth one.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            v.Real = lc(3, j, 0)
                            v.Imag = lc(3, j, 1)
                            tt = tt.PluralCoulombWaveF(p, d, s, v)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("CoulombWaveF只接收3-4个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with c that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "d" Then
                ' div divides the first piece by the second with the Plural / operator, row by
                ' row.
                If b = "div" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = p / d
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Div只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "digamma" Then
                    ' digamma maps to PluralDiffGamma.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralDiffGamma(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("DiGamma只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "dawsonintegral" Then
                    ' dawsonintegral passes the row's value to PluralDawsonIntegral.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralDawsonIntegral(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("DawsonIntegral只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "dirichleteta" Then
                    ' dirichleteta and dirichletlambda share PluralDirichlet; eta passes False and
                    ' lambda passes True.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralDirichlet(p, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("DirichletEta只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "doublefactorial" Then
                    ' doublefactorial passes the row's value to PluralDoubleFactorial.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralDoubleFactorial(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("DoubleFactorial只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "dirichletlambda" Then
                    ' dirichletlambda uses the True flag of the shared PluralDirichlet routine.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralDirichlet(p, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("DirichletLambda只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "dilogarithmintegral" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' dilogarithmintegral calls its routine on p itself with no argument,
                            ' unlike most branches, which call through tt and pass p.
                            tt = p.PluralDilogarithmIntegral()
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("DilogarithmIntegral只接收1个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with d that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "e" Then
                ' erf passes the row's value to PluralErf.
                If b = "erf" Then
                    '误差函数erf
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralErf(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Erf只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "exp" Then
                    '指数
                    If a.Length = 1 Then
                        ' exp passes the row's value to PluralExp.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralExp(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Exp只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "erfc" Then
                    '余误差函数erfc
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' erfc is formed as 1 minus erf, relying on Plural allowing a real
                            ' number on the left of the - operator.
                            tt = 1 - tt.PluralErf(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Erfc只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "erfi" Then
                    '虚误差函数erfi(z)=-i*erf(i*z)
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ' erfi first rotates the input by i: i·(x + iy) = -y + ix, so the
                            ' negated imaginary part becomes the real part and the real part
                            ' becomes the imaginary part. For z = 1 the call is erf(i), which is
                            ' purely imaginary, about 1.6504i, and the swap below turns it into
                            ' 1.6504 + 0i.
                            p.Real = -lc(0, j, 1)
                            p.Imag = lc(0, j, 0)
                            tt = tt.PluralErf(p)
                            '-i*tt= p.imag-p.real*i
                            ka(j, 0) = tt.Imag
                            ka(j, 1) = -tt.Real
                        Next
                    Else
                        Me.DispContant("Erfi只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "ei" Or b = "exponentialintegral" Then
                    '指数积分函数 Ei(z)
                    If a.Length = 1 Then
                        ' ei and exponentialintegral are two names for the same routine, PluralEi.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralEi(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Ei只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "elliptice" Then
                    ' elliptice with one piece calls PluralEllipticIntegralE; with two pieces it
                    ' calls a different routine, PluralEllipticE.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralEllipticIntegralE(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralEllipticE(p, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("EllipticE只接收1-2个参数")
                        Exit Sub
                    End If
                ElseIf b = "ellipticf" Then
                    ' ellipticf needs exactly two pieces and maps to
                    ' PluralIncompleteEllipticIntegralF.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralIncompleteEllipticIntegralF(p, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("EllipticF只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "elliptick" Then
                    ' elliptick takes a single piece and maps to PluralEllipticIntegralK.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralEllipticIntegralK(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("EllipticK只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "ellipticpi" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' With two pieces the second is moved to the third argument and π/2 +
                            ' 0i is inserted as the second, so ellipticpi(n, m) calls
                            ' PluralEllipticIntegralPi(n, π/2, m).
                            s.Real = 1.5707963267949
                            s.Imag = 0
                            tt = tt.PluralEllipticIntegralPi(p, s, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            ' With three pieces they are passed in typed order, so the middle
                            ' piece here plays the role that π/2 plays in the two-piece form.
                            tt = tt.PluralEllipticIntegralPi(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("EllipticPi只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "ellipticrc" Then
                    ' ellipticrc needs exactly two pieces and maps to PluralEllipticRC.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralEllipticRC(p, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("EllipticRC只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "ellipticrd" Then
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            ' ellipticrd is computed through PluralEllipticRJ with the third piece
                            ' passed twice, as both third and fourth arguments.
                            tt = tt.PluralEllipticRJ(p, d, s, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("EllipticRD只接收3个参数")
                        Exit Sub
                    End If
                ElseIf b = "ellipticrf" Then
                    ' ellipticrf needs exactly three pieces and maps to PluralEllipticRF.
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralEllipticRF(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("EllipticRF只接收3个参数")
                        Exit Sub
                    End If
                ElseIf b = "ellipticrg" Then
                    ' ellipticrg needs exactly three pieces and maps to PluralEllipticRG.
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralEllipticRG(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("EllipticRG只接收3个参数")
                        Exit Sub
                    End If
                ElseIf b = "ellipticrj" Then
                    If a.Length = 4 Then
                        ' rj needs all four pieces, so the extra Plural tt0 carries the fourth one
                        ' alongside p, d and s.
                        Dim tt0 As New Plural
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt0.Real = lc(3, j, 0)
                            tt0.Imag = lc(3, j, 1)
                            tt = tt.PluralEllipticRJ(p, d, s, tt0)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("EllipticRJ只接收4个参数")
                        Exit Sub
                    End If
                ElseIf b = "erdelyig" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' erdelyig, like dilogarithmintegral, calls its routine on p itself.
                            tt = p.PluralErdelyiG
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("ErdelyiG只接收1个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with e that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "f" Then
                If b = "fresnelcosineintegral" Then
                    '菲涅耳余弦积分函数 C(z)
                    If a.Length = 1 Then
                        ' fresnelcosineintegral passes the row's value to
                        ' PluralFresnelCosineIntegral.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralFresnelCosineIntegral(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("FresnelCosineIntegral只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "fresnelsineintegral" Then
                    '菲涅耳正弦积分函数 S(z)
                    If a.Length = 1 Then
                        ' fresnelsineintegral passes the row's value to PluralFresnelSineIntegral.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralFresnelSineIntegral(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("FresnelSineIntegral只接收1个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with f that matches neither Fresnel branch ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "g" Then
                ' gamma passes the row's value to PluralGamma.
                If b = "gamma" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralGamma(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Gamma只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "gammaincompletelower" Then
                    ' gammaincompletelower needs exactly two pieces and maps to PluralGammaLower.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralGammaLower(p, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("GammaIncompleteLower只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "gammaincompleteupper" Then
                    ' gammaincompleteupper needs exactly two pieces and maps to PluralGammaUpper.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralGammaUpper(p, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("GammaIncompleteUpper只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "gudermannian" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' gudermannian takes exp of z, applies atan with the True flag to it,
                            ' and doubles the outcome; the doubled value is what reaches ka. p is
                            ' overwritten here but is refilled from lc at the start of the next
                            ' row.
                            d = p.PluralExp(p)
                            p = p.PluralAtan(d, True)
                            tt = p + p
                            v = tt
                            v.Real -= 1.5707963267948966
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Gudermannian只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "gudermannian2" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' gudermannian2 repeats the same steps with the False flag for the
                            ' atan step.
                            d = p.PluralExp(p)
                            p = p.PluralAtan(d, False)
                            tt = p + p
                            v = tt
                            v.Real -= 1.5707963267948966
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Gudermannian2只接收1个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with g that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "h" Then
                If b = "hankel1" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' hankel1 and hankel2 share PluralHankel, passing True for hankel1 and
                            ' False for hankel2; when only two pieces are given, Nothing is passed
                            ' for the third.
                            tt = p.PluralHankel(p, d, True, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            ' With three pieces, s carries the third one into PluralHankel.
                            tt = p.PluralHankel(p, d, True, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Hankel1只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "hankel2" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' hankel2 passes False in the same position where hankel1 passes True.
                            tt = p.PluralHankel(p, d, False, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = p.PluralHankel(p, d, False, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Hankel2只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "harmonischezahlen" Then
                    '调和数
                    If a.Length = 1 Then
                        ' harmonischezahlen passes the row's value to PluralHarmonischeZahlen.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = p.PluralHarmonischeZahlen(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("HarmonischeZahlen只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "hurwitzzeta" Then
                    ' hurwitzzeta needs exactly two pieces and maps to PluralHurwitzZeta.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = p.PluralHurwitzZeta(p, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("HurwitzZeta只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "heumanlambda" Then
                    ' heumanlambda needs exactly two pieces and maps to PluralHeumanLambda.
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = p.PluralHeumanLambda(p, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("HeumanLambda只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "hyperfactorial" Then
                    ' hyperfactorial passes the row's value to PluralHyperFactorial.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = p.PluralHyperFactorial(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("HyperFactorial只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "hyperboliccosineintegral" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' hyperboliccosineintegral maps to PluralChi, and
                            ' hyperbolicsineintegral next maps to PluralShi.
                            tt = p.PluralChi(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("HyperbolicCosineIntegral只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "hyperbolicsineintegral" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' hyperbolicsineintegral maps to PluralShi.
                            tt = p.PluralShi(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("HyperbolicSineIntegral只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "hypergeometric2f1" Then
                    If a.Length = 4 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            v.Real = lc(3, j, 0)
                            v.Imag = lc(3, j, 1)
                            ' hypergeometric2f1 needs exactly four pieces; the fixed 4000 and
                            ' False are passed after them unchanged on every row.
                            tt = p.Hypergeometric2F1(p, d, s, v, 4000, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Hypergeometric2F1只接收4个参数")
                        Exit Sub
                    End If
                ElseIf b = "hypergeometricm" Then
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            ' hypergeometricm and hypergeometricu accept three or four pieces and
                            ' pass Nothing as the fourth argument when it is absent.
                            tt = p.PluralConfluentHypergeometricM(p, d, s, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 4 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            v.Real = lc(3, j, 0)
                            v.Imag = lc(3, j, 1)
                            tt = p.PluralConfluentHypergeometricM(p, d, s, v)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("HypergeometricM只接收3-4个参数")
                        Exit Sub
                    End If
                ElseIf b = "hypergeometricu" Then
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            ' hypergeometricu follows the same pattern with
                            ' PluralConfluentHypergeometricU.
                            tt = p.PluralConfluentHypergeometricU(p, d, s, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 4 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            v.Real = lc(3, j, 0)
                            v.Imag = lc(3, j, 1)
                            tt = p.PluralConfluentHypergeometricU(p, d, s, v)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("HypergeometricU只接收3-4个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with h that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "i" Then
                If b = "imag" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ' imag copies the imaginary part into the real column, so (3, 4) gives
                            ' 4 + 0i.
                            ka(j, 0) = lc(0, j, 1)
                        Next
                    Else
                        Me.DispContant("Imag只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "inversegamma" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' The inverse functions share PluralInverseFunction, chosen by the
                            ' last argument: 1 for inversegamma with two pieces, 2 for inversebeta
                            ' with three, 3 for inverseerf with one. Argument slots a function
                            ' does not use are passed as Nothing.
                            tt = p.PluralInverseFunction(p, d, Nothing, 1)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("InverseGamma只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "inversebeta" Then
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            ' inversebeta needs exactly three pieces and uses selector 2.
                            tt = p.PluralInverseFunction(p, d, s, 2)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("InverseBeta只接收3个参数")
                        Exit Sub
                    End If
                ElseIf b = "inverseerf" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' inverseerf takes one piece and uses selector 3, with both spare
                            ' slots passed as Nothing.
                            tt = p.PluralInverseFunction(p, Nothing, Nothing, 3)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("InverseErf只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "int" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ' int truncates each part toward zero on its own: (-2.7, 3.9) becomes
                            ' (-2, 3).
                            ka(j, 0) = Math.Truncate(lc(0, j, 0))
                            ka(j, 1) = Math.Truncate(lc(0, j, 1))
                        Next
                    Else
                        Me.DispContant("Int只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "invgudermannian" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' invgudermannian is asinh of tan z, with the True flag for the asinh
                            ' step; invgudermannian2 next differs only by passing False.
                            v = p.PluralTan(p)
                            tt = p.PluralAsinh(v, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("InvGudermannian只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "invgudermannian2" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' Same as invgudermannian except for the False flag.
                            v = p.PluralTan(p)
                            tt = p.PluralAsinh(v, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("InvGudermannian2只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "inversehaversine" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' inversehaversine is 2·asin(sqrt z): the square root, then asin with
                            ' the True flag, then the value added to itself. inversehaversine2
                            ' next differs only by passing False to the asin step.
                            v = p.PluralSqrt(p)
                            p = v.PluralAsin(v, True)
                            tt = p + p
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("InverseHaversine只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "inversehaversine2" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' Same as inversehaversine except for the False flag.
                            v = p.PluralSqrt(p)
                            p = v.PluralAsin(v, False)
                            tt = p + p
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("InverseHaversine2只接收1个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with i that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "j" Then
                If b = "jacobicn" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' The three Jacobi elliptic branches share PluralJacobiSnCnDn, with
                            ' the third argument picking the result: 1 for jacobisn, 2 for
                            ' jacobicn, 3 for jacobidn.
                            tt = tt.PluralJacobiSnCnDn(p, d, 2)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("JacobiCn只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "jacobisn" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' jacobisn uses selector 1 of the shared routine.
                            tt = tt.PluralJacobiSnCnDn(p, d, 1)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("JacobiSn只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "jacobidn" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' jacobidn uses selector 3 of the shared routine.
                            tt = tt.PluralJacobiSnCnDn(p, d, 3)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("JacobiDn只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "jacobizeta" Then
                    '定积分
                    ' The Jacobi zeta function theta(psi,k)
                    ' http://functions.wolfram.com/EllipticIntegrals/JacobiZeta2/06/0002/
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' jacobizeta needs exactly two pieces and maps to PluralJacobiZeta.
                            tt = tt.PluralJacobiZeta(p, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("JacobiZeta只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "jacobiamplitude" Then
                    '定积分
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' jacobiamplitude is asin applied to the sn value of the same two
                            ' pieces; s is reused to hold that sn value before the asin call, so
                            ' no third piece is involved.
                            s = tt.PluralJacobiSnCnDn(p, d, 1)
                            tt = tt.PluralAsin(s, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("JacobiAmplitude只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "jacobiamplitude2" Then
                    '定积分
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' jacobiamplitude2 repeats the same steps with the False flag for
                            ' asin.
                            s = tt.PluralJacobiSnCnDn(p, d, 1)
                            tt = tt.PluralAsin(s, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("JacobiAmplitude2只接收2个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with j that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "k" Then
                If b = "kelvinbei" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' kelvinbei and kelvinber accept two or three pieces and pass Nothing
                            ' when the third is missing.
                            tt = tt.PluralKelvinBei(p, d, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralKelvinBei(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("KelvinBei只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "kelvinber" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' kelvinber follows the kelvinbei pattern with PluralKelvinBer.
                            tt = tt.PluralKelvinBer(p, d, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralKelvinBer(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("KelvinBer只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "kelvinker" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' kelvinker and kelvinkei share PluralKelvin_KerOrKei, passing True
                            ' for kelvinker and False for kelvinkei; Nothing is passed when the
                            ' third piece is missing.
                            tt = tt.PluralKelvin_KerOrKei(p, d, Nothing, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralKelvin_KerOrKei(p, d, s, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("KelvinKer只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "kelvinkei" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' kelvinkei passes False in the same position where kelvinker passes
                            ' True.
                            tt = tt.PluralKelvin_KerOrKei(p, d, Nothing, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralKelvin_KerOrKei(p, d, s, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("KelvinKei只接收2-3个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with k that matches none of the Kelvin branches ends
                    ' here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "l" Then
                ' log and ln are two names for the same natural logarithm, PluralLog; the error
                ' message repeats whichever name was typed.
                If b = "log" Or b = "ln" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralLog(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant(b & "只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "lg" Or b = "log10" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralLog(p)
                            ' The natural log is divided by ln 10, 2.30258509299405, to give the
                            ' base-10 log: for z = 100 that is 4.60517 / 2.30259 = 2. lg and log10
                            ' are two names for this.
                            tt /= 2.30258509299405  '复数除以实数是允许的
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant(b & "只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "lngamma" Then
                    ' lngamma maps to PluralGammln.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralGammln(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("LnGamma只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "logcosine" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralLogSine(p, Nothing)
                            ' logcosine takes PluralLogSine with the same arguments and halves it;
                            ' logsine below returns the same call without the halving.
                            tt /= 2
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralLogSine(p, d)
                            tt /= 2
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("LogCosine只接收1-2个参数")
                        Exit Sub
                    End If
                ElseIf b = "logsine" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' logsine accepts one or two pieces and passes Nothing for the second
                            ' when it is absent.
                            tt = tt.PluralLogSine(p, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralLogSine(p, d)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("LogSine只接收1-2个参数")
                        Exit Sub
                    End If
                ElseIf b = "laguerrel" Then
                    ' laguerrel accepts three or four pieces and passes Nothing as the fourth
                    ' argument when it is absent.
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralLaguerreL(p, d, s, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 4 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            v.Real = lc(3, j, 0)
                            v.Imag = lc(3, j, 1)
                            tt = tt.PluralLaguerreL(p, d, s, v)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("LaguerreL只接收3-4个参数")
                        Exit Sub
                    End If
                ElseIf b = "lambertw" Then
                    ' lambertw passes the row's value to PluralLambertW.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralLambertW(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("LambertW只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "li" Or b = "logarithmicintegral" Then
                    ' li and logarithmicintegral are two names for PluralLogarithmicIntegral.
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            tt = tt.PluralLogarithmicIntegral(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("LogarithmicIntegral/Li只接收1个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with l that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "m" Then
                If b = "mul" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' mul multiplies the first two pieces with the Plural * operator: (1,
                            ' 2) times (3, 4) gives (1·3 - 2·4, 1·4 + 2·3) = (-5, 10).
                            tt = p * d
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Mul只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "mullog" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' With one piece, mullog passes 1000 as its count argument and 1.0E-10
                            ' as its precision.
                            tt = tt.PluralMulLog(p, 1000, 1.0E-10)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 2 Then
                        ' With two pieces the real part of the second piece is passed as the
                        ' precision exactly as typed, while the count stays at 1000.
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            '第2个数是绝对精度
                            tt = tt.PluralMulLog(p, 1000, lc(1, j, 0))
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            '第3个数是计算次数
                            '第2个数是绝对精度
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' With three pieces the third is the count, made positive with
                            ' Math.Abs and then rounded by CInt, which rounds halves to even: 2.5
                            ' gives 2 and 3.5 gives 4. The second piece is still the precision.
                            tt = tt.PluralMulLog(p, CInt(Math.Abs(lc(2, j, 0))), lc(1, j, 0))
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("MulLog只接收1-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "mittagleffler" Then
                    '多余的参数，用作于输入的z值
                    If a.Length = 3 Then
                        For j = 0 To rl
                            ' mittagleffler takes its complex z from the third piece, while only
                            ' the real parts of the first two pieces are used; 16 is passed as a
                            ' fixed last argument. The call goes to Run_Function rather than to a
                            ' Plural method.
                            p.Real = lc(2, j, 0)
                            p.Imag = lc(2, j, 1)
                            tt = Run_Function.MittagLeffler(lc(0, j, 0), lc(1, j, 0), p, 16)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("MittagLeffler只接收3个参数")
                        Exit Sub
                    End If
                ElseIf b = "meanarithmeticgeometric" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' With two pieces, meanarithmeticgeometric passes 1000 as the count
                            ' and 1.0E-16 as the precision.
                            tt = tt.PluralArithmeticGeometricMean(p, d, 1000, 1.0E-16)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            '第3个数是绝对精度
                            tt = tt.PluralArithmeticGeometricMean(p, d, 1000, Math.Abs(lc(2, j, 0)))
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 4 Then
                        For j = 0 To rl
                            '第4个数是计算次数
                            '第3个数是绝对精度
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' The typed order is precision third and count fourth, but the routine
                            ' takes the count before the precision, so the two pieces trade places
                            ' in the call. Both pass through Math.Abs, and the count is also
                            ' rounded by CInt.
                            tt = tt.PluralArithmeticGeometricMean(p, d, CInt(Math.Abs(lc(3, j, 0))), Math.Abs(lc(2, j, 0)))
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("MeanArithmeticGeometric只接收2-4个参数")
                        Exit Sub
                    End If
                ElseIf b = "meangeometryharmonic" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' meangeometryharmonic follows the meanarithmeticgeometric pattern:
                            ' defaults of 1000 and 1.0E-16 with two pieces, a third piece as
                            ' precision and a fourth as count.
                            tt = tt.PluralGeometryHarmonicMean(p, d, 1000, 1.0E-16)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            '第3个数是绝对精度
                            tt = tt.PluralGeometryHarmonicMean(p, d, 1000, Math.Abs(lc(2, j, 0)))
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 4 Then
                        For j = 0 To rl
                            '第4个数是计算次数
                            '第3个数是绝对精度
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' As in the arithmetic-geometric branch, count and precision trade
                            ' places between the typed order and the call.
                            tt = tt.PluralGeometryHarmonicMean(p, d, CInt(Math.Abs(lc(3, j, 0))), Math.Abs(lc(2, j, 0)))
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("MeanGeometryHarmonic只接收2-4个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with m that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "p" Then
                If b = "pow" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' pow raises the first piece to the second with the Plural ^ operator;
                            ' both may be complex and both may vary by row.
                            tt = p ^ d
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Pow只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polylogarithmli" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' polylogarithmli passes 1000 as its count when only two pieces are
                            ' given; a third piece replaces that count after Math.Abs and CInt.
                            tt = tt.PluralPolylogarithmLi(p, d, 1000)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            '第3个数是取整后计算次数
                            tt = tt.PluralPolylogarithmLi(p, d, CInt(Math.Abs(lc(2, j, 0))))
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolylogarithmLi只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "polybernoulli" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' The polynomial branches share PluralPolyGetValue and differ only in
                            ' the selector: 1 laguerre, 2 legendre, 3 euler, 4 bernoulli, 5
                            ' chebyshevt, 6 chebyshevu, 7 hermite, 8 lucas, 9 pell, 10 rook, 11
                            ' spread, 12 touchard. Each needs exactly two pieces.
                            tt = tt.PluralPolyGetValue(p, d, 4)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyBernoulli只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polychebyshevt" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 5)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyChebyshevT只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polychebyshevu" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 6)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyChebyshevU只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polyeuler" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 3)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyEuler只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polyhermite" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 7)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyHermite只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polylaguerre" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 1)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyLaguerre只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polylegendre" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 2)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyLegendre只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polylucas" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 8)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyLucas只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polypell" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 9)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyPell只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polyrook" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 10)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyRook只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polyspread" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 11)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolySpread只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "polytouchard" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            tt = tt.PluralPolyGetValue(p, d, 12)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("PolyTouchard只接收2个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with p that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "r" Then
                If b = "real" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ' real copies the real part and leaves the imaginary column 0, so (3,
                            ' 4) gives 3 + 0i.
                            ka(j, 0) = lc(0, j, 0)
                        Next
                    Else
                        Me.DispContant("Real只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "riemannsiegeltheta" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' riemannsiegeltheta passes the row's value to
                            ' PluralRiemannSiegelTheta.
                            tt = tt.PluralRiemannSiegelTheta(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("RiemannSiegelTheta只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "riemannzeta" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' riemannzeta maps to PluralZeta.
                            tt = tt.PluralZeta(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("RiemannZeta只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "round" Then
                    '四舍五入取整
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ' Math.Round without a mode rounds halves to even, so 2.5 gives 2 and
                            ' 3.5 gives 4; each part is rounded on its own.
                            ka(j, 0) = Math.Round(lc(0, j, 0))
                            ka(j, 1) = Math.Round(lc(0, j, 1))
                        Next
                    Else
                        Me.DispContant("Round只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "round2" Then
                    '四舍五入取整
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ka(j, 0) = Math.Round(lc(0, j, 0))
                            ka(j, 1) = Math.Round(lc(0, j, 1))
                            ' round2 corrects the round-to-even result so that halves go upward:
                            ' for 2.5, Math.Round gives 2 and 2.5 >= 2.5 adds 1, giving 3; for 3.5
                            ' it gives 4 and 3.5 >= 4.5 fails, so 4 stays; for -2.5 it gives -2
                            ' and -2.5 >= -1.5 fails, so -2 stays.
                            If lc(0, j, 0) >= ka(j, 0) + 0.5 Then
                                ka(j, 0) += 1
                            End If
                            ' The imaginary part gets the same correction on its own.
                            If lc(0, j, 1) >= ka(j, 1) + 0.5 Then
                                ka(j, 1) += 1
                            End If
                        Next
                    Else
                        Me.DispContant("Round2只接收1个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with r that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "s" Then
                If b = "sub" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' sub subtracts the second piece from the first with the Plural -
                            ' operator, row by row.
                            tt = p - d
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Sub只接收2个参数")
                        Exit Sub
                    End If
                ElseIf b = "sqrt" Then
                    '平方根
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' sqrt passes the row's value to PluralSqrt.
                            tt = tt.PluralSqrt(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Sqrt只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "sin" Then
                    '正弦
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' sin passes the row's value to PluralSin.
                            tt = tt.PluralSin(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Sin只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "sinh" Then
                    '双曲正弦sinh(z)=(exp(z)-exp(-z))/2
                    '反双曲正弦ln(x+sqrt(x*x+1))
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' sinh passes the row's value to PluralSinh.
                            tt = tt.PluralSinh(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Sinh只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "sign" Then
                    '符号
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' sign passes the row's value to PluralSign and copies both parts of
                            ' the result.
                            tt = tt.PluralSign(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Sign只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "sec" Then
                    '正割sec(z)=1/cos(z)
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' sec is 1 divided by PluralCos of the row's value.
                            tt = 1 / tt.PluralCos(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Sec只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "sech" Then
                    '双曲正割sech(z)=1/cosh(z)
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' sech is 1 divided by PluralCosh of the row's value.
                            tt = 1 / tt.PluralCosh(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Sech只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "struveh" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' struveh and struvel accept two or three pieces and pass Nothing when
                            ' the third is missing.
                            tt = tt.PluralStruveH(p, d, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralStruveH(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("StruveH只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "struvel" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' struvel follows the struveh pattern with PluralStruveL.
                            tt = tt.PluralStruveL(p, d, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = tt.PluralStruveL(p, d, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("StruveL只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "sphericalbesselj" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' The spherical branches share PluralSphericalBesselJorY, with
                            ' selector 1 for sphericalbesselj, 2 for sphericalbessely, 31 for
                            ' sphericalhankel1 and 32 for sphericalhankel2. Nothing is passed when
                            ' the third piece is missing.
                            tt = p.PluralSphericalBesselJorY(p, d, 1, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = p.PluralSphericalBesselJorY(p, d, 1, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("SphericalBesselJ只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "sphericalbessely" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' sphericalbessely uses selector 2 of the shared routine.
                            tt = p.PluralSphericalBesselJorY(p, d, 2, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = p.PluralSphericalBesselJorY(p, d, 2, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("SphericalBesselY只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "sphericalhankel1" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' sphericalhankel1 uses selector 31 of the shared routine.
                            tt = p.PluralSphericalBesselJorY(p, d, 31, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = p.PluralSphericalBesselJorY(p, d, 31, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("SphericalHankel1只接收2-3个参数")
                        Exit Sub
                    End If
                ElseIf b = "sphericalhankel2" Then
                    If a.Length = 2 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            ' sphericalhankel2 uses selector 32 of the shared routine.
                            tt = p.PluralSphericalBesselJorY(p, d, 32, Nothing)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            tt = p.PluralSphericalBesselJorY(p, d, 32, s)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("SphericalHankel2只接收2-3个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with s that matches none of the branches above ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "t" Then
                If b = "tan" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' tan passes the row's value to PluralTan.
                            tt = tt.PluralTan(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Tan只接收1个参数")
                        Exit Sub
                    End If
                ElseIf b = "tanh" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            ' tanh passes the row's value to PluralTanh.
                            tt = tt.PluralTanh(p)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("Tanh只接收1个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with t that matches neither tan nor tanh ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "w" Then
                If b = "whittakerm" Then
                    '多余的参数，用作于S值
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            ' whittakerm and whittakerw share PluralWhittaker, passing True for
                            ' whittakerm and False for whittakerw, with Nothing passed when the
                            ' fourth piece is missing.
                            tt = tt.PluralWhittaker(p, d, s, Nothing, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 4 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            v.Real = lc(3, j, 0)
                            v.Imag = lc(3, j, 1)
                            tt = tt.PluralWhittaker(p, d, s, v, True)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("WhittakerM只接收3-4个参数")
                        Exit Sub
                    End If
                ElseIf b = "whittakerw" Then
                    '多余的参数，用作于S值
                    If a.Length = 3 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            ' whittakerw passes False in the same position where whittakerm passes
                            ' True.
                            tt = tt.PluralWhittaker(p, d, s, Nothing, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    ElseIf a.Length = 4 Then
                        For j = 0 To rl
                            p.Real = lc(0, j, 0)
                            p.Imag = lc(0, j, 1)
                            d.Real = lc(1, j, 0)
                            d.Imag = lc(1, j, 1)
                            s.Real = lc(2, j, 0)
                            s.Imag = lc(2, j, 1)
                            v.Real = lc(3, j, 0)
                            v.Imag = lc(3, j, 1)
                            tt = tt.PluralWhittaker(p, d, s, v, False)
                            ka(j, 0) = tt.Real
                            ka(j, 1) = tt.Imag
                        Next
                    Else
                        Me.DispContant("WhittakerW只接收3-4个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with w that matches neither Whittaker branch ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            ElseIf sf = "z" Then
                If b = "zero" Then
                    If a.Length = 1 Then
                        For j = 0 To rl
                            ' zero keeps only positive parts: a part that is zero or negative is
                            ' never written and stays at ka's initial 0, so (-3, 2) becomes (0, 2)
                            ' and (-1, -1) becomes (0, 0).
                            If lc(0, j, 0) > 0 Then
                                ka(j, 0) = lc(0, j, 0)
                            End If
                            If lc(0, j, 1) > 0 Then
                                ka(j, 1) = lc(0, j, 1)
                            End If
                        Next
                    Else
                        Me.DispContant("Zero只接收1个参数")
                        Exit Sub
                    End If
                Else
                    ' Any name beginning with z other than zero ends here.
                    Me.DispContant("无法识别的函数:" & b)
                    Exit Sub
                End If
            Else
                ' An initial letter with no group at all, for example q, lands here, and nothing
                ' is stored.
                Me.DispContant("无法识别的函数:" & b)
                Exit Sub

            End If

        End If
        ' The target slot for name_ is found through MathIndex. j is free again for this purpose
        ' because every row loop has finished.
        j = Me.MathIndex(name_)
        ' rl is turned back from an upper bound into a row count before it becomes m: an upper
        ' bound of 2 gives 3 rows.
        rl += 1
        Math1(j).m = rl
        ' The result is always stored as m rows by two columns. A one-row result therefore reads
        ' back in later calls as the complex-scalar shape the second pass accepts, and a multi-row
        ' result as a two-column variable.
        Math1(j).K1 = ka
        ' The matrix is shown only after m and K1 have been updated, using the same row count and
        ' slot index.
        Me.显示矩阵(ka, rl, j)
    End Sub

#End Region

End Class
