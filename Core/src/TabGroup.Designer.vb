Partial Class TabGroup
    Inherits System.Windows.Forms.UserControl

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'TabGroup
        '
        Me.Name = "TabGroup"
        Me.Padding = New System.Windows.Forms.Padding(2, 31, 2, 2)
        Me.Size = New System.Drawing.Size(462, 257)
        Me.ResumeLayout(False)

    End Sub

End Class
