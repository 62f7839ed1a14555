Partial Class FormDrawNew
    Inherits System.Windows.Forms.Form
    '---------------------------------------- 窗体设计器内容----------------------------------------
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormDrawNew))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button_Close = New System.Windows.Forms.Button()
        Me.Button_Max = New System.Windows.Forms.Button()
        Me.Button_Min = New System.Windows.Forms.Button()
        Me.PictureBox_Plot = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.背景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.内景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.外景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.内外景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.透明背景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.位图ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.开启ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.线宽ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.水平绘制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.竖直绘制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.标题ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.文本ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.横轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.名称ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.间距ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.最小值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.最大值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度值ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度线条数ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.位置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.相对于左纵轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.相对于右纵轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.网格ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.左纵轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.名称ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.间距ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.最小值ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.最大值ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度值ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度线条数ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.位置ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.网格ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.曲线ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.右纵轴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.名称ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.间距ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.最小值ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.最大值ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度值ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.刻度线条数ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.位置ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.网格ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.曲线ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.重置ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox_Label = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        CType(Me.PictureBox_Plot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.PictureBox_Label, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "二维曲线绘制"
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
        Me.Button_Close.TabIndex = 7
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
        Me.Button_Max.TabIndex = 8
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
        Me.Button_Min.TabIndex = 9
        Me.Button_Min.UseVisualStyleBackColor = True
        '
        'PictureBox_Plot
        '
        Me.PictureBox_Plot.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Plot.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox_Plot.Location = New System.Drawing.Point(0, 40)
        Me.PictureBox_Plot.Name = "PictureBox_Plot"
        Me.PictureBox_Plot.Size = New System.Drawing.Size(700, 560)
        Me.PictureBox_Plot.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Plot.TabIndex = 10
        Me.PictureBox_Plot.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.背景ToolStripMenuItem, Me.保存ToolStripMenuItem, Me.ToolStripMenuItem11, Me.ToolStripMenuItem10, Me.ToolStripMenuItem12, Me.标题ToolStripMenuItem, Me.横轴ToolStripMenuItem, Me.左纵轴ToolStripMenuItem, Me.右纵轴ToolStripMenuItem, Me.重置ToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(157, 286)
        '
        '背景ToolStripMenuItem
        '
        Me.背景ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.内景ToolStripMenuItem, Me.外景ToolStripMenuItem, Me.内外景ToolStripMenuItem, Me.透明背景ToolStripMenuItem})
        Me.背景ToolStripMenuItem.Name = "背景ToolStripMenuItem"
        Me.背景ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.背景ToolStripMenuItem.Text = "背景"
        '
        '内景ToolStripMenuItem
        '
        Me.内景ToolStripMenuItem.Name = "内景ToolStripMenuItem"
        Me.内景ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.内景ToolStripMenuItem.Text = "内景"
        '
        '外景ToolStripMenuItem
        '
        Me.外景ToolStripMenuItem.Name = "外景ToolStripMenuItem"
        Me.外景ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.外景ToolStripMenuItem.Text = "外景"
        '
        '内外景ToolStripMenuItem
        '
        Me.内外景ToolStripMenuItem.Name = "内外景ToolStripMenuItem"
        Me.内外景ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.内外景ToolStripMenuItem.Text = "内外景"
        '
        '透明背景ToolStripMenuItem
        '
        Me.透明背景ToolStripMenuItem.Name = "透明背景ToolStripMenuItem"
        Me.透明背景ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.透明背景ToolStripMenuItem.Text = "透明背景"
        '
        '保存ToolStripMenuItem
        '
        Me.保存ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.位图ToolStripMenuItem})
        Me.保存ToolStripMenuItem.Name = "保存ToolStripMenuItem"
        Me.保存ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.保存ToolStripMenuItem.Text = "保存"
        '
        '位图ToolStripMenuItem
        '
        Me.位图ToolStripMenuItem.Name = "位图ToolStripMenuItem"
        Me.位图ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.位图ToolStripMenuItem.Text = "位图"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem11.Text = "尺寸"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem10.Text = "标签"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.开启ToolStripMenuItem, Me.颜色ToolStripMenuItem, Me.线宽ToolStripMenuItem, Me.水平绘制ToolStripMenuItem, Me.竖直绘制ToolStripMenuItem})
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(156, 26)
        Me.ToolStripMenuItem12.Text = "标线"
        '
        '开启ToolStripMenuItem
        '
        Me.开启ToolStripMenuItem.Name = "开启ToolStripMenuItem"
        Me.开启ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.开启ToolStripMenuItem.Text = "开启"
        '
        '颜色ToolStripMenuItem
        '
        Me.颜色ToolStripMenuItem.Name = "颜色ToolStripMenuItem"
        Me.颜色ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.颜色ToolStripMenuItem.Text = "颜色"
        '
        '线宽ToolStripMenuItem
        '
        Me.线宽ToolStripMenuItem.Name = "线宽ToolStripMenuItem"
        Me.线宽ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.线宽ToolStripMenuItem.Text = "线宽"
        '
        '水平绘制ToolStripMenuItem
        '
        Me.水平绘制ToolStripMenuItem.Name = "水平绘制ToolStripMenuItem"
        Me.水平绘制ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.水平绘制ToolStripMenuItem.Text = "水平绘制"
        '
        '竖直绘制ToolStripMenuItem
        '
        Me.竖直绘制ToolStripMenuItem.Name = "竖直绘制ToolStripMenuItem"
        Me.竖直绘制ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.竖直绘制ToolStripMenuItem.Text = "竖直绘制"
        '
        '标题ToolStripMenuItem
        '
        Me.标题ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.文本ToolStripMenuItem, Me.字体ToolStripMenuItem})
        Me.标题ToolStripMenuItem.Name = "标题ToolStripMenuItem"
        Me.标题ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.标题ToolStripMenuItem.Text = "标题"
        '
        '文本ToolStripMenuItem
        '
        Me.文本ToolStripMenuItem.Name = "文本ToolStripMenuItem"
        Me.文本ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.文本ToolStripMenuItem.Text = "文本"
        '
        '字体ToolStripMenuItem
        '
        Me.字体ToolStripMenuItem.Name = "字体ToolStripMenuItem"
        Me.字体ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.字体ToolStripMenuItem.Text = "字体"
        '
        '横轴ToolStripMenuItem
        '
        Me.横轴ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.名称ToolStripMenuItem, Me.字体ToolStripMenuItem1, Me.刻度ToolStripMenuItem, Me.位置ToolStripMenuItem, Me.网格ToolStripMenuItem})
        Me.横轴ToolStripMenuItem.Name = "横轴ToolStripMenuItem"
        Me.横轴ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.横轴ToolStripMenuItem.Text = "横轴"
        '
        '名称ToolStripMenuItem
        '
        Me.名称ToolStripMenuItem.Name = "名称ToolStripMenuItem"
        Me.名称ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.名称ToolStripMenuItem.Text = "名称"
        '
        '字体ToolStripMenuItem1
        '
        Me.字体ToolStripMenuItem1.Name = "字体ToolStripMenuItem1"
        Me.字体ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.字体ToolStripMenuItem1.Text = "字体"
        '
        '刻度ToolStripMenuItem
        '
        Me.刻度ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.间距ToolStripMenuItem, Me.ToolStripMenuItem4, Me.ToolStripMenuItem9, Me.最小值ToolStripMenuItem, Me.最大值ToolStripMenuItem, Me.刻度值ToolStripMenuItem, Me.刻度线条数ToolStripMenuItem2})
        Me.刻度ToolStripMenuItem.Name = "刻度ToolStripMenuItem"
        Me.刻度ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.刻度ToolStripMenuItem.Text = "刻度"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem1.Text = "字体"
        '
        '间距ToolStripMenuItem
        '
        Me.间距ToolStripMenuItem.Name = "间距ToolStripMenuItem"
        Me.间距ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.间距ToolStripMenuItem.Text = "间距"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem4.Text = "起始"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem9.Text = "厚度"
        '
        '最小值ToolStripMenuItem
        '
        Me.最小值ToolStripMenuItem.Name = "最小值ToolStripMenuItem"
        Me.最小值ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.最小值ToolStripMenuItem.Text = "最小值"
        '
        '最大值ToolStripMenuItem
        '
        Me.最大值ToolStripMenuItem.Name = "最大值ToolStripMenuItem"
        Me.最大值ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.最大值ToolStripMenuItem.Text = "最大值"
        '
        '刻度值ToolStripMenuItem
        '
        Me.刻度值ToolStripMenuItem.Name = "刻度值ToolStripMenuItem"
        Me.刻度值ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.刻度值ToolStripMenuItem.Text = "刻度值"
        '
        '刻度线条数ToolStripMenuItem2
        '
        Me.刻度线条数ToolStripMenuItem2.Name = "刻度线条数ToolStripMenuItem2"
        Me.刻度线条数ToolStripMenuItem2.Size = New System.Drawing.Size(175, 26)
        Me.刻度线条数ToolStripMenuItem2.Text = "刻度线条数"
        '
        '位置ToolStripMenuItem
        '
        Me.位置ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.相对于左纵轴ToolStripMenuItem, Me.相对于右纵轴ToolStripMenuItem})
        Me.位置ToolStripMenuItem.Name = "位置ToolStripMenuItem"
        Me.位置ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.位置ToolStripMenuItem.Text = "位置"
        '
        '相对于左纵轴ToolStripMenuItem
        '
        Me.相对于左纵轴ToolStripMenuItem.Name = "相对于左纵轴ToolStripMenuItem"
        Me.相对于左纵轴ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.相对于左纵轴ToolStripMenuItem.Text = "相对于左纵轴"
        '
        '相对于右纵轴ToolStripMenuItem
        '
        Me.相对于右纵轴ToolStripMenuItem.Name = "相对于右纵轴ToolStripMenuItem"
        Me.相对于右纵轴ToolStripMenuItem.Size = New System.Drawing.Size(194, 26)
        Me.相对于右纵轴ToolStripMenuItem.Text = "相对于右纵轴"
        '
        '网格ToolStripMenuItem
        '
        Me.网格ToolStripMenuItem.Name = "网格ToolStripMenuItem"
        Me.网格ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.网格ToolStripMenuItem.Text = "网格"
        '
        '左纵轴ToolStripMenuItem
        '
        Me.左纵轴ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.名称ToolStripMenuItem1, Me.字体ToolStripMenuItem2, Me.刻度ToolStripMenuItem1, Me.位置ToolStripMenuItem1, Me.网格ToolStripMenuItem1, Me.曲线ToolStripMenuItem})
        Me.左纵轴ToolStripMenuItem.Name = "左纵轴ToolStripMenuItem"
        Me.左纵轴ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.左纵轴ToolStripMenuItem.Text = "左纵轴"
        '
        '名称ToolStripMenuItem1
        '
        Me.名称ToolStripMenuItem1.Name = "名称ToolStripMenuItem1"
        Me.名称ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.名称ToolStripMenuItem1.Text = "名称"
        '
        '字体ToolStripMenuItem2
        '
        Me.字体ToolStripMenuItem2.Name = "字体ToolStripMenuItem2"
        Me.字体ToolStripMenuItem2.Size = New System.Drawing.Size(118, 26)
        Me.字体ToolStripMenuItem2.Text = "字体"
        '
        '刻度ToolStripMenuItem1
        '
        Me.刻度ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.间距ToolStripMenuItem1, Me.ToolStripMenuItem5, Me.ToolStripMenuItem8, Me.最小值ToolStripMenuItem1, Me.最大值ToolStripMenuItem1, Me.刻度值ToolStripMenuItem1, Me.刻度线条数ToolStripMenuItem1})
        Me.刻度ToolStripMenuItem1.Name = "刻度ToolStripMenuItem1"
        Me.刻度ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.刻度ToolStripMenuItem1.Text = "刻度"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem2.Text = "字体"
        '
        '间距ToolStripMenuItem1
        '
        Me.间距ToolStripMenuItem1.Name = "间距ToolStripMenuItem1"
        Me.间距ToolStripMenuItem1.Size = New System.Drawing.Size(175, 26)
        Me.间距ToolStripMenuItem1.Text = "间距"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem5.Text = "起始"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem8.Text = "厚度"
        '
        '最小值ToolStripMenuItem1
        '
        Me.最小值ToolStripMenuItem1.Name = "最小值ToolStripMenuItem1"
        Me.最小值ToolStripMenuItem1.Size = New System.Drawing.Size(175, 26)
        Me.最小值ToolStripMenuItem1.Text = "最小值"
        '
        '最大值ToolStripMenuItem1
        '
        Me.最大值ToolStripMenuItem1.Name = "最大值ToolStripMenuItem1"
        Me.最大值ToolStripMenuItem1.Size = New System.Drawing.Size(175, 26)
        Me.最大值ToolStripMenuItem1.Text = "最大值"
        '
        '刻度值ToolStripMenuItem1
        '
        Me.刻度值ToolStripMenuItem1.Name = "刻度值ToolStripMenuItem1"
        Me.刻度值ToolStripMenuItem1.Size = New System.Drawing.Size(175, 26)
        Me.刻度值ToolStripMenuItem1.Text = "刻度值"
        '
        '刻度线条数ToolStripMenuItem1
        '
        Me.刻度线条数ToolStripMenuItem1.Name = "刻度线条数ToolStripMenuItem1"
        Me.刻度线条数ToolStripMenuItem1.Size = New System.Drawing.Size(175, 26)
        Me.刻度线条数ToolStripMenuItem1.Text = "刻度线条数"
        '
        '位置ToolStripMenuItem1
        '
        Me.位置ToolStripMenuItem1.Name = "位置ToolStripMenuItem1"
        Me.位置ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.位置ToolStripMenuItem1.Text = "位置"
        '
        '网格ToolStripMenuItem1
        '
        Me.网格ToolStripMenuItem1.Name = "网格ToolStripMenuItem1"
        Me.网格ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.网格ToolStripMenuItem1.Text = "网格"
        '
        '曲线ToolStripMenuItem
        '
        Me.曲线ToolStripMenuItem.Name = "曲线ToolStripMenuItem"
        Me.曲线ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.曲线ToolStripMenuItem.Text = "曲线"
        '
        '右纵轴ToolStripMenuItem
        '
        Me.右纵轴ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.名称ToolStripMenuItem2, Me.字体ToolStripMenuItem3, Me.刻度ToolStripMenuItem2, Me.位置ToolStripMenuItem2, Me.网格ToolStripMenuItem2, Me.曲线ToolStripMenuItem1})
        Me.右纵轴ToolStripMenuItem.Name = "右纵轴ToolStripMenuItem"
        Me.右纵轴ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.右纵轴ToolStripMenuItem.Text = "右纵轴"
        '
        '名称ToolStripMenuItem2
        '
        Me.名称ToolStripMenuItem2.Name = "名称ToolStripMenuItem2"
        Me.名称ToolStripMenuItem2.Size = New System.Drawing.Size(118, 26)
        Me.名称ToolStripMenuItem2.Text = "名称"
        '
        '字体ToolStripMenuItem3
        '
        Me.字体ToolStripMenuItem3.Name = "字体ToolStripMenuItem3"
        Me.字体ToolStripMenuItem3.Size = New System.Drawing.Size(118, 26)
        Me.字体ToolStripMenuItem3.Text = "字体"
        '
        '刻度ToolStripMenuItem2
        '
        Me.刻度ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem3, Me.间距ToolStripMenuItem2, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.最小值ToolStripMenuItem2, Me.最大值ToolStripMenuItem2, Me.刻度值ToolStripMenuItem2, Me.刻度线条数ToolStripMenuItem})
        Me.刻度ToolStripMenuItem2.Name = "刻度ToolStripMenuItem2"
        Me.刻度ToolStripMenuItem2.Size = New System.Drawing.Size(118, 26)
        Me.刻度ToolStripMenuItem2.Text = "刻度"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem3.Text = "字体"
        '
        '间距ToolStripMenuItem2
        '
        Me.间距ToolStripMenuItem2.Name = "间距ToolStripMenuItem2"
        Me.间距ToolStripMenuItem2.Size = New System.Drawing.Size(175, 26)
        Me.间距ToolStripMenuItem2.Text = "间距"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem6.Text = "起始"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem7.Text = "厚度"
        '
        '最小值ToolStripMenuItem2
        '
        Me.最小值ToolStripMenuItem2.Name = "最小值ToolStripMenuItem2"
        Me.最小值ToolStripMenuItem2.Size = New System.Drawing.Size(175, 26)
        Me.最小值ToolStripMenuItem2.Text = "最小值"
        '
        '最大值ToolStripMenuItem2
        '
        Me.最大值ToolStripMenuItem2.Name = "最大值ToolStripMenuItem2"
        Me.最大值ToolStripMenuItem2.Size = New System.Drawing.Size(175, 26)
        Me.最大值ToolStripMenuItem2.Text = "最大值"
        '
        '刻度值ToolStripMenuItem2
        '
        Me.刻度值ToolStripMenuItem2.Name = "刻度值ToolStripMenuItem2"
        Me.刻度值ToolStripMenuItem2.Size = New System.Drawing.Size(175, 26)
        Me.刻度值ToolStripMenuItem2.Text = "刻度值"
        '
        '刻度线条数ToolStripMenuItem
        '
        Me.刻度线条数ToolStripMenuItem.Name = "刻度线条数ToolStripMenuItem"
        Me.刻度线条数ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.刻度线条数ToolStripMenuItem.Text = "刻度线条数"
        '
        '位置ToolStripMenuItem2
        '
        Me.位置ToolStripMenuItem2.Name = "位置ToolStripMenuItem2"
        Me.位置ToolStripMenuItem2.Size = New System.Drawing.Size(118, 26)
        Me.位置ToolStripMenuItem2.Text = "位置"
        '
        '网格ToolStripMenuItem2
        '
        Me.网格ToolStripMenuItem2.Name = "网格ToolStripMenuItem2"
        Me.网格ToolStripMenuItem2.Size = New System.Drawing.Size(118, 26)
        Me.网格ToolStripMenuItem2.Text = "网格"
        '
        '曲线ToolStripMenuItem1
        '
        Me.曲线ToolStripMenuItem1.Name = "曲线ToolStripMenuItem1"
        Me.曲线ToolStripMenuItem1.Size = New System.Drawing.Size(118, 26)
        Me.曲线ToolStripMenuItem1.Text = "曲线"
        '
        '重置ToolStripMenuItem
        '
        Me.重置ToolStripMenuItem.Name = "重置ToolStripMenuItem"
        Me.重置ToolStripMenuItem.Size = New System.Drawing.Size(156, 26)
        Me.重置ToolStripMenuItem.Text = "重置刻度"
        '
        'PictureBox_Label
        '
        Me.PictureBox_Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Label.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox_Label.ContextMenuStrip = Me.ContextMenuStrip2
        Me.PictureBox_Label.Location = New System.Drawing.Point(420, 83)
        Me.PictureBox_Label.Name = "PictureBox_Label"
        Me.PictureBox_Label.Size = New System.Drawing.Size(200, 117)
        Me.PictureBox_Label.TabIndex = 11
        Me.PictureBox_Label.TabStop = False
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(61, 4)
        '
        'FormDrawNew
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 600)
        Me.Controls.Add(Me.PictureBox_Label)
        Me.Controls.Add(Me.PictureBox_Plot)
        Me.Controls.Add(Me.Button_Min)
        Me.Controls.Add(Me.Button_Max)
        Me.Controls.Add(Me.Button_Close)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.KeyPreview = True
        Me.Name = "FormDrawNew"
        Me.Text = "绘图"
        CType(Me.PictureBox_Plot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.PictureBox_Label, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
