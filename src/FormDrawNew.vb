' A designer-generated partial Windows Forms class that holds the form's menu items and a large
' set of public chart settings: axis ranges for the left, right and X axes, tick value arrays and
' their strings, names, fonts, pens, margins, colours and grid flags. It also holds private mouse
' and drag state. The code here only declares these members, disposes the designer container and
' runs InitializeComponent. Other code that reads or writes the fields must set them itself,
' because most have no initializer.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormDrawNew
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose still runs if disposing the component container
        ' throws.
        Try
            ' disposing is False when the call comes from the finalizer, so managed components are
            ' skipped then. components stays Nothing if the designer created nothing that needs
            ' disposal.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these items' events through Handles clauses. The fields
    ''' are Nothing until InitializeComponent creates them.
    ''' </summary>
    Friend WithEvents 刻度线条数ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 刻度线条数ToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents 重置ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As ToolStripMenuItem
    Friend WithEvents 曲线ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 曲线ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As ToolStripMenuItem
    Friend WithEvents PictureBox_Label As PictureBox
    Friend WithEvents ToolStripMenuItem11 As ToolStripMenuItem
    Friend WithEvents 位图ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As ContextMenuStrip
    Friend WithEvents ToolStripMenuItem12 As ToolStripMenuItem
    Friend WithEvents 开启ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 线宽ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 水平绘制ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 竖直绘制ToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' (0) gives a one-element array, index 0 only, whose element starts as Nothing. Holding more
    ''' items needs a ReDim.
    ''' </summary>
    Public Obj(0) As ClassDraw
    Public AxisLeft_Y_Max As Double
    Public AxisLeft_Z_Max As Double
    Public AxisLeft_Y_Min As Double
    Public AxisLeft_Z_Min As Double
    Public AxisRight_Y_Max As Double
    Public AxisRight_Z_Max As Double
    Public AxisRight_Y_Min As Double
    Public AxisRight_Z_Min As Double
    Public AxisLeftMax As Double
    Public AxisLeftMin As Double
    Public AxisLeftMax0 As Double
    Public AxisLeftMin0 As Double
    Public AxisLeftInterValue As Double
    Public AxisLeftInteger As Double
    Public AxisLeftLocation As Double
    Public AxisRightMax As Double
    Public AxisRightMin As Double
    Public AxisRightMax0 As Double
    Public AxisRightMin0 As Double
    Public AxisRightInterValue As Double
    Public AxisRightInteger As Double
    Public AxisRightLocation As Double
    Public AxisXMax As Double
    Public AxisXMin As Double
    Public AxisXMax0 As Double
    Public AxisXMin0 As Double
    Public AxisXInterValue As Double
    Public AxisXInteger As Double
    Public AxisXLocation As Double
    ''' <summary>
    ''' Each tick value and label array starts with a single slot, 0.0 or Nothing, until it is
    ''' resized.
    ''' </summary>
    Public AxisLeftValue(0) As Double
    Public AxisRightValue(0) As Double
    Public AxisXValue(0) As Double
    Public AxisLeftValueStr(0) As String
    Public AxisRightValueStr(0) As String
    Public AxisXValueStr(0) As String
    Public AxisLeftName As String
    Public AxisRightName As String
    Public AxisXName As String
    Public TitleName As String
    Public AxisLeftGraduation As Integer
    Public AxisRightGraduation As Integer
    Public AxisXGraduation As Integer
    ''' <summary>
    ''' Field initializers run before the constructor body calls InitializeComponent. Each of these
    ''' three fields therefore holds the form's Font as it was before any designer Font setting, and
    ''' all three refer to the same Font object.
    ''' </summary>
    Public AxisFont As Font = Me.Font
    Public AxisNameFont As Font = Me.Font
    Public AxisTitleFont As Font = Me.Font
    ''' <summary>
    ''' One black pen, one pixel wide, is created per form instance. AxisBrush shares the system
    ''' black brush.
    ''' </summary>
    Public AxisPen As New Pen(Brushes.Black, 1)
    Public AxisBrush As Brush = Brushes.Black
    Public Draw_Left_Width As Integer
    Public Draw_Right_Width As Integer
    Public Draw_Top_Height As Integer
    Public Draw_Down_Height As Integer
    Public Draw_Internal_BackColor As Color
    Public Draw_External_BackColor As Color
    Public IsShowGrid_X As Boolean
    Public IsShowGrid_Left_Y As Boolean
    Public IsShowGrid_Right_Y As Boolean
    ''' <summary>
    ''' GridPen has no initializer and stays Nothing until it is assigned.
    ''' </summary>
    Public GridPen As Pen
    Public AxisValueFontHeight As Integer
    ''' <summary>
    ''' This is the only Boolean here that starts True. Draw_IsEnable, the grid flags and the mouse
    ''' flags all start False.
    ''' </summary>
    Public Axis_X_IsLeft As Boolean = True
    Public Label_x_max As Integer
    Public Label_x_min As Integer
    Public Label_y_min As Integer
    Public Label_y_max As Integer
    Public Label_Line_Length As Integer
    Public Label_Line_Height As Integer
    ''' <summary>
    ''' A red pen, one pixel wide, created per instance.
    ''' </summary>
    Public Draw_LineColor As Pen = New Pen(Brushes.Red, 1)
    Public Draw_IsEnable As Boolean = False
    ''' <summary>
    ''' The Bitmap, Cursor and Point fields start as Nothing or Point.Empty.
    ''' </summary>
    Private BitOld As Bitmap
    Private Draw_Position As Point
    Private MouseLeftDown As Boolean = False
    Private CtrlDown As Boolean = False
    Private MouseLocation As Point
    Private MeLocation As Point
    Private OldCursor As Cursor
    Private CursorPoint As Point
    Private OldPoint As Point
    Private PMove As Point
    Public OldBit As Bitmap
    Public LabelPoint As Point
    Private IsDown As Boolean

    ''' <summary>
    ''' Calls InitializeComponent after the field initializers above have already run, so designer
    ''' settings can override the defaults they set.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
