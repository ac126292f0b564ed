Imports Core
Imports System.Runtime.InteropServices.ComTypes

Public Class CoreControlsTests
    <Fact>
    Public Sub ContextMenuRendersInTheConfiguredColours()
        Dim m As New ContextMenuStrip_Ex With {.Radius = 6, .RoundStyle = RanderHelper.RoundStyle.All}
        m.StyleConfig.DropDownItemBackColor = Color.Lime
        m.StyleConfig.DropDownBorder = Color.Blue
        m.StyleConfig.SeparatorColor = Color.Red
        m.Items.Add("复制")
        Dim sep As New ToolStripSeparator
        m.Items.Add(sep)
        m.Items.Add("粘贴")
        m.Show(0, 0)
        Application.DoEvents()
        Using bmp As Bitmap = Render(m)
            Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(m.Width - 8, m.Height \ 2 + 8).ToArgb())
            Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(m.Width \ 2, 0).ToArgb())
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(sep.Bounds.X + sep.Width \ 2, sep.Bounds.Y + 2).ToArgb())
        End Using
        m.Close()
    End Sub

    <Fact>
    Public Sub GetDataHandsOutTheImageAsBitmap()
        Dim d As New myDataObject
        d.SetImage(New Bitmap(37, 21))
        Dim medium As New STGMEDIUM
        Assert.Equal(0UI, d.GetData(d.mpFormatetc, medium))
        Assert.Equal(TYMED.TYMED_GDI, medium.tymed)
        Assert.Equal(New Size(37, 21), Image.FromHbitmap(medium.unionmember).Size)
        Assert.Equal(CShort(CLIPFORMAT.CF_BITMAP), d.mpFormatetc.cfFormat)
    End Sub

    <Fact>
    Public Sub ProgressBarFillsValuePercentOfItsBar()
        Dim p As New Core.ProgressBar With {.Size = New Size(200, 30), .Value = 0}
        Dim inner As Integer = p.InnerColor.ToArgb()
        Using bmp As Bitmap = Render(p)
            Assert.Equal(inner, bmp.GetPixel(40, 20).ToArgb())
        End Using
        p.Value = 45
        Using bmp As Bitmap = Render(p)
            Assert.NotEqual(inner, bmp.GetPixel(40, 20).ToArgb())
            Assert.Equal(inner, bmp.GetPixel(160, 20).ToArgb())
        End Using
        p.Value = 120
        Assert.Equal(100, p.Value)
        p.Value = -5
        Assert.Equal(0, p.Value)
    End Sub

    <Fact>
    Public Sub ProgressTimerWrapsAtHundred()
        Dim p As New Progress With {.Value = 99, .Interval = 10}
        p.Enable = True
        Dim until As Date = Now.AddSeconds(5)
        While p.Value = 99 AndAlso Now < until
            Application.DoEvents()
        End While
        Assert.True(p.Value < 99, p.Value.ToString())
        p.Value = 40
        p.Enable = False
        Assert.Equal(0, p.Value)
    End Sub

    <Fact>
    Public Sub GridHeaderShowsItsGradient()
        Dim g As New DatagridviewEx With {.Size = New Size(300, 120), .HeadBackcolor1 = Color.Red, .HeadBackcolor2 = Color.Blue, .RowHeadersVisible = False}
        g.Columns.Add("a", "")
        g.Rows.Add("x")
        Using f As Form = Host(g)
            g.ClearSelection()
            Dim bmp As Bitmap = Render(g)
            Dim top As Color = bmp.GetPixel(20, 2), bottom As Color = bmp.GetPixel(20, g.ColumnHeadersHeight - 3)
            Assert.True(top.R > 200 AndAlso top.B < 60, top.ToString())
            Assert.True(bottom.B > top.B AndAlso bottom.R < top.R, bottom.ToString())
            Dim body As Color = bmp.GetPixel(20, g.ColumnHeadersHeight + 10)
            Assert.True(body.R > 200 AndAlso body.G > 200, body.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub PagerStepsThroughItsPages()
        Dim dp As New dataPaper
        Dim pages As New List(Of Integer)
        AddHandler dp.PageChangeed, Sub(s, pg) pages.Add(pg)
        dp.Count = 250
        Dim bar As ToolStrip = FindAll(Of ToolStrip)(dp).Single()
        bar.Items("tsbNext").PerformClick()
        bar.Items("tsbend").PerformClick()
        Assert.Equal({2, 3}, pages)
        Assert.False(bar.Items("tsbNext").Enabled)
        Assert.Equal("第3页 / 共3页", bar.Items("tslcurr").Text)
    End Sub
End Class
