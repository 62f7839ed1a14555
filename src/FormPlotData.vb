' Declares the designer-side half of a Windows Forms window. It holds the menu and checkbox
' control fields, plus state for bitmaps, pens, colour weights, search settings and mouse or
' keyboard tracking. The constructor builds the controls through InitializeComponent, and Dispose
' releases the component container before the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormPlotData
    Inherits System.Windows.Forms.Form

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in the other half of the partial class attach to these controls
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents CheckBox_Append As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 启用ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 取消ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem24 As System.Windows.Forms.ToolStripMenuItem

    Dim BitOld As Bitmap
    Dim BitTemp As Bitmap
    Dim BitTemp2 As Bitmap
    Dim BitTemp3 As Bitmap
    Dim MouseShow As UInteger = 0
    ''' <summary>
    ''' These pens are created once for each form instance and then reused.
    ''' </summary>
    Dim PenDraw As New System.Drawing.Pen(Brushes.DarkRed, 2)
    Dim MoveStep As Integer = -1
    Dim Color_x As Integer
    Dim Color_y As Integer
    Dim Color_x2 As Integer
    Dim Color_y2 As Integer
    Dim Value_Inter As Integer
    Dim Value_Inter_Max As Integer
    Dim Draw10Pen As New Pen(Brushes.Red, 1)
    Dim PointBrush As Brush = Brushes.Black
    Dim PointSize As Integer = 3
    Dim Brightness_Weight As Single
    Dim Hue_Weight As Single
    Dim Saturation_Weight As Single
    Dim Color_MaxValue As Single
    Dim Search_X As Integer
    Dim Search_Y As Integer
    Dim SearchApplay As Boolean = False
    Dim SearchColor As Brush = Brushes.Black
    Dim GrayValue As Integer = 192
    Dim IsShowPoint As Boolean = True
    Dim IsInPicture As Boolean
    Dim MouseIsMove As Boolean
    Dim CursorPoint As Integer
    Dim MouseLeftDown As Boolean = False
    Dim CtrlDown As Boolean = False
    Dim MouseLocation As Point
    Dim Melocation As Point

    ''' <summary>
    ''' InitializeComponent must run first, or the control fields stay Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form disposes even if components.Dispose throws.
        Try
            ' components is Nothing when the designer added no container-owned components, and
            ' disposing is False on the finalizer path.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
