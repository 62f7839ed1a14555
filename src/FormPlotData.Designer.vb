Partial Class FormPlotData
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPlotData))
        Me.Button_Close = New System.Windows.Forms.Button()
        Me.Button_Max = New System.Windows.Forms.Button()
        Me.Button_Min = New System.Windows.Forms.Button()
        Me.Panel_Image = New System.Windows.Forms.Panel()
        Me.PictureBox_obj = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.打开ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.放大ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.缩小ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem22 = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.线宽ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.还原ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.执行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.二值图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.二值图分隔值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.鼠标取点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.启用ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem23 = New System.Windows.Forms.ToolStripMenuItem()
        Me.取点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator()
        Me.颜色取值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.取值区域ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.起点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.终点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.重置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.启用ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.取消ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.取值间隔ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.间隔值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.范围值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.亮度权重ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.色调权重ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.饱和度权重ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色拾取ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.跟随鼠标ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.获取数据ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.NumericUpDown_x1 = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDown_y1 = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox_x1 = New System.Windows.Forms.TextBox()
        Me.TextBox_y1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.NumericUpDown_x2 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_y2 = New System.Windows.Forms.NumericUpDown()
        Me.TextBox_x2 = New System.Windows.Forms.TextBox()
        Me.TextBox_y2 = New System.Windows.Forms.TextBox()
        Me.ButtonOpen = New System.Windows.Forms.Button()
        Me.ListView_data = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.移除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem24 = New System.Windows.Forms.ToolStripMenuItem()
        Me.上移ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.到IDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.间隔ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.设置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.绘制曲线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.绘制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.线宽ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.折线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.据点ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.隐藏ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.大小ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem21 = New System.Windows.Forms.ToolStripMenuItem()
        Me.获取数据ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.像素值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.参照值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.导入数据ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.NumericUpDown_x3 = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_y3 = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.NumericUpDown_x_Int = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown_y_int = New System.Windows.Forms.NumericUpDown()
        Me.Button_x = New System.Windows.Forms.Button()
        Me.Button_y = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label_Color = New System.Windows.Forms.Label()
        Me.Button_Paste = New System.Windows.Forms.Button()
        Me.Panel_Left = New System.Windows.Forms.Panel()
        Me.Panel_Down = New System.Windows.Forms.Panel()
        Me.RadioButton_Mouse = New System.Windows.Forms.RadioButton()
        Me.RadioButton_SelectID = New System.Windows.Forms.RadioButton()
        Me.CheckBox_Draw = New System.Windows.Forms.CheckBox()
        Me.CheckBox_Append = New System.Windows.Forms.CheckBox()
        Me.Panel_Image.SuspendLayout()
        CType(Me.PictureBox_obj, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.NumericUpDown_x1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_y1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_x2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_y2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip2.SuspendLayout()
        CType(Me.NumericUpDown_x3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_y3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_x_Int, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown_y_int, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button_Close
        '
        Me.Button_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button_Close.FlatAppearance.BorderSize = 0
        Me.Button_Close.FlatAppearance.MouseDownBackColor = System.Drawing.Color.RosyBrown
        Me.Button_Close.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button_Close.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Close.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Close.ForeColor = System.Drawing.Color.Black
        Me.Button_Close.Location = New System.Drawing.Point(860, 0)
        Me.Button_Close.Name = "Button_Close"
        Me.Button_Close.Size = New System.Drawing.Size(40, 40)
        Me.Button_Close.TabIndex = 13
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
        Me.Button_Max.ForeColor = System.Drawing.Color.Black
        Me.Button_Max.Location = New System.Drawing.Point(820, 0)
        Me.Button_Max.Name = "Button_Max"
        Me.Button_Max.Size = New System.Drawing.Size(40, 40)
        Me.Button_Max.TabIndex = 14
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
        Me.Button_Min.ForeColor = System.Drawing.Color.Black
        Me.Button_Min.Location = New System.Drawing.Point(780, 0)
        Me.Button_Min.Name = "Button_Min"
        Me.Button_Min.Size = New System.Drawing.Size(40, 40)
        Me.Button_Min.TabIndex = 15
        Me.Button_Min.UseVisualStyleBackColor = True
        '
        'Panel_Image
        '
        Me.Panel_Image.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Image.AutoScroll = True
        Me.Panel_Image.BackColor = System.Drawing.Color.Transparent
        Me.Panel_Image.Controls.Add(Me.PictureBox_obj)
        Me.Panel_Image.Location = New System.Drawing.Point(308, 42)
        Me.Panel_Image.Name = "Panel_Image"
        Me.Panel_Image.Size = New System.Drawing.Size(583, 698)
        Me.Panel_Image.TabIndex = 19
        '
        'PictureBox_obj
        '
        Me.PictureBox_obj.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox_obj.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_obj.Name = "PictureBox_obj"
        Me.PictureBox_obj.Size = New System.Drawing.Size(0, 0)
        Me.PictureBox_obj.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox_obj.TabIndex = 0
        Me.PictureBox_obj.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.打开ToolStripMenuItem, Me.保存ToolStripMenuItem, Me.ToolStripMenuItem16, Me.ToolStripMenuItem1, Me.放大ToolStripMenuItem, Me.缩小ToolStripMenuItem, Me.ToolStripMenuItem22, Me.还原ToolStripMenuItem, Me.ToolStripMenuItem19, Me.ToolStripMenuItem14, Me.ToolStripMenuItem3, Me.鼠标取点ToolStripMenuItem, Me.ToolStripMenuItem13, Me.颜色取值ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(157, 330)
        '
        '打开ToolStripMenuItem
        '
        Me.打开ToolStripMenuItem.Name = "打开ToolStripMenuItem"
        Me.打开ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.打开ToolStripMenuItem.Text = "打开"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Enabled = False
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem16.Text = "剪切"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(153, 6)
        '
        '放大ToolStripMenuItem
        '
        Me.放大ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7})
        Me.放大ToolStripMenuItem.Name = "放大ToolStripMenuItem"
        Me.放大ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.放大ToolStripMenuItem.Text = "放大"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(121, 26)
        Me.ToolStripMenuItem4.Text = "5%"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(121, 26)
        Me.ToolStripMenuItem5.Text = "10%"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(121, 26)
        Me.ToolStripMenuItem6.Text = "15%"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(121, 26)
        Me.ToolStripMenuItem7.Text = "20%"
        '
        '缩小ToolStripMenuItem
        '
        Me.缩小ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem8, Me.ToolStripMenuItem9, Me.ToolStripMenuItem10, Me.ToolStripMenuItem11})
        Me.缩小ToolStripMenuItem.Name = "缩小ToolStripMenuItem"
        Me.缩小ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.缩小ToolStripMenuItem.Text = "缩小"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(121, 26)
        Me.ToolStripMenuItem8.Text = "5%"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(121, 26)
        Me.ToolStripMenuItem9.Text = "10%"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(121, 26)
        Me.ToolStripMenuItem10.Text = "15%"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(121, 26)
        Me.ToolStripMenuItem11.Text = "20%"
        '
        'ToolStripMenuItem22
        '
        Me.ToolStripMenuItem22.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.颜色ToolStripMenuItem1, Me.线宽ToolStripMenuItem1})
        Me.ToolStripMenuItem22.Name = "ToolStripMenuItem22"
        Me.ToolStripMenuItem22.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem22.Text = "十字标"
        '
        '颜色ToolStripMenuItem1
        '
        Me.颜色ToolStripMenuItem1.Name = "颜色ToolStripMenuItem1"
        Me.颜色ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.颜色ToolStripMenuItem1.Text = "颜色"
        '
        '线宽ToolStripMenuItem1
        '
        Me.线宽ToolStripMenuItem1.Name = "线宽ToolStripMenuItem1"
        Me.线宽ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.线宽ToolStripMenuItem1.Text = "线宽"
        '
        '还原ToolStripMenuItem
        '
        Me.还原ToolStripMenuItem.Name = "还原ToolStripMenuItem"
        Me.还原ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.还原ToolStripMenuItem.Text = "原大小"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.执行ToolStripMenuItem, Me.二值图ToolStripMenuItem, Me.二值图分隔值ToolStripMenuItem})
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem19.Text = "灰度图"
        '
        '执行ToolStripMenuItem
        '
        Me.执行ToolStripMenuItem.Name = "执行ToolStripMenuItem"
        Me.执行ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.执行ToolStripMenuItem.Text = "执行"
        Me.执行ToolStripMenuItem.ToolTipText = "将图片灰度化"
        '
        '二值图ToolStripMenuItem
        '
        Me.二值图ToolStripMenuItem.Name = "二值图ToolStripMenuItem"
        Me.二值图ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.二值图ToolStripMenuItem.Text = "二值图"
        Me.二值图ToolStripMenuItem.ToolTipText = "根据【二值图分隔值】将图片直接黑白化."
        '
        '二值图分隔值ToolStripMenuItem
        '
        Me.二值图分隔值ToolStripMenuItem.Name = "二值图分隔值ToolStripMenuItem"
        Me.二值图分隔值ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.二值图分隔值ToolStripMenuItem.Text = "二值图分隔值"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem14.Text = "重置图"
        Me.ToolStripMenuItem14.ToolTipText = "清除本程序产生的点、曲线"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(153, 6)
        '
        '鼠标取点ToolStripMenuItem
        '
        Me.鼠标取点ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.启用ToolStripMenuItem, Me.ToolStripMenuItem23, Me.取点ToolStripMenuItem})
        Me.鼠标取点ToolStripMenuItem.Name = "鼠标取点ToolStripMenuItem"
        Me.鼠标取点ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.鼠标取点ToolStripMenuItem.Text = "鼠标取点"
        '
        '启用ToolStripMenuItem
        '
        Me.启用ToolStripMenuItem.Name = "启用ToolStripMenuItem"
        Me.启用ToolStripMenuItem.Size = New System.Drawing.Size(165, 26)
        Me.启用ToolStripMenuItem.Text = "开启"
        '
        'ToolStripMenuItem23
        '
        Me.ToolStripMenuItem23.Name = "ToolStripMenuItem23"
        Me.ToolStripMenuItem23.Size = New System.Drawing.Size(165, 26)
        Me.ToolStripMenuItem23.Text = "取点/F1"
        '
        '取点ToolStripMenuItem
        '
        Me.取点ToolStripMenuItem.Name = "取点ToolStripMenuItem"
        Me.取点ToolStripMenuItem.Size = New System.Drawing.Size(165, 26)
        Me.取点ToolStripMenuItem.Text = "取点2/F2"
        Me.取点ToolStripMenuItem.ToolTipText = "将取的点添加到最后"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(153, 6)
        '
        '颜色取值ToolStripMenuItem
        '
        Me.颜色取值ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.取值区域ToolStripMenuItem, Me.ToolStripMenuItem20, Me.取值间隔ToolStripMenuItem, Me.ToolStripMenuItem12, Me.颜色拾取ToolStripMenuItem, Me.获取数据ToolStripMenuItem1})
        Me.颜色取值ToolStripMenuItem.Name = "颜色取值ToolStripMenuItem"
        Me.颜色取值ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.颜色取值ToolStripMenuItem.Text = "颜色取值"
        '
        '取值区域ToolStripMenuItem
        '
        Me.取值区域ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.起点ToolStripMenuItem, Me.终点ToolStripMenuItem, Me.重置ToolStripMenuItem})
        Me.取值区域ToolStripMenuItem.Name = "取值区域ToolStripMenuItem"
        Me.取值区域ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.取值区域ToolStripMenuItem.Text = "开启取值区域"
        Me.取值区域ToolStripMenuItem.ToolTipText = "1、单击图片选择区域" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2、双击将取消"
        '
        '起点ToolStripMenuItem
        '
        Me.起点ToolStripMenuItem.Enabled = False
        Me.起点ToolStripMenuItem.Name = "起点ToolStripMenuItem"
        Me.起点ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.起点ToolStripMenuItem.Text = "起点"
        '
        '终点ToolStripMenuItem
        '
        Me.终点ToolStripMenuItem.Enabled = False
        Me.终点ToolStripMenuItem.Name = "终点ToolStripMenuItem"
        Me.终点ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.终点ToolStripMenuItem.Text = "终点"
        '
        '重置ToolStripMenuItem
        '
        Me.重置ToolStripMenuItem.Name = "重置ToolStripMenuItem"
        Me.重置ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.重置ToolStripMenuItem.Text = "重置"
        '
        'ToolStripMenuItem20
        '
        Me.ToolStripMenuItem20.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.启用ToolStripMenuItem1, Me.取消ToolStripMenuItem, Me.颜色ToolStripMenuItem3})
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        Me.ToolStripMenuItem20.Size = New System.Drawing.Size(194, 26)
        Me.ToolStripMenuItem20.Text = "搜索起点"
        '
        '启用ToolStripMenuItem1
        '
        Me.启用ToolStripMenuItem1.Name = "启用ToolStripMenuItem1"
        Me.启用ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.启用ToolStripMenuItem1.Text = "设置"
        '
        '取消ToolStripMenuItem
        '
        Me.取消ToolStripMenuItem.Name = "取消ToolStripMenuItem"
        Me.取消ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.取消ToolStripMenuItem.Text = "取消"
        '
        '颜色ToolStripMenuItem3
        '
        Me.颜色ToolStripMenuItem3.Name = "颜色ToolStripMenuItem3"
        Me.颜色ToolStripMenuItem3.Size = New System.Drawing.Size(118, 26)
        Me.颜色ToolStripMenuItem3.Text = "颜色"
        '
        '取值间隔ToolStripMenuItem
        '
        Me.取值间隔ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.间隔值ToolStripMenuItem, Me.范围值ToolStripMenuItem})
        Me.取值间隔ToolStripMenuItem.Name = "取值间隔ToolStripMenuItem"
        Me.取值间隔ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.取值间隔ToolStripMenuItem.Text = "取值间隔"
        '
        '间隔值ToolStripMenuItem
        '
        Me.间隔值ToolStripMenuItem.Name = "间隔值ToolStripMenuItem"
        Me.间隔值ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.间隔值ToolStripMenuItem.Text = "间隔值"
        '
        '范围值ToolStripMenuItem
        '
        Me.范围值ToolStripMenuItem.Name = "范围值ToolStripMenuItem"
        Me.范围值ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.范围值ToolStripMenuItem.Text = "范围值"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem17, Me.亮度权重ToolStripMenuItem, Me.色调权重ToolStripMenuItem, Me.饱和度权重ToolStripMenuItem})
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(194, 26)
        Me.ToolStripMenuItem12.Text = "颜色容差"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem17.Text = "最大差值"
        '
        '亮度权重ToolStripMenuItem
        '
        Me.亮度权重ToolStripMenuItem.Name = "亮度权重ToolStripMenuItem"
        Me.亮度权重ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.亮度权重ToolStripMenuItem.Text = "亮度权重"
        '
        '色调权重ToolStripMenuItem
        '
        Me.色调权重ToolStripMenuItem.Name = "色调权重ToolStripMenuItem"
        Me.色调权重ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.色调权重ToolStripMenuItem.Text = "色调权重"
        '
        '饱和度权重ToolStripMenuItem
        '
        Me.饱和度权重ToolStripMenuItem.Name = "饱和度权重ToolStripMenuItem"
        Me.饱和度权重ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.饱和度权重ToolStripMenuItem.Text = "饱和度权重"
        '
        '颜色拾取ToolStripMenuItem
        '
        Me.颜色拾取ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem, Me.跟随鼠标ToolStripMenuItem})
        Me.颜色拾取ToolStripMenuItem.Name = "颜色拾取ToolStripMenuItem"
        Me.颜色拾取ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.颜色拾取ToolStripMenuItem.Text = "颜色拾取"
        Me.颜色拾取ToolStripMenuItem.ToolTipText = "拾取图片上曲线的颜色"
        '
        '开启ToolStripMenuItem
        '
        Me.开启ToolStripMenuItem.Name = "开启ToolStripMenuItem"
        Me.开启ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.开启ToolStripMenuItem.Text = "开启"
        '
        '跟随鼠标ToolStripMenuItem
        '
        Me.跟随鼠标ToolStripMenuItem.Name = "跟随鼠标ToolStripMenuItem"
        Me.跟随鼠标ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.跟随鼠标ToolStripMenuItem.Text = "关闭跟随鼠标"
        '
        '获取数据ToolStripMenuItem1
        '
        Me.获取数据ToolStripMenuItem1.Name = "获取数据ToolStripMenuItem1"
        Me.获取数据ToolStripMenuItem1.Size = New System.Drawing.Size(194, 26)
        Me.获取数据ToolStripMenuItem1.Text = "获取数据"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 39)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(67, 19)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "参照点1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 19)
        Me.Label2.TabIndex = 21
        Me.Label2.Text = "x(像素):"
        '
        'NumericUpDown_x1
        '
        Me.NumericUpDown_x1.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_x1.Location = New System.Drawing.Point(68, 60)
        Me.NumericUpDown_x1.Name = "NumericUpDown_x1"
        Me.NumericUpDown_x1.Size = New System.Drawing.Size(77, 29)
        Me.NumericUpDown_x1.TabIndex = 22
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 97)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 19)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "y(像素):"
        '
        'NumericUpDown_y1
        '
        Me.NumericUpDown_y1.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_y1.Location = New System.Drawing.Point(68, 95)
        Me.NumericUpDown_y1.Name = "NumericUpDown_y1"
        Me.NumericUpDown_y1.Size = New System.Drawing.Size(77, 29)
        Me.NumericUpDown_y1.TabIndex = 24
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 133)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 19)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "x(实值):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label5.Location = New System.Drawing.Point(1, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 19)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "y(实值):"
        '
        'TextBox_x1
        '
        Me.TextBox_x1.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox_x1.Location = New System.Drawing.Point(68, 130)
        Me.TextBox_x1.Name = "TextBox_x1"
        Me.TextBox_x1.Size = New System.Drawing.Size(77, 29)
        Me.TextBox_x1.TabIndex = 27
        Me.TextBox_x1.Text = "0"
        '
        'TextBox_y1
        '
        Me.TextBox_y1.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox_y1.Location = New System.Drawing.Point(68, 165)
        Me.TextBox_y1.Name = "TextBox_y1"
        Me.TextBox_y1.Size = New System.Drawing.Size(77, 29)
        Me.TextBox_y1.TabIndex = 28
        Me.TextBox_y1.Text = "0"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(159, 39)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 19)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "参照点2"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label7.Location = New System.Drawing.Point(159, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 19)
        Me.Label7.TabIndex = 30
        Me.Label7.Text = "x(像素):"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.Location = New System.Drawing.Point(159, 97)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(65, 19)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "y(像素):"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label9.Location = New System.Drawing.Point(159, 133)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(65, 19)
        Me.Label9.TabIndex = 32
        Me.Label9.Text = "x(实值):"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label10.Location = New System.Drawing.Point(159, 168)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(65, 19)
        Me.Label10.TabIndex = 33
        Me.Label10.Text = "y(实值):"
        '
        'NumericUpDown_x2
        '
        Me.NumericUpDown_x2.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_x2.Location = New System.Drawing.Point(225, 60)
        Me.NumericUpDown_x2.Name = "NumericUpDown_x2"
        Me.NumericUpDown_x2.Size = New System.Drawing.Size(77, 29)
        Me.NumericUpDown_x2.TabIndex = 34
        '
        'NumericUpDown_y2
        '
        Me.NumericUpDown_y2.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_y2.Location = New System.Drawing.Point(225, 95)
        Me.NumericUpDown_y2.Name = "NumericUpDown_y2"
        Me.NumericUpDown_y2.Size = New System.Drawing.Size(77, 29)
        Me.NumericUpDown_y2.TabIndex = 35
        '
        'TextBox_x2
        '
        Me.TextBox_x2.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox_x2.Location = New System.Drawing.Point(225, 130)
        Me.TextBox_x2.Name = "TextBox_x2"
        Me.TextBox_x2.Size = New System.Drawing.Size(77, 29)
        Me.TextBox_x2.TabIndex = 36
        Me.TextBox_x2.Text = "0"
        '
        'TextBox_y2
        '
        Me.TextBox_y2.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox_y2.Location = New System.Drawing.Point(225, 165)
        Me.TextBox_y2.Name = "TextBox_y2"
        Me.TextBox_y2.Size = New System.Drawing.Size(77, 29)
        Me.TextBox_y2.TabIndex = 37
        Me.TextBox_y2.Text = "0"
        '
        'ButtonOpen
        '
        Me.ButtonOpen.FlatAppearance.BorderSize = 0
        Me.ButtonOpen.FlatAppearance.MouseDownBackColor = System.Drawing.Color.RosyBrown
        Me.ButtonOpen.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.ButtonOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonOpen.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ButtonOpen.ForeColor = System.Drawing.Color.Black
        Me.ButtonOpen.Location = New System.Drawing.Point(0, 0)
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.Size = New System.Drawing.Size(100, 40)
        Me.ButtonOpen.TabIndex = 38
        Me.ButtonOpen.Text = "打开图片"
        Me.ButtonOpen.UseVisualStyleBackColor = True
        '
        'ListView_data
        '
        Me.ListView_data.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListView_data.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView_data.ContextMenuStrip = Me.ContextMenuStrip2
        Me.ListView_data.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListView_data.FullRowSelect = True
        Me.ListView_data.GridLines = True
        Me.ListView_data.Location = New System.Drawing.Point(6, 452)
        Me.ListView_data.Name = "ListView_data"
        Me.ListView_data.Size = New System.Drawing.Size(297, 288)
        Me.ListView_data.TabIndex = 39
        Me.ListView_data.UseCompatibleStateImageBehavior = False
        Me.ListView_data.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "x(像素)"
        Me.ColumnHeader2.Width = 111
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "y(像素)"
        Me.ColumnHeader3.Width = 111
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.移除ToolStripMenuItem, Me.清空ToolStripMenuItem, Me.ToolStripMenuItem24, Me.上移ToolStripMenuItem, Me.ToolStripMenuItem18, Me.ToolStripMenuItem2, Me.绘制曲线ToolStripMenuItem, Me.ToolStripMenuItem21, Me.获取数据ToolStripMenuItem, Me.导入数据ToolStripMenuItem})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(157, 244)
        '
        '移除ToolStripMenuItem
        '
        Me.移除ToolStripMenuItem.Name = "移除ToolStripMenuItem"
        Me.移除ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.移除ToolStripMenuItem.Text = "移除"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'ToolStripMenuItem24
        '
        Me.ToolStripMenuItem24.Name = "ToolStripMenuItem24"
        Me.ToolStripMenuItem24.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem24.Text = "复制"
        '
        '上移ToolStripMenuItem
        '
        Me.上移ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.到IDToolStripMenuItem, Me.间隔ToolStripMenuItem})
        Me.上移ToolStripMenuItem.Name = "上移ToolStripMenuItem"
        Me.上移ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.上移ToolStripMenuItem.Text = "移动"
        '
        '到IDToolStripMenuItem
        '
        Me.到IDToolStripMenuItem.Name = "到IDToolStripMenuItem"
        Me.到IDToolStripMenuItem.Size = New System.Drawing.Size(120, 26)
        Me.到IDToolStripMenuItem.Text = "到ID"
        '
        '间隔ToolStripMenuItem
        '
        Me.间隔ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.设置ToolStripMenuItem})
        Me.间隔ToolStripMenuItem.Name = "间隔ToolStripMenuItem"
        Me.间隔ToolStripMenuItem.Size = New System.Drawing.Size(120, 26)
        Me.间隔ToolStripMenuItem.Text = "间隔"
        '
        '设置ToolStripMenuItem
        '
        Me.设置ToolStripMenuItem.Name = "设置ToolStripMenuItem"
        Me.设置ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.设置ToolStripMenuItem.Text = "设置"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem18.Text = "插入"
        Me.ToolStripMenuItem18.ToolTipText = "插入【鼠标当前值】"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(153, 6)
        '
        '绘制曲线ToolStripMenuItem
        '
        Me.绘制曲线ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.绘制ToolStripMenuItem, Me.颜色ToolStripMenuItem, Me.线宽ToolStripMenuItem, Me.折线ToolStripMenuItem, Me.据点ToolStripMenuItem})
        Me.绘制曲线ToolStripMenuItem.Name = "绘制曲线ToolStripMenuItem"
        Me.绘制曲线ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.绘制曲线ToolStripMenuItem.Text = "绘制曲线"
        '
        '绘制ToolStripMenuItem
        '
        Me.绘制ToolStripMenuItem.Name = "绘制ToolStripMenuItem"
        Me.绘制ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.绘制ToolStripMenuItem.Text = "绘制"
        '
        '颜色ToolStripMenuItem
        '
        Me.颜色ToolStripMenuItem.Name = "颜色ToolStripMenuItem"
        Me.颜色ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.颜色ToolStripMenuItem.Text = "颜色"
        '
        '线宽ToolStripMenuItem
        '
        Me.线宽ToolStripMenuItem.Name = "线宽ToolStripMenuItem"
        Me.线宽ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.线宽ToolStripMenuItem.Text = "线宽"
        '
        '折线ToolStripMenuItem
        '
        Me.折线ToolStripMenuItem.Name = "折线ToolStripMenuItem"
        Me.折线ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.折线ToolStripMenuItem.Text = "折线"
        '
        '据点ToolStripMenuItem
        '
        Me.据点ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.隐藏ToolStripMenuItem, Me.颜色ToolStripMenuItem2, Me.大小ToolStripMenuItem})
        Me.据点ToolStripMenuItem.Name = "据点ToolStripMenuItem"
        Me.据点ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.据点ToolStripMenuItem.Text = "据点"
        '
        '隐藏ToolStripMenuItem
        '
        Me.隐藏ToolStripMenuItem.Name = "隐藏ToolStripMenuItem"
        Me.隐藏ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.隐藏ToolStripMenuItem.Text = "隐藏"
        '
        '颜色ToolStripMenuItem2
        '
        Me.颜色ToolStripMenuItem2.Name = "颜色ToolStripMenuItem2"
        Me.颜色ToolStripMenuItem2.Size = New System.Drawing.Size(118, 26)
        Me.颜色ToolStripMenuItem2.Text = "颜色"
        '
        '大小ToolStripMenuItem
        '
        Me.大小ToolStripMenuItem.Name = "大小ToolStripMenuItem"
        Me.大小ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.大小ToolStripMenuItem.Text = "大小"
        '
        'ToolStripMenuItem21
        '
        Me.ToolStripMenuItem21.Name = "ToolStripMenuItem21"
        Me.ToolStripMenuItem21.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem21.Text = "取当前值"
        Me.ToolStripMenuItem21.ToolTipText = "将所选值更改为【鼠标当前值】"
        '
        '获取数据ToolStripMenuItem
        '
        Me.获取数据ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.像素值ToolStripMenuItem, Me.ToolStripMenuItem15, Me.参照值ToolStripMenuItem})
        Me.获取数据ToolStripMenuItem.Name = "获取数据ToolStripMenuItem"
        Me.获取数据ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.获取数据ToolStripMenuItem.Text = "导出数据"
        '
        '像素值ToolStripMenuItem
        '
        Me.像素值ToolStripMenuItem.Name = "像素值ToolStripMenuItem"
        Me.像素值ToolStripMenuItem.Size = New System.Drawing.Size(149, 26)
        Me.像素值ToolStripMenuItem.Text = "像素值"
        Me.像素值ToolStripMenuItem.ToolTipText = "直接导出列表框的数据"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(149, 26)
        Me.ToolStripMenuItem15.Text = "像素值2"
        Me.ToolStripMenuItem15.ToolTipText = "把y方向的数据进行反向后导出"
        '
        '参照值ToolStripMenuItem
        '
        Me.参照值ToolStripMenuItem.Name = "参照值ToolStripMenuItem"
        Me.参照值ToolStripMenuItem.Size = New System.Drawing.Size(149, 26)
        Me.参照值ToolStripMenuItem.Text = "参照值"
        Me.参照值ToolStripMenuItem.ToolTipText = "根据参照点计算出的数据坐标值"
        '
        '导入数据ToolStripMenuItem
        '
        Me.导入数据ToolStripMenuItem.Name = "导入数据ToolStripMenuItem"
        Me.导入数据ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.导入数据ToolStripMenuItem.Text = "导入数据"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label11.Location = New System.Drawing.Point(-1, 212)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(89, 19)
        Me.Label11.TabIndex = 40
        Me.Label11.Text = "鼠标当前值"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label12.Location = New System.Drawing.Point(3, 237)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 19)
        Me.Label12.TabIndex = 41
        Me.Label12.Text = "x(像素):"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label13.Location = New System.Drawing.Point(160, 237)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 19)
        Me.Label13.TabIndex = 43
        Me.Label13.Text = "y(像素):"
        '
        'NumericUpDown_x3
        '
        Me.NumericUpDown_x3.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_x3.Location = New System.Drawing.Point(68, 234)
        Me.NumericUpDown_x3.Name = "NumericUpDown_x3"
        Me.NumericUpDown_x3.Size = New System.Drawing.Size(77, 29)
        Me.NumericUpDown_x3.TabIndex = 50
        '
        'NumericUpDown_y3
        '
        Me.NumericUpDown_y3.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_y3.Location = New System.Drawing.Point(225, 234)
        Me.NumericUpDown_y3.Name = "NumericUpDown_y3"
        Me.NumericUpDown_y3.Size = New System.Drawing.Size(77, 29)
        Me.NumericUpDown_y3.TabIndex = 51
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label14.Location = New System.Drawing.Point(1, 314)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(87, 19)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "x变化间隔:"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label15.Location = New System.Drawing.Point(0, 349)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(87, 19)
        Me.Label15.TabIndex = 54
        Me.Label15.Text = "y变化间隔:"
        '
        'NumericUpDown_x_Int
        '
        Me.NumericUpDown_x_Int.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_x_Int.Location = New System.Drawing.Point(90, 311)
        Me.NumericUpDown_x_Int.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.NumericUpDown_x_Int.Minimum = New Decimal(New Integer() {40, 0, 0, -2147483648})
        Me.NumericUpDown_x_Int.Name = "NumericUpDown_x_Int"
        Me.NumericUpDown_x_Int.Size = New System.Drawing.Size(73, 29)
        Me.NumericUpDown_x_Int.TabIndex = 55
        Me.NumericUpDown_x_Int.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NumericUpDown_y_int
        '
        Me.NumericUpDown_y_int.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.NumericUpDown_y_int.Location = New System.Drawing.Point(90, 347)
        Me.NumericUpDown_y_int.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.NumericUpDown_y_int.Minimum = New Decimal(New Integer() {40, 0, 0, -2147483648})
        Me.NumericUpDown_y_int.Name = "NumericUpDown_y_int"
        Me.NumericUpDown_y_int.Size = New System.Drawing.Size(73, 29)
        Me.NumericUpDown_y_int.TabIndex = 56
        Me.NumericUpDown_y_int.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button_x
        '
        Me.Button_x.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_x.Location = New System.Drawing.Point(169, 311)
        Me.Button_x.Name = "Button_x"
        Me.Button_x.Size = New System.Drawing.Size(32, 32)
        Me.Button_x.TabIndex = 57
        Me.Button_x.Text = "─"
        Me.Button_x.UseVisualStyleBackColor = True
        '
        'Button_y
        '
        Me.Button_y.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_y.Location = New System.Drawing.Point(169, 346)
        Me.Button_y.Name = "Button_y"
        Me.Button_y.Size = New System.Drawing.Size(32, 32)
        Me.Button_y.TabIndex = 58
        Me.Button_y.Text = "│"
        Me.Button_y.UseVisualStyleBackColor = True
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label16.Location = New System.Drawing.Point(-2, 400)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(88, 19)
        Me.Label16.TabIndex = 60
        Me.Label16.Text = " 曲线颜色 :"
        '
        'Label_Color
        '
        Me.Label_Color.AutoSize = True
        Me.Label_Color.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label_Color.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label_Color.Location = New System.Drawing.Point(88, 403)
        Me.Label_Color.Name = "Label_Color"
        Me.Label_Color.Size = New System.Drawing.Size(216, 16)
        Me.Label_Color.TabIndex = 61
        Me.Label_Color.Tag = "                                         "
        Me.Label_Color.Text = ".                        ."
        '
        'Button_Paste
        '
        Me.Button_Paste.FlatAppearance.BorderSize = 0
        Me.Button_Paste.FlatAppearance.MouseDownBackColor = System.Drawing.Color.RosyBrown
        Me.Button_Paste.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.Button_Paste.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button_Paste.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Button_Paste.ForeColor = System.Drawing.Color.Black
        Me.Button_Paste.Location = New System.Drawing.Point(100, 0)
        Me.Button_Paste.Name = "Button_Paste"
        Me.Button_Paste.Size = New System.Drawing.Size(100, 40)
        Me.Button_Paste.TabIndex = 62
        Me.Button_Paste.Text = "粘贴图片"
        Me.Button_Paste.UseVisualStyleBackColor = True
        '
        'Panel_Left
        '
        Me.Panel_Left.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Left.Location = New System.Drawing.Point(891, 42)
        Me.Panel_Left.Name = "Panel_Left"
        Me.Panel_Left.Size = New System.Drawing.Size(9, 707)
        Me.Panel_Left.TabIndex = 63
        '
        'Panel_Down
        '
        Me.Panel_Down.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_Down.Location = New System.Drawing.Point(308, 740)
        Me.Panel_Down.Name = "Panel_Down"
        Me.Panel_Down.Size = New System.Drawing.Size(583, 9)
        Me.Panel_Down.TabIndex = 64
        '
        'RadioButton_Mouse
        '
        Me.RadioButton_Mouse.AutoSize = True
        Me.RadioButton_Mouse.Checked = True
        Me.RadioButton_Mouse.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RadioButton_Mouse.Location = New System.Drawing.Point(6, 286)
        Me.RadioButton_Mouse.Name = "RadioButton_Mouse"
        Me.RadioButton_Mouse.Size = New System.Drawing.Size(107, 23)
        Me.RadioButton_Mouse.TabIndex = 65
        Me.RadioButton_Mouse.TabStop = True
        Me.RadioButton_Mouse.Text = "鼠标当前值"
        Me.RadioButton_Mouse.UseVisualStyleBackColor = True
        '
        'RadioButton_SelectID
        '
        Me.RadioButton_SelectID.AutoSize = True
        Me.RadioButton_SelectID.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RadioButton_SelectID.Location = New System.Drawing.Point(115, 286)
        Me.RadioButton_SelectID.Name = "RadioButton_SelectID"
        Me.RadioButton_SelectID.Size = New System.Drawing.Size(107, 23)
        Me.RadioButton_SelectID.TabIndex = 66
        Me.RadioButton_SelectID.Text = "当前所选值"
        Me.RadioButton_SelectID.UseVisualStyleBackColor = True
        '
        'CheckBox_Draw
        '
        Me.CheckBox_Draw.AutoSize = True
        Me.CheckBox_Draw.Checked = True
        Me.CheckBox_Draw.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox_Draw.Enabled = False
        Me.CheckBox_Draw.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox_Draw.Location = New System.Drawing.Point(226, 288)
        Me.CheckBox_Draw.Name = "CheckBox_Draw"
        Me.CheckBox_Draw.Size = New System.Drawing.Size(60, 23)
        Me.CheckBox_Draw.TabIndex = 67
        Me.CheckBox_Draw.Text = "绘图"
        Me.CheckBox_Draw.UseVisualStyleBackColor = True
        '
        'CheckBox_Append
        '
        Me.CheckBox_Append.AutoSize = True
        Me.CheckBox_Append.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CheckBox_Append.Location = New System.Drawing.Point(7, 427)
        Me.CheckBox_Append.Name = "CheckBox_Append"
        Me.CheckBox_Append.Size = New System.Drawing.Size(204, 23)
        Me.CheckBox_Append.TabIndex = 68
        Me.CheckBox_Append.Text = "获取数据时在列表后追加"
        Me.CheckBox_Append.UseVisualStyleBackColor = True
        '
        'FormPlotData
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.ClientSize = New System.Drawing.Size(900, 750)
        Me.ControlBox = False
        Me.Controls.Add(Me.CheckBox_Append)
        Me.Controls.Add(Me.RadioButton_SelectID)
        Me.Controls.Add(Me.RadioButton_Mouse)
        Me.Controls.Add(Me.CheckBox_Draw)
        Me.Controls.Add(Me.Panel_Down)
        Me.Controls.Add(Me.Panel_Left)
        Me.Controls.Add(Me.Button_Paste)
        Me.Controls.Add(Me.Label_Color)
        Me.Controls.Add(Me.Button_y)
        Me.Controls.Add(Me.Button_x)
        Me.Controls.Add(Me.NumericUpDown_y_int)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.NumericUpDown_x_Int)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.NumericUpDown_y3)
        Me.Controls.Add(Me.NumericUpDown_x3)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.ListView_data)
        Me.Controls.Add(Me.ButtonOpen)
        Me.Controls.Add(Me.TextBox_y2)
        Me.Controls.Add(Me.TextBox_x2)
        Me.Controls.Add(Me.NumericUpDown_y2)
        Me.Controls.Add(Me.NumericUpDown_x2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TextBox_y1)
        Me.Controls.Add(Me.TextBox_x1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.NumericUpDown_y1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NumericUpDown_x1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel_Image)
        Me.Controls.Add(Me.Button_Min)
        Me.Controls.Add(Me.Button_Max)
        Me.Controls.Add(Me.Button_Close)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormPlotData"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Panel_Image.ResumeLayout(False)
        Me.Panel_Image.PerformLayout()
        CType(Me.PictureBox_obj, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.NumericUpDown_x1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_y1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_x2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_y2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip2.ResumeLayout(False)
        CType(Me.NumericUpDown_x3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_y3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_x_Int, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown_y_int, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
