' Holds matrix and big-integer helpers plus the autocomplete popup for the form's editors. The
' helpers read operands from Math1 (matrix variables, resolved by GetMathIndex) or SymsMath (row 0
' names, row 1 values), compute element by element, and write results back through MathIndex/SetK
' or SymIndex, then redisplay them. PopUpSk finds the word at the caret, fills ListBox1 or
' ListBox2 with matching names and positions it. It records the word's range in
' PopStart/PopLength, which the double-click handler later replaces with the chosen item.
' PopIsTrue is raised around each programmatic edit so PopUpSk returns at once instead of
' reopening the list.
Imports System.Text.RegularExpressions
Imports System.IO
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Each operand may be a matrix variable name or a numeric literal; a number is broadcast to
	''' the other operand's shape, and two numbers give a 1x1 result because ix and iy stay 0. The
	''' stored m value is used as the first dimension, and the second is Length divided by it. With
	''' Double operands VB's Mod keeps the dividend's sign (7.5 Mod 2 = 1.5, -7 Mod 3 = -1), and x
	''' Mod 0 gives NaN.
	''' </summary>
	Private Sub ModMatrix(ByVal a As String, ByVal b As String, ByVal name_ As String)
		Dim m(0, 0) As Double
		Dim m1(0, 0) As Double
		Dim i As Integer, j As Integer, ix, iy As Integer,
		num As Double
		i = GetMathIndex(a)
		If i > -1 Then
			Math1(i).GetK(m)
			ix = Math1(i).m
			iy = (m.Length \ ix) - 1
			ix -= 1
			i = GetMathIndex(b)
			If i > -1 Then
                ' Both the element count and the stored m value must agree, so a 2x6 and a 3x4
                ' matrix are rejected although both hold 12 elements.
                If (Math1(i).K1.Length <> m.Length) Or (Math1(i).m - 1 <> ix) Then
                    DispContant("矩阵变量 " & a & " 与 " & b & " 维数不对应")
                    Exit Sub
                End If
				Math1(i).GetK(m1)
			Else
                Try
                    num = CDbl(b)
                Catch ex As Exception
                    DispContant("错误的变量:" & b)
                    Exit Sub
                End Try
                ReDim m1(ix, iy)
                For i = 0 To ix
                    For j = 0 To iy
                        m1(i, j) = num
                    Next
                Next
            End If
        Else
			Try
				num = CDbl(a)
			Catch ex As Exception
				DispContant("错误的变量:" & a)
				Exit Sub
			End Try
			i = GetMathIndex(b)
			If i = -1 Then
				m(0, 0) = num
				Try
					m1(0, 0) = CDbl(b)
				Catch ex As Exception
					DispContant("错误的变量:" & b)
					Exit Sub
				End Try
			Else
				ix = Math1(i).m
				Math1(i).GetK(m1)
				iy = (m1.Length \ ix) - 1
				ix -= 1
				ReDim m(ix, iy)
				For i = 0 To ix
					For j = 0 To iy
                        m(i, j) = num
                    Next
                Next
            End If
        End If
		' i is reused as a loop counter here; the matrix index it held earlier is no longer
		' needed.
		For i = 0 To ix
			For j = 0 To iy
				m(i, j) = m(i, j) Mod m1(i, j)
			Next
		Next
		i = MathIndex(name_)
		' ix was turned into an upper bound earlier, so it is raised back to a count before being
		' stored as the result's m value.
		ix += 1
		Math1(i).m = ix
		Math1(i).SetK(m)
        显示矩阵(m, ix, i)
    End Sub
    '删除重复
    Private Sub RemoveDuplication(ByVal k(,) As Double, ByVal k_m As Integer, ByRef ret1(,) As Double)
        Dim i, j As Integer
		' Row 0 of m receives the flattened values and row 1 their occurrence counts, so m must be
		' sized to the full element count.
		Dim k_n As Integer = k.Length - 1,
		m(1, k_n) As Double
		Dim k_p As Integer = (k.Length \ k_m) - 1
		k_m -= 1
		k_n = 0
		For i = 0 To k_m
			For j = 0 To k_p
				m(0, k_n) = k(i, j)
				k_n += 1
			Next
		Next
		k_n -= 1
		' The For limit is fixed on entry, so iterations past the shrunken k_n do nothing that is
		' copied out.
		For i = 0 To k_n
			j = i + 1
			m(1, i) = 1
			' A duplicate is removed by moving the last live value into its slot and shrinking
			' k_n; j is not advanced because the moved value still needs checking. Example:
			' 3,5,3,3 gives values {3,5} with counts {3,1}. The original order is not kept.
			While j <= k_n
				If m(0, j) = m(0, i) Then
					m(0, j) = m(0, k_n)
					m(1, i) += 1
					k_n -= 1
				Else
					j += 1
				End If
			End While
		Next
		ReDim ret1(1, k_n)
		For i = 0 To k_n
			ret1(0, i) = m(0, i)
			ret1(1, i) = m(1, i)
		Next
	End Sub
	'删除制定的行或列
	Private Function DeleteMatrix(ByVal a(,) As Double, _
		ByVal m As Integer, _
		ByVal DeleteNumber As Integer, _
		ByVal IsCol As Boolean, _
		ByRef ret(,) As Double, ByRef retm As Integer) As Boolean
		Dim i, j, toIndex As Integer
		' DeleteNumber is 1-based, and n is the column count derived from the element total.
		Dim n As Integer = a.Length \ m
		If IsCol Then
			'删除列
			If DeleteNumber < 1 Or DeleteNumber > n Then
				DispContant("删除指定列超出范围")
				Return False
			End If
            ' When only one column (or row) exists, the call reports success with retm = 1 but
            ' leaves ret untouched.
            If n = 1 Then
                retm = 1
                Return True
            End If
            ' Deleting a column keeps the row count, so retm is set before m is turned into an
            ' upper bound. Example: a 3x4 matrix with column 2 removed becomes ret(2,2), built
            ' from columns 0, 2 and 3.
            retm = m
			m -= 1
			n -= 1
			DeleteNumber -= 1
			ReDim ret(m, n - 1)
			toIndex = 0
			For i = 0 To n
				'内循环是每列必定执行的部分，所以使它尽量少
				If i <> DeleteNumber Then
					For j = 0 To m
                        ret(j, toIndex) = a(j, i)
                    Next
                    toIndex += 1
                End If
            Next
        Else
			'删除行
			If DeleteNumber < 1 Or DeleteNumber > m Then
				DispContant("删除指定行超出范围")
				Return False
			End If
            If m = 1 Then
                retm = 1
                Return True
            End If
            ' For rows, retm becomes the new row count (old count minus one), and ret has one
            ' fewer first dimension.
            m -= 1
			n -= 1
			DeleteNumber -= 1
			retm = m
			toIndex = 0
			ReDim ret(m - 1, n)
			For i = 0 To m
				If i <> DeleteNumber Then
					For j = 0 To n
                        ret(toIndex, j) = a(i, j)
                    Next
                    toIndex += 1
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' a, p and n are decimal integers or symbol names that hold them. Each is parsed into base-1e9
    ''' limbs, least significant first. The result string is stored as the value of the symbol name.
    ''' Parse errors are reported by GetNumber and leave the symbol unchanged.
    ''' </summary>
    Private Sub BgModN(ByVal a As String, ByVal p As String, ByVal n As String, ByVal name As String)
        Dim num() As Long = {}, num1_() As Long = {}, num2_() As Long = {}, num3_() As Long = {}
        If GetNumber(a, num) Then
			If GetNumber(p, num2_) Then
				If GetNumber(n, num1_) Then
					' Only limb counts and the top limb are compared; when they say a exceeds n,
					' BigNumberDiv_ is called first with num also passed as its last argument.
					If num.Length > num1_.Length OrElse (num.Length = num1_.Length AndAlso num(num.Length - 1) > num1_(num.Length - 1)) Then
						Dim ret_Div() As Long = {}
						ReDim ret_Div(0)
                        ret_Div = num
                        Run_Function.BigNumberDiv_(ret_Div, num1_, Nothing, num)
                    End If
                    ' A reduced base of 0 or 1 is written directly without calling
                    ' BigNumberModAll.
                    If num.Length = 1 Then
                        If num(0) = 0 Then
                            a = "0"
                            GoTo jiemian
                        ElseIf num(0) = 1 Then
                            a = "1"
                            GoTo jiemian
                        End If
                    End If
                    num3_ = Run_Function.BigNumberModAll(num, num2_, num1_)
                    ' Limbs are printed from most significant down, and every lower limb is
                    ' zero-padded to 9 digits: limbs {5, 12} print as "12" & "000000005" =
                    ' "12000000005".
                    Dim k As Integer = num3_.Length - 1
                    a = CStr(num3_(k))
                    Do While (k > 0)
                        k -= 1
                        p = CStr(num3_(k))
                        a &= StrDup(9 - p.Length, "0") & p
                    Loop
jiemian:
                    k = SymIndex(name)
                    SymsMath(1, k) = a
                    DispSyms(k)
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Fills n with base-1e9 limbs, lowest first. A name found in SymsMath is replaced by its
	''' stored value before checking. The text is accepted only if the first \d+ match covers the
	''' whole string.
	''' </summary>
	Private Function GetNumber(ByVal f As String, ByRef n() As Long) As Boolean
		Dim regx As New Regex("\d+")
		Dim i As Integer = GetSymIndex(f), j As Integer
		If i > -1 Then
			f = SymsMath(1, i)
		End If
		If regx.IsMatch(f) AndAlso regx.Match(f).Value = f Then
			i = f.Length

			' Leading zeros are stripped but at least one character is kept, so "000" becomes "0".
			Do While i > 1
				If Not f.StartsWith("0") Then
					Exit Do
				End If
				i -= 1
				f = Mid$(f, 2, i)
			Loop

			' The limb count is ceil(i / 9): 13 digits give j = 1. So "1234567890123" yields n(0)
			' = 567890123 and n(1) = 1234.
			j = i \ 9
			If i Mod 9 = 0 Then
				j -= 1
			End If
			ReDim n(j)
			j = 0
			Do While i > 9
				i -= 9
				n(j) = CLng(Mid$(f, i + 1, 9))
				j += 1
				f = Mid$(f, 1, i)
			Loop
			n(j) = CLng(f)
			Return True
		Else
			DispContant("错误的正整数:" & f)
			Return False
		End If
	End Function
	'求原点Type_=1求普通矩阵,Type_=2为中心
	Private Function OriginMoment(ByVal X(,) As Double, ByVal P(,) As Double, ByVal k As Integer, ByVal m As Integer, ByVal Type_ As Integer) As Double
		Dim i As Integer, j As Integer
		Dim n As Integer = (X.Length \ m) - 1, ret As Double = 0R
		m -= 1
		' Type_ = 1: with no P this is the plain mean of X^k, and with P it is the sum of X^k * P,
		' with no normalising by the sum of P. Example: X = {1,3}, k = 2 gives (1 + 9) / 2 = 5.
		If Type_ = 1 Then

			If P Is Nothing Then
				For i = 0 To m
					For j = 0 To n
                        ret += X(i, j) ^ k
                    Next
                Next
                ret /= X.Length
            Else
                For i = 0 To m
                    For j = 0 To n
                        ret += (X(i, j) ^ k) * P(i, j)
                    Next
                Next
            End If
        Else
			' For any other Type_, the mean (or the P-weighted sum) is taken first and then the
			' k-th power of the deviations is averaged or weighted. X = {1,3}, k = 2 gives Ex = 2
			' and a result of 1.
			Dim Ex As Double = 0.0#
			If P Is Nothing Then
				For i = 0 To m
                    For j = 0 To n
                        Ex += X(i, j)
                    Next
                Next
                Ex /= X.Length
                For i = 0 To m
                    For j = 0 To n
                        ret += (X(i, j) - Ex) ^ k
                    Next
                Next
                ret /= X.Length
            Else
                For i = 0 To m
                    For j = 0 To n
                        Ex += X(i, j) * P(i, j)
                    Next
                Next
                For i = 0 To m
                    For j = 0 To n
                        ret += ((X(i, j) - Ex) ^ k) * P(i, j)
                    Next
                Next
            End If
        End If
        Return ret
    End Function
    '求取原点矩阵
    Private Sub Moment(ByVal a As String, ByVal p As String, ByVal k As String, ByVal name_ As String, ByVal Type_ As Integer)
		Dim m(0, 0) As Double
		Dim retm(0, 0) As Double, Pm(0, 0) As Double
		Dim i As Integer, ik As Integer, m_m As Integer
		i = GetMathIndex(a)
		If i = -1 Then
			DispContant("无法识别的矩阵变量:" & a)
			Exit Sub
		End If
		m_m = Math1(i).m
        Math1(i).GetK(m)

        ' k may name a symbol; GetSymMatrix resolves it, and CInt then rejects non-numeric text
        ' through the Catch.
        k = GetSymMatrix(k)
        Try
            ik = CInt(k)
            If k < 0 Then
                DispContant("数据必须不小于0:" & k)
                Exit Sub
            End If
        Catch ex As Exception
            DispContant("无法识别的数据:" & k)
            Exit Sub
        End Try

		' An empty p gives an unweighted moment; otherwise p must be a matrix with the same m
		' value and element count as a.
		If p = "" Then
			Pm = Nothing
		Else
			i = GetMathIndex(p)
			If i = -1 Then
				DispContant("无法识别的矩阵变量:" & p)
				Exit Sub
			Else
				If Math1(i).m <> m_m Or Math1(i).K1.Length <> m.Length Then
					DispContant("矩阵维数不一致:" & a & "、" & p)
					Exit Sub
				Else
					Math1(i).GetK(Pm)
				End If
			End If
		End If

		' The scalar result is wrapped in a 1x1 matrix so it is stored like any other matrix
		' variable.
		retm(0, 0) = OriginMoment(m, Pm, ik, m_m, Type_)

		i = MathIndex(name_)
		Math1(i).m = 1
		Math1(i).SetK(retm)
        显示矩阵(retm, 1, i)
    End Sub
    ''' <summary>
    ''' Applies ln Γ(x) = ln(x-1) + ln Γ(x-1) until the argument is at most 2, then adds
    ''' Run_Function.Gammln of the reduced value. For 4.5 it adds ln 3.5, ln 2.5 and ln 1.5, then
    ''' Gammln(1.5).
    ''' </summary>
    Private Sub gammaln(ByVal arry(,) As Double, ByRef ret(,) As Double, ByVal m As Integer)
		Dim i As Integer, j As Integer, n As Integer = (arry.Length \ m) - 1, k As Double, l As Double, n1 As Double
		m -= 1
		ReDim ret(m, n)
		For i = 0 To m
			For j = 0 To n
				k = arry(i, j)
				l = CLng(k)
				n1 = 0R
				Do While k > 2R
					k -= 1
					l -= 1
					n1 += Math.Log(k)
				Loop
				n1 += Run_Function.Gammln(k)
				ret(i, j) = n1
			Next
		Next
	End Sub
	'求出所有以functionname开头的函数或插件的名称数组
	Private Function PopupFunction(ByVal functionname As String, ByVal IsType As Boolean) As String
		' The look-behind requires a "|" just before each name, so only whole list entries
		' starting with functionname (case-insensitive) match. The result is pipe-joined with no
		' trailing pipe.
		Dim ret As String = "", m As Match, reg As New Regex("(?i)(?<=\|)" & functionname & "[a-z0-9_]*\b")
		If Button_Express.Enabled Then
			Dim s As String
			If IsType Then
				s = FunctionName2()
			Else
				s = "|abs|acos|acosh|acot|acoth|asin|asinh|atan|atanh|ceiling|cos|cosh|cot|coth|csc|exp|floor|ln|log|log10|round|sec|sign|sin|sinh|sqrt|tan|tanh|truncate|"
			End If
            For Each m In reg.Matches(s)
                ret &= m.Value & "|"
            Next
        Else
            Dim n As Integer, s As String
            ' Each appended name is followed by "|", which gives the next appended name the
            ' leading "|" the look-behind needs.
            s = FunctionPluralName
            n = PluralRunData.Count
            Do While n > 0
                n -= 1
                s &= PluralRunData(n).Name & "|"
            Loop
            For Each m In reg.Matches(s)
                ret &= m.Value & "|"
            Next
        End If
		If ret.EndsWith("|") Then
			ret = Mid$(ret, 1, ret.Length - 1)
		End If
		Return ret
	End Function
	Private Function PopupVarName(ByVal VarName As String) As String
		Dim i As Integer = 0, ret As String = ""
		'先遍历矩阵变量
		i = Math1.Length
		' The prefix match here is case-sensitive, unlike the regex matching in PopUpSk.
		Do While i > 0
			i -= 1
			If Math1(i).Name.StartsWith(VarName) Then
				ret &= Math1(i).Name & "|"
			End If
		Loop
		'再遍历二级内存变量
		i = SymsMath.Length / 2
		' The loop stops after index 1, so column 0 of SymsMath is never offered.
		Do While i > 1
			i -= 1
			If SymsMath(0, i).StartsWith(VarName) Then
				ret &= SymsMath(0, i) & "|"
			End If
		Loop
        If ret.EndsWith("|") Then
            ret = Mid$(ret, 1, ret.Length - 1)
        End If
        Return ret
    End Function
    '弹出菜单
    Private Sub PopUpSk(ByRef RichTextBox_obj As RichTextBox)
        Try
            ' Set while a completion or closing parenthesis is being inserted, so edits made by
            ' this code do not start another popup.
            If PopIsTrue Then
                Exit Sub
            End If
            Dim zc_ct As String = "", zc_start, ct2 As Integer
			Dim bf As String,
				qn_ As String, qn_name2 As String
			zc_start = RichTextBox_obj.SelectionStart
			If zc_start = 0 Then
				Exit Sub
			End If
			ct2 = RichTextBox_obj.GetFirstCharIndexOfCurrentLine
			Dim regs1 As New Regex("[A-Za-z0-9_ ]")
			'向前循环
			Do While zc_start > ct2
				' Mid$ is 1-based, so this reads the character just before 0-based position
				' zc_start. When scanning stops, zc_start is the 0-based start of the word: in
				' "x+sin" with the caret at 5, it stops at 2.
				bf = Mid$(RichTextBox_obj.Text, zc_start, 1)
				If Not regs1.IsMatch(bf) Then
					Exit Do
				End If
				zc_start -= 1
			Loop
			ct2 = RichTextBox_obj.SelectionStart + 1
			'向后循环
			Do While ct2 <= RichTextBox_obj.TextLength
                bf = Mid$(RichTextBox_obj.Text, ct2, 1)
                If Not regs1.IsMatch(bf) Then
                    Exit Do
                End If
                ct2 += 1
            Loop
            ' ct2 becomes the word length; in the example the forward scan ends at 6, giving 6 - 3
            ' = 3 and the word "sin".
            ct2 -= (zc_start + 1)
            If ct2 <= 0 Then
                If RichTextBox_obj.SelectionStart > 0 Then
                    zc_ct = Mid$(RichTextBox_obj.Text, RichTextBox_obj.SelectionStart, 1)
                    '若为左括号，则自动生成右括号
                    If zc_ct = "(" Then
                        ' A caret just after "(" triggers auto-closing. The line is rebuilt with
                        ' ")" at the caret column, and innermost groups of letters, digits,
                        ' operators, dots, colons and spaces are repeatedly deleted. The ")" is
                        ' inserted only if no parenthesis remains: "sin(" becomes "sin()" and then
                        ' "sin", but "f((" leaves "f(".
                        CopyRtf(RichTextBox_obj, RichTextBox_HighlightFunction)
                        zc_start = RichTextBox_HighlightFunction.GetLineFromCharIndex(RichTextBox_obj.SelectionStart)
                        If zc_start < 0 Or zc_start >= RichTextBox_HighlightFunction.Lines.Count Then
                            Exit Sub
                        End If
                        ct2 = RichTextBox_obj.SelectionStart - RichTextBox_HighlightFunction.GetFirstCharIndexFromLine(zc_start)
                        zc_ct = RichTextBox_HighlightFunction.Lines(zc_start)
                        If ct2 < zc_ct.Length Then
                            zc_ct = Mid$(zc_ct, 1, ct2) & ")" & Mid$(zc_ct, ct2 + 1, zc_ct.Length - ct2)
                        Else
                            zc_ct &= ")"
                        End If
                        regs1 = New Regex("\([a-zA-Z\d\.\+\-\*\/\\\^\%: ]*\)")
                        Do While regs1.IsMatch(zc_ct)
                            zc_ct = regs1.Replace(zc_ct, "")
                        Loop
                        If zc_ct.IndexOf("(") = -1 And zc_ct.IndexOf(")") = -1 Then
                            PopIsTrue = True
                            RichTextBox_obj.SelectionLength = 0
                            ' Highlighting is switched off around the insertion and restored
                            ' afterwards; the caret is then moved back inside the new pair.
                            If IsHighlightF Then
                                IsHighlightF = False
                                RichTextBox_obj.SelectedText = ")"
                                IsHighlightF = True
                            Else
                                RichTextBox_obj.SelectedText = ")"
                            End If
                            RichTextBox_obj.SelectionLength = 0
                            RichTextBox_obj.SelectionStart -= 1
                            PopIsTrue = False
                        End If
                    End If
                End If
                Exit Sub
            End If
            ' Spaces were allowed inside the scanned range but are dropped from the search text.
            zc_ct = Mid$(RichTextBox_obj.Text, zc_start + 1, ct2).Replace(" ", "")
            If zc_ct = "" Then
                Exit Sub
            End If
            ' These two values are what the double-click handler later replaces with the chosen
            ' name.
            PopStart = zc_start
            PopLength = ct2
            zc_ct = StrConvSK(zc_ct).ToLower
			' regs1 picks whole "|"-delimited entries starting with the word. qn2 matches the word
			' at any word boundary in a name, not only at its start.
			regs1 = New Regex("(?i)(?<=\|)" & zc_ct & "[^\|]*(?=\|)")
			qn_name2 = "(?i)\b" & zc_ct
			Dim ret As String = ""
			Dim zcobj As ListBox, qn As Match, qn2 As Regex, qnInfo As FileInfo
			' Button_Matrix.Enabled selects the plural-function list box and sources; otherwise
			' ListBox1 is filled from functions, matrix variables, symbols and user function
			' files.
			If Button_Matrix.Enabled Then
				zcobj = ListBox2
				For Each qn In regs1.Matches(FunctionPluralName)
					ret &= qn.Value & ","
				Next
				'再遍历变量
				zc_start = PluralRunData.Length
				qn2 = New Regex(qn_name2)
				Do While zc_start > 0
					zc_start -= 1
					If qn2.IsMatch(PluralRunData(zc_start).Name) Then
						ret &= PluralRunData(zc_start).Name & ","
					End If
				Loop
			Else
				zcobj = ListBox1
				'先遍历函数
				For Each qn In regs1.Matches(FunctionNameVar)
					ret &= qn.Value & ","
				Next
				'再遍历变量
				zc_start = Math1.Length
				qn2 = New Regex(qn_name2)
				Dim bf2, bf3 As String
				Do While zc_start > 0
					zc_start -= 1
					If qn2.IsMatch(Math1(zc_start).Name) Then
						ret &= Math1(zc_start).Name & ","
					End If
				Loop
				'遍历内存
				zc_start = SymsMath.Length \ 2
				Do While zc_start > 1
					zc_start -= 1
					If qn2.IsMatch(SymsMath(0, zc_start)) Then
						ret &= SymsMath(0, zc_start) & ","
					End If
				Loop
                bf = ApplicationDirectoryName & "DefineFunction\"
                qn_name2 = bf & "Matrix\"
                '遍历用户定义函数
                If My.Computer.FileSystem.DirectoryExists(qn_name2) Then
                    ' Only .txt files in the Matrix folder count, offered by their file name
                    ' without extension.
                    For Each qn_ In My.Computer.FileSystem.GetFiles(qn_name2)
                        qnInfo = My.Computer.FileSystem.GetFileInfo(qn_)
                        If qnInfo.Extension.ToLower = ".txt" Then
                            bf3 = Mid$(qnInfo.Name, 1, qnInfo.Name.Length - 4)
                            If qn2.IsMatch(bf3) Then
                                ret &= bf3 & ","
                            End If
                        End If
                    Next
                End If
                ' The VBNET folder also accepts .vb files; both extensions are removed before
                ' matching.
                qn_name2 = bf & "VBNET\"
				If My.Computer.FileSystem.DirectoryExists(qn_name2) Then
					For Each qn_ In My.Computer.FileSystem.GetFiles(qn_name2)
						qnInfo = My.Computer.FileSystem.GetFileInfo(qn_)
						bf2 = qnInfo.Extension.ToLower
                        If bf2 = ".txt" Then
                            bf3 = Mid$(qnInfo.Name, 1, qnInfo.Name.Length - 4)
                            If qn2.IsMatch(bf3) Then
                                ret &= bf3 & ","
                            End If
                        ElseIf bf2 = ".vb" Then
                            bf3 = Mid$(qnInfo.Name, 1, qnInfo.Name.Length - 3)
                            If qn2.IsMatch(bf3) Then
                                ret &= bf3 & ","
                            End If
                        End If
                    Next
                End If
            End If
            If ret <> "" Then
                qn_name2 = ret
                ' Every candidate was followed by a comma, so Split leaves an empty last element
                ' that the array excludes. Duplicates are kept.
                Dim s1 As String() = qn_name2.Split(",")
                Dim qn_list() As String
                zc_start = s1.Length - 2
                ReDim qn_list(zc_start)
                ' Insertion sort: each new name moves left until it meets a smaller one, giving
                ' ascending string order.
                For zc_start = 0 To qn_list.Length - 1
                    qn_name2 = s1(zc_start)
                    qn_list(zc_start) = qn_name2
                    ct2 = zc_start - 1
                    Do While ct2 >= 0
                        If qn_list(ct2) < qn_name2 Then
                            Exit Do
                        End If
                        qn_list(ct2 + 1) = qn_list(ct2)
                        qn_list(ct2) = qn_name2
                        ct2 -= 1
                    Loop
                Next
                zcobj.Items.Clear()
                zcobj.Items.AddRange(qn_list)
                ' The list appears 25 pixels plus the editor font size to the right of the
                ' character before the caret, sized to fit every item plus 16 pixels.
                Dim ctp As Point = RichTextBox_obj.GetPositionFromCharIndex(RichTextBox_obj.SelectionStart - 1)
                ctp.X = ctp.X + (25 + RichTextBox_math1.Font.Size)
                zcobj.Left = ctp.X
                ct2 = zcobj.Items.Count * zcobj.ItemHeight + 16
                ' In the upper three quarters of the editor the list opens below the caret and is
                ' clipped to the editor height (plus 40). Lower down it opens above the caret,
                ' shortened so it does not start above 40 before the 60-pixel offset.
                If ctp.Y < RichTextBox_obj.Height * 0.75 Then
                    ctp.Y = ctp.Y + zcobj.ItemHeight + 36
                    If ctp.Y + ct2 > RichTextBox_math1.Height Then
                        ct2 = RichTextBox_math1.Height - ctp.Y
                    End If
                    zcobj.Top = ctp.Y
                    zcobj.Height = ct2
                    If zcobj.Height + zcobj.Top > RichTextBox_math1.Height + 40 Then
                        zcobj.Height = RichTextBox_math1.Height + 40 - zcobj.Top
                    End If
                Else
                    If ctp.Y - ct2 < 40 Then
                        ct2 = ctp.Y - 40
                    End If
                    ctp.Y = ctp.Y - ct2
                    zcobj.Top = ctp.Y + 60
                    zcobj.Height = ct2
                End If
                zcobj.Show()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Handles double-clicks on both list boxes and is also called from the key handler.
    ''' Button_Express.Enabled pairs ListBox1 with RichTextBox_math1 and ListBox2 with
    ''' RichTextBox_express.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick, ListBox2.DoubleClick
		Dim zcobj As ListBox
		If Button_Express.Enabled Then
			zcobj = ListBox1
		Else
			zcobj = ListBox2
		End If
		Dim Math1_ As String = CStr(zcobj.SelectedItem), RichTextBox_obj As RichTextBox
		If Button_Express.Enabled Then
			RichTextBox_obj = RichTextBox_math1
		Else
			RichTextBox_obj = RichTextBox_express
		End If
		' Replacing the text could otherwise reopen the popup through PopUpSk; PopIsTrue makes it
		' return immediately.
		PopIsTrue = True
		RichTextBox_obj.SelectionStart = PopStart
		RichTextBox_obj.SelectionLength = PopLength
		RichTextBox_obj.SelectedText = Math1_
		zcobj.Hide()
		RichTextBox_obj.Focus()
        PopIsTrue = False
    End Sub

    Private Sub ListBox1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown, ListBox2.KeyDown
        ' Enter, Right arrow and Space accept the selected item.
        If e.KeyValue = 13 Or e.KeyValue = 39 Or e.KeyValue = 32 Then
            ListBox1_SelectedIndexChanged(Nothing, Nothing)
        Else
            ' Down on the last item and Up on the first wrap around; the default key handling is
            ' suppressed so the box does not move the selection again.
            If e.KeyValue = 40 Then
                If sender.SelectedIndex = sender.Items.Count - 1 Then
                    sender.SelectedIndex = 0
                    e.SuppressKeyPress = True
                End If
            ElseIf e.KeyValue = 38 Then
				If sender.SelectedIndex = 0 Then
					sender.SelectedIndex = sender.Items.Count - 1
					e.SuppressKeyPress = True
				End If
			Else
				' Any other key sends focus back to the editor and closes the list, so typing
				' continues there.
				If Button_Express.Enabled Then
					RichTextBox_math1.Focus()
				Else
					RichTextBox_express.Focus()
				End If
				Dim zcobj As ListBox
				If Button_Express.Enabled Then
					zcobj = ListBox1
				Else
					zcobj = ListBox2
				End If
				zcobj.Hide()
			End If
		End If
	End Sub
	''' <summary>
	''' Hides the popup so it does not stay over the editor while the context menu is shown.
	''' </summary>
	Private Sub ContextMenuStrip13_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip13.Opening
		ListBox2.Hide()
	End Sub

	Private Sub ContextMenuStrip11_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip11.Opening
		ListBox1.Hide()
	End Sub
	''' <summary>
	''' Keeps the arrow label level with the end of the text, offset by ArrowTop, but never above
	''' RichTextBox3.
	''' </summary>
	Private Sub RichTextBox_express_VScroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBox_express.VScroll
		Label_Jiantou.Top = RichTextBox_express.GetPositionFromCharIndex(RichTextBox_express.TextLength).Y + ArrowTop
		If Label_Jiantou.Top < RichTextBox3.Top Then
			Label_Jiantou.Top = RichTextBox3.Top
		End If
	End Sub
End Class
