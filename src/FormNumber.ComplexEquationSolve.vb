' Solves a system of complex nonlinear equations by filling a script template with bounds,
' settings and the equations, running that script, and storing its answer in Math1. The arguments
' are, in order: the equations, the comma-separated unknowns, then optional initial values, lower
' bounds, upper bounds and three numeric settings. TYpe_ 0 picks the GA template and 1 the PSO
' template. K1, K2 and K3 hold a real and an imaginary column per unknown. They are written to a
' temporary file that the script reads, and the script output is parsed back into the matrices
' named in Names.
Imports System.Text

Partial Public Class FormNumber
	Inherits Form

	Private Sub nlinSolvePlural(ByVal var As String(), ByRef TYpe_ As Short)
		Dim k, m As Double
		Dim K1(,), K2(,), K3(,) As Double
		Dim V1() As String
		Dim FName, GName, S, tmps As String
		Dim j, i, kk, N, nn, n_iter As Integer
		Dim tmp_file As String

		Dim mX1(0) As String
		Dim mY2(0) As String
		ReDim K2(0,0)
		ReDim K3(0,0)
		ReDim K1(0,0)
		Dim Rand As New Random(Environment.TickCount)

		If TYpe_ = 0 Then
			FName = ApplicationDirectoryName & "nlinSolvePluralGA.sym"
		ElseIf TYpe_ = 1 Then
			FName = ApplicationDirectoryName & "nlinSolvePluralPSO.sym"
		End If

		If (Not My.Computer.FileSystem.FileExists(FName)) Then
			DispContant("文件丢失:" & FName) : Exit Sub
		End If

		GName = ApplicationDirectoryName & "Plural.sym"

		If (Not My.Computer.FileSystem.FileExists(GName)) Then
			DispContant("文件丢失:" & GName) : Exit Sub
		End If

		j = GetSymIndex(var(0))

		If j <> -1 Then
			S = SymsMath(1, j)
		Else
			S = var(0)
		End If

		mX1 = IntergalArry(S)
		j = GetSymIndex(var(1))

		If j <> -1 Then 
			var(1)=SymsMath(1, j)
		End If
		mY2 = var(1).Split(New Char() { ","c })

		' N is the last index of the unknowns, so each K array gets one row per unknown.
		N=mY2.Length-1

		ReDim K1(N,1)
		ReDim K2(N,1)
		ReDim K3(N,1)

		' The initial values may be a plain number, a one-row matrix (a real part, plus an
		' optional imaginary part), or a matrix with one row per unknown and one or two columns.
		' With no argument, each real part is random in [-10, 10) and each imaginary part stays 0.
		If var.Length >= 3 Then
			j = GetMathIndex(var(2)) 

			If j = -1 Then
				Try
					' The implicit String-to-Double conversion throws on text that is not a
					' number, and that exception is reported as a bad argument.
					m = var(2)
				Catch ex As Exception
					DispContant("第3个变量有误") : Exit Sub
				End Try

				For i = 0 To N
					K1(i, 0) = m
				Next
			ElseIf Math1(j).m = 1 Then
				m = Math1(j).K1(0, 0)

				' A 1x2 matrix has Length 2 and supplies the imaginary part, while a 1x1 matrix
				' leaves it at 0.
				If Math1(j).K1.Length = 2 Then
					k = Math1(j).K1(0, 1)
				ElseIf Math1(j).K1.Length > 2 Then
					DispContant("第3个矩阵变量列数不能超过2") : Exit Sub
				Else
					k = 0
				End If

				For i = 0 To N
					K1(i, 0) = m
					K1(i, 1) = k
				Next
			ElseIf Math1(j).m = N+1 Then
				' Length equal to the row count means a single column, so only the real parts are
				' given.
				If Math1(j).m = Math1(j).K1.Length Then
					For kk = 0 To N
						K1(kk, 0) = Math1(j).K1(kk, 0)
					Next
				ElseIf Math1(j).m * 2 = Math1(j).K1.Length Then
					For kk = 0 To N
						K1(kk, 0) = Math1(j).K1(kk, 0)
						K1(kk, 1) = Math1(j).K1(kk, 1)
					Next
				Else
					DispContant("第3个矩阵变量列数不能超过2") : Exit Sub
				End If
			Else
				DispContant("第2、3个变量不对应") : Exit Sub
			End If
		Else
			For i = 0 To N
				K1(i, 0) = (Rand.NextDouble() - 0.5) * 20
			Next
		End If

		If var.Length >= 4 Then
			j = GetMathIndex(var(3))

			If j = -1 Then
				Try
					m = var(3)
				Catch ex As Exception
					DispContant("第4个变量有误") : Exit Sub
				End Try

				For i = 0 To N
					K2(i, 0) = m
				Next
			ElseIf Math1(j).m = 1 Then
				m = Math1(j).K1(0, 0)

				If Math1(j).K1.Length = 2 Then
					k = Math1(j).K1(0, 1)
				ElseIf Math1(j).K1.Length > 2 Then
					DispContant("第4个矩阵变量列数不能超过2") : Exit Sub
				Else
					k = 0
				End If

				For i = 0 To N
					K2(i, 0) = m
					K2(i, 1) = k
				Next
			ElseIf Math1(j).m = N+1 Then
				If Math1(j).m = Math1(j).K1.Length Then
					For kk = 0 To N
						K2(kk, 0) = Math1(j).K1(kk, 0)
						' With a single-column bound matrix, the imaginary lower bound falls back
						' to -100, unlike the -512 used when the argument is absent.
						K2(kk, 1) = -100
					Next
				ElseIf Math1(j).m * 2 = Math1(j).K1.Length Then
					For kk = 0 To N
						K2(kk, 0) = Math1(j).K1(kk, 0)
						K2(kk, 1) = Math1(j).K1(kk, 1)
					Next
				Else
					DispContant("第4个矩阵变量列数不能超过2") : Exit Sub
				End If
			Else
				DispContant("第2、4个变量不对应") : Exit Sub
			End If
		Else
			For i = 0 To N
				K2(i, 0) = -512
				K2(i, 1) = -512
			Next
		End If

		If var.Length >= 5 Then
			j = GetMathIndex(var(4))

			If j = -1 Then
				Try
					m = var(4)
				Catch ex As Exception
					DispContant("第5个变量有误") : Exit Sub
				End Try

				For i = 0 To N
					K3(i, 0) = m
				Next
			ElseIf Math1(j).m = 1 Then
				m = Math1(j).K1(0, 0)

				If Math1(j).K1.Length = 2 Then
					k = Math1(j).K1(0, 1)
				ElseIf Math1(j).K1.Length > 2 Then
					DispContant("第5个矩阵变量列数不能超过2") : Exit Sub
				Else
					k = 0
				End If

				For i = 0 To N
					K3(i, 0) = m
					K3(i, 1) = k
				Next
			ElseIf Math1(j).m = N+1 Then
				If Math1(j).m = Math1(j).K1.Length Then
					For kk = 0 To N
						K3(kk, 0) = Math1(j).K1(kk, 0)
						K3(kk, 1) = 100
					Next
				ElseIf Math1(j).m * 2 = Math1(j).K1.Length Then
					For kk = 0 To N
						K3(kk, 0) = Math1(j).K1(kk, 0)
						K3(kk, 1) = Math1(j).K1(kk, 1)
					Next
				Else
					DispContant("第5个矩阵变量列数不能超过2") : Exit Sub
				End If
			Else
				DispContant("第2、5个变量不对应") : Exit Sub
			End If
		Else
			For i = 0 To N
				K3(i, 0) = 512
				K3(i, 1) = 512
			Next
		End If

		' Each real and imaginary range is normalized separately: reversed bounds are swapped,
		' then the initial value is clamped into the range. For example, lower 5 and upper -5
		' become [-5, 5], and an initial 8 becomes 5.
		For i = 0 To N

			If K3(i, 0) < K2(i, 0) Then
				k = K3(i, 0)
				K3(i, 0) = K2(i, 0)
				K2(i, 0) = k
			End If

			If K1(i, 0) > K3(i, 0) Then
				K1(i, 0) = K3(i, 0)
			ElseIf K1(i, 0) < K2(i, 0) Then
				K1(i, 0) = K2(i, 0)
			End If

			If K3(i, 1) < K2(i, 1) Then
				k = K3(i, 1)
				K3(i, 1) = K2(i, 1)
				K2(i, 1) = k
			End If

			If K1(i, 1) > K3(i, 1) Then
				K1(i, 1) = K3(i, 1)
			ElseIf K1(i, 1) < K2(i, 1) Then
				K1(i, 1) = K2(i, 1)
			End If

		Next

		If var.Length >= 6 Then
			Try
				j = GetSymMatrix(var(5))

				' A value below 1, or a failed lookup, falls back to 200.
				If j < 1 Then j = 200
			Catch ex As Exception
				j = 200
			End Try
		Else
			j = 200
		End If

		If var.Length >= 7 Then
			Try
				nn = GetSymMatrix(var(6))
			Catch ex As Exception
				nn = 3000
			End Try
		Else
			nn = 3000
		End If

		If var.Length >= 8 Then
			Try
				k = GetSymMatrix(var(7))
			Catch ex As Exception
				k = 0.000000000001
			End Try
		Else
			k = 0.000000000001
		End If

		tmp_file = Run_Function.GetTempFilePath()

		' The serialization is six groups separated by ";": initial real, initial imag, lower
		' real, lower imag, upper real, upper imag, with every value followed by ",". With two
		' unknowns and default bounds this gives
		' "r1,r2,;0,0,;-512,-512,;-512,-512,;512,512,;512,512,".
		S = ""
		N = mY2.Length - 1

		For i = 0 To N
			S = S & K1(i, 0).ToString & ","
		Next

		S = S & ";"

		For i = 0 To N
			S = S & K1(i, 1).ToString & ","
		Next

		S = S & ";"

		For i = 0 To N
			S = S & K2(i, 0).ToString & ","
		Next

		S = S & ";"

		For i = 0 To N
			S = S & K2(i, 1).ToString & ","
		Next

		S = S & ";"

		For i = 0 To N
			S = S & K3(i, 0).ToString & ","
		Next

		S = S & ";"

		For i = 0 To N
			S = S & K3(i, 1).ToString & ","
		Next

		IO.File.AppendAllText(tmp_file, S, Encoding.UTF8)
		S = ""

		kk = mX1.Length - 1
		N = mY2.Length - 1

		For i = 0 To kk
			tmps = mX1(i)

			For n_iter = 0 To N
				' Whole-word matching swaps each unknown for "#(n)". The "#" marker keeps later
				' passes from matching inside the inserted text, for example an unknown named x
				' against an already inserted x(0).
				tmps = RegReplace(tmps, "\b" & mY2(n_iter) & "\b", "#(" & n_iter.ToString & ")")
			Next

			tmps = Run_Function.GetShortFunctionExpress(tmps)
			' Every equation adds its squared modulus to temp, so the script minimizes the sum of
			' squared residuals.
			tmps = "y=" & tmps & ControlChars.CrLf & "temp+=y.real^2+y.imag^2" & ControlChars.CrLf
			S = S & tmps
		Next

		S = S.Replace("#", "x") : FName = My.Computer.FileSystem.ReadAllText(FName, Encoding.UTF8) : GName = My.Computer.FileSystem.ReadAllText(GName, Encoding.UTF8)
		FName = RegReplace(FName, "@NB", j.ToString) : FName = RegReplace(FName, "@LS", nn.ToString) : FName = RegReplace(FName, "@ER", k.ToString) : FName = RegReplace(FName, "@PF", tmp_file)
		' The equation text is substituted last, so any "@" text inside it is not touched by the
		' other placeholder replacements.
		FName = RegReplace(FName, "@F", S)
		FName = FName & ControlChars.CrLf & GName : FName = RunCode(FName, False)
		System.IO.File.Delete(tmp_file)

		If (FName = "") Then
			DispContant("函数执行命令出错,请检查输入参数是否有误") : Exit Sub
		End If

		' sList(1) holds real and imaginary values interleaved per unknown. sList(0) holds two
		' further values, which go to Names(1) and Names(2).
		Dim sList() As String = FName.Split(";"c)

		V1 = sList(1).Split(New Char(){","c})

		N=mY2.Length - 1
		j = MathIndex(Names(0))
		ReDim Math1(j).K1(N,1)

		kk = 0
		' The pairs are read two at a time. For example, "a,b,c,d" becomes row 0 = (a, b) and row
		' 1 = (c, d).
		For i = 0 To N
			Math1(j).K1(i, 0) = V1(kk)

			kk = kk + 1
			Math1(j).K1(i, 1) = V1(kk)
			kk = kk + 1
		Next

		Math1(j).m = N+1

		显示矩阵(Math1(j).K1, N+1, j)
		If Names.Length <= 1 Then
		Else
			V1 = sList(0).Split(","c)
			j = MathIndex(Names(1))
			Math1(j).m = 1
			Math1(j).K1(0, 0) = V1(0)

			显示矩阵 (Math1(j).K1, 1, j)

			If Names.Length <= 2 Then
			Else
				j = MathIndex(Names(2))
				Math1(j).m = 1
				Math1(j).K1(0, 0) = V1(1)

				显示矩阵 (Math1(j).K1, 1, j)
			End If
		End If
	End Sub
End Class
