Imports Core
Imports System.Reflection
Imports System.Runtime.InteropServices.ComTypes

Public Class CoreControlsTests
    ''' <summary>
    ''' These are the standard Win32 message numbers; wParam carries the virtual-key code for
    ''' WM_KEYDOWN and the character code for the two character messages.
    ''' </summary>
    Private Const WM_KEYDOWN As Integer = &H100, WM_CHAR As Integer = &H102, WM_IME_CHAR As Integer = &H286

    ''' <summary>
    ''' Hands the control a window message as its window procedure receives it.
    ''' </summary>
    Private Shared Sub Send(ByVal c As Control, ByVal msg As Integer, ByVal wParam As Integer)
        ' Reading c.Handle creates the window handle if there is none yet, and lParam is zero, so
        ' no repeat count or scan code goes with the message.
        Dim m As Message = Message.Create(c.Handle, msg, New IntPtr(wParam), IntPtr.Zero)
        ' WndProc is protected, so it is looked up by reflection on the control's runtime type,
        ' which finds an override declared there.
        c.GetType().GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {m})
    End Sub

    Private Shared Sub ClickMenu(ByVal c As Control, ByVal text As String)
        ' First throws if no item has exactly this text, and PerformClick runs the item's Click
        ' handler without the menu being shown.
        c.ContextMenuStrip.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text).PerformClick()
    End Sub

    ''' <summary>
    ''' A 1x1 GIF of two frames 50 ms apart, the first in c0 and the second in c1.
    ''' </summary>
    Private Shared Function TwoFrameGif(ByVal c0 As Color, ByVal c1 As Color) As Image
        Dim b As New List(Of Byte)(Text.Encoding.ASCII.GetBytes("GIF89a"))
        b.AddRange(New Byte() {1, 0, 1, 0, &H80, 0, 0, c0.R, c0.G, c0.B, c1.R, c1.G, c1.B, &H21, &HFF, 11})
        b.AddRange(Text.Encoding.ASCII.GetBytes("NETSCAPE2.0"))
        b.AddRange(New Byte() {3, 1, 0, 0, 0})
        ' The LZW codes clear, colour 0 or 1, end, three bits each.
        For Each pixel As Byte In {&H44, &H4C}
            b.AddRange(New Byte() {&H21, &HF9, 4, 0, 5, 0, 0, 0, &H2C, 0, 0, 0, 0, 1, 0, 1, 0, 0, 2, 2, pixel, 1, 0})
        Next
        b.Add(&H3B)
        ' The MemoryStream is not disposed because GDI+ may read from it for as long as the Image
        ' lives, which multi-frame GIFs need.
        Return Image.FromStream(New IO.MemoryStream(b.ToArray()))
    End Function

    Private Shared Function Reddish(ByVal c As Color) As Boolean
        ' The loose thresholds accept anti-aliased text: (200, 40, 40) counts as reddish, while
        ' (200, 120, 40) does not.
        Return c.R > 150 AndAlso c.G < 100 AndAlso c.B < 100
    End Function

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
        ' Showing the menu and pumping messages give it a size and item bounds before it is
        ' rendered.
        m.Show(0, 0)
        Application.DoEvents()
        Using bmp As Bitmap = Render(m)
            ' Three probes follow: near the right edge and 8 px below the middle for the item
            ' background, the midpoint of the top edge for the border, and 2 px into the
            ' separator's middle for its line.
            Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(m.Width - 8, m.Height \ 2 + 8).ToArgb())
            Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(m.Width \ 2, 0).ToArgb())
            Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(sep.Bounds.X + sep.Width \ 2, sep.Bounds.Y + 2).ToArgb())
        End Using
        ' Closing the menu leaves no open window for the next test.
        m.Close()
    End Sub

    <Fact>
    Public Sub GetDataHandsOutTheImageAsBitmap()
        Dim d As New myDataObject
        d.SetImage(New Bitmap(37, 21))
        Dim medium As New STGMEDIUM
        ' A result of 0 (S_OK) for the object's own format returns the bitmap as a GDI handle in
        ' unionmember.
        Assert.Equal(0UI, d.GetData(d.mpFormatetc, medium))
        Assert.Equal(TYMED.TYMED_GDI, medium.tymed)
        Assert.Equal(New Size(37, 21), Image.FromHbitmap(medium.unionmember).Size)
        ' cfFormat is a Short in FORMATETC, hence the CShort.
        Assert.Equal(CShort(CLIPFORMAT.CF_BITMAP), d.mpFormatetc.cfFormat)

        ' Format 1 is CF_TEXT in an HGLOBAL, and an object that holds only an image must answer it
        ' with a non-zero result.
        Dim text As New FORMATETC With {.cfFormat = 1, .dwAspect = DVASPECT.DVASPECT_CONTENT, .lindex = -1, .tymed = TYMED.TYMED_HGLOBAL}
        Assert.NotEqual(0UI, d.GetData(text, New STGMEDIUM))
    End Sub

    <Fact>
    Public Sub ProgressBarFillsValuePercentOfItsBar()
        Dim p As New Core.ProgressBar With {.Size = New Size(200, 30), .Value = 0}
        Dim inner As Integer = p.InnerColor.ToArgb()
        Using bmp As Bitmap = Render(p)
            ' At value 0, the probe at x = 40 shows the unfilled inner colour.
            Assert.Equal(inner, bmp.GetPixel(40, 20).ToArgb())
        End Using
        p.Value = 45
        ' Value 45 fills roughly 45% of the 200 px bar, so x = 40 falls inside the fill and x =
        ' 160 outside it.
        Using bmp As Bitmap = Render(p)
            Assert.NotEqual(inner, bmp.GetPixel(40, 20).ToArgb())
            Assert.Equal(inner, bmp.GetPixel(160, 20).ToArgb())
        End Using
        p.Value = 120
        ' Values outside 0 to 100 are clamped, so 120 reads back as 100 and -5 as 0.
        Assert.Equal(100, p.Value)
        p.Value = -5
        Assert.Equal(0, p.Value)
    End Sub

    <Fact>
    Public Sub ProgressTimerWrapsAtHundred()
        ' The timer runs at 10 ms, and starting at 99 means the next steps pass 100.
        Dim p As New Progress With {.Value = 99, .Interval = 10}
        p.Enable = True
        Dim until As Date = Now.AddSeconds(5)
        ' Pumping messages lets the WinForms timer tick; the loop ends when Value leaves 99 or
        ' after 5 seconds.
        While p.Value = 99 AndAlso Now < until
            Application.DoEvents()
        End While
        ' A value below 99 shows it wrapped past 100 rather than climbing on, and the value itself
        ' is the failure message.
        Assert.True(p.Value < 99, p.Value.ToString())
        p.Value = 40
        p.Enable = False
        ' Disabling resets Value to 0 even right after it was set to 40.
        Assert.Equal(0, p.Value)
    End Sub

    <Fact>
    Public Sub ProgressTakesAZeroSize()
        Dim p As New Progress With {.Size = New Size(200, 32)}
        ' Shrinking to zero width and growing back must not throw, and the later render at 120 px
        ' must still work.
        p.Size = New Size(0, 32)
        p.Size = New Size(120, 32)
        Render(p).Dispose()
    End Sub

    <Fact>
    Public Sub WaterTextBoxTakesTypedCharactersAndKeys()
        Dim box As New WaterTextBox With {.Size = New Size(200, 26)}
        Dim changes As Integer = 0
        AddHandler box.TextChanged, Sub(s, e) changes += 1
        ' Host gives the box a handle and a parent form, which the WndProc messages need.
        Using Host(box)
            box.Text = "abcdefghijkl"
            ' The caret is placed at 12 in the long text, and the shorter Text must pull it back
            ' into range, so the typed x lands at index 2 and gives "abx".
            box.SelectedIndex = 12
            box.Text = "ab"
            Send(box, WM_CHAR, AscW("x"c))
            Assert.Equal("abx", box.Text)
            ' With the caret at 1, "." goes between a and b, which moves the caret to 2, so Delete
            ' removes the b and leaves "a.x".
            box.SelectedIndex = 1
            Send(box, WM_CHAR, AscW("."c))
            Assert.Equal("a.bx", box.Text)
            Send(box, WM_KEYDOWN, Keys.Delete)
            Assert.Equal("a.x", box.Text)
            ' The count is reset so only the IME character counts: one WM_IME_CHAR must raise
            ' exactly one TextChanged.
            changes = 0
            Send(box, WM_IME_CHAR, AscW("中"c))
            Assert.Equal("a.中x", box.Text)
            Assert.Equal(1, changes)
        End Using
    End Sub

    <Fact>
    Public Sub MaskedWaterTextBoxKeepsItsTextOffTheClipboard()
        ' PasswordChar is a String on this control.
        Dim box As New WaterTextBox With {.Size = New Size(200, 26), .PasswordChar = "*", .Text = "secret"}
        Dim changes As Integer = 0
        AddHandler box.TextChanged, Sub(s, e) changes += 1
        Using Host(box)
            ' The clipboard is seeded with a known value, so a clipboard left untouched can be
            ' detected.
            Clipboard.SetText("before")
            box.SelectedLenght = 6
            ' While the text is masked, 复制 and 剪切 must leave both the clipboard and the text as
            ' they were.
            ClickMenu(box, "复制")
            ClickMenu(box, "剪切")
            Assert.Equal("before", Clipboard.GetText())
            Assert.Equal("secret", box.Text)

            ' Once PasswordChar is cleared, the same selection is cut to the clipboard, which
            ' empties the box, and 粘贴 puts it back.
            box.PasswordChar = ""
            ClickMenu(box, "剪切")
            Assert.Equal("secret", Clipboard.GetText())
            Assert.Equal("", box.Text)
            ClickMenu(box, "粘贴")
            Assert.Equal("secret", box.Text)
            ' The only two changes are the cut and the paste.
            Assert.Equal(2, changes)
        End Using
    End Sub

    <Fact>
    Public Sub WaterTextBoxPaintsTheSelectionOfTextThatGrewUnpainted()
        Dim box As New WaterTextBox With {.Size = New Size(200, 26), .Text = "ab", .SelectedColor = Color.Blue}
        Using f As Form = Host(box)
            ' Another control holds the focus while Text grows, and focusing the box again selects
            ' all six characters.
            Dim other As New TextBox
            f.Controls.Add(other)
            other.Focus()
            box.Text = "abcdef"
            box.Focus()
            Assert.Equal(6, box.SelectedLenght)
            ' The first render is thrown away, and the check is made on a second render after one
            ' full paint of the grown text.
            Render(box).Dispose()
            Using bmp As Bitmap = Render(box)
                ' A point 4 px into the text area, on the top row, must show SelectedColor.
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(box.LeftPadding + 4, 1).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MarkLabelDrawsATextOfItsOwn()
        Dim m As New MarkLabel With {.Size = New Size(120, 30), .BackColor = Color.White, .ForeColor = Color.Red, .Text = "第12期",
                                     .Font = New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)}
        Using bmp As Bitmap = Render(m)
            ' Bold 14 pt red text on white must leave some reddish pixels; exact red is not
            ' required because of anti-aliasing.
            Assert.True(CountPixels(bmp, AddressOf Reddish) > 0)
        End Using
        m.Text = ""
        Using bmp As Bitmap = Render(m)
            ' With empty text, every pixel must stay the white background.
            Assert.Equal(0, CountPixels(bmp, Function(c) c.ToArgb() <> Color.White.ToArgb()))
        End Using
    End Sub

    <Fact>
    Public Sub RoundPanelDrawsItsHeadTextInItsOwnFont()
        Dim p As New RoundPanel With {.Size = New Size(200, 100), .HeadHeight = 30, .HeadText = "圆角面板", .HeadForeColor = Color.Red,
                                      .Font = New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)}
        Using bmp As Bitmap = Render(p)
            ' Only the head text is red, so reddish pixels show it was drawn in the larger bold
            ' font.
            Assert.True(CountPixels(bmp, AddressOf Reddish) > 0)
        End Using
    End Sub

    <Fact>
    Public Sub GroupLaysOutItsChildrenWhenResized()
        Dim g As New ss_Group With {.Size = New Size(200, 100), .Text = "分组"}
        Dim inner As New Panel With {.Dock = DockStyle.Fill}
        g.Controls.Add(inner)
        Dim resized As Integer = 0
        ' SizeChanged is counted so that a single resize can be checked to raise it exactly once.
        AddHandler g.SizeChanged, Sub(s, e) resized += 1
        Using Host(g)
            g.Size = New Size(300, 150)
            Assert.Equal(1, resized)
            ' The docked panel must match the display rectangle after the resize, which shows the
            ' group ran its layout.
            Assert.Equal(g.DisplayRectangle.Size, inner.Size)
        End Using
    End Sub

    <Fact>
    Public Sub GifBoxAnimatesAnImageSetAfterItsFirstPaint()
        ' The box starts with one GIF and is given another after Host's first paint; the loop
        ' samples the top-left pixel until the second image's yellow frame appears or 5 seconds
        ' pass.
        Dim box As New MyGifBox(TwoFrameGif(Color.Red, Color.Blue))
        Using Host(box)
            box.Image = TwoFrameGif(Color.Lime, Color.Yellow)
            Dim seen As New HashSet(Of Integer)
            Dim until As Date = Now.AddSeconds(5)
            While Not seen.Contains(Color.Yellow.ToArgb()) AndAlso Now < until
                Application.DoEvents()
                Using bmp As Bitmap = Render(box)
                    seen.Add(bmp.GetPixel(0, 0).ToArgb())
                End Using
                ' The loop waits 20 ms between samples, shorter than the 50 ms between frames.
                Threading.Thread.Sleep(20)
            End While
            Assert.Contains(Color.Yellow.ToArgb(), seen)
        End Using
    End Sub

    <Fact>
    Public Sub GridHeaderShowsItsGradient()
        ' The header colour runs from red to blue, and row headers are hidden so x = 20 falls in
        ' the first column.
        Dim g As New DatagridviewEx With {.Size = New Size(300, 120), .HeadBackcolor1 = Color.Red, .HeadBackcolor2 = Color.Blue, .RowHeadersVisible = False}
        g.Columns.Add("a", "")
        g.Rows.Add("x")
        Using f As Form = Host(g)
            ' Clearing the selection keeps the highlight off the body probe.
            g.ClearSelection()
            Dim bmp As Bitmap = Render(g)
            ' One probe sits 2 px below the header's top and one 3 px above its bottom.
            Dim top As Color = bmp.GetPixel(20, 2), bottom As Color = bmp.GetPixel(20, g.ColumnHeadersHeight - 3)
            Assert.True(top.R > 200 AndAlso top.B < 60, top.ToString())
            ' The bottom must be bluer and less red than the top, which shows the gradient runs
            ' downward.
            Assert.True(bottom.B > top.B AndAlso bottom.R < top.R, bottom.ToString())
            Dim body As Color = bmp.GetPixel(20, g.ColumnHeadersHeight + 10)
            ' The body, 10 px below the header, must be light rather than part of the gradient.
            Assert.True(body.R > 200 AndAlso body.G > 200, body.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub PagerStepsThroughItsPages()
        Dim dp As New dataPaper
        Dim pages As New List(Of Integer)
        ' PageChangeed passes the new page number.
        AddHandler dp.PageChangeed, Sub(s, pg) pages.Add(pg)
        ' 250 records give three pages, as the label checked below shows.
        dp.Count = 250
        Dim bar As ToolStrip = FindAll(Of ToolStrip)(dp).Single()
        ' Next moves from page 1 to 2 and End jumps to 3, each raising PageChangeed once.
        bar.Items("tsbNext").PerformClick()
        bar.Items("tsbend").PerformClick()
        Assert.Equal({2, 3}, pages)
        ' On the last page, Next is disabled.
        Assert.False(bar.Items("tsbNext").Enabled)
        Assert.Equal("第3页 / 共3页", bar.Items("tslcurr").Text)
    End Sub
End Class
