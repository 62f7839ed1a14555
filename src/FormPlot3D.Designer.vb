<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPlot3D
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormPlot3D))
        Me.Button_Close = New System.Windows.Forms.Button()
        Me.Button_Max = New System.Windows.Forms.Button()
        Me.Button_Min = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox_3D = New System.Windows.Forms.PictureBox()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.视角ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.缩放比ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.随鼠标旋转ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.保存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.图片ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.数据ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.标题ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.文本ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.字体ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.颜色ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.背景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.内景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.外景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.内外景ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.透明ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.拉伸ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.常规ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.PictureBox_3D, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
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
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(12, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(75, 25)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "3D绘制"
        '
        'PictureBox_3D
        '
        Me.PictureBox_3D.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_3D.ContextMenuStrip = Me.ContextMenuStrip1
        Me.PictureBox_3D.Location = New System.Drawing.Point(0, 40)
        Me.PictureBox_3D.Name = "PictureBox_3D"
        Me.PictureBox_3D.Size = New System.Drawing.Size(700, 520)
        Me.PictureBox_3D.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_3D.TabIndex = 13
        Me.PictureBox_3D.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.视角ToolStripMenuItem, Me.保存ToolStripMenuItem, Me.标题ToolStripMenuItem1, Me.背景ToolStripMenuItem, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem1})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(153, 188)
        '
        '视角ToolStripMenuItem
        '
        Me.视角ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripMenuItem6, Me.ToolStripSeparator1, Me.缩放比ToolStripMenuItem, Me.ToolStripMenuItem7, Me.随鼠标旋转ToolStripMenuItem})
        Me.视角ToolStripMenuItem.Name = "视角ToolStripMenuItem"
        Me.视角ToolStripMenuItem.Size = New System.Drawing.Size(152, 26)
        Me.视角ToolStripMenuItem.Text = "视角"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem4.Text = "x-y平面"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem5.Text = "x-z平面"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem6.Text = "y-z平面"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(172, 6)
        '
        '缩放比ToolStripMenuItem
        '
        Me.缩放比ToolStripMenuItem.Name = "缩放比ToolStripMenuItem"
        Me.缩放比ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.缩放比ToolStripMenuItem.Text = "缩放比"
        '
        '随鼠标旋转ToolStripMenuItem
        '
        Me.随鼠标旋转ToolStripMenuItem.Name = "随鼠标旋转ToolStripMenuItem"
        Me.随鼠标旋转ToolStripMenuItem.Size = New System.Drawing.Size(175, 26)
        Me.随鼠标旋转ToolStripMenuItem.Text = "随鼠标旋转"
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
        '标题ToolStripMenuItem1
        '
        Me.标题ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.文本ToolStripMenuItem, Me.字体ToolStripMenuItem, Me.颜色ToolStripMenuItem})
        Me.标题ToolStripMenuItem1.Name = "标题ToolStripMenuItem1"
        Me.标题ToolStripMenuItem1.Size = New System.Drawing.Size(152, 26)
        Me.标题ToolStripMenuItem1.Text = "标题"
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
        '颜色ToolStripMenuItem
        '
        Me.颜色ToolStripMenuItem.Name = "颜色ToolStripMenuItem"
        Me.颜色ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.颜色ToolStripMenuItem.Text = "颜色"
        '
        '背景ToolStripMenuItem
        '
        Me.背景ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.内景ToolStripMenuItem, Me.外景ToolStripMenuItem, Me.内外景ToolStripMenuItem, Me.透明ToolStripMenuItem})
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
        '内外景ToolStripMenuItem
        '
        Me.内外景ToolStripMenuItem.Name = "内外景ToolStripMenuItem"
        Me.内外景ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.内外景ToolStripMenuItem.Text = "内外景"
        '
        '透明ToolStripMenuItem
        '
        Me.透明ToolStripMenuItem.Name = "透明ToolStripMenuItem"
        Me.透明ToolStripMenuItem.Size = New System.Drawing.Size(137, 26)
        Me.透明ToolStripMenuItem.Text = "透明"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.拉伸ToolStripMenuItem, Me.常规ToolStripMenuItem})
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(152, 26)
        Me.ToolStripMenuItem2.Text = "模式"
        '
        '拉伸ToolStripMenuItem
        '
        Me.拉伸ToolStripMenuItem.Enabled = False
        Me.拉伸ToolStripMenuItem.Name = "拉伸ToolStripMenuItem"
        Me.拉伸ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.拉伸ToolStripMenuItem.Text = "拉伸"
        '
        '常规ToolStripMenuItem
        '
        Me.常规ToolStripMenuItem.Name = "常规ToolStripMenuItem"
        Me.常规ToolStripMenuItem.Size = New System.Drawing.Size(118, 26)
        Me.常规ToolStripMenuItem.Text = "常规"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(152, 26)
        Me.ToolStripMenuItem3.Text = "轴向"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(149, 6)
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(175, 26)
        Me.ToolStripMenuItem7.Text = "调整角度"
        '
        'FormPlot3D
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 560)
        Me.Controls.Add(Me.PictureBox_3D)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_Min)
        Me.Controls.Add(Me.Button_Max)
        Me.Controls.Add(Me.Button_Close)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "FormPlot3D"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormPlot3D"
        CType(Me.PictureBox_3D, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Close As System.Windows.Forms.Button
    Friend WithEvents Button_Max As System.Windows.Forms.Button
    Friend WithEvents Button_Min As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox_3D As System.Windows.Forms.PictureBox
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 视角ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 缩放比ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 随鼠标旋转ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 保存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 图片ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 数据ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 标题ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 文本ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 字体ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 颜色ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 背景ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 内景ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 外景ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 内外景ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 拉伸ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 常规ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 透明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
End Class
