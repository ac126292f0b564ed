Partial Class Progress
    Inherits System.Windows.Forms.PictureBox

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 30
        '
        'Progress
        '
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Name = "Progress"
        Me.ResumeLayout(False)
        Me.img = New System.Drawing.Bitmap(Me.Width, Me.Height)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
