' Window-button handlers, a command that solves a linear system by SOR iteration, and a quaternion
' calculator for a form that keeps named matrix variables in the shared Math1 table. Each command
' looks up its operands with GetMathIndex, checks their shapes, and sends status or error text
' through DispContant. QuaternionsRun turns two operands into 1×4 arrays and passes them, with an
' operation code, to quaternions_Call. quaternions_Call computes the result and calls itself for
' composite functions. The result is written into the variable returned by MathIndex(name_) and
' shown with 显示矩阵.
Imports plugin.GlobalModule
Imports plugin.GlobalModule.ClassMatrix
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports plugin.GlobalModule.Common
Imports plugin.GlobalModule.Math
Imports plugin.GlobalModule.Program
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form
#Region "窗体控件"
    ''' <summary>
    ''' Quits the Matlab session if one exists and clears it before closing. LoadInformation(True)
    ''' runs only while the window is not minimized.
    ''' </summary>
    Private Sub Button_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Close.Click
        If Not Matlab Is Nothing Then
            Matlab.Quit()
            Matlab = Nothing
        End If
        If Me.WindowState <> FormWindowState.Minimized Then
            LoadInformation(True)
        End If
        CloseForm(Me, 384, -1)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Toggles between maximized and normal. Focus then goes to RichTextBox_express when
    ''' Button_Matrix is enabled, otherwise to RichTextBox_math1.
    ''' </summary>
    Private Sub Button_Max_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Max.Click
        If Me.WindowState = FormWindowState.Maximized Then
            Me.WindowState = FormWindowState.Normal
        Else : Me.WindowState = FormWindowState.Maximized
        End If
        If Button_Matrix.Enabled = True Then : RichTextBox_express.Focus()
        Else : RichTextBox_math1.Focus()
        End If
    End Sub
    Private Sub Button_Min_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_Min.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' Solves A·x = B with the SOR routine from Run_Function. A_ and B_ must name matrix variables.
    ''' The weight, tolerance and loop limit are text, parsed here. The solution is stored as a
    ''' column in the variable name_.
    ''' </summary>
    Private Sub SolveSOR(ByVal A_ As String, ByVal B_ As String, ByVal w_ As String, ByVal erro_ As String, ByVal Loopn_ As String, ByVal name_ As String)
        Dim IndexA, IndexB As Integer
        Dim w__, erro__ As Double
        Dim Loopn__ As Integer
        IndexA = GetMathIndex(A_)
        ' The three scalar arguments go through GetSymMatrix before they are parsed. A_ and B_ are
        ' resolved as variable names instead.
        w_ = GetSymMatrix(w_)
        erro_ = GetSymMatrix(erro_)
        Loopn_ = GetSymMatrix(Loopn_)
        ' Squareness test: m is the row count and K1.Length the element count, so a 3×3 matrix
        ' passes with 3^2 = 9.
        If IndexA = -1 Then : DispContant("第一个参数必须是一个矩阵变量") : Exit Sub
        ElseIf Math1(IndexA).m ^ 2 <> Math1(IndexA).K1.Length Then : DispContant("第一个参数必须是一个行列数相等的矩阵变量") : Exit Sub
        End If
        IndexB = GetMathIndex(B_)
        ' B must be one column (element count equals row count) with as many rows as A.
        If IndexB = -1 Then : DispContant("第二个参数必须是一个矩阵变量") : Exit Sub
        ElseIf Math1(IndexB).m <> Math1(IndexB).K1.Length Or Math1(IndexB).m <> Math1(IndexA).m Then : DispContant("第二个矩阵变量" & B_ & "的列数必须为1且其行数必须与" & A_ & "矩阵的行数保持一致.") : Exit Sub
        End If
        Try : w__ = CDbl(w_)
        Catch ex As Exception : DispContant("无法识别的加权系数:" & w_) : Exit Sub
        End Try
        ' The weight may be 0, and anything up to but not including 2.
        If w__ < 0 Or w__ >= 2 Then : DispContant("第三个加权系数的参数的范围只能在0与2之间") : Exit Sub
        End If
        ' The tolerance has a floor of 1e-12. Smaller values, and text that does not parse, both
        ' become 1e-12.
        Try : erro__ = CDbl(erro_)
            If erro__ < 1.0E-12 Then : erro__ = 1.0E-12
            End If
        Catch ex As Exception : erro__ = 1.0E-12
        End Try
        ' The iteration limit falls back to 1000 when it does not parse or is below 1.
        Try : Loopn__ = CInt(Loopn_)
            If Loopn__ < 1 Then : Loopn__ = 1000
            End If
        Catch ex As Exception : Loopn__ = 1000
        End Try

        Dim k1(0 To 0, 0 To 0) As Double
        k1 = Run_Function.Math_Matrix_SOR(Math1(IndexA).K1, Math1(IndexA).m, Math1(IndexB).K1, w__, Loopn__, erro__)

        ' Math_Matrix_SOR signals failure with Nothing, and the message points at zero diagonal
        ' entries.
        If k1 Is Nothing Then : DispContant("求解失败,请检查你的" & A_ & "的对角线上是否存在0元素.")
        Else
            ' The result has B's row count, so a 3×3 system stores a 3×1 column.
            IndexA = MathIndex(name_)
            Math1(IndexA).m = Math1(IndexB).m
            Math1(IndexA).SetK(k1)
            显示矩阵(k1, Math1(IndexA).m, IndexA)
        End If
    End Sub
    Private Sub RichTextBox_math1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox_math1.LinkClicked
        ' Hands the clicked link text, wrapped in quotes, to xdg-open.
        System.Diagnostics.Process.Start("xdg-open", """" & e.LinkText & """")
    End Sub
#End Region
#Region "四元数解析"
    ''' <summary>
    ''' Parses two operands into quaternions (slot 0 scalar, slots 1–3 vector) and runs operation
    ''' Type_. Stores a non-Nothing result as a 1×4 row in name_. A failed parse or an operation
    ''' returning Nothing leaves name_ untouched.
    ''' </summary>
    Public Sub QuaternionsRun(ByVal obj1 As String, ByVal obj2 As String, ByVal name_ As String, ByRef Type_ As UInt32)
        Dim index, i As Integer
        Dim k, k1, k2 As Double(,)
        ReDim k(0 To 0, 0 To 3), k1(0 To 0, 0 To 3), k2(0 To 0, 0 To 3)
        index = GetMathIndex(obj1)
        If index > -1 Then
            ' Matrices with more than four elements are rejected. Shorter ones fill the leading
            ' slots, and the rest stay 0, so a row [1, 2] becomes (1, 2, 0, 0).
            If Math1(index).K1.Length > 4 Then : DispContant("矩阵变量 " & obj1 & " 的维数不正确") : Exit Sub
            Else
                ' A single-row matrix is copied across.
                If Math1(index).m = 1 Then
                    For i = 0 To Math1(index).K1.Length - 1
                        k1(0, i) = Math1(index).K1(0, i)
                    Next
                ElseIf Math1(index).m = Math1(index).K1.Length Then
                    ' A single-column matrix is copied down its rows.
                    For i = 0 To Math1(index).K1.Length - 1
                        k1(0, i) = Math1(index).K1(i, 0)
                    Next
                Else
                    ' Remaining shapes, such as 2×2, are read row by row: [[a, b], [c, d]] becomes
                    ' (a, b, c, d).
                    For i = 0 To 1
                        k1(0, i) = Math1(index).K1(0, i)
                        k1(0, i + 2) = Math1(index).K1(1, i)
                    Next
                End If
            End If
        Else
            ' A non-variable operand must parse as a number and becomes the real quaternion (x, 0,
            ' 0, 0).
            Try : k1(0, 0) = CDbl(obj1)
            Catch ex As Exception : DispContant("无法识别的变量:" & obj1) : Exit Sub
            End Try
        End If

        ' Same conversion for the second operand. Unary operations still need it to parse.
        index = GetMathIndex(obj2)
        If index > -1 Then
            If Math1(index).K1.Length > 4 Then : DispContant("矩阵变量 " & obj2 & " 的维数不正确") : Exit Sub
            Else
                If Math1(index).m = 1 Then
                    For i = 0 To Math1(index).K1.Length - 1
                        k2(0, i) = Math1(index).K1(0, i)
                    Next
                ElseIf Math1(index).m = Math1(index).K1.Length Then
                    For i = 0 To Math1(index).K1.Length - 1
                        k2(0, i) = Math1(index).K1(i, 0)
                    Next
                Else
                    For i = 0 To 1
                        k2(0, i) = Math1(index).K1(0, i)
                        k2(0, i + 2) = Math1(index).K1(1, i)
                    Next
                End If
            End If
        Else
            Try : k2(0, 0) = CDbl(obj2)
            Catch ex As Exception : DispContant("无法识别的变量:" & obj2) : Exit Sub
            End Try
        End If

        k = quaternions_Call(k1, k2, Type_)

        If Not k Is Nothing Then
            ' The result is always one row of four values.
            index = MathIndex(name_)
            Math1(index).m = 1
            Math1(index).SetK(k)
            显示矩阵(k, 1, index)
        End If
    End Sub

    ''' <summary>
    ''' Computes one quaternion operation selected by Type_ on 1×4 arrays whose index 0 is the
    ''' scalar part. Reports errors through DispContant and returns Nothing. Composite functions
    ''' call back into this function, passing the all-zero k4 as the unused second operand. Codes
    ''' that match no branch return the zero quaternion left by the ReDim.
    ''' </summary>
    Private Function quaternions_Call(ByRef k1(,) As Double, ByRef k2(,) As Double, ByRef Type_ As Double) As Double(,)
        Dim i As Integer
        Dim k(,), k3(,), k4(,) As Double
        ReDim k(0 To 0, 0 To 3), k3(0 To 0, 0 To 3), k4(0 To 0, 0 To 3)
        If Type_ = 0 Then
            For i = 0 To 3
                k(0, i) = k1(0, i) + k2(0, i)
            Next

        ElseIf Type_ = 1 Then
            For i = 0 To 3
                k(0, i) = k1(0, i) - k2(0, i)
            Next

        ElseIf Type_ = 2 Then
            ' Hamilton product k1·k2. Example: i·j with k1 = (0, 1, 0, 0) and k2 = (0, 0, 1, 0)
            ' gives only k(0, 3) = 1, that is k.
            k(0, 0) = k1(0, 0) * k2(0, 0) - k1(0, 1) * k2(0, 1) - k1(0, 2) * k2(0, 2) - k1(0, 3) * k2(0, 3)
            k(0, 1) = k1(0, 0) * k2(0, 1) + k1(0, 1) * k2(0, 0) + k1(0, 2) * k2(0, 3) - k1(0, 3) * k2(0, 2)
            k(0, 2) = k1(0, 0) * k2(0, 2) + k1(0, 2) * k2(0, 0) - k1(0, 1) * k2(0, 3) + k1(0, 3) * k2(0, 1)
            k(0, 3) = k1(0, 0) * k2(0, 3) + k1(0, 3) * k2(0, 0) + k1(0, 1) * k2(0, 2) - k1(0, 2) * k2(0, 1)

        ElseIf Type_ = 3 Or Type_ = 4 Then
            ' Builds the inverse of k2 as its conjugate divided by its squared norm. For k2 = (0,
            ' 1, 0, 0) that is (0, −1, 0, 0).
            For i = 0 To 3
                k(0, 0) += k2(0, i) ^ 2
            Next
            If k(0, 0) = 0 Then : DispContant("除数不能为0") : Return Nothing
            End If
            k3(0, 0) = k2(0, 0) / k(0, 0)
            For i = 1 To 3
                k3(0, i) = -k2(0, i) / k(0, 0)
            Next
            ' Code 3 returns k2⁻¹·k1 and code 4 returns k1·k2⁻¹. The order matters because the
            ' product does not commute.
            If Type_ = 3 Then
                Return quaternions_Call(k3, k1, 2.0#)
            Else
                Return quaternions_Call(k1, k3, 2.0#)
            End If


        ElseIf Type_ = 5 Then
            ' Code 5: four-component dot product, stored in the scalar slot.
            For i = 0 To 3
                k(0, 0) += k1(0, i) * k2(0, i)
            Next

        ElseIf Type_ = 6 Then
            ' Code 6 leaves the scalar at 0. The vector part is a0·b − b0·a − a×b, where a and b
            ' are the vector parts of k1 and k2.
            k(0, 1) = k1(0, 0) * k2(0, 1) - k2(0, 0) * k1(0, 1) - k1(0, 2) * k2(0, 3) + k2(0, 2) * k1(0, 3)
            k(0, 2) = k1(0, 0) * k2(0, 2) - k2(0, 0) * k1(0, 2) - k1(0, 3) * k2(0, 1) + k1(0, 1) * k2(0, 3)
            k(0, 3) = k1(0, 0) * k2(0, 3) - k2(0, 0) * k1(0, 3) - k1(0, 1) * k2(0, 2) + k2(0, 1) * k1(0, 2)

        ElseIf Type_ = 7 Then
            ' Code 7: the scalar is a0·b0 − a·b and the vector is a0·b + b0·a. This is the
            ' Hamilton product without its cross-product term.
            k(0, 0) = k1(0, 0) * k2(0, 0)
            For i = 1 To 3
                k(0, 0) -= k1(0, i) * k2(0, i)
                k(0, i) = k1(0, 0) * k2(0, i) + k2(0, 0) * k1(0, i)
            Next

        ElseIf Type_ = 8 Then
            ' Code 8: cross product of the two vector parts, with a scalar of 0.
            k(0, 1) = k1(0, 2) * k2(0, 3) - k1(0, 3) * k2(0, 2)
            k(0, 2) = k1(0, 3) * k2(0, 1) - k1(0, 1) * k2(0, 3)
            k(0, 3) = k1(0, 1) * k2(0, 2) - k1(0, 2) * k2(0, 1)

        ElseIf Type_ = 9 Then
            ' Code 9: conjugate, with the vector part negated.
            k(0, 0) = k1(0, 0)
            k(0, 1) = -k1(0, 1)
            k(0, 2) = -k1(0, 2)
            k(0, 3) = -k1(0, 3)

        ElseIf Type_ = 10 Then
            ' Code 10: Euclidean norm of all four components, in the scalar slot.
            k(0, 0) = Sqrt(k1(0, 0) ^ 2 + k1(0, 1) ^ 2 + k1(0, 2) ^ 2 + k1(0, 3) ^ 2)

        ElseIf Type_ = 11 Then
            ' Code 11: divides by the norm. A zero quaternion stays zero instead of failing.
            For i = 0 To 3
                k3(0, 0) += k1(0, i) ^ 2
            Next
            If k3(0, 0) > 0 Then
                k3(0, 0) = Sqrt(k3(0, 0))
                For i = 0 To 3
                    k(0, i) = k1(0, i) / k3(0, 0)
                Next
            End If

        ElseIf Type_ = 12 Then
            ' Code 12: angle acos(w/|q|). For (1, 1, 0, 0) that is acos(1/√2) = π/4. A zero
            ' quaternion gives 0.
            For i = 0 To 3
                k3(0, 0) += k1(0, i) ^ 2
            Next
            If k3(0, 0) > 0 Then
                k3(0, 0) = k1(0, 0) / Sqrt(k3(0, 0))
                k(0, 0) = Acos(k3(0, 0))
            End If

        ElseIf Type_ = 13 Then
            ' Code 13: exponential e^w·(cos|v| + sin|v|·v/|v|). For (0, π/2, 0, 0) this gives
            ' about (0, 1, 0, 0). With no vector part it is just e^w.
            For i = 1 To 3
                k3(0, 0) += k1(0, i) ^ 2
            Next
            k3(0, 3) = Exp(k1(0, 0))
            If k3(0, 0) > 0 Then
                k3(0, 0) = Sqrt(k3(0, 0))
                k3(0, 1) = k3(0, 3) * Sin(k3(0, 0)) / k3(0, 0)
                k3(0, 2) = Cos(k3(0, 0))
                For i = 1 To 3
                    k(0, i) = k3(0, 1) * k1(0, i)
                Next
                k(0, 0) = k3(0, 2) * k3(0, 3)
            Else
                k(0, 0) = k3(0, 3)
            End If

        ElseIf Type_ = 14 Then
            ' Code 14: natural log ln|q| + acos(w/|q|)·v/|v|. For (0, 1, 0, 0): |q| = 1 and
            ' acos(0) = π/2, giving (0, π/2, 0, 0).
            For i = 1 To 3
                k3(0, 0) += k1(0, i) ^ 2
            Next
            If k3(0, 0) > 0 Then
                k3(0, 1) = k3(0, 0) + (k1(0, 0) ^ 2)
                k3(0, 0) = Sqrt(k3(0, 0))
                k3(0, 1) = Sqrt(k3(0, 1))
                k(0, 0) = Log(k3(0, 1))
                k3(0, 1) = Acos(k1(0, 0) / k3(0, 1)) / k3(0, 0)
                For i = 1 To 3
                    k(0, i) = k1(0, i) * k3(0, 1)
                Next
            Else
                ' A purely real input uses the real log of |w|, and 0 is refused.
                If k1(0, 0) = 0 Then : DispContant("0不能取自然对数") : Return Nothing
                End If
                k(0, 0) = Log(Abs(k1(0, 0)))
                ' For a negative real, each vector component is set to −3.14159265358979. For
                ' example, −1 becomes (0, −3.14159265358979, −3.14159265358979,
                ' −3.14159265358979).
                If k1(0, 0) < 0 Then
                    k(0, 1) = -3.14159265358979
                    k(0, 2) = -3.14159265358979
                    k(0, 3) = -3.14159265358979
                End If
            End If

        ElseIf Type_ = 15 Then
            ' Code 15: power k1^k2, computed as exp(k2·log k1) with k2 on the left. A failed log
            ' stops the chain.
            k = quaternions_Call(k1, k4, 14.0#)
            If k Is Nothing Then Return Nothing
            k3 = quaternions_Call(k2, k, 2.0#)
            k = quaternions_Call(k3, k4, 13.0#)

        ElseIf Type_ = 16 Then
            ' Code 16: square root as the power with exponent (0.5, 0, 0, 0).
            k3(0, 0) = 0.5
            k = quaternions_Call(k1, k3, 15.0#)

        ElseIf Type_ > 16 And Type_ < 29 Then
            ' Codes 17–28 are sine, cosine, tangent, cotangent and their hyperbolic forms, in
            ' pairs for tangent and cotangent. A zero vector part falls back to the real function
            ' of w.
            For i = 1 To 3
                k3(0, 0) += k1(0, i) ^ 2
            Next
            If k3(0, 0) = 0 Then
                If Type_ = 17 Then
                    k(0, 0) = Sin(k1(0, 0))
                ElseIf Type_ = 18 Then
                    k(0, 0) = Cos(k1(0, 0))
                ElseIf Type_ = 19 Or Type_ = 20 Then
                    k3(0, 0) = Sin(k1(0, 0))
                    k3(0, 1) = Cos(k1(0, 0))
                    ' Real tangent and cotangent fail when the divisor is exactly 0.
                    If k3(0, 1) = 0 Then : DispContant("执行求正切函数时除数为0") : Return Nothing
                    End If
                    k(0, 0) = k3(0, 0) / k3(0, 1)
                ElseIf Type_ = 21 Or Type_ = 22 Then
                    k3(0, 0) = Sin(k1(0, 0))
                    k3(0, 1) = Cos(k1(0, 0))
                    If k3(0, 0) = 0 Then : DispContant("执行求余切函数时除数为0") : Return Nothing
                    End If
                    k(0, 0) = k3(0, 1) / k3(0, 0)
                ElseIf Type_ = 23 Then
                    k(0, 0) = Sinh(k1(0, 0))
                ElseIf Type_ = 24 Then
                    k(0, 0) = Cosh(k1(0, 0))
                ElseIf k1(0, 0) > 18 Then : k(0, 0) = 1
                ElseIf k1(0, 0) < -18 Then : k(0, 0) = -1
                Else
                    ' Real tanh (25, 26) and coth (27, 28) come from e^x and e^−x. Beyond ±18 the
                    ' result is set to ±1 directly.
                    k3(0, 0) = Exp(k1(0, 0))
                    k3(0, 1) = 1 / k3(0, 0)
                    If Type_ < 27 Then
                        k(0, 0) = (k3(0, 0) - k3(0, 1)) / (k3(0, 0) + k3(0, 1))
                    Else
                        k(0, 0) = (k3(0, 0) + k3(0, 1)) / (k3(0, 0) - k3(0, 1))
                    End If

                End If
            Else
                ' Quaternion sin q = sin w·cosh|v| + cos w·sinh|v|·v/|v| and cos q = cos w·cosh|v|
                ' − sin w·sinh|v|·v/|v|. The k2 slots hold sinh and cosh as scratch.
                k3(0, 0) = Sqrt(k3(0, 0))
                If Type_ < 23 Then
                    k2(0, 1) = Sinh(k3(0, 0))
                    k2(0, 2) = Cosh(k3(0, 0))
                    k3(0, 1) = Sin(k1(0, 0))
                    k3(0, 2) = Cos(k1(0, 0))

                    If Type_ = 17 Then
                        k(0, 0) = k3(0, 1) * k2(0, 2)
                        k3(0, 0) = k3(0, 2) * k2(0, 1) / k3(0, 0)
                        For i = 1 To 3
                            k(0, i) = k1(0, i) * k3(0, 0)
                        Next
                    ElseIf Type_ = 18 Then
                        k(0, 0) = k3(0, 2) * k2(0, 2)
                        k3(0, 0) = k3(0, 1) * k2(0, 1) / k3(0, 0)
                        For i = 1 To 3
                            k(0, i) = -k1(0, i) * k3(0, 0)
                        Next
                    Else
                        ' Tangent and cotangent divide sine and cosine through codes 3 and 4. Code
                        ' 19 is cos⁻¹·sin, 20 is sin·cos⁻¹, 21 is sin⁻¹·cos and 22 is cos·sin⁻¹.
                        k3 = quaternions_Call(k1, k4, 17.0#)
                        k2 = quaternions_Call(k1, k4, 18.0#)
                        If Type_ = 19 Then
                            k = quaternions_Call(k3, k2, 3.0#)
                        ElseIf Type_ = 20 Then
                            k = quaternions_Call(k3, k2, 4.0#)
                        ElseIf Type_ = 21 Then
                            k = quaternions_Call(k2, k3, 3.0#)
                        Else : k = quaternions_Call(k2, k3, 4.0#)
                        End If
                    End If
                Else
                    ' Hyperbolic forms swap the roles: sinh q = sinh w·cos|v| + cosh
                    ' w·sin|v|·v/|v| and cosh q = cosh w·cos|v| + sinh w·sin|v|·v/|v|.
                    k2(0, 1) = Sinh(k1(0, 0))
                    k2(0, 2) = Cosh(k1(0, 0))
                    k3(0, 1) = Sin(k3(0, 0))
                    k3(0, 2) = Cos(k3(0, 0))

                    If Type_ = 23 Then
                        k(0, 0) = k2(0, 1) * k3(0, 2)
                        k3(0, 0) = k3(0, 1) * k2(0, 2) / k3(0, 0)
                        For i = 1 To 3
                            k(0, i) = k1(0, i) * k3(0, 0)
                        Next
                    ElseIf Type_ = 24 Then
                        k(0, 0) = k2(0, 2) * k3(0, 2)
                        k3(0, 0) = k3(0, 1) * k2(0, 1) / k3(0, 0)
                        For i = 1 To 3
                            k(0, i) = k1(0, i) * k3(0, 0)
                        Next
                    Else
                        ' Codes 25–28 pair sinh and cosh in the same four division orders as codes
                        ' 19–22.
                        k3 = quaternions_Call(k1, k4, 23.0#)
                        k2 = quaternions_Call(k1, k4, 24.0#)
                        If Type_ = 25 Then
                            k = quaternions_Call(k3, k2, 3.0#)
                        ElseIf Type_ = 26 Then
                            k = quaternions_Call(k3, k2, 4.0#)
                        ElseIf Type_ = 27 Then
                            k = quaternions_Call(k2, k3, 3.0#)
                        Else : k = quaternions_Call(k2, k3, 4.0#)
                        End If
                    End If
                End If
            End If

        ElseIf Type_ = 29 Then
            ' Code 29: log(q + sqrt(q·q + 1)).
            k2 = quaternions_Call(k1, k1, 2.0#)
            k2(0, 0) += 1
            k = quaternions_Call(k2, k4, 16.0#)
            If k Is Nothing Then Return Nothing
            For i = 0 To 3
                k3(0, i) = k(0, i) + k1(0, i)
            Next
            k = quaternions_Call(k3, k4, 14.0#)

        ElseIf Type_ = 30 Then
            ' Code 30: log(q + sqrt(q·q − 1)). Like code 29, it stops if the square root returns
            ' Nothing.
            k2 = quaternions_Call(k1, k1, 2.0#)
            k2(0, 0) -= 1
            k = quaternions_Call(k2, k4, 16.0#)
            If k Is Nothing Then Return Nothing
            For i = 0 To 3
                k3(0, i) = k(0, i) + k1(0, i)
            Next
            k = quaternions_Call(k3, k4, 14.0#)

        ElseIf Type_ = 31 Then
            ' Code 31: (log(1 + q) − log(1 − q)) / 2. Both logs must succeed before they are
            ' combined.
            For i = 1 To 3
                k(0, i) = k1(0, i)
                k3(0, i) = -k1(0, i)
            Next
            k(0, 0) = k1(0, 0) + 1
            k3(0, 0) = 1 - k1(0, 0)
            k2 = quaternions_Call(k, k4, 14.0#)
            k = quaternions_Call(k3, k4, 14.0#)
            If k2 Is Nothing OrElse k Is Nothing Then Return Nothing
            For i = 0 To 3
                k(0, i) = (k2(0, i) - k(0, i)) / 2
            Next
        ElseIf Type_ = 32 Then
            ' Code 32: (log(q + 1) − log(q − 1)) / 2.
            For i = 1 To 3
                k(0, i) = k1(0, i)
                k3(0, i) = k1(0, i)
            Next
            k(0, 0) = k1(0, 0) + 1
            k3(0, 0) = k1(0, 0) - 1
            k2 = quaternions_Call(k, k4, 14.0#)
            k = quaternions_Call(k3, k4, 14.0#)
            If k2 Is Nothing OrElse k Is Nothing Then Return Nothing
            For i = 0 To 3
                k(0, i) = (k2(0, i) - k(0, i)) / 2
            Next
        ElseIf Type_ < 37 Then
            ' The vector part of k2 becomes the unit vector of q's vector part, or the unit vector along (1,1,1) when
            ' there is none. The scalar of k2 is left as passed in. The result is the negated
            ' product k2·k3.
            For i = 1 To 3
                k3(0, 0) += k1(0, i) ^ 2
            Next
            If k3(0, 0) > 0 Then
                k3(0, 0) = Sqrt(k3(0, 0))
                For i = 1 To 3
                    k2(0, i) = k1(0, i) / k3(0, 0)
                Next
            Else
                For i = 1 To 3
                    k2(0, i) = 1 / Sqrt(3)
                Next
            End If
            ' With u the unit vector in k2, code 33 feeds q·u to code 29, code 34 feeds q to code
            ' 30, code 35 feeds q·u to code 31 and code 36 feeds −q·u to code 32. For a real q,
            ' each component of u is 1/√3.
            If Type_ = 33 Then
                k = quaternions_Call(k1, k2, 2.0#)
                k3 = quaternions_Call(k, k4, 29.0#)
            ElseIf Type_ = 34 Then
                k3 = quaternions_Call(k1, k4, 30.0#)
            ElseIf Type_ = 35 Then
                k = quaternions_Call(k1, k2, 2.0#)
                k3 = quaternions_Call(k, k4, 31.0#)
            ElseIf Type_ = 36 Then
                k = quaternions_Call(k1, k2, 2.0#)
                For i = 0 To 3
                    k(0, i) = -k(0, i)
                Next
                k3 = quaternions_Call(k, k4, 32.0#)
            End If
            If k3 Is Nothing Then Return Nothing
            k = quaternions_Call(k2, k3, 2.0#)
            For i = 0 To 3
                k(0, i) = -k(0, i)
            Next
        ElseIf Type_ = 37 Then
            ' Code 37: inverse, the conjugate over the squared norm. For (0, 0, 2, 0) the squared
            ' norm is 4, giving (0, 0, −0.5, 0).
            For i = 0 To 3
                k3(0, 0) += k1(0, i) ^ 2
            Next
            If k3(0, 0) = 0 Then : DispContant("除数不能为0") : Return Nothing
            End If
            For i = 1 To 3
                k(0, i) = -k1(0, i) / k3(0, 0)
            Next
            k(0, 0) = k1(0, 0) / k3(0, 0)
        End If
        Return k
    End Function
#End Region

End Class
