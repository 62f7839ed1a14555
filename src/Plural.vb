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
End Class
