' Holds form routines that turn user arguments into stored symbols or matrices. Duplicate repeats
' a symbol's text, or stacks a stored matrix's rows, a given number of times. Integralxy and
' IntergalMultiple each read a script template from the application directory and fill its @
' placeholders. They add function definitions built by SymFunction, run the script with RunCode,
' and parse its comma and semicolon output. All three read inputs through GetSymIndex,
' GetMathIndex and GetSymMatrix. They write results into the shared SymsMath or Math1 entries
' named by Names(0) onward and then refresh the display.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class FormNumber
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Output goes to Names(0), which may differ from var. Example: symbol text "ab" with count 3
    ''' gives "ababab". A matrix whose .m is 2 with count 3 gives 6 rows.
    ''' </summary>
    Private Sub Duplicate(ByVal var As String, ByVal n0 As String)
        n0 = GetSymMatrix(n0)
        Dim m As Integer
        Dim arr(,) As Double
        Dim i, j As Integer
        Dim m_Row, m_Col As Integer
        Dim n1 As Integer
        Try
            ' Under Option Strict Off this is an implicit string-to-Integer conversion, so
            ' non-numeric text throws and is reported. A count below 1 exits without any message.
            n1 = n0
            If n1 < 1 Then Exit Sub
        Catch ex As Exception
            DispContant("第2个参数有误") : Exit Sub
        End Try

        ' A symbol name takes priority, and the matrix table is searched only when var is not a
        ' symbol.
        i = GetSymIndex(var)
        If i <> -1 Then
            n0 = SymsMath(1, i)
            var = n0
            ' var already holds one copy, so the loop adds n1-1 more, giving n1 copies in total.
            Do While n1 > 1
                n1 = n1 - 1
                var = var & n0
            Loop
            i = SymIndex(Names(0))
            SymsMath(1, i) = var
            DispSyms(i)
        Else
            i = GetMathIndex(var)
            If i = -1 Then
                DispContant("第1个参数无法识别") : Exit Sub
            End If
            With Math1(i)
                ' m_Col is the last column index, for example 6 elements with .m = 2 gives 3
                ' columns and m_Col = 2.
                m_Col = .K1.Length \ .m - 1
                ' m_Row is the last row index of the stacked result, so arr holds .m*n1 rows.
                m_Row = .m * n1 - 1
                ReDim arr(m_Row, m_Col)
                m = 0
                ' Each pass copies every source row in order below the previous block, and m is
                ' the running destination row across passes.
                Do While n1 > 0
                    n1 = n1 - 1
                    For i = 0 To .m - 1
                        For j = 0 To m_Col
                            arr(m, j) = .K1(i, j)
                        Next
                        m = m + 1
                    Next
                Loop
                ' Converts the upper bound back to a row count before storing it in .m and passing
                ' it to the display.
                m_Row = m_Row + 1
                i = MathIndex(Names(0))
                Math1(i).m = m_Row : Math1(i).K1 = arr
                显示矩阵(arr, m_Row, i)
            End With
        End If
    End Sub

    ''' <summary>
    ''' TypeIs picks the Gauss (1), Romberg (2) or Simpson (3) template. Any other value leaves
    ''' FileName as the directory path, so FileExists fails and "file missing" is reported. The
    ''' limits a0 and b0 and the curves fa0 and fb0 may be scalars or same-shaped matrices, and the
    ''' outputs take that shape.
    ''' </summary>
    Private Sub Integralxy(ByVal f0 As String, ByVal a0 As String, ByVal b0 As String, ByVal fa0 As String, ByVal fb0 As String, ByVal err0 As String, ByVal m0 As String, ByVal n0 As String, ByVal m_Max As String, ByVal n_Max As String, ByRef TypeIs As Short)
        Dim FileName$
        Dim m As Integer
        Dim n As Integer
        Dim eps_r As Double
        Dim tempfilePath$
        Dim Fxy$
        Dim i, j, k As Integer
        Dim m_c, n_c As Double
        Dim m_y, ny As Integer
        Dim _Matrix1, _Matrix2, _Matrix3, _Matrix4 As Matrix
        Dim m_a, n_a As Integer

        Dim a As String
        Dim FXY_a As String
        Dim Command1() As String = New String(0) {}

        FXY_a = ""
        FileName = ApplicationDirectoryName
        If TypeIs = 1 Then
            FileName = FileName & "IntegralxyGauss.sym"
        ElseIf TypeIs = 2 Then
            FileName = FileName & "IntegralxyRomberg.sym"
        ElseIf TypeIs = 3 Then
            FileName = FileName & "IntegralxySimpson.sym"
        End If
        If My.Computer.FileSystem.FileExists(FileName) = False Then
            DispContant("文件丢失:" & FileName)
            Exit Sub
        End If

        i = GetSymIndex(f0)
        If i <> -1 Then f0 = SymsMath(1, i)

        ' m_y and ny first hold the matrix's .m and its total element count. A one-element matrix
        ' collapses to the scalar m_c, and _Matrix2 is cleared so it is treated like a number.
        i = GetMathIndex(a0)
        If i <> -1 Then
            With Math1(i)
                _Matrix2 = Math1(i)
                m_y = _Matrix2.m : ny = _Matrix2.K1.Length
                If ny = 1 Then
                    m_c = .K1(0, 0) : _Matrix2 = Nothing
                End If
            End With
        Else
            Try
                m_c = a0 : m_y = 1 : ny = 1
            Catch ex As Exception
                DispContant("第2个参数有误") : Exit Sub
            End Try
        End If

        ' If a0 was scalar (ny = 1), b0's shape is adopted. Otherwise b0 must match a0's element
        ' count and .m.
        i = GetMathIndex(b0)
        If i <> -1 Then
            With Math1(i)
                _Matrix3 = Math1(i)
                If .K1.Length = 1 Then
                    n_c = .K1(0, 0) : _Matrix3 = Nothing
                ElseIf ny = 1 Then
                    m_y = .m : ny = .K1.Length
                ElseIf .K1.Length <> ny Or .m <> m_y Then
                    DispContant("第2、3个参数维数不对应") : Exit Sub
                End If
            End With
        Else
            Try
                n_c = b0
            Catch ex As Exception
                DispContant("第3个参数有误") : Exit Sub
            End Try
        End If

        ' fa0 is either numeric data per point or an expression in x. In the expression case
        ' SymFunction yields a definition that is appended to FXY_a for the script, and the short
        ' form goes into @Fa.
        i = GetMathIndex(fa0)
        If i <> -1 Then
            With Math1(i)
                _Matrix1 = Math1(i)
                If .K1.Length = 1 Then
                    ' A one-element matrix becomes constant text, so it flows through the
                    ' expression path: flag 0 and substitution into @Fa.
                    fa0 = .K1(0, 0).ToString : _Matrix1 = Nothing
                ElseIf ny = 1 Then
                    m_y = .m : ny = .K1.Length
                ElseIf .K1.Length <> ny Or .m <> m_y Then
                    DispContant("第3、4个参数维数不对应")
                    Exit Sub
                End If
            End With
        Else
            i = GetSymIndex(fa0)
            If i <> -1 Then fa0 = SymsMath(1, i)
            Command1(0) = "x"
            a = SymFunction(fa0, Command1, "")
            FXY_a = FXY_a & a & vbNewLine
            fa0 = Run_Function.GetShortFunctionExpress(fa0)
        End If

        i = GetMathIndex(fb0)
        If i <> -1 Then
            With Math1(i)
                _Matrix4 = Math1(i)
                If .K1.Length = 1 Then
                    fb0 = .K1(0, 0).ToString : _Matrix4 = Nothing
                ElseIf ny = 1 Then
                    m_y = .m : ny = .K1.Length
                ElseIf .K1.Length <> ny Or .m <> m_y Then
                    DispContant("第3、5个参数维数不对应")
                    Exit Sub
                End If
            End With
        Else
            i = GetSymIndex(fb0)
            If i <> -1 Then fb0 = SymsMath(1, i)
            Command1(0) = "x"
            a = SymFunction(fb0, Command1, "")
            FXY_a = FXY_a & a & vbNewLine
            fb0 = Run_Function.GetShortFunctionExpress(fb0)
        End If

        ' m defaults to 16 when missing, non-numeric or below 1, and n falls back to m in those
        ' cases.
        m0 = GetSymMatrix(m0)
        Try
            m = m0 : If m < 1 Then m = 16
        Catch ex As Exception
            m = 16
        End Try
        If n0 = "" Then
            n = m
        Else
            n0 = GetSymMatrix(n0)
            Try
                n = n0 : If n < 1 Then n = m
            Catch ex As Exception
                n = m
            End Try
        End If
        ' m_a falls back to m only when conversion fails. n_a falls back to m_a when it is empty,
        ' invalid or below 1.
        m_Max = GetSymMatrix(m_Max)
        Try
            m_a = m_Max
        Catch ex As Exception
            m_a = m
        End Try
        If n_Max = "" Then
            n_a = m_a
        Else
            n_Max = GetSymMatrix(n_Max)
            Try
                n_a = n_Max : If n_a < 1 Then n_a = m_a
            Catch ex As Exception
                n_a = m_a
            End Try
        End If
        ' The tolerance is taken as an absolute value and defaults to 1e-12 when it cannot be
        ' parsed.
        err0 = GetSymMatrix(err0)
        Try
            eps_r = Math.Abs(CDbl(err0))
        Catch ex As Exception
            eps_r = 0.000000000001
        End Try
        tempfilePath = Run_Function.GetTempFilePath()
        Fxy = ""

        ' ny0 keeps the total element count, while ny and m_y become the last column and row
        ' indexes. Example: a 2x3 limit gives m_y = 2 and ny = 6, which become ny = 2, m_y = 1 and
        ' ny0 = 6.
        Dim ny0 As Integer = ny
        ny = ny \ m_y - 1 : m_y = m_y - 1
        ' j counts values since the last flush. Every 512 values the buffer is appended to the
        ' temp file and cleared, and j carries over between sections.
        j = 0
        ' A scalar limit is written ny0 times, so every section has the same length as a matrix
        ' section.
        If _Matrix2 Is Nothing Then
            For i = 1 To ny0
                Fxy = Fxy & m_c.ToString & ","
                j = j + 1
                If j >= 512 Then
                    My.Computer.FileSystem.WriteAllText(tempfilePath, Fxy, True, System.Text.Encoding.UTF8)
                    j = 0 : Fxy = ""
                End If
            Next
        Else
            For i = 0 To m_y
                For k = 0 To ny
                    Fxy = Fxy & _Matrix2.K1(i, k).ToString & ","
                    j = j + 1
                    If j >= 512 Then
                        My.Computer.FileSystem.WriteAllText(tempfilePath, Fxy, True, System.Text.Encoding.UTF8)
                        j = 0 : Fxy = ""
                    End If
                Next
            Next
        End If

        ' Semicolons split the data into sections in the order a, b, fa, fb, followed by the two
        ' flags.
        Fxy = Fxy & ";"
        If _Matrix3 Is Nothing Then
            For i = 1 To ny0
                Fxy = Fxy & n_c.ToString & ","
                j = j + 1
                If j >= 512 Then
                    My.Computer.FileSystem.WriteAllText(tempfilePath, Fxy, True, System.Text.Encoding.UTF8)
                    j = 0 : Fxy = ""
                End If
            Next
        Else
            For i = 0 To m_y
                For k = 0 To ny
                    Fxy = Fxy & _Matrix3.K1(i, k).ToString & ","
                    j = j + 1
                    If j >= 512 Then
                        My.Computer.FileSystem.WriteAllText(tempfilePath, Fxy, True, System.Text.Encoding.UTF8)
                        j = 0 : Fxy = ""
                    End If
                Next
            Next
        End If

        Fxy = Fxy & ";"
        ' When fa is an expression this section is all zeros, and the flag appended later tells
        ' the script to use @Fa instead.
        If _Matrix1 Is Nothing Then
            For i = 1 To ny0
                Fxy = Fxy & "0,"
                j = j + 1
                If j >= 512 Then
                    My.Computer.FileSystem.WriteAllText(tempfilePath, Fxy, True, System.Text.Encoding.UTF8)
                    j = 0 : Fxy = ""
                End If
            Next
        Else
            For i = 0 To m_y
                For k = 0 To ny
                    Fxy = Fxy & _Matrix1.K1(i, k).ToString & ","
                    j = j + 1
                    If j >= 512 Then
                        My.Computer.FileSystem.WriteAllText(tempfilePath, Fxy, True, System.Text.Encoding.UTF8)
                        j = 0 : Fxy = ""
                    End If
                Next
            Next
        End If

        Fxy = Fxy & ";"
        If _Matrix4 Is Nothing Then
            For i = 1 To ny0
                Fxy = Fxy & "0,"
                j = j + 1
                If j >= 512 Then
                    My.Computer.FileSystem.WriteAllText(tempfilePath, Fxy, True, System.Text.Encoding.UTF8)
                    j = 0 : Fxy = ""
                End If
            Next

        Else
            For i = 0 To m_y
                For k = 0 To ny
                    Fxy = Fxy & _Matrix4.K1(i, k).ToString & ","
                    j = j + 1
                    If j >= 512 Then
                        My.Computer.FileSystem.WriteAllText(tempfilePath, Fxy, True, System.Text.Encoding.UTF8)
                        j = 0 : Fxy = ""
                    End If
                Next
            Next
        End If
        Fxy = Fxy & ";"

        ' The integrand is defined as a function of x and y, after the curve definitions in FXY_a.
        ReDim Command1(1)
        Command1(0) = "x" : Command1(1) = "y"
        a = SymFunction(f0, Command1, "")
        FXY_a = FXY_a & a & vbNewLine

        f0 = Run_Function.GetShortFunctionExpress(f0)

        ' FileName is reused to hold the template text, and the placeholders are replaced
        ' case-insensitively.
        FileName = My.Computer.FileSystem.ReadAllText(FileName, System.Text.Encoding.UTF8)
        FileName = RegReplace(FileName, "(?i)@PH", tempfilePath)
        FileName = RegReplace(FileName, "(?i)@m0", m.ToString) : FileName = RegReplace(FileName, "(?i)@n0", n.ToString)
        FileName = RegReplace(FileName, "(?i)@m1", m_a.ToString) : FileName = RegReplace(FileName, "(?i)@n1", n_a.ToString)
        FileName = RegReplace(FileName, "(?i)@Er", eps_r.ToString)

        FileName = RegReplace(FileName, "(?i)@Fxy", f0)

        ' Flag 1 means the data section for fa (or fb) holds the values, so @Fa (or @Fb) becomes
        ' just "0".
        If _Matrix1 Is Nothing Then
            Fxy = Fxy & "0;"
            FileName = RegReplace(FileName, "(?i)@Fa", fa0)
        Else
            Fxy = Fxy & "1;"
            FileName = RegReplace(FileName, "(?i)@Fa", "0")
        End If
        If _Matrix4 Is Nothing Then
            Fxy = Fxy & "0"
            FileName = RegReplace(FileName, "(?i)@Fb", fb0)
        Else
            Fxy = Fxy & "1"
            FileName = RegReplace(FileName, "(?i)@Fb", "0")
        End If

        ' The final append writes the last partial chunk together with the two flags.
        My.Computer.FileSystem.WriteAllText(tempfilePath, Fxy, True, System.Text.Encoding.UTF8)

        FileName = FileName & vbNewLine & FXY_a

        ' RunCode returns a path to the output file, or an empty string on failure.
        FileName = RunCode(FileName, False)
        If FileName = "" Then
            DispContant("函数执行出错,请检查参数是否有误") : Exit Sub
        End If
        Fxy = My.Computer.FileSystem.ReadAllText(FileName, System.Text.Encoding.UTF8)

        ' Each section is a comma list of (m_y+1)*(ny+1) values in row-major order, and up to four
        ' sections go to Names(0) to Names(3).
        Dim ss() As String = Fxy.Split(";")
        Dim ss0() As String = ss(0).Split(",")

        i = MathIndex(Names(0))
        ReDim Math1(i).K1(m_y, ny)
        j = 0
        For m = 0 To m_y
            For n = 0 To ny
                ' Each value is converted from string to Double implicitly under Option Strict
                ' Off.
                Math1(i).K1(m, n) = ss0(j) : j = j + 1
            Next
        Next
        显示矩阵(Math1(i).K1, m_y + 1, i)

        If Names.Length > 1 Then
            i = MathIndex(Names(1))
            ReDim Math1(i).K1(m_y, ny)
            ss0 = ss(1).Split(",") : j = 0
            For m = 0 To m_y
                For n = 0 To ny
                    Math1(i).K1(m, n) = ss0(j) : j = j + 1
                Next
            Next
            显示矩阵(Math1(i).K1, m_y + 1, i)

            If Names.Length > 2 Then
                i = MathIndex(Names(2))
                ReDim Math1(i).K1(m_y, ny)
                ss0 = ss(2).Split(",") : j = 0
                For m = 0 To m_y
                    For n = 0 To ny
                        Math1(i).K1(m, n) = ss0(j) : j = j + 1
                    Next
                Next
                显示矩阵(Math1(i).K1, m_y + 1, i)

                If Names.Length > 3 Then
                    i = MathIndex(Names(3))
                    ReDim Math1(i).K1(m_y, ny)
                    ss0 = ss(3).Split(",") : j = 0
                    For m = 0 To m_y
                        For n = 0 To ny
                            Math1(i).K1(m, n) = ss0(j) : j = j + 1
                        Next
                    Next
                    显示矩阵(Math1(i).K1, m_y + 1, i)
                End If
            End If
        End If
    End Sub
	
	''' <summary>
	''' Expected layout of var: the integrand, a comma-separated variable list, a pair of limits per
	''' variable, then optional tolerance, node counts and maximum counts. Example: "f", "x,y", 0,
	''' 1, 0, x is the minimum for two variables.
	''' </summary>
	Private Sub IntergalMultiple(ByRef var() As String)
		Dim FileName, Fxy As String
		Dim A(), B(), _FXY, _Eps_r As String
		Dim FXY_a, FXY_b, Fab As String
		Dim i0 As Integer
		Dim i, j, k, m As Integer
		Dim n0(), Na() As Integer
		Dim n, n_Var As Integer
		
		Dim x(0) As String
		
		ReDim B(0)
		ReDim A(0)
		
		ReDim n0(0)
		ReDim Na(0)
		
		FileName = ApplicationDirectoryName & "IntergalMultiple.sym"
		If My.Computer.FileSystem.FileExists(FileName) = False Then
            DispContant("文件丢失") : Exit Sub
        End If

		n_Var = var.Length
		i = GetSymIndex(var(0))
		If i <> - 1 Then
			_FXY = SymsMath(1, i)
		Else
			_FXY = var(0)
		End If
		i = GetSymIndex(var(1))
		If i <> - 1 Then
			var(1) = SymsMath(1, i)
		End If
		
		x = var(1).Split(",")
		i0 = x.Length
		' At least 2 + 2 × the variable count arguments are required, and any extra arguments are
		' read as the optional settings.
		If ((i0 + i0 + 2) > n_Var) Then
            DispContant("参数个数不对应,因为根据第2个参数可确定有" & i0.ToString & "个变量，则各需要" & i0.ToString & "个上限与下限") : Exit Sub
		End If
		i0 = i0 - 1
		ReDim B(i0)
		ReDim A(i0)
		ReDim n0(i0)
		ReDim Na(i0)
		i = 2
		' For each variable, the first value of its pair goes to A and the second to B.
		For k = 0 To i0
			A(k) = GetSymMatrix(var(i)) : i = i + 1
			B(k) = GetSymMatrix(var(i)) : i = i + 1
		Next k
		' The tolerance text is passed to the template unchecked, with "1e-12" used when it is
		' absent.
		If i < n_Var Then
			_Eps_r = GetSymMatrix(var(i)) : i = i + 1
		Else
			_Eps_r = "1e-12"
		End If

		' A scalar applies to every variable, with negative or invalid values becoming 4. A matrix
		' must have one element per variable and is read row-major.
		If (i < n_Var) Then
			k = GetMathIndex(var(i))
			If k = - 1 Then
				Try
					n = var(i) : If n < 0 Then n = 4
				Catch ex As Exception
					n = 4
				End Try
				For k = 0 To i0
					n0(k) = n
				Next 
			Else
				If Math1(k).K1.Length = x.Length Then
					n = 0
					With Math1(k)
						For j = 0 To .m - 1
							For m = 0 To .K1.Length \ .m - 1
								n0(n) = .K1(j, m) : n = n + 1
							Next 
						Next 
					End With
				Else
                    DispContant("第" & (4 + i0 + i0).ToString & "个参数变量元素个数和第2个参数里的变量个数不对应") : Exit Sub
				End If
			End If
			i = i + 1
		Else
			For k = 0 To i0
				n0(k) = 4
			Next 
		End If

		' A scalar here has no range check and falls back to 64 only on conversion failure. When
		' absent, each maximum is four times its n0, for example 4 gives 16.
		If (i < n_Var) Then
			k = GetMathIndex(var(i))
			If k = - 1 Then
				Try
					n = var(i)
				Catch ex As Exception
					n = 64
				End Try
				For k = 0 To i0
					Na(k) = n
				Next 
			Else
				If Math1(k).K1.Length <> x.Length Then
                    DispContant("第" & (5 + i0 + i0).ToString & "个参数变量元素个数和第2个参数里的变量个数不对应") : Exit Sub
				Else
					n = 0
					With Math1(k)
						For j = 0 To .m - 1
							For m = 0 To .K1.Length \ .m - 1
								Na(n) = .K1(j, m) : n = n + 1
							Next 
						Next 
					End With
				End If
			End If
		Else
			For k = 0 To i0
				Na(k) = n0(k) * 4
			Next 
		End If
		
		' Fab gathers a SymFunction definition for every limit and for the integrand, each taking
		' all the variables, and it is appended after the template.
		Fab = ""
		For i = 0 To i0
			Fab = Fab & SymFunction(B(i), x, "") & vbNewLine
			B(i) = Run_Function.GetShortFunctionExpress(B(i))
			Fab = Fab & SymFunction(A(i), x, "") & vbNewLine
			A(i) = Run_Function.GetShortFunctionExpress(A(i))
		Next 
		Fab = Fab & SymFunction(_FXY, x, "")
		_FXY = Run_Function.GetShortFunctionExpress(_FXY)
		' Each variable name, matched as a whole word, becomes "@(i)" first and "x(i)" only
		' afterwards. With variables "y,x" and f = x*y this gives @(1)*@(0) and then x(1)*x(0).
		' Replacing directly would turn the x in x(0) into x(1)(0). var(0) and var(1) serve as
		' scratch, which changes the caller's array since var is ByRef.
		For i = 0 To i0
			var(0) = "@(" & i.ToString & ")"
			var(1) = "\b" & x(i) & "\b"
			For k = 0 To i0
				B(k) = RegReplace(B(k), var(1), var(0))
				A(k) = RegReplace(A(k), var(1), var(0))
			Next 
			_FXY = RegReplace(_FXY, var(1), var(0))
		Next 
		For i = 0 To i0
			B(i) = B(i).Replace("@", "x")
			A(i) = A(i).Replace("@", "x")
		Next 
		_FXY = _FXY.Replace("@", "x")
		
		' These chains let the script choose the limit for variable i. For two variables: If i=0
		' z=A(0), ElseIf i=1 z=A(1), End If.
		FXY_a = "If i=0" & vbNewLine & "z=" & A(0) & vbNewLine
		FXY_b = "If i=0" & vbNewLine & "z=" & B(0) & vbNewLine
		
		For i = 1 To i0
			FXY_a = FXY_a & "ElseIf i=" & i.ToString & vbNewLine & "z=" & A(i) & vbNewLine
			FXY_b = FXY_b & "ElseIf i=" & i.ToString & vbNewLine & "z=" & B(i) & vbNewLine
		Next 
		FXY_a = FXY_a & "End If"
		FXY_b = FXY_b & "End If"
		
		Fxy = ""
		' One pair of n0(i) and n_Max(i) assignment lines per variable fills the @A placeholder.
		For i = 0 To i0
			Fxy = Fxy & "n0(" & i.ToString & ")=" & n0(i).ToString & vbNewLine
			Fxy = Fxy & "n_Max(" & i.ToString & ")=" & Na(i).ToString & vbNewLine
		Next 
		
		FileName = My.Computer.FileSystem.ReadAllText(FileName, System.Text.Encoding.UTF8)
		' @n receives the last index i0, not the count. @Fa and @Fb are replaced before @F because
		' "(?i)@F" would also match their prefix.
		FileName = RegReplace(FileName, "(?i)@n", i0.ToString)
		FileName = RegReplace(FileName, "(?i)@A", Fxy)
		FileName = RegReplace(FileName, "(?i)@Er", _Eps_r)
		FileName = RegReplace(FileName, "(?i)@Fa", FXY_a)
		FileName = RegReplace(FileName, "(?i)@Fb", FXY_b)
		FileName = RegReplace(FileName, "(?i)@F", _FXY)
		
		FileName = FileName & vbNewLine & Fab
		FileName = RunCode(FileName, False)
		If FileName = "" Then
            DispContant("函数执行出错,请检查参数是否有误") : Exit Sub
		End If
		
		' Unlike Integralxy, RunCode's return value is split directly by commas, and x is reused
		' to hold the fields.
		x = FileName.Split(",")
		
		i = MathIndex(Names(0))
		' Only element (0,0) of the existing K1 array is written here. The third output, by
		' contrast, is resized to one row of i0+1 values taken from x(2) onward.
		Math1(i).m = 1
		Math1(i).K1(0, 0) = x(0)
		显示矩阵(Math1(i).K1, 1, i)
		
		If Names.Length > 1 Then
			i = MathIndex(Names(1))
			Math1(i).m = 1
			Math1(i).K1(0, 0) = x(1)
			显示矩阵(Math1(i).K1, 1, i)
			
			If Names.Length > 2 Then
				i = MathIndex(Names(2))
				
				Math1(i).m = 1
				ReDim Math1(i).K1(0, i0)
				For k = 0 To i0
					Math1(i).K1(0, k) = x(k + 2)
				Next
				显示矩阵(Math1(i).K1, 1, i)
			End If
		End If
	End Sub
End Class
