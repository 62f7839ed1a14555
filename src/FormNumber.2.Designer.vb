Partial Class FormNumber
    Inherits System.Windows.Forms.Form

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
End Class
