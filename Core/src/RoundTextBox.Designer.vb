Partial Class RoundTextBox
    Inherits System.Windows.Forms.UserControl

#Region "Designer Variables"
    Friend WithEvents txt As System.Windows.Forms.TextBox
#End Region

#Region "Designer"
    Private Sub InitializeComponent()
        Me.txt = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txt
        '
        Me.txt.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt.Location = New System.Drawing.Point(0, 0)
        Me.txt.Name = "txt"
        Me.txt.Size = New System.Drawing.Size(150, 14)
        Me.txt.TabIndex = 0
        '
        'RoundTextBox
        '
        Me.Controls.Add(Me.txt)
        Me.DoubleBuffered = True
        Me.Name = "RoundTextBox"
        Me.Size = New System.Drawing.Size(150, 22)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
