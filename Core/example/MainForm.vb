''' <summary>
''' The library's example: one window that hosts each control of Core with a little sample data.
''' </summary>
Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Visual styles are enabled before the form and its controls are created, then the message
    ''' loop runs until MainForm closes.
    ''' </summary>
    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New MainForm)
    End Sub

    Public Sub New()
        Text = "Core"
        Size = New Size(1400, 900)
        ' The panel fills the form and wraps the controls left to right in the order they are
        ' added, scrolling when they overflow the 1400 by 900 window.
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Controls.Add(flow)

        flow.Controls.Add(New MoNi)

        ' Each of the three pages holds one label that repeats its title, so each page's content
        ' names its page.
        Dim tg As New TabGroup With {.TitleHaveCloseBtn = True, .TitleCloseBtnRect = New Rectangle(78, 7, 16, 16)}
        For Each t As String In {"第一页", "第二页", "第三页"}
            Dim gp As New GroupPage With {.Text = t}
            gp.Controls.Add(New Label With {.Text = t & "的内容", .AutoSize = True, .Location = New Point(10, 10)})
            tg.Pages.Add(gp)
        Next
        flow.Controls.Add(tg)

        ' CheckBoxes adds the 20-pixel check margin before the first column, and the Link type
        ' makes the third column's cells draw underlined in blue and raise LinkClicked when
        ' clicked.
        Dim list As New QFList With {.Size = New Size(360, 140), .CheckBoxes = True}
        list.Columns.Add(New QFListColumn With {.Text = "名称"})
        list.Columns.Add(New QFListColumn With {.Text = "数量"})
        list.Columns.Add(New QFListColumn With {.Text = "操作", .ColumnTP = QFListColumn.ColumnType.Link})
        ' Each row pairs a name with ten times its number, so item 3 carries the quantity 30,
        ' followed by a 查看 link.
        For i As Integer = 1 To 4
            Dim it As New QFListItem("项目" & i)
            it.SubItems.Add(CStr(i * 10))
            it.SubItems.Add("查看")
            list.Items.Add(it)
        Next
        flow.Controls.Add(list)

        flow.Controls.Add(New dataPaper With {.Count = 250})
        ' Qualified with Core because Windows Forms has its own ProgressBar, which the bare name
        ' would clash with.
        flow.Controls.Add(New Core.ProgressBar With {.Size = New Size(300, 30), .Value = 45})
        flow.Controls.Add(New Progress With {.Size = New Size(200, 32), .ButtonImage = SystemIcons.Information.ToBitmap(),
                                             .BackImage = SystemIcons.Shield.ToBitmap(), .Enable = True})
        Dim pe As New ProgerssEx
        pe.StartRun()
        flow.Controls.Add(pe)
        flow.Controls.Add(New MarkLabel With {.Text = "第12期开奖", .MaskString = "12", .MaskSize = New Size(18, 18),
                                              .MaskBackColor = Color.Red, .MaskForeColor = Color.White, .MaskFont = Font,
                                              .Radius = 6, .TextAlign = ContentAlignment.MiddleLeft, .Size = New Size(200, 30)})
        flow.Controls.Add(New RoundPanel With {.Size = New Size(200, 100), .Round = 12, .BorderColor = Color.Orange,
                                               .HeadHeight = 26, .HeadText = "圆角面板", .HeadFont = Font, .HeadForeColor = Color.Black})
        flow.Controls.Add(New RoundTextBox With {.Round = 10, .BorderColor = Color.Gray, .Text = "圆角文本框"})
        flow.Controls.Add(New WaterTextBox With {.Size = New Size(200, 26), .WaterMark = "请输入用户名", .BackColor = Color.White})
        flow.Controls.Add(New ss_Group With {.Size = New Size(200, 100), .Text = "分组", .BackColor = Color.White})
        flow.Controls.Add(New RadioEx With {.Text = "单选", .Checked = True})

        ' Two columns are added by name and header text, and each row's values fill them in that
        ' order.
        Dim grid As New DatagridviewEx With {.Size = New Size(300, 120)}
        grid.Columns.Add("name", "名称")
        grid.Columns.Add("value", "数值")
        grid.Rows.Add("甲", "1")
        grid.Rows.Add("乙", "2")
        flow.Controls.Add(grid)

        flow.Controls.Add(New MyGifBox(SystemIcons.Warning.ToBitmap()))

        ' The menu goes to the form's own ContextMenuStrip rather than to any of the hosted
        ' controls.
        Dim menu As New ContextMenuStrip_Ex With {.Radius = 8, .RoundStyle = RanderHelper.RoundStyle.All}
        menu.Items.Add("复制")
        menu.Items.Add(New ToolStripSeparator)
        menu.Items.Add("粘贴")
        ContextMenuStrip = menu
    End Sub
End Class
