<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPlot
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPlot))
        Me.PictureBox_Plot = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.背景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.内景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.外景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.透明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.图片ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.数据ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.标题ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.文本ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.名称ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.间距ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.起始ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度值ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.位置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.默认ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.名称ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.间距ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.起始ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.位置ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.默认ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.鼠标取点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.确定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.重置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.启用ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.取值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘水平直线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘垂直直线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘XY轴直线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.极坐标ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.Label_showpoint = New System.Windows.Forms.Label()
        Me.Button_Close = New System.Windows.Forms.Button()
        Me.Button_Max = New System.Windows.Forms.Button()
        Me.Button_Min = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.PictureBox_Plot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox_Plot
        '
        Me.PictureBox_Plot.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Plot.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox_Plot.Location = New System.Drawing.Point(0, 40)
        Me.PictureBox_Plot.Name = "PictureBox_Plot"
        Me.PictureBox_Plot.Size = New System.Drawing.Size(700, 560)
        Me.PictureBox_Plot.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Plot.TabIndex = 0
        Me.PictureBox_Plot.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.背景ToolStripMenuItem, Me.ToolStripMenuItem1, Me.保存ToolStripMenuItem, Me.标题ToolStripMenuItem, Me.ToolStripMenuItem3, Me.ToolStripMenuItem6, Me.鼠标取点ToolStripMenuItem, Me.ToolStripMenuItem5})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(153, 214)
        '
        '背景ToolStripMenuItem
        '
        Me.背景ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.内景ToolStripMenuItem, Me.外景ToolStripMenuItem, Me.ToolStripMenuItem7, Me.透明ToolStripMenuItem})
        Me.背景ToolStripMenuItem.Name = "背景ToolStripMenuItem"
        Me.背景ToolStripMenuItem.Size = New System.Drawing.Size(152, 26)
        Me.背景ToolStripMenuItem.Text = "背景"
        '
        '内景ToolStripMenuItem
        '
        Me.内景ToolStripMenuItem.Name = "内景ToolStripMenuItem"
        Me.内景ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.内景ToolStripMenuItem.Text = "内景"
        '
        '外景ToolStripMenuItem
        '
        Me.外景ToolStripMenuItem.Name = "外景ToolStripMenuItem"
        Me.外景ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.外景ToolStripMenuItem.Text = "外景"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(137, 26)
        Me.ToolStripMenuItem7.Text = "内外景"
        '
        '透明ToolStripMenuItem
        '
        Me.透明ToolStripMenuItem.Name = "透明ToolStripMenuItem"
        Me.透明ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.透明ToolStripMenuItem.Text = "透明"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(152, 26)
        Me.ToolStripMenuItem1.Text = "网格"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.图片ToolStripMenuItem, Me.数据ToolStripMenuItem})
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(152, 26)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        '图片ToolStripMenuItem
        '
        Me.图片ToolStripMenuItem.Name = "图片ToolStripMenuItem"
        Me.图片ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.图片ToolStripMenuItem.Text = "图片"
        '
        '数据ToolStripMenuItem
        '
        Me.数据ToolStripMenuItem.Name = "数据ToolStripMenuItem"
        Me.数据ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.数据ToolStripMenuItem.Text = "数据"
        '
        '标题ToolStripMenuItem
        '
        Me.标题ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.文本ToolStripMenuItem, Me.字体ToolStripMenuItem2})
        Me.标题ToolStripMenuItem.Name = "标题ToolStripMenuItem"
        Me.标题ToolStripMenuItem.Size = New System.Drawing.Size(152, 26)
        Me.标题ToolStripMenuItem.Text = "标题"
        '
        '文本ToolStripMenuItem
        '
        Me.文本ToolStripMenuItem.Name = "文本ToolStripMenuItem"
        Me.文本ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.文本ToolStripMenuItem.Text = "文本"
        '
        '字体ToolStripMenuItem2
        '
        Me.字体ToolStripMenuItem2.Name = "字体ToolStripMenuItem2"
        Me.字体ToolStripMenuItem2.Size = New System.Drawing.Size(118, 26)
        Me.字体ToolStripMenuItem2.Text = "字体"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.名称ToolStripMenuItem, Me.字体ToolStripMenuItem, Me.刻度ToolStripMenuItem, Me.位置ToolStripMenuItem})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(152, 26)
        Me.ToolStripMenuItem3.Text = "横轴"
        '
        '名称ToolStripMenuItem
        '
        Me.名称ToolStripMenuItem.Name = "名称ToolStripMenuItem"
        Me.名称ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.名称ToolStripMenuItem.Text = "名称"
        '
        '字体ToolStripMenuItem
        '
        Me.字体ToolStripMenuItem.Name = "字体ToolStripMenuItem"
        Me.字体ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.字体ToolStripMenuItem.Text = "字体"
        '
        '刻度ToolStripMenuItem
        '
        Me.刻度ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.间距ToolStripMenuItem1, Me.起始ToolStripMenuItem1, Me.刻度值ToolStripMenuItem1})
        Me.刻度ToolStripMenuItem.Name = "刻度ToolStripMenuItem"
        Me.刻度ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.刻度ToolStripMenuItem.Text = "刻度"
        '
        '间距ToolStripMenuItem1
        '
        Me.间距ToolStripMenuItem1.Name = "间距ToolStripMenuItem1"
        Me.间距ToolStripMenuItem1.Size = New System.Drawing.Size(137, 26)
        Me.间距ToolStripMenuItem1.Text = "间距"
        '
        '起始ToolStripMenuItem1
        '
        Me.起始ToolStripMenuItem1.Name = "起始ToolStripMenuItem1"
        Me.起始ToolStripMenuItem1.Size = New System.Drawing.Size(137, 26)
        Me.起始ToolStripMenuItem1.Text = "起始"
        '
        '刻度值ToolStripMenuItem1
        '
        Me.刻度值ToolStripMenuItem1.Name = "刻度值ToolStripMenuItem1"
        Me.刻度值ToolStripMenuItem1.Size = New System.Drawing.Size(137, 26)
        Me.刻度值ToolStripMenuItem1.Text = "刻度值"
        '
        '位置ToolStripMenuItem
        '
        Me.位置ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.默认ToolStripMenuItem, Me.设置ToolStripMenuItem})
        Me.位置ToolStripMenuItem.Name = "位置ToolStripMenuItem"
        Me.位置ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.位置ToolStripMenuItem.Text = "位置"
        '
        '默认ToolStripMenuItem
        '
        Me.默认ToolStripMenuItem.Enabled = False
        Me.默认ToolStripMenuItem.Name = "默认ToolStripMenuItem"
        Me.默认ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.默认ToolStripMenuItem.Text = "默认"
        '
        '设置ToolStripMenuItem
        '
        Me.设置ToolStripMenuItem.Name = "设置ToolStripMenuItem"
        Me.设置ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.设置ToolStripMenuItem.Text = "设置"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.名称ToolStripMenuItem1, Me.字体ToolStripMenuItem1, Me.刻度ToolStripMenuItem1, Me.位置ToolStripMenuItem1})
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(152, 26)
        Me.ToolStripMenuItem6.Text = "纵轴"
        '
        '名称ToolStripMenuItem1
        '
        Me.名称ToolStripMenuItem1.Name = "名称ToolStripMenuItem1"
        Me.名称ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.名称ToolStripMenuItem1.Text = "名称"
        '
        '字体ToolStripMenuItem1
        '
        Me.字体ToolStripMenuItem1.Name = "字体ToolStripMenuItem1"
        Me.字体ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.字体ToolStripMenuItem1.Text = "字体"
        '
        '刻度ToolStripMenuItem1
        '
        Me.刻度ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.间距ToolStripMenuItem, Me.起始ToolStripMenuItem, Me.刻度值ToolStripMenuItem})
        Me.刻度ToolStripMenuItem1.Name = "刻度ToolStripMenuItem1"
        Me.刻度ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.刻度ToolStripMenuItem1.Text = "刻度"
        '
        '间距ToolStripMenuItem
        '
        Me.间距ToolStripMenuItem.Name = "间距ToolStripMenuItem"
        Me.间距ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.间距ToolStripMenuItem.Text = "间距"
        '
        '起始ToolStripMenuItem
        '
        Me.起始ToolStripMenuItem.Name = "起始ToolStripMenuItem"
        Me.起始ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.起始ToolStripMenuItem.Text = "起始"
        '
        '刻度值ToolStripMenuItem
        '
        Me.刻度值ToolStripMenuItem.Name = "刻度值ToolStripMenuItem"
        Me.刻度值ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.刻度值ToolStripMenuItem.Text = "刻度值"
        '
        '位置ToolStripMenuItem1
        '
        Me.位置ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.默认ToolStripMenuItem1, Me.设置ToolStripMenuItem1})
        Me.位置ToolStripMenuItem1.Name = "位置ToolStripMenuItem1"
        Me.位置ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.位置ToolStripMenuItem1.Text = "位置"
        '
        '默认ToolStripMenuItem1
        '
        Me.默认ToolStripMenuItem1.Enabled = False
        Me.默认ToolStripMenuItem1.Name = "默认ToolStripMenuItem1"
        Me.默认ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.默认ToolStripMenuItem1.Text = "默认"
        '
        '设置ToolStripMenuItem1
        '
        Me.设置ToolStripMenuItem1.Name = "设置ToolStripMenuItem1"
        Me.设置ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.设置ToolStripMenuItem1.Text = "设置"
        '
        '鼠标取点ToolStripMenuItem
        '
        Me.鼠标取点ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.启用ToolStripMenuItem, Me.取值ToolStripMenuItem, Me.绘水平直线ToolStripMenuItem, Me.绘垂直直线ToolStripMenuItem, Me.绘XY轴直线ToolStripMenuItem, Me.ToolStripMenuItem2, Me.极坐标ToolStripMenuItem})
        Me.鼠标取点ToolStripMenuItem.Name = "鼠标取点ToolStripMenuItem"
        Me.鼠标取点ToolStripMenuItem.Size = New System.Drawing.Size(152, 26)
        Me.鼠标取点ToolStripMenuItem.Text = "其它"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.确定ToolStripMenuItem, Me.重置ToolStripMenuItem})
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(190, 26)
        Me.ToolStripMenuItem4.Text = "选区"
        Me.ToolStripMenuItem4.ToolTipText = "点击后可激活操作."
        '
        '确定ToolStripMenuItem
        '
        Me.确定ToolStripMenuItem.Enabled = False
        Me.确定ToolStripMenuItem.Name = "确定ToolStripMenuItem"
        Me.确定ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.确定ToolStripMenuItem.Text = "查看"
        '
        '重置ToolStripMenuItem
        '
        Me.重置ToolStripMenuItem.Enabled = False
        Me.重置ToolStripMenuItem.Name = "重置ToolStripMenuItem"
        Me.重置ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.重置ToolStripMenuItem.Text = "重置"
        '
        '启用ToolStripMenuItem
        '
        Me.启用ToolStripMenuItem.Name = "启用ToolStripMenuItem"
        Me.启用ToolStripMenuItem.Size = New System.Drawing.Size(190, 26)
        Me.启用ToolStripMenuItem.Text = "示点"
        Me.启用ToolStripMenuItem.ToolTipText = "开启鼠标移动时显示坐标值的功能."
        '
        '取值ToolStripMenuItem
        '
        Me.取值ToolStripMenuItem.Name = "取值ToolStripMenuItem"
        Me.取值ToolStripMenuItem.Size = New System.Drawing.Size(190, 26)
        Me.取值ToolStripMenuItem.Text = "取值"
        Me.取值ToolStripMenuItem.ToolTipText = "复制鼠标右键展开时所在位置的坐标值."
        '
        '绘水平直线ToolStripMenuItem
        '
        Me.绘水平直线ToolStripMenuItem.Name = "绘水平直线ToolStripMenuItem"
        Me.绘水平直线ToolStripMenuItem.Size = New System.Drawing.Size(190, 26)
        Me.绘水平直线ToolStripMenuItem.Text = "绘水平直线"
        Me.绘水平直线ToolStripMenuItem.ToolTipText = "以当前鼠标点开右键时y坐标绘直线"
        '
        '绘垂直直线ToolStripMenuItem
        '
        Me.绘垂直直线ToolStripMenuItem.Name = "绘垂直直线ToolStripMenuItem"
        Me.绘垂直直线ToolStripMenuItem.Size = New System.Drawing.Size(190, 26)
        Me.绘垂直直线ToolStripMenuItem.Text = "绘垂直直线"
        Me.绘垂直直线ToolStripMenuItem.ToolTipText = "以当前鼠标点开右键时x坐标绘直线"
        '
        '绘XY轴直线ToolStripMenuItem
        '
        Me.绘XY轴直线ToolStripMenuItem.Name = "绘XY轴直线ToolStripMenuItem"
        Me.绘XY轴直线ToolStripMenuItem.Size = New System.Drawing.Size(190, 26)
        Me.绘XY轴直线ToolStripMenuItem.Text = "绘X-Y轴直线"
        Me.绘XY轴直线ToolStripMenuItem.ToolTipText = "以当前鼠标点开右键时x,y坐标绘直线"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(187, 6)
        '
        '极坐标ToolStripMenuItem
        '
        Me.极坐标ToolStripMenuItem.Name = "极坐标ToolStripMenuItem"
        Me.极坐标ToolStripMenuItem.Size = New System.Drawing.Size(190, 26)
        Me.极坐标ToolStripMenuItem.Text = "极坐标"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(149, 6)
        '
        'Label_showpoint
        '
        Me.Label_showpoint.AutoSize = True
        Me.Label_showpoint.BackColor = System.Drawing.Color.Gainsboro
        Me.Label_showpoint.Enabled = False
        Me.Label_showpoint.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_showpoint.ForeColor = System.Drawing.Color.DarkRed
        Me.Label_showpoint.Location = New System.Drawing.Point(345, 154)
        Me.Label_showpoint.Name = "Label_showpoint"
        Me.Label_showpoint.Size = New System.Drawing.Size(56, 16)
        Me.Label_showpoint.TabIndex = 2
        Me.Label_showpoint.Text = "Label1"
        '
        'Button_Close
        '
        Me.Button_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Close.FlatAppearance.BorderSize = 0
        Me.Button_Close.FlatAppearance.MouseDownBackColor = System.Drawing.Color.RosyBrown
        Me.Button_Close.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Close.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Close.Location = New System.Drawing.Point(660, 0)
        Me.Button_Close.Name = "Button_Close"
        Me.Button_Close.Size = New System.Drawing.Size(40, 40)
        Me.Button_Close.TabIndex = 6
        Me.Button_Close.UseVisualStyleBackColor = True
        '
        'Button_Max
        '
        Me.Button_Max.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Max.FlatAppearance.BorderSize = 0
        Me.Button_Max.FlatAppearance.MouseDownBackColor = System.Drawing.Color.RosyBrown
        Me.Button_Max.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button_Max.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Max.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Max.Location = New System.Drawing.Point(620, 0)
        Me.Button_Max.Name = "Button_Max"
        Me.Button_Max.Size = New System.Drawing.Size(40, 40)
        Me.Button_Max.TabIndex = 5
        Me.Button_Max.UseVisualStyleBackColor = True
        '
        'Button_Min
        '
        Me.Button_Min.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Min.FlatAppearance.BorderSize = 0
        Me.Button_Min.FlatAppearance.MouseDownBackColor = System.Drawing.Color.RosyBrown
        Me.Button_Min.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button_Min.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Min.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Min.Location = New System.Drawing.Point(580, 0)
        Me.Button_Min.Name = "Button_Min"
        Me.Button_Min.Size = New System.Drawing.Size(40, 40)
        Me.Button_Min.TabIndex = 4
        Me.Button_Min.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(126, 25)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "二维曲线绘制"
        '
        'FormPlot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ClientSize = New System.Drawing.Size(700, 600)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button_Min)
        Me.Controls.Add(Me.Button_Max)
        Me.Controls.Add(Me.Button_Close)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label_showpoint)
        Me.Controls.Add(Me.PictureBox_Plot)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormPlot"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "2D绘图"
        CType(Me.PictureBox_Plot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox_Plot As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 标题ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 背景ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 鼠标取点ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label_showpoint As System.Windows.Forms.Label
    Friend WithEvents 启用ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 取值ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 绘水平直线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 绘垂直直线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 绘XY轴直线ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button_Close As System.Windows.Forms.Button
    Friend WithEvents Button_Max As System.Windows.Forms.Button
    Friend WithEvents Button_Min As System.Windows.Forms.Button
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 名称ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 字体ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 刻度ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 名称ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 字体ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 刻度ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 文本ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 字体ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 极坐标ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 间距ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 起始ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 刻度值ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 间距ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 起始ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 刻度值ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 确定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 重置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 图片ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 数据ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 位置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 默认ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 设置ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 位置ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 默认ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 设置ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 内景ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 外景ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 透明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem

End Class
