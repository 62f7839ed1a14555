' Checks whether a proposed variable name is allowed, and fits a polynomial between two stored
' matrix variables. NameIsApply rejects the names e and pi, function names, names that are exactly
' sk followed by digits, and names using characters other than lowercase letters, digits and
' underscore. It reports each rejection through DispContant. PolyFit_Call looks up the x and y
' matrices, checks that their shapes agree and runs the fit. It stores the coefficients as a
' one-row matrix and, when Names has a second entry, stores the last fit value there.
Option Explicit On
Imports Microsoft.VisualBasic
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ByRef, so the caller gets the name back with line feeds removed. An empty name returns False
    ''' without a message.
    ''' </summary>
    Private Function NameIsApply(ByRef name_ As String) As Boolean
        name_ = name_.Replace(vbLf, "")
        If name_ <> "" Then
            Dim gk As New System.Text.RegularExpressions.Regex("sk\d*")
            If name_ = "e" Or name_ = "pi" Then
                DispContant("禁用的变量名称:" & name_ & ".因为本名称已经被作为特殊的常量使用.")
                Return False
            End If
            If FunctionName(name_) Then
                DispContant("禁用的变量名称:" & name_ & ".因为本名称已经被作为函数使用.")
                Return False
            End If
            If gk.IsMatch(name_) Then
                ' Only a match covering the whole name counts. sk12 is rejected, but in task1 the
                ' match is sk1, so task1 passes.
                If gk.Match(name_).Value = name_ Then
                    DispContant("禁用的变量名称:" & name_ & ".因为本名称可能和某些内部运算函数名称冲突.")
                    Return False
                End If
            End If
            Dim strs As String
            Dim i As Integer
            i = name_.Length
            strs = Mid(name_, 1, 1)
            Dim s As Integer = Asc(strs)
            If s >= 97 And s <= 122 Then

            Else
                DispContant("变量名称必须以字母开头:" & name_)
                Return False
            End If
            ' Scans from the last character down to the second. The first character was already
            ' limited to a to z.
            Do While i > 1
                strs = Mid(name_, i, 1)
                s = Asc(strs)
                If s >= 48 And s <= 122 Then

                    ' Inside 48 to 122, this rejects 58 to 94 and 96, leaving digits, underscore
                    ' and lowercase letters.
                    If s > 57 And s <> 95 And s < 97 Then
                        DispContant("不规则的命名:" & name_)
                        Return False
                    End If
                    i = i - 1
                Else
                    DispContant("不规则的命名:" & name_)
                    Return False
                End If
            Loop
            Return True
        End If
        Return False
    End Function

    Private Sub PolyFit_Call(ByVal x As String, ByVal y As String, ByVal n As String, ByVal erro As String, ByVal name_ As String)
        Dim m As Integer, i As Integer, J As Integer, k As Integer
        i = GetMathIndex(x)
        If i = -1 Then
            DispContant("无法识别的矩阵变量:" & x)
            Exit Sub
        End If
        J = GetMathIndex(y)
        If J = -1 Then
            DispContant("无法识别的矩阵变量:" & y)
            Exit Sub
        End If
        n = GetSymMatrix(n)
        Try
            k = CInt(n)
        Catch ex As Exception
            DispContant("参数填写有误")
            Exit Sub
        End Try
        Dim x1(,) As Double
        Dim y1(,) As Double
        ReDim x1(0, 0)
        ReDim y1(0, 0)
        Math1(i).GetK(x1)
        Math1(J).GetK(y1)
        m = Math1(i).m
        ' Both the total element count and the row count m must match.
        If x1.Length <> y1.Length Or Math1(i).m <> Math1(J).m Then
            DispContant("2矩阵维数不一致")
            Exit Sub
        End If
        Dim erro1(,) As Double, a1(,) As Double
        ReDim erro1(0, 0), a1(0, 0)
        erro1 = Run_Function.Math_Matrix_PolyFit(x1, y1, k)
        ' The fit result is a column whose last row is kept apart. For a length of 4, i is 2 and
        ' rows 0 to 2 become the coefficients.
        i = erro1.Length - 2
        ReDim a1(0, i)
        While i >= 0
            a1(0, i) = erro1(i, 0)
            i = i - 1
        End While
        i = MathIndex(name_)
        Math1(i).m = 1
        Math1(i).K1 = a1
        显示矩阵(a1, 1, i)
        If Names.Length > 1 Then
            i = MathIndex(Names(1))
            Math1(i).m = 1
            Math1(i).K1(0, 0) = erro1(erro1.Length - 1, 0)
            显示矩阵(Math1(i).K1, 1, i)
        End If
    End Sub

End Class
