<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFind
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox_Find = New System.Windows.Forms.TextBox()
        Me.Button_Next = New System.Windows.Forms.Button()
        Me.Button_Previous = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TextBox_Find
        '
        Me.TextBox_Find.Location = New System.Drawing.Point(12, 12)
        Me.TextBox_Find.Name = "TextBox_Find"
        Me.TextBox_Find.Size = New System.Drawing.Size(260, 21)
        Me.TextBox_Find.TabIndex = 0
        '
        'Button_Next
        '
        Me.Button_Next.Location = New System.Drawing.Point(116, 42)
        Me.Button_Next.Name = "Button_Next"
        Me.Button_Next.Size = New System.Drawing.Size(75, 23)
        Me.Button_Next.TabIndex = 1
        Me.Button_Next.Text = "下一个"
        '
        'Button_Previous
        '
        Me.Button_Previous.Location = New System.Drawing.Point(197, 42)
        Me.Button_Previous.Name = "Button_Previous"
        Me.Button_Previous.Size = New System.Drawing.Size(75, 23)
        Me.Button_Previous.TabIndex = 2
        Me.Button_Previous.Text = "上一个"
        '
        'FormFind
        '
        Me.AcceptButton = Me.Button_Next
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 76)
        Me.Controls.Add(Me.Button_Previous)
        Me.Controls.Add(Me.Button_Next)
        Me.Controls.Add(Me.TextBox_Find)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormFind"
        Me.Text = "查找"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox_Find As System.Windows.Forms.TextBox
    Friend WithEvents Button_Next As System.Windows.Forms.Button
    Friend WithEvents Button_Previous As System.Windows.Forms.Button
End Class
