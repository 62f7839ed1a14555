''' <summary>
''' A complex number of the complex console: Real + Imag * i, with the variable's Name.
''' </summary>
Partial Public Class Plural
    Public Real As Double
    Public Imag As Double
    Public Name As String

    Public Sub New()
    End Sub

    Public Sub New(ByVal re As Double, ByVal im As Double)
        Real = re
        Imag = im
    End Sub

    Public Shared Operator +(ByVal a As Plural, ByVal b As Plural) As Plural
        Return New Plural(a.Real + b.Real, a.Imag + b.Imag)
    End Operator

    Public Shared Operator -(ByVal a As Plural, ByVal b As Plural) As Plural
        Return New Plural(a.Real - b.Real, a.Imag - b.Imag)
    End Operator

    Public Shared Operator -(ByVal a As Plural) As Plural
        Return New Plural(-a.Real, -a.Imag)
    End Operator

    Public Shared Operator *(ByVal a As Plural, ByVal b As Plural) As Plural
        Return New Plural(a.Real * b.Real - a.Imag * b.Imag, a.Real * b.Imag + a.Imag * b.Real)
    End Operator

    '除法先按较大的分量缩放，避免中间结果溢出
    Public Shared Operator /(ByVal a As Plural, ByVal b As Plural) As Plural
        Dim r, d As Double
        If Math.Abs(b.Real) >= Math.Abs(b.Imag) Then
            r = b.Imag / b.Real
            d = b.Real + r * b.Imag
            Return New Plural((a.Real + a.Imag * r) / d, (a.Imag - a.Real * r) / d)
        Else
            r = b.Real / b.Imag
            d = b.Imag + r * b.Real
            Return New Plural((a.Real * r + a.Imag) / d, (a.Imag * r - a.Real) / d)
        End If
    End Operator

    Public Shared Operator ^(ByVal a As Plural, ByVal b As Plural) As Plural
        If a.Real = 0 And a.Imag = 0 Then
            If b.Real = 0 And b.Imag = 0 Then Return New Plural(1, 0)
            Return New Plural(0, 0)
        End If
        Dim lnr As Double = Math.Log(Math.Sqrt(a.Real * a.Real + a.Imag * a.Imag))
        Dim arg As Double = Math.Atan2(a.Imag, a.Real)
        Dim re As Double = b.Real * lnr - b.Imag * arg
        Dim im As Double = b.Imag * lnr + b.Real * arg
        Dim r As Double = Math.Exp(re)
        Return New Plural(r * Math.Cos(im), r * Math.Sin(im))
    End Operator

    Public Shared Widening Operator CType(ByVal x As Double) As Plural
        Return New Plural(x, 0)
    End Operator

    '复数的模
    Private Shared Function Abs(ByVal z As Plural) As Double
        Dim a As Double = Math.Abs(z.Real), b As Double = Math.Abs(z.Imag)
        If a < b Then
            Dim t As Double = a : a = b : b = t
        End If
        If a = 0 Then Return 0
        b /= a
        Return a * Math.Sqrt(1 + b * b)
    End Function

    'e^z
    Public Function PluralExp(ByVal z As Plural) As Plural
        Dim r As Double = Math.Exp(z.Real)
        If z.Imag = 0 Then Return New Plural(r, 0)
        Return New Plural(r * Math.Cos(z.Imag), r * Math.Sin(z.Imag))
    End Function

    '主值对数 ln|z| + i arg z
    Public Function PluralLog(ByVal z As Plural) As Plural
        Return New Plural(Math.Log(Abs(z)), Math.Atan2(z.Imag, z.Real))
    End Function

    '主值平方根，实部非负
    Public Function PluralSqrt(ByVal z As Plural) As Plural
        Dim r As Double = Abs(z)
        If r = 0 Then Return New Plural(0, 0)
        Dim t As Double = Math.Sqrt((r + Math.Abs(z.Real)) / 2)
        If z.Real >= 0 Then Return New Plural(t, z.Imag / (2 * t))
        If z.Imag < 0 Then t = -t
        Return New Plural(z.Imag / (2 * t), t)
    End Function

    Public Function PluralSin(ByVal z As Plural) As Plural
        Return New Plural(Math.Sin(z.Real) * Math.Cosh(z.Imag), Math.Cos(z.Real) * Math.Sinh(z.Imag))
    End Function

    Public Function PluralCos(ByVal z As Plural) As Plural
        Return New Plural(Math.Cos(z.Real) * Math.Cosh(z.Imag), -Math.Sin(z.Real) * Math.Sinh(z.Imag))
    End Function
End Class
