<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WaterTextBox
    Inherits Control

    'Control 重写 Dispose，以清理组件列表。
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
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.cms2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmIcopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmIpaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmIselectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.cms2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 520
        '
        'cms2
        '
        Me.cms2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiCut, Me.tsmIcopy, Me.tsmIpaste, Me.ToolStripSeparator1, Me.tsmIselectAll})
        Me.cms2.Name = "cms2"
        Me.cms2.Size = New System.Drawing.Size(109, 106)
        '
        'tsmiCut
        '
        Me.tsmiCut.Name = "tsmiCut"
        Me.tsmiCut.Size = New System.Drawing.Size(108, 24)
        Me.tsmiCut.Text = "剪切"
        '
        'tsmIcopy
        '
        Me.tsmIcopy.Name = "tsmIcopy"
        Me.tsmIcopy.Size = New System.Drawing.Size(108, 24)
        Me.tsmIcopy.Text = "复制"
        '
        'tsmIpaste
        '
        Me.tsmIpaste.Name = "tsmIpaste"
        Me.tsmIpaste.Size = New System.Drawing.Size(108, 24)
        Me.tsmIpaste.Text = "粘贴"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(105, 6)
        '
        'tsmIselectAll
        '
        Me.tsmIselectAll.Name = "tsmIselectAll"
        Me.tsmIselectAll.Size = New System.Drawing.Size(108, 24)
        Me.tsmIselectAll.Text = "全选"
        '
        'WaterTextBox
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.Text
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ContextMenuStrip = Me.cms2
        Me.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cms2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents cms2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmIcopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmIpaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmIselectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator

End Class
