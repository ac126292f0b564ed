<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dataPaper
    Inherits System.Windows.Forms.UserControl

    'UserControl 替代项目类型中的 Dispose，用于清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dataPaper))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.tsbfirst = New System.Windows.Forms.ToolStripButton()
        Me.tsbPre = New System.Windows.Forms.ToolStripButton()
        Me.tslcurr = New System.Windows.Forms.ToolStripLabel()
        Me.tsbNext = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.txtpg = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.tslTotalRecord = New System.Windows.Forms.ToolStripLabel()
        Me.tsbend = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbfirst, Me.tsbPre, Me.tslcurr, Me.tsbNext, Me.ToolStripLabel4, Me.txtpg, Me.ToolStripLabel3, Me.tslTotalRecord, Me.tsbend})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(735, 34)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'tsbfirst
        '
        Me.tsbfirst.AutoSize = False
        Me.tsbfirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbfirst.Image = My.Resources.Resources.navigate_beginning
        Me.tsbfirst.Name = "tsbfirst"
        Me.tsbfirst.Size = New System.Drawing.Size(30, 31)
        Me.tsbfirst.Text = "首页"
        Me.tsbfirst.ToolTipText = "首页"
        '
        'tsbPre
        '
        Me.tsbPre.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbPre.Image = CType(resources.GetObject("tsbPre.Image"), System.Drawing.Image)
        Me.tsbPre.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPre.Name = "tsbPre"
        Me.tsbPre.Size = New System.Drawing.Size(48, 31)
        Me.tsbPre.Text = "上一页"
        Me.tsbPre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tslcurr
        '
        Me.tslcurr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tslcurr.Image = CType(resources.GetObject("tslcurr.Image"), System.Drawing.Image)
        Me.tslcurr.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tslcurr.Name = "tslcurr"
        Me.tslcurr.Size = New System.Drawing.Size(27, 31)
        Me.tslcurr.Text = "1/1"
        '
        'tsbNext
        '
        Me.tsbNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbNext.Image = CType(resources.GetObject("tsbNext.Image"), System.Drawing.Image)
        Me.tsbNext.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbNext.Name = "tsbNext"
        Me.tsbNext.Size = New System.Drawing.Size(48, 31)
        Me.tsbNext.Text = "下一页"
        '
        'ToolStripLabel4
        '
        Me.ToolStripLabel4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        Me.ToolStripLabel4.Size = New System.Drawing.Size(20, 31)
        Me.ToolStripLabel4.Text = "页"
        '
        'txtpg
        '
        Me.txtpg.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.txtpg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtpg.Name = "txtpg"
        Me.txtpg.Size = New System.Drawing.Size(50, 34)
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(32, 31)
        Me.ToolStripLabel3.Text = "转到"
        '
        'tslTotalRecord
        '
        Me.tslTotalRecord.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tslTotalRecord.Name = "tslTotalRecord"
        Me.tslTotalRecord.Size = New System.Drawing.Size(0, 31)
        '
        'tsbend
        '
        Me.tsbend.AutoSize = False
        Me.tsbend.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbend.Image = My.Resources.Resources.navigate_end
        Me.tsbend.Name = "tsbend"
        Me.tsbend.Size = New System.Drawing.Size(30, 31)
        Me.tsbend.Text = "最后一页"
        Me.tsbend.ToolTipText = "末页"
        '
        'dataPaper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "dataPaper"
        Me.Size = New System.Drawing.Size(735, 34)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbPre As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbNext As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtpg As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tslTotalRecord As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbfirst As System.Windows.Forms.ToolStripButton
    Friend WithEvents tslcurr As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsbend As System.Windows.Forms.ToolStripButton

End Class
