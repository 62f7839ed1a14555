<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormProgram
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormProgram))
        Me.Button_Close = New System.Windows.Forms.Button()
        Me.Button_Max = New System.Windows.Forms.Button()
        Me.Button_Min = New System.Windows.Forms.Button()
        Me.ContextMenuStrip_RightKey = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.粘贴ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.复制ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.剪切ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.全选ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.清空ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.打开ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.另存ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.命令行ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VBNETToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem_Run = New System.Windows.Forms.ToolStripMenuItem()
        Me.测试ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.生成EXEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SplitContainer_VBNET = New System.Windows.Forms.SplitContainer()
        Me.RichTextBox_Code = New System.Windows.Forms.RichTextBox()
        Me.RichTextBox_Result = New System.Windows.Forms.RichTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListBox_Code = New System.Windows.Forms.ListBox()
        Me.ContextMenuStrip_RightKey.SuspendLayout()
        CType(Me.SplitContainer_VBNET, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer_VBNET.Panel1.SuspendLayout()
        Me.SplitContainer_VBNET.Panel2.SuspendLayout()
        Me.SplitContainer_VBNET.SuspendLayout()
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
        Me.Button_Close.Location = New System.Drawing.Point(860, 0)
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
        Me.Button_Max.Location = New System.Drawing.Point(820, 0)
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
        Me.Button_Min.Location = New System.Drawing.Point(780, 0)
        Me.Button_Min.Name = "Button_Min"
        Me.Button_Min.Size = New System.Drawing.Size(40, 40)
        Me.Button_Min.TabIndex = 9
        Me.Button_Min.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip_RightKey
        '
        Me.ContextMenuStrip_RightKey.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ContextMenuStrip_RightKey.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.粘贴ToolStripMenuItem, Me.复制ToolStripMenuItem, Me.剪切ToolStripMenuItem, Me.全选ToolStripMenuItem, Me.清空ToolStripMenuItem, Me.ToolStripMenuItem8, Me.ToolStripSeparator2, Me.ToolStripMenuItem6, Me.ToolStripMenuItem7, Me.ToolStripMenuItem4, Me.ToolStripMenuItem5, Me.ToolStripSeparator1, Me.打开ToolStripMenuItem, Me.另存ToolStripMenuItem, Me.ToolStripMenuItem3, Me.ToolStripMenuItem2, Me.ToolStripMenuItem_Run, Me.测试ToolStripMenuItem, Me.生成EXEToolStripMenuItem})
        Me.ContextMenuStrip_RightKey.Name = "ContextMenuStrip_RightKey"
        Me.ContextMenuStrip_RightKey.Size = New System.Drawing.Size(161, 460)
        '
        '粘贴ToolStripMenuItem
        '
        Me.粘贴ToolStripMenuItem.Name = "粘贴ToolStripMenuItem"
        Me.粘贴ToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.粘贴ToolStripMenuItem.Text = "粘贴"
        '
        '复制ToolStripMenuItem
        '
        Me.复制ToolStripMenuItem.Name = "复制ToolStripMenuItem"
        Me.复制ToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.复制ToolStripMenuItem.Text = "复制"
        '
        '剪切ToolStripMenuItem
        '
        Me.剪切ToolStripMenuItem.Name = "剪切ToolStripMenuItem"
        Me.剪切ToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.剪切ToolStripMenuItem.Text = "剪切"
        '
        '全选ToolStripMenuItem
        '
        Me.全选ToolStripMenuItem.Name = "全选ToolStripMenuItem"
        Me.全选ToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.全选ToolStripMenuItem.Text = "全选"
        '
        '清空ToolStripMenuItem
        '
        Me.清空ToolStripMenuItem.Name = "清空ToolStripMenuItem"
        Me.清空ToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.清空ToolStripMenuItem.Text = "清空"
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Size = New System.Drawing.Size(160, 26)
        Me.ToolStripMenuItem8.Text = "命令帮助"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(157, 6)
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(160, 26)
        Me.ToolStripMenuItem6.Text = "添加空格"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(160, 26)
        Me.ToolStripMenuItem7.Text = "移除空格"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(160, 26)
        Me.ToolStripMenuItem4.Text = "添加注释"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(160, 26)
        Me.ToolStripMenuItem5.Text = "移除注释"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(157, 6)
        '
        '打开ToolStripMenuItem
        '
        Me.打开ToolStripMenuItem.Name = "打开ToolStripMenuItem"
        Me.打开ToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.打开ToolStripMenuItem.Text = "打开"
        '
        '另存ToolStripMenuItem
        '
        Me.另存ToolStripMenuItem.Name = "另存ToolStripMenuItem"
        Me.另存ToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.另存ToolStripMenuItem.Text = "另存"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.命令行ToolStripMenuItem, Me.VBNETToolStripMenuItem})
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(160, 26)
        Me.ToolStripMenuItem3.Text = "模式"
        '
        '命令行ToolStripMenuItem
        '
        Me.命令行ToolStripMenuItem.Enabled = False
        Me.命令行ToolStripMenuItem.Name = "命令行ToolStripMenuItem"
        Me.命令行ToolStripMenuItem.Size = New System.Drawing.Size(153, 26)
        Me.命令行ToolStripMenuItem.Text = "命令行"
        '
        'VBNETToolStripMenuItem
        '
        Me.VBNETToolStripMenuItem.Name = "VBNETToolStripMenuItem"
        Me.VBNETToolStripMenuItem.Size = New System.Drawing.Size(153, 26)
        Me.VBNETToolStripMenuItem.Text = "VB.NET"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(157, 6)
        '
        'ToolStripMenuItem_Run
        '
        Me.ToolStripMenuItem_Run.Name = "ToolStripMenuItem_Run"
        Me.ToolStripMenuItem_Run.Size = New System.Drawing.Size(160, 26)
        Me.ToolStripMenuItem_Run.Text = "运行(F9)"
        '
        '测试ToolStripMenuItem
        '
        Me.测试ToolStripMenuItem.Name = "测试ToolStripMenuItem"
        Me.测试ToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.测试ToolStripMenuItem.Text = "测试(F9)"
        Me.测试ToolStripMenuItem.Visible = False
        '
        '生成EXEToolStripMenuItem
        '
        Me.生成EXEToolStripMenuItem.Name = "生成EXEToolStripMenuItem"
        Me.生成EXEToolStripMenuItem.Size = New System.Drawing.Size(160, 26)
        Me.生成EXEToolStripMenuItem.Text = "生成EXE"
        Me.生成EXEToolStripMenuItem.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("华文中宋", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(219, 21)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "代码编辑【命令行模式】"
        '
        'SplitContainer_VBNET
        '
        Me.SplitContainer_VBNET.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer_VBNET.Location = New System.Drawing.Point(0, 40)
        Me.SplitContainer_VBNET.Name = "SplitContainer_VBNET"
        Me.SplitContainer_VBNET.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer_VBNET.Panel1
        '
        Me.SplitContainer_VBNET.Panel1.Controls.Add(Me.RichTextBox_Code)
        '
        'SplitContainer_VBNET.Panel2
        '
        Me.SplitContainer_VBNET.Panel2.Controls.Add(Me.RichTextBox_Result)
        Me.SplitContainer_VBNET.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer_VBNET.Size = New System.Drawing.Size(900, 610)
        Me.SplitContainer_VBNET.SplitterDistance = 432
        Me.SplitContainer_VBNET.TabIndex = 17
        '
        'RichTextBox_Code
        '
        Me.RichTextBox_Code.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Code.ContextMenuStrip = Me.ContextMenuStrip_RightKey
        Me.RichTextBox_Code.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RichTextBox_Code.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.RichTextBox_Code.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBox_Code.Name = "RichTextBox_Code"
        Me.RichTextBox_Code.Size = New System.Drawing.Size(900, 432)
        Me.RichTextBox_Code.TabIndex = 11
        Me.RichTextBox_Code.Text = ""
        Me.RichTextBox_Code.WordWrap = False
        '
        'RichTextBox_Result
        '
        Me.RichTextBox_Result.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox_Result.BackColor = System.Drawing.Color.Gainsboro
        Me.RichTextBox_Result.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox_Result.Location = New System.Drawing.Point(0, 28)
        Me.RichTextBox_Result.Name = "RichTextBox_Result"
        Me.RichTextBox_Result.ReadOnly = True
        Me.RichTextBox_Result.Size = New System.Drawing.Size(900, 147)
        Me.RichTextBox_Result.TabIndex = 13
        Me.RichTextBox_Result.Text = ""
        Me.RichTextBox_Result.WordWrap = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("华文中宋", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 19)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "输出窗口"
        '
        'ListBox_Code
        '
        Me.ListBox_Code.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.ListBox_Code.FormattingEnabled = True
        Me.ListBox_Code.ItemHeight = 16
        Me.ListBox_Code.Location = New System.Drawing.Point(264, 27)
        Me.ListBox_Code.Name = "ListBox_Code"
        Me.ListBox_Code.Size = New System.Drawing.Size(256, 20)
        Me.ListBox_Code.TabIndex = 18
        Me.ListBox_Code.Visible = False
        '
        'FormProgram
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 650)
        Me.Controls.Add(Me.ListBox_Code)
        Me.Controls.Add(Me.SplitContainer_VBNET)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button_Min)
        Me.Controls.Add(Me.Button_Max)
        Me.Controls.Add(Me.Button_Close)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.Alpha
        Me.Name = "FormProgram"
        Me.Opacity = 0R
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VB.NET代码编辑器"
        Me.ContextMenuStrip_RightKey.ResumeLayout(False)
        Me.SplitContainer_VBNET.Panel1.ResumeLayout(False)
        Me.SplitContainer_VBNET.Panel2.ResumeLayout(False)
        Me.SplitContainer_VBNET.Panel2.PerformLayout()
        CType(Me.SplitContainer_VBNET, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer_VBNET.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Close As System.Windows.Forms.Button
    Friend WithEvents Button_Max As System.Windows.Forms.Button
    Friend WithEvents Button_Min As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip_RightKey As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 粘贴ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 剪切ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 全选ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 清空ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 打开ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 另存ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 测试ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer_VBNET As System.Windows.Forms.SplitContainer
    Friend WithEvents RichTextBox_Code As System.Windows.Forms.RichTextBox
    Friend WithEvents ListBox_Code As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RichTextBox_Result As System.Windows.Forms.RichTextBox
    Friend WithEvents 生成EXEToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 命令行ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VBNETToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_Run As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
