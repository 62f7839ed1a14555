' Holds the designer half of a partial Windows Forms class: the context-menu, button, list and
' rich-text control fields, plus the settings, state and regular expressions the form's own code
' shares. Field initializers run before the constructor body, so every Regex, colour and default
' value below exists before InitializeComponent is called. Dispose releases the designer's
' components container and then the base form. SetCursorPos is a shared helper that moves the
' mouse pointer through the managed Cursor class.
#Const D_UseCov = True
Imports System.Text.RegularExpressions
Imports System.Math
Imports System.IO
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormNumber
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even when disposing the components container
        ' throws.
        Try
            ' The container is released only on an explicit Dispose call, not from a finalizer
            ' pass, and only if the designer created one.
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
    ''' WithEvents lets handlers be attached with Handles clauses; assigning a new control to one of
    ''' these fields moves those handlers to the new control.
    ''' </summary>
    Friend WithEvents ContextMenuStrip11 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 粘贴ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip13 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 粘贴ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 在线科学计算ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WolframToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 关于本程序ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 关于本程序ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导入ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示全部变量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空全部变量ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导入ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 导出ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空变量ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 显示全部变量ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tool_Plugin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 添加ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MathWorldToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RichTextBox_math1 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox_express As System.Windows.Forms.RichTextBox
    Friend WithEvents Button_Matrix As System.Windows.Forms.Button
    Friend WithEvents Button_Express As System.Windows.Forms.Button
    Friend WithEvents RichTextBox3 As System.Windows.Forms.RichTextBox
    Friend WithEvents Button_Close As System.Windows.Forms.Button
    Friend WithEvents Button_Max As System.Windows.Forms.Button
    Friend WithEvents Button_Min As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Button_topan As System.Windows.Forms.Button
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Panel_Key As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label_Jiantou As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem_History_Plural As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 查看ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_History As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打开ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 选项ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 选项ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MathicsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MathicsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RichTextBox_HighlightFunction As System.Windows.Forms.RichTextBox
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem

    Public ObjForma As Form

#Region "定义及读取用户文件"
    Public TempFileNumber As Integer = 128
    Public ArrowTop As Integer = 40
    Public HighlightF As Color = Color.DarkRed
    Public HighlightC As Color = Color.Red
    Public HighlightN As Color = Color.DarkGreen
    Public IsHighlightF As Boolean = True
    Public MatrixBack As Color = Color.FromArgb(-8685739)
    Public PluralBack As Color = Color.FromArgb(-10925250)
    Public History As String
    Public HistoryPlural As String
    Public RunCodeFunction As String
    Private IsRunMulComment As Boolean
    Public CloseTimer As Timer
    Public CloseTimeLength As Long
    Public ApplicationDirectoryName As String
    ''' <summary>
    ''' Both thresholds default to 1E-16, and their matching IsOpen flags below start False.
    ''' </summary>
    Public PluralZero As Double = 0.0000000000000001 '1E-16
    Public MatrixZero As Double = 0.0000000000000001 '1E-16
    Public PluralZeroIsOpen As Boolean = False
    Public MatrixZeroIsOpen As Boolean = False
    Public CloseTime As String = "0:0:0"
    ''' <summary>
    ''' Evaluates to 26 * 8 * 8 = 1664.
    ''' </summary>
    Public LoadOrCloseTime As Integer = 26 * 8 * 8
#End Region

    'Observe
    Dim IsDispConstant As Boolean
    Private CodePath As String
    'Variable file
    Public Math1(0) As Matrix
    ''' <summary>
    ''' Declared with bounds (1, 0), so it starts as a 2-by-1 array.
    ''' </summary>
    Public SymsMath(1, 0) As String
    Public Ans As String = "0"
    'ClassFunction
    Private Matlab As Object = Nothing  'Matlab Object
    Public PluralRunData(0) As Plural
    Public Run_Function As New ClassMatrix
    'Pop
    Private PopLength As Integer
    Private PopStart As Integer
    Private PopIsTrue As Boolean = False
    ''' <summary>
    ''' Both names start as Sin wrapped in pipe characters.
    ''' </summary>
    Private FunctionPluralName As String = "|Sin|"
    Private FunctionNameVar As String = "|Sin|"
    'Integral
    Public Reg_Integral_0 As New Regex("integral*\((?>[^\(\)]+|\((?<Open>)|\)(?<-Open>))*(?(Open)(?!))\)")
    ''' <summary>
    ''' Picks out one top-level comma-separated argument. For "sin(x,y),0,1" the inner comma is
    ''' skipped because open is still set, so the matches are "sin(x,y)", "0" and "1". Only
    ''' lowercase letters are accepted.
    ''' </summary>
    Private Reg_Integral_2 As New Regex("(^|(?<=,))([a-z0-9,+\-*/_\.\^\\]|(?<open>\()|(?<close-open>\)))+?(?(open)(?!))((?=,)|$)")
    ''' <summary>
    ''' Matches a lowercase name with its opening "(", such as "sin(", a numeric literal such as
    ''' "3.5", or a standalone variable x.
    ''' </summary>
    Private Reg_Integral_4 As New Regex("[a-z\d_]+\(|\b[\d][\.\d]*\b|\bx\b")
    ''' <summary>
    ''' Matches runs of operators, commas and parentheses, for example "*(" in "2*(x+1)".
    ''' </summary>
    Private Reg_Integral_8 As New Regex("[,\+\-\*\/\\\^\(\)]+")
    Public IntegralCode As String
    Public IntegralCodeReturn As String
    Public IntergalIndex As Short
    'Enter
    Private Reg_IsExpress As New Regex("(?!-inf\b)([\*\/\\%\^]|[\da-df-z)](\+|-)|(\+|-)[a-z\(]|\=-|[a-z_]e(\+|-))")
    Public Names As String()
    ''' <summary>
    ''' Alternatives are tried in order: a double-quoted string, a run of &lt;, &gt; or = between
    ''' commas, or a token at the start or after a comma.
    ''' </summary>
    Private Reg_Arry As New Regex("""[^""]*""|(?<=,)[<>=]+(?=,)|(?<=^|,)[a-z\d\._-]*")

    'Curser
    Private OldCursor As Cursor
    Private CursorPoint As Point
    ''' <summary>
    ''' Both key and mouse flags start False.
    ''' </summary>
    Private MouseLeftDown As Boolean = False
    Private CtrlDown As Boolean = False
    Private MouseLocation, MeLocation As Point
    Private MoveCursor As Cursor

    'Button_Run
    Private Reg_Judge_IsOK, Reg_IfLoop, Reg_Judge As Regex

    ''' <summary>
    ''' Moves the mouse pointer to screen point (x, y); user32's SetCursorPos is missing under Mono.
    ''' </summary>
    Public Shared Sub SetCursorPos(ByVal x As Integer, ByVal y As Integer)
        ' Cursor.Position takes screen coordinates, not form-relative ones.
        System.Windows.Forms.Cursor.Position = New Point(x, y)
    End Sub

    ''' <summary>
    ''' VB runs the field initializers above before this body, so InitializeComponent can already
    ''' use the regexes, colours and the Run_Function instance.
    ''' </summary>
    Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
    End Sub

End Class
