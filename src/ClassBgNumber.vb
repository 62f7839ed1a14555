Public Class ClassBgExpress
    ''' <summary>
    ''' Each array starts with one element, index 0; ReDim it to hold more digits.
    ''' </summary>
    Public ValueUp(0) As Long, ValueDown(0) As Long
    Public IsOverZero As Boolean
End Class
Public Class ClassBgInteger
    Public Value(0) As Long
    Public IsOver0 As Boolean
End Class
