<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormFPlot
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
        Me.PictureBox_Plot = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox_Plot, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox_Plot
        '
        Me.PictureBox_Plot.BackColor = System.Drawing.Color.White
        Me.PictureBox_Plot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox_Plot.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Plot.Name = "PictureBox_Plot"
        Me.PictureBox_Plot.Size = New System.Drawing.Size(640, 480)
        Me.PictureBox_Plot.TabIndex = 0
        Me.PictureBox_Plot.TabStop = False
        '
        'FormFPlot
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 480)
        Me.Controls.Add(Me.PictureBox_Plot)
        Me.Name = "FormFPlot"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "绘图"
        CType(Me.PictureBox_Plot, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox_Plot As System.Windows.Forms.PictureBox
End Class
