Public Class ClassDraw
    Public Name As String
    '画线
    Public IsShowLine As Boolean
    Public LineColor As Pen
    Public LineType As Short
    Public IsLeftAxis As Boolean
    '画点
    Public PointBrush As Brush
    Public PointPen As Pen
    Public IsShowPoint As Boolean
    Public PointIsFill As Boolean
    Public PointType As Short
    Public PointSpace As Integer
    Public PointSize As Integer
    ''' <summary>
    ''' Each coordinate array starts with a single element at index 0; resize before storing more
    ''' points.
    ''' </summary>
    Public x(0), y(0), z(0) As Double
    '边界
    Public X_Max As Double
    Public X_Min As Double
    Public Y_Max As Double
    Public Y_Min As Double
    Public Z_Max As Double
    Public Z_Min As Double
End Class
