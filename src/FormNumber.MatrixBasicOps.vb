' Implements matrix helpers on the form: reshaping, slicing, diagonals, subtraction, powers,
' rounding, sums, norms, order statistics, value search, SVD, a check whether A'·A equals A·A',
' plus text display and parsing of matrix literals. Matrices are 0-based Double(,) arrays passed
' with their row count, and the column count is derived as Length divided by rows. Commands read
' operands from the shared Math1 variable table and target names from the shared Names array,
' which 获得矩阵 sets from an assignment's left side. Results go through 显示矩阵, which stores the array
' into Math1 and, when IsDispConstant is set, appends a fixed-width rendering to
' RichTextBox_math1.
Imports System.Math
Imports System.Text.RegularExpressions

Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Copies A's elements in row-major order into a newm×newn Ret, filling Ret row by row. Copying
	''' stops once Ret is full, and cells beyond A's element count stay 0. Returns the new row
	''' count, or 0 when either size is below 1. Example: A=[1 2 3;4 5 6], newm=3, newn=2 gives
	''' Ret=[1 2;3 4;5 6] and returns 3.
	''' </summary>
	Private Function Build(ByVal A(,) As Double, ByVal m1 As Integer, ByVal newm As Integer, ByVal newn As Integer, ByRef Ret(,) As Double) As Integer
		'目的：将矩阵转置，然后再拉伸成给定的大小
		'传入参数：newm:新的行数()，newn:新的列数()
		'返回参数：Ret:生成的拉伸矩阵变量
		Dim I As Integer
		Dim j As Integer
		Dim h As Integer
		Dim n1 As Integer
		Dim num As Integer
		Dim n As Integer

		If newm < 1 Or newn < 1 Then Return 0 '&&行列数不正确
		newm = newm - 1
		newn = newn - 1
		ReDim Ret(newm, newn)

		I = 0
		j = 0

		' Last column index. The Double quotient is rounded to Integer, so it is exact only when
		' A.Length is a multiple of m1.
		n = A.Length / m1 - 1 '旧的列数
		m1 = m1 - 1 '旧的行数

		For num = 0 To m1
			For n1 = 0 To n
				If j > newn Then '行连起来，大于一行自动到下一行第一列
					j = 0
					I = I + 1
					If I > newm Then
						' Pushing num past m1 also ends the outer For after Exit For leaves the
						' inner loop, so nothing is written beyond Ret's last row.
						num = m1 + 1
						Exit For
					End If
				End If
				Ret(I, j) = A(num, n1)
				j = j + 1
			Next
		Next
		Return newm + 1
	End Function

	''' <summary>
	''' Splits A via Run_Function.Math_Matrix_SvdSplit and stores its V, U1 and StV outputs, in that
	''' order, into the variables named by Names(0), Names(1) and Names(2). With fewer names only
	''' the leading outputs are kept, and Names must already hold at least one name.
	''' </summary>
	Private Sub SVD(ByVal A(,) As Double, ByVal m1 As Integer)
		'目的：矩阵的奇异值分解:  A=U*S*V
		'参数：A:矩阵数组
		Dim U1(,) As Double   '矩阵1
		Dim StV(,) As Double   '矩阵1
		Dim V(,) As Double   '矩阵1
		Dim m As Integer
		Dim n As Integer
		Dim k As Integer
		ReDim U1(0, 0)

		ReDim StV(0, 0)

		ReDim V(0, 0)
		If Run_Function.Math_Matrix_SvdSplit(A, m1, StV, k, U1, m, V, n) Then
			Dim nIndex As Integer
			' Each result sets K1 and m directly and then passes through 显示矩阵, which stores the
			' array again and prints it.
			nIndex = MathIndex(Names(0))
			Math1(nIndex).K1 = V
			Math1(nIndex).m = V.GetLength(0)
			显示矩阵(V, Math1(nIndex).m, nIndex)

			If Names.Length > 1 Then
				nIndex = MathIndex(Names(1))
				Math1(nIndex).K1 = U1
				Math1(nIndex).m = U1.GetLength(0)
				显示矩阵(U1, Math1(nIndex).m, nIndex)
				If Names.Length > 2 Then
					nIndex = MathIndex(Names(2))
					Math1(nIndex).K1 = StV
					Math1(nIndex).m = StV.GetLength(0)
					显示矩阵(StV, Math1(nIndex).m, nIndex)
				End If
			End If
		Else
			DispContant("奇异值分解失败")
		End If
	End Sub

	''' <summary>
	''' Filters matrix a against the numeric threshold value using operator type_ and stores the
	''' matches, in row-major order, as a 1×n row vector in name_. Each branch makes two passes over
	''' K: the first counts matches to size ret, and the second fills it. Example: K=[1 5;7 2] with
	''' '&gt;' 3 gives [5 7]. No match, an unknown matrix, a non-numeric value or an unknown
	''' operator reports a message and leaves name_ unchanged.
	''' </summary>
	Private Sub FindMath(ByVal a As String, ByVal value As String, ByVal type_ As String, ByVal name_ As String)
		'目的：查找满足条件的数并放入向量r
		'传入参数, type:第2个变量(">", "<", ">=", "=>", "<=", "=<", "=")
		'传入参数, value:第３个变量,为数字
		'传入参数, name_:接收结果的变量名
		Dim nIndex As Integer
		nIndex = GetMathIndex(a)
		If nIndex = -1 Then
			DispContant("无法识别的矩阵变量:" & a)
			Exit Sub
		End If

		' value may name a symbol. GetSymMatrix resolves it before the Double conversion below,
		' which throws for non-numeric text.
		value = GetSymMatrix(value)
		Dim I As Integer, n As Integer
		Dim n1 As Integer, m1 As Integer
		Dim K(,) As Double, NumValue As Double
		Dim ret(,) As Double
		Try
			NumValue = value
		Catch ex As Exception
			DispContant("错误的数字变量:" & value)
			Return
		End Try

		ReDim K(0, 0)
		ReDim ret(0, 0)
		Math1(nIndex).GetK(K)

		m1 = Math1(nIndex).m
		' Turns the column and row counts into last indexes for the loops.
		n1 = K.Length \ m1 - 1
		m1 = m1 - 1


		' An operator recognised by GetSymIndex is replaced by its entry in row 1 of SymsMath
		' before the comparisons.
		I = GetSymIndex(type_)
		If I <> -1 Then
			type_ = SymsMath(1, I)
		End If

		n = 0 '找到的个数
		If type_ = ">" Then
			'如果大于
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) > NumValue Then
						n = n + 1
					End If
				Next
			Next

			If n = 0 Then
				DispContant("没有发现满足条件的数据")
				Return
			End If
			n = n - 1
			ReDim ret(0, n)
			n = 0
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) > NumValue Then
						ret(0, n) = K(nIndex, I)
						n = n + 1
					End If
				Next
			Next
		ElseIf type_ = "<" Then
			'如果小于
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) < NumValue Then
						n = n + 1
					End If
				Next
			Next

			If n = 0 Then
				DispContant("没有发现满足条件的数据")
				Return
			End If
			n = n - 1
			ReDim ret(0, n)
			n = 0
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) < NumValue Then
						ret(0, n) = K(nIndex, I)
						n = n + 1
					End If
				Next
			Next
		ElseIf type_ = ">=" Or type_ = "=>" Then
			'如果大于等于
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) >= NumValue Then
						n = n + 1
					End If
				Next
			Next

			If n = 0 Then
				DispContant("没有发现满足条件的数据")
				Return
			End If
			n = n - 1
			ReDim ret(0, n)
			n = 0
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) >= NumValue Then
						ret(0, n) = K(nIndex, I)
						n = n + 1
					End If
				Next
			Next
		ElseIf type_ = "<=" Or type_ = "=<" Then
			'如果小于等于
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) <= NumValue Then
						n = n + 1
					End If
				Next
			Next

			If n = 0 Then
				DispContant("没有发现满足条件的数据")
				Return
			End If
			n = n - 1
			ReDim ret(0, n)
			n = 0
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) <= NumValue Then
						ret(0, n) = K(nIndex, I)
						n = n + 1
					End If
				Next
			Next
		ElseIf type_ = "=" Then
			'如果等于
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) = NumValue Then
						n = n + 1
					End If
				Next
			Next

			If n = 0 Then
				DispContant("没有发现满足条件的数据")
				Return
			End If
			n = n - 1
			ReDim ret(0, n)
			n = 0
			For nIndex = 0 To m1 '行
				For I = 0 To n1 '列
					If K(nIndex, I) = NumValue Then
						ret(0, n) = K(nIndex, I)
						n = n + 1
					End If
				Next
			Next
		Else
			DispContant("第2个参数有误")
			Return
		End If


		' nIndex served as the row counter above, so it is reassigned to the target slot here.
		nIndex = MathIndex(name_)

		Math1(nIndex).K1 = ret
		Math1(nIndex).m = 1
		显示矩阵(ret, 1, nIndex)
	End Sub

	''' <summary>
	''' Returns True when the square matrix arry commutes with its transpose, that is when
	''' arry'·arry equals arry·arry' within 1e-12 as judged by Isequ. Non-square input (m1² ≠
	''' Length) returns False. Example: the symmetric [1 2;2 1] gives equal products.
	''' </summary>
	Private Function Spd(ByVal arry(,) As Double, ByVal m1 As Integer) As Boolean
		Dim ret(,) As Double, Ret2(,) As Double

		If m1 * m1 <> arry.Length Then Return False

		'形成单位矩阵
		Dim E(,) As Double
		Dim A1(,) As Double

		ReDim E(0, 0)
		ReDim ret(0, 0)
		ReDim Ret2(0, 0)
		ReDim A1(0, 0)
		' E receives arry's transpose, which both products below use.
		Run_Function.Math_Matrix_T(arry, m1, E) '转置
		Run_Function.Math_Matrix_Mul(E, arry, m1, ret)
		Run_Function.Math_Matrix_Mul(arry, E, m1, Ret2)

		Return Isequ(ret, Ret2, 0.000000000001)   '比较结果是否相同
	End Function

	''' <summary>
	''' Indexes are 1-based and 0 means 'all'. (0,0) copies the whole matrix, (0,c) copies column c
	''' as m×1, (r,0) copies row r as 1×n, and (r,c) copies the single element. Returns Ret's row
	''' count, or 0 when an index is negative or past the size. Example: for a 3×4 K, (0,2) returns
	''' 3 and (2,0) returns 1.
	''' </summary>
	Private Function GetMatrix(ByVal K(,) As Double, ByVal m As Integer, ByVal CommantM As Integer, ByVal CommantN As Integer, ByRef Ret(,) As Double) As Integer
		'目的：获得矩阵中的一行或一整列或一个元素
		'参数：K:矩阵
		'参数：m:矩阵的行数
		'参数：CommantM:指示指定的行
		'参数：CommantN:指示指定的列
		'返回：放入Ret()
		'返回：成功:返回矩阵的行数,失败:返回0
		'指令格式:K1(m,n)  "m"为行号,"n"为列号
		Dim I As Integer
		Dim j As Integer
		Dim n As Integer

		' Rounded Integer quotient, exact only when K.Length is a multiple of m.
		n = K.Length / m  '列数
		If CommantM < 0 Or CommantM > m Or CommantN < 0 Or CommantN > n Then
			Return 0
		End If

		If CommantM = 0 Then
			If CommantN = 0 Then
				'把整个矩阵取出来
				n = n - 1
				m = m - 1
				ReDim Ret(m, n)
				For I = 0 To m
					For j = 0 To n
						Ret(I, j) = K(I, j)
					Next
				Next
				' Restores the row count so the whole-matrix case returns m.
				m = m + 1
			Else
				'取出整个第CommantN-1列
				CommantN = CommantN - 1
				ReDim Ret(m - 1, 0)
				For I = 0 To m - 1
					Ret(I, 0) = K(I, CommantN)
				Next
			End If
		Else
			' Any row or element selection yields one row.
			m = 1
			'取出第CommantM行
			If CommantN = 0 Then
				CommantM = CommantM - 1
				'取出整行
				n = n - 1
				ReDim Ret(0, n)
				For I = 0 To n
					Ret(0, I) = K(CommantM, I)
				Next
			Else
				'取出单个元素
				ReDim Ret(0, 0)
				Ret(0, 0) = K(CommantM - 1, CommantN - 1)
			End If
		End If
		Return m
	End Function

	''' <summary>
	''' Computes ret = sub1 − sub2 element by element. Each operand's length must divide evenly by
	''' m, which is checked by multiplying back the rounded quotient; otherwise the function returns
	''' False. Example: a length of 7 with m=2 gives 3.5, rounded to 4, and 8 ≠ 7 fails. The column
	''' count used for the loops comes from sub2.
	''' </summary>
	Private Function SubMatrix(ByVal sub1(,) As Double, ByVal sub2(,) As Double, ByRef ret(,) As Double, ByVal m As Integer) As Boolean
		'目的：对矩阵进行减法运算
		'参数：sub1:被减数, sub2:减数,m:行数，结果为返回true 或 false(表示对矩阵的大小不一致，将不能进行减法)
		Dim I As Integer, j As Integer, n As Integer

		n = sub1.Length / m
		If m * n <> sub1.Length Then Return False

		n = sub2.Length / m
		If m * n <> sub2.Length Then Return False

		m = m - 1 '行数
		n = n - 1 '列数
		ReDim ret(m, n)
		For I = 0 To m
			For j = 0 To n
				ret(I, j) = sub1(I, j) - sub2(I, j)
			Next
		Next
		Return True
	End Function

	''' <summary>
	''' Builds a square diagonal matrix from K and returns its size. (0,0) lays all m·n elements in
	''' row-major order along the diagonal; (0,c) uses column c and returns m; (r,0) uses row r and
	''' returns n; (r,c) walks K's diagonal from element (r,c) until a row or column runs out.
	''' Indexes are 1-based, and a negative or out-of-range index returns 0.
	''' </summary>
	Private Function Diag(ByVal K(,) As Double, ByVal m As Integer, ByVal CommantM As Integer, ByVal CommantN As Integer, ByRef Ret(,) As Double) As Integer
		'目的：获得矩阵中对角线矩阵
		'参数：K:矩阵数组
		'参数：m:矩阵的行数
		'参数：commantm:从矩阵中第几行开始取对角线
		'参数：commantn:从矩阵中第几列开始取对角线
		'返回：放入ret()数组中，function返回对角线矩阵的大小
		Dim n As Integer
		Dim I As Integer
		Dim j As Integer
		Dim num As Integer
		n = K.Length / m '列数  &&对角线元素全在矩阵中

		If CommantM < 0 Or CommantN < 0 Or CommantM > m Or CommantN > n Then
			Return 0
		End If

		If CommantM = 0 Then
			If CommantN = 0 Then
				'从头开始取对角线元素
				num = m * n - 1
				ReDim Ret(num, num)
				num = 0
				n = n - 1
				For I = 0 To m - 1
					For j = 0 To n
						Ret(num, num) = K(I, j)
						num = num + 1
					Next
				Next
			Else
				'从第0行num开始取对角线元素,对角线元素全在矩阵中
				num = m
				m = m - 1
				CommantN = CommantN - 1
				ReDim Ret(m, m)
				For I = 0 To m
					Ret(I, I) = K(I, CommantN)
				Next
			End If
		ElseIf CommantN = 0 Then
			'从第0列开始取对角线元素,对角线元素全在矩阵中
			num = n
			n = n - 1
			CommantM = CommantM - 1
			ReDim Ret(n, n)
			For I = 0 To n
				Ret(I, I) = K(CommantM, I)
			Next
		Else
			' Counts the steps remaining after the start element, so Ret gets one more slot than
			' this. Example: a 3×3 K from (2,2) gives num=1 and a 2×2 Ret; the walk copies K(1,1)
			' and K(2,2) and returns 2.
			num = m - CommantM '矩阵可以逐一取的对角线元素个数
			I = n - CommantN
			If num > I Then
				num = I
			End If
			ReDim Ret(num, num)
			num = 0
			I = CommantM - 1
			j = CommantN - 1
			While I < m
				If j >= n Then Exit While
				Ret(num, num) = K(I, j)
				num = num + 1
				j = j + 1
				I = I + 1
			End While
		End If
		Return num  '对角线元素的个数
	End Function

	''' <summary>
	''' Builds a retm×retn ret from K, with zeros wherever K supplies nothing. With Is1 the
	''' overlapping top-left block is copied. Otherwise each K row starts a new ret row, a K row
	''' wider than ret wraps onto the next ret row, and copying stops when K or ret runs out.
	''' Example: a 3×2 K into a 2×3 ret gives [K00 K01 0;K10 K11 0].
	''' </summary>
	Private Sub disp2(ByVal K(,) As Double, ByVal km As Integer, ByVal retm As Integer, ByVal retn As Integer, ByVal Is1 As Boolean, ByRef ret(,) As Double)
		'目的：显示变量函数拟合出的值
		'参数：K:变量矩阵数组，retm:输出矩阵的行数，retn:输出矩阵的列数
		'参数: Is1:是否按行进行拟合取值，ret:返回值
		Dim I As Integer, j As Integer
		Dim K1 As Integer
		K1 = K.Length / km - 1 '矩阵的列数
		km = km - 1 '矩阵的行数
		retm = retm - 1 '矩阵的行数
		retn = retn - 1 '矩阵的列数
		ReDim ret(retm, retn)

		Dim n As Integer, m As Integer
		If Is1 Then
			'按行取得
			If km > retm Then km = retm
			If K1 > retn Then K1 = retn
			For I = 0 To km
				For j = 0 To K1
					ret(I, j) = K(I, j)
				Next
			Next
		Else
			'乱序取得,也就是按列读取
			n = 0 '矩阵K的行数
			m = 0 '矩阵K的列数
			For I = 0 To retm
				For j = 0 To retn
					ret(I, j) = K(n, m)
					m = m + 1
					If m > K1 Then Exit For
				Next
				If m > K1 Then
					n = n + 1
					If n > km Then Exit For
					m = 0
				End If
			Next
		End If
	End Sub

	''' <summary>
	''' Clears RichTextBox_math1 and lists symbols via DispSyms for indexes SymsMath.Length\2−1 down
	''' to 1. It then prints every Math1 variable that is square (n1 = 1) or non-square (n1 = −1);
	''' any other n1 does nothing. A placeholder message appears if the box is still empty.
	''' </summary>
	Private Sub disp1(ByVal n1 As Integer)
		'目的：输出所有矩阵变量和符号
		'参数：n1:控制输出方阵(1)还是非方阵(-1)
		Dim I As Integer
		If n1 <> 1 And n1 <> -1 Then Exit Sub

		I = 0
		RichTextBox_math1.Clear()
		I = SymsMath.Length \ 2
		While I > 1
			I = I - 1
			DispSyms(I)
		End While


		I = 0

		Dim n As Integer
		Dim K(,) As Double

		n = Math1.Length
		ReDim K(0, 0)
		If n1 = 1 Then
			'显示方阵
			While I < n
				Math1(I).GetK(K)
				' Square test: element count divided by rows equals rows. Passing through 显示矩阵
				' also writes the same array back into Math1(I).
				If K.Length / Math1(I).m = Math1(I).m Then
					显示矩阵(K, Math1(I).m, I)
				End If
				I = I + 1
			End While
			If RichTextBox_math1.Text = "" Then
				RichTextBox_math1.Text = "系统还没有方阵变量"
			End If
		Else
			'显示非方阵
			While I < n
				Math1(I).GetK(K)
				If K.Length / Math1(I).m <> Math1(I).m Then
					显示矩阵(K, Math1(I).m, I)
				End If
				I = I + 1
			End While
			If RichTextBox_math1.Text = "" Then
				RichTextBox_math1.Text = "系统还没有非方阵变量"
			End If
		End If
	End Sub

	''' <summary>
	''' Rounds each element to a whole number with CLng, which rounds halves to even (2.5 → 2, 3.5 →
	''' 4). If any element cannot be converted, such as one beyond the Long range, ret becomes
	''' Nothing.
	''' </summary>
	Public Sub Int1(ByVal K1(,) As Double, ByVal m1 As Integer, ByRef ret(,) As Double)
		'取得接近整数的矩阵
		Dim I As Integer
		Dim j As Integer
		Dim n1 As Integer
		n1 = K1.Length / m1 - 1
		m1 = m1 - 1
		ReDim ret(m1, n1)
		Try
			For I = 0 To m1
				For j = 0 To n1
					ret(I, j) = CLng(K1(I, j))
				Next
			Next
		Catch ex As Exception
			ret = Nothing
		End Try
	End Sub

	''' <summary>
	''' Raises the square matrix k1 to the positive integer power n into ret. n &lt; 1 or non-square
	''' input returns False. For n = 1, ret is a copy of k1 and Pow1_Call does nothing.
	''' </summary>
	Private Function Pow1(ByVal k1(,) As Double, ByVal m As Integer, ByVal n As Integer, ByRef ret(,) As Double) As Boolean
		If n < 1 Or m * m <> k1.Length Then Return False
		m = m - 1
		ReDim ret(m, m)
		If n = 1 Then ret = CType(k1.Clone(), Double(,))
		' m is now the last index, which Pow1_Call expects; it adds 1 back for the multiplication
		' size.
		Pow1_Call(k1, n, m, ret) 'm:行数和列数相同
		Return True
	End Function

	''' <summary>
	''' Exponentiation by squaring. For even n, ret = k² raised to n/2; for odd n, K1 = k² raised to
	''' (n−1)/2 and then multiplied by k once more. Example n = 5: K1 = k², the recursive call gives
	''' ret = k⁴, and K1 = k⁴·k is copied into ret. n ≤ 1 leaves ret untouched.
	''' </summary>
	Private Sub Pow1_Call(ByVal k(,) As Double, ByVal n As Integer, ByVal m As Integer, ByRef ret(,) As Double)
		'目的：矩阵的幂
		'参数:k>1
		If n > 1 Then
			Dim I As Integer
			Dim j As Integer
			If n Mod 2 = 1 Then
				Dim K1(,) As Double
				ReDim K1(0, 0)
				n = n - 1
				n = n \ 2
				Run_Function.Math_Matrix_Mul(k, k, m + 1, K1)
				If n = 1 Then
					Run_Function.Math_Matrix_Mul(K1, k, m + 1, ret)
				Else
					Pow1_Call(K1, n, m, ret)
					Run_Function.Math_Matrix_Mul(ret, k, m + 1, K1)
					For I = 0 To m
						For j = 0 To m
							ret(I, j) = K1(I, j)
						Next
					Next
				End If
			Else
				Run_Function.Math_Matrix_Mul(k, k, m + 1, ret)
				n = n \ 2
				If n > 1 Then
					Dim K1(,) As Double
					ReDim K1(0, 0)
					Pow1_Call(ret, n, m, K1)
					For I = 0 To m
						For j = 0 To m
							ret(I, j) = K1(I, j)
						Next
					Next
				End If
			End If
		End If
	End Sub


	''' <summary>
	''' Finds the n-th largest (IsMax) or smallest element of matrix a and stores it as a 1×1 matrix
	''' in Names(0). When a second name is given, Names(1) receives a k×2 matrix of the 1-based
	''' (row, column) positions of every element equal to that value. Example: a=[3 9;9 1], n=1,
	''' IsMax gives 9 with positions [1 2;2 1].
	''' </summary>
	Private Sub Max_Min_Index(ByVal a As String, ByVal n As Integer, ByRef IsMax As Boolean)
		'获得行索引
		Dim nIndex As Integer
		nIndex = GetMathIndex(a)
		If nIndex = -1 Then
			DispContant("第1个参数必须为矩阵变量")
			Return
		End If

		n = GetSymMatrix(n)

		Dim I As Integer    'K1的行索引
		Dim j As Integer    'K1的列索引
		Dim n1 As Integer   '最大行索引数
		Dim m As Integer
		Dim max_min As Double '最大值或最小值
		Try
			m = n
			' n counts elements, so it must lie between 1 and the matrix's element count;
			' duplicates are counted separately.
			If m < 1 Or m > Math1(nIndex).K1.Length Then
				DispContant("第2个参数超出范围")
				Return
			End If
		Catch ex As Exception
			DispContant("第2个参数有误")
			Return
		End Try

		max_min = Me.Max_Min(Math1(nIndex).K1, Math1(nIndex).m, m, IsMax)


		I = MathIndex(Names(0))
		Math1(I).m = 1
		Math1(I).K1(0, 0) = max_min
		显示矩阵(Math1(I).K1, 1, I)

		If Names.Length > 1 Then
			n1 = 0

			m = Math1(nIndex).m - 1
			n = Math1(nIndex).K1.Length \ Math1(nIndex).m - 1
			For I = 0 To m
				For j = 0 To n
					' Uses exact equality; max_min is one of the elements, so at least one match
					' is found.
					If Math1(nIndex).K1(I, j) = max_min Then
						n1 = n1 + 1
					End If
				Next
			Next
			n1 = n1 - 1
			Dim ret(,) As Double
			ReDim ret(n1, 1)
			n1 = 0
			For I = 0 To m
				For j = 0 To n
					If Math1(nIndex).K1(I, j) = max_min Then
						ret(n1, 0) = I + 1 '行索引
						ret(n1, 1) = j + 1 '列索引
						n1 = n1 + 1
					End If
				Next
			Next
			nIndex = MathIndex(Names(1))
			Math1(nIndex).m = n1
			Math1(nIndex).K1 = ret
			显示矩阵(ret, n1, nIndex)
		End If
	End Sub

	''' <summary>
	''' Returns the Number-th largest (IsMax) or smallest element of K. Elements are copied into a
	''' flat array and sorted ascending, so K itself is not changed. Example: [4 1 3] with Number 2
	''' sorts to [1 3 4]; largest gives k3(3−2)=3 and smallest gives k3(1)=3. Number must be between
	''' 1 and the element count.
	''' </summary>
	Public Function Max_Min(ByRef K(,) As Double, ByVal m As Integer, ByVal Number As Integer, ByVal IsMax As Boolean) As Double
		'目的：求矩阵中的最大值或最小值
		'参数：K:矩阵, m:矩阵的行数, number:第number个最大值或第number个最小值, IsMax:true表示最大，false表示求最小

		Dim k3() As Double
		Dim n As Integer
		n = K.Length \ m
		ReDim k3(m * n - 1)
		Dim I As Integer
		Dim j As Integer
		I = 0
		For h As Integer = 0 To m - 1
			For c As Integer = 0 To n - 1
				k3(I) = K(h, c)
				I = I + 1
			Next
		Next
		' m now holds the total element count.
		m = m * n

		'利用冒泡法
		Dim temp As Double
		I = 0
		'排序,从小到大排序
		If K.Length < 26 Then
			'对于小于26个元素的矩阵，用冒泡排序是最快的
			While I < m
				j = I + 1
				While j < m
					If k3(I) > k3(j) Then
						temp = k3(I)
						k3(I) = k3(j)
						k3(j) = temp
					End If
					j = j + 1
				End While
				I = I + 1
			End While
		Else
			'使用希尔排序,希尔排序适用于排序个数大于26的矩阵
			Dim k4 As Integer
			Dim k8 As Boolean
			' Gap sort: it starts with gap (m+1)\2, repeats passes at one gap until a pass makes
			' no swap, and then halves the gap. The final gap-1 passes continue until no swap
			' occurs, so the array ends fully sorted.
			k4 = (m + 1) \ 2
			k8 = True
			While k8
				k8 = False
				For k2 As Integer = 0 To m - k4 - 1 '&&按c语言习惯处理的
					If k3(k2) > k3(k4 + k2) Then
						k8 = True
						temp = k3(k2)
						k3(k2) = k3(k4 + k2)
						k3(k4 + k2) = temp
					End If
				Next
				If k8 = False Then '本轮排序后不再交换则应该减小步长
					k4 \= 2
					If k4 = 0 Then Exit While '步长为零时也不再循环
					k8 = True
				End If
			End While
		End If

		' The array is sorted ascending, so the Number-th largest sits Number places from the end.
		If IsMax Then Return k3(m - Number)
		Return k3(Number - 1)
	End Function


	''' <summary>
	''' Sums all elements when number = 1; otherwise sums each element raised to number. Example: [1
	''' 2;3 4] with number 2 gives 30.
	''' </summary>
	Private Function sun(ByVal K(,) As Double, ByVal m1 As Integer, ByVal number As Double) As Double
		'目的：求矩阵的所有元素的累加
		'返回：累加结果
		Dim I As Integer
		Dim j As Integer
		Dim n1 As Integer

		n1 = K.Length / m1
		sun = 0
		If number = 1 Then
			For I = 0 To m1 - 1
				For j = 0 To n1 - 1
					sun = sun + K(I, j)
				Next
			Next
		Else
			For I = 0 To m1 - 1
				For j = 0 To n1 - 1
					sun = sun + K(I, j) ^ number
				Next
			Next
		End If
	End Function

	''' <summary>
	''' Returns (Σ |a|^Type)^(1/Type). Type 2 on [3,4] gives 5.
	''' </summary>
	Private Function norm(ByVal arry(,) As Double, ByVal m1 As Integer, ByVal Type As Integer) As Double
		Dim n1 As Integer
		Dim I As Integer
		Dim j As Integer
		n1 = arry.Length / m1 - 1
		m1 = m1 - 1

		I = 0
		j = 0
		norm = 0

		For I = 0 To m1
			For j = 0 To n1
				' Takes the absolute value before the power, so Type 1 sums magnitudes: [3 −4]
				' gives 7.
				norm = norm + Math.Abs(arry(I, j)) ^ Type
			Next
		Next

		norm = norm ^ (1 / Type)
	End Function


	''' <summary>
	''' Returns True with erro set to the square root of the summed squared differences between a
	''' and b. Shapes are checked by equal total length and equal column count; a mismatch returns
	''' False and leaves erro unchanged. Example: a=[1 2] and b=[4 6] give 5.
	''' </summary>
	Private Function norm2(ByVal a(,) As Double, ByVal b(,) As Double, ByRef erro As Double) As Boolean
		'目的：求矩阵的2范数
		'参数：A:原始矩阵, B:新矩阵
		'erro:误差,true:两矩阵大小相同,返回矩阵的误差准则(2范数)
		'false:两矩阵大小不同不能求误差准则
		Dim I As Integer, j As Integer, m As Integer, n As Integer, K1 As Integer

		If a.Length <> b.Length Then
			Return False '矩阵大小不同
		End If

		K1 = a.Length \ a.GetLength(0)
		n = b.Length \ b.GetLength(0)
		If n <> K1 Then
			Return False '矩阵大小不同
		End If

		erro = 0
		' n becomes the last row index of a.
		n = a.Length / K1 - 1
		K1 = K1 - 1
		For I = 0 To n
			For j = 0 To K1
				erro = erro + (a(I, j) - b(I, j)) * (a(I, j) - b(I, j))
			Next
		Next
		erro = Math.Sqrt(erro)
		Return True
	End Function


	''' <summary>
	''' Stores K with row count m into Math1(number), with −1 mapping to slot 0. Only when
	''' IsDispConstant is set does it append 'name = [ ... ]' to RichTextBox_math1. IsHighlightF is
	''' saved and turned off during output, then restored at the end.
	''' </summary>
	Private Sub 显示矩阵(ByVal K(,) As Double, ByVal m As Integer, ByVal number As Integer)
		'目的：显示矩阵
		'参数：K:被显示的矩阵，m:矩阵K的行数，number:矩阵变量的索引
		Dim pos As Integer
		Dim Is1 As Boolean
		Dim I As Integer
		Dim j As Integer
		Dim k1 As Integer

		Dim K2 As Integer
		'替换原来的矩阵变量
		K2 = K.Length \ m
		If number = -1 Then
			number = 0
		End If
		Math1(number).m = m
		Math1(number).SetK(K)
		If IsDispConstant = False Then
			Exit Sub
		End If
		'显示矩阵
		Is1 = IsHighlightF
		IsHighlightF = False
		m = m - 1
		K2 = K2 - 1

		pos = RichTextBox_math1.TextLength

		RichTextBox_math1.AppendText(vbCrLf & Math1(number).Name)
		' Selects the appended name and sets its color.
		RichTextBox_math1.SelectionStart = pos                     '突出变量显示
		RichTextBox_math1.SelectionLength = RichTextBox_math1.TextLength - pos
		RichTextBox_math1.SelectionColor = RichTextBox_math1.ForeColor
		Dim OutStr As String
		Dim TempStr As String
		Dim DiffN As Integer
		Dim n2 As Integer
		OutStr = " =" & vbCrLf & "["
		n2 = 0
		For I = 0 To m
			For j = 0 To K2
				'二进制转换为十进制时数字的有效位数
				If Double.IsNaN(K(I, j)) Then
					If j > 0 Then
						TempStr = "    NaN             "
					Else
						TempStr = "NaN"
					End If
				Else
					If Double.PositiveInfinity = K(I, j) Then
						If j > 0 Then
							TempStr = "    inf             "
						Else
							TempStr = "inf"
						End If
					ElseIf Double.NegativeInfinity = K(I, j) Then
						If j > 0 Then
							TempStr = "   -inf             "
						Else
							TempStr = "-inf"
						End If
					Else
						' Each magnitude is padded or cut to 16 characters. 7 becomes
						' '7.00000000000000', 2.5 gets trailing zeros up to 16 characters, and
						' exponent forms keep their suffix, so 1E-20 becomes '1.0000000000E-20'.
						' The sign is added afterwards.
						TempStr = Math.Abs(K(I, j)).ToString()
						If TempStr.Length <> 16 Then
							DiffN = TempStr.IndexOf("E") '指数
							If DiffN = -1 Then
								DiffN = TempStr.IndexOf(".") '小数点
								If DiffN = -1 Then '没有小数点
									TempStr &= "." & StrDup(15 - TempStr.Length, "0")
								Else
									If TempStr.Length > 16 Then
										TempStr = Mid(TempStr, 1, 16)
									Else
										TempStr &= StrDup(16 - TempStr.Length, "0")
									End If
								End If
							Else
								Dim ExpStr As String
								ExpStr = Mid(TempStr, DiffN + 1, TempStr.Length - DiffN)
								If TempStr.Length > 16 Then
									TempStr = Mid(TempStr, 1, 16 - ExpStr.Length)
								Else
									If DiffN = 1 Then
										TempStr = Mid(TempStr, 1, 1) & "." & StrDup(14 - ExpStr.Length, "0")
									Else
										TempStr = Mid(TempStr, 1, DiffN)
										TempStr &= StrDup(16 - TempStr.Length - ExpStr.Length, "0")
									End If

								End If
								TempStr &= ExpStr
							End If
						End If

						' Columns after the first get a 4-character prefix holding the sign,
						' giving 20-character columns that match the NaN and inf strings.
						If j > 0 Then
							If K(I, j) < 0 Then
								TempStr = "   -" & TempStr
							Else
								TempStr = "    " & TempStr
							End If
						ElseIf K(I, j) < 0 Then
							TempStr = "-" & TempStr
						Else
							TempStr = " " & TempStr
						End If
					End If
				End If
				OutStr = OutStr & TempStr
				' About every 4096 elements the pending text is flushed, and Application.DoEvents
				' lets the UI process messages during long output.
				If n2 > 4096 Then
					n2 = 0
					RichTextBox_math1.AppendText(OutStr)
					Application.DoEvents()
					OutStr = ""
				Else
					n2 = n2 + 1
				End If
			Next
			If I < m Then
				OutStr = OutStr & vbCrLf & " "
			Else
				OutStr = OutStr & " ]"
			End If
		Next
		RichTextBox_math1.AppendText(OutStr)
		IsHighlightF = Is1
	End Sub

	'获得用户构造的矩阵
	Private Sub 获得矩阵(ByVal Str1 As String)
		'矩阵的格式必须为: 变量名=[ 矩阵元素 ]
		'如果整个命令行没有等号，则将构造矩阵的结果放在ans中
		'目的：根据命令行str1构造矩阵
		'参数：str1:命令行，将对其中的矩阵构造。矩阵命令格式:   [  数值,数值;数值 数值  ]
		Str1 = StrConvSK(Str1).ToLower

		' Parses 'name = [elements]', '[n1,n2] = [elements]' or a bare '[elements]'. The last '['
		' starts the element text, so a bracketed name list before '=' stays in the left part.
		' Example: '[u,s]=[1 2;3 4]' gives Str2 '1 2;3 4' and the names u and s.
		Dim pos As Integer
		pos = InStrRev(Str1, "[")
		If pos <= 0 Then
			Return
		End If

		Dim Str2 As String
		' Takes everything after '[' except the final character, which is expected to be ']';
		' 'a=[1 2]' gives '1 2'.
		Str2 = Mid(Str1, pos + 1, Str1.Length - pos - 1)
		Str1 = Mid(Str1, 1, pos - 1)

		' Whole-word matching replaces the standalone constants e and pi but leaves text such as
		' 1e5 untouched.
		Str2 = RegReplace(Str2, "\be\b", Math.E.ToString)
		Str2 = RegReplace(Str2, "\bpi\b", Math.PI.ToString)
		Str1 = Str1.Replace(" ", "")
		If Str1.EndsWith("=") Then
			Str1 = Mid(Str1, 1, Str1.Length - 1)
			If Str1 = "" Then
				DispContant("=前面没有给变量赋值")
				Return
			End If

			If Str1.StartsWith("[") And Str1.EndsWith("]") Then
				If Str1.Length = 2 Then
					DispContant("=前面没有给变量赋值")
					Return
				End If
				Str1 = Mid(Str1, 2, Str1.Length - 2)
				Names = Str1.Split(",")
			Else
				ReDim Names(0)
				Names(0) = Str1
			End If
			pos = Names.Length
			' Checks each name with NameIsApply; the first rejected one ends the command.
			Do While pos > 0
				pos -= 1
				If NameIsApply(Names(pos)) = False Then
					Return
				End If
			Loop
		ElseIf Str1 = "" Then '命令行没有等号
			' A bare literal is assigned to ans.
			Str1 = "ans"
			ReDim Names(0)
			Names(0) = "ans"
		Else
			DispContant("构建矩阵不规范")
			Exit Sub
		End If
		'' 写入History
		If History <> "" Then
			' When a history path is set, appends the command to that file, rebuilt in normalized
			' form.
			My.Computer.FileSystem.WriteAllText(History, vbCrLf & If(Names.Length > 1, "[" & Str1 & "]", Str1) & " = [ " & Str2 & " ]", True)
		End If

		' Strips whitespace-only lines from the element text: the first pattern empties them, and
		' the second removes empty lines together with their line feed.
		Dim ozz As Regex = New Regex("(?m)^\s*$")
		Str2 = ozz.Replace(Str2, "")
		ozz = New Regex("(?m)^\s*$\n")
		Str2 = ozz.Replace(Str2, "")
		' Passes the element text and the left-hand side to the two-string GetMatrix overload.
		GetMatrix(Str2, Str1)
	End Sub

End Class
