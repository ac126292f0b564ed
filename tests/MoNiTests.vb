Imports Core

Public Class MoNiTests
    ''' <summary>
    ''' The centre of digit d's ball and of quick-pick button k (0 全 to 5 清) in a SelectNumber.
    ''' </summary>
    Private Shared Sub ClickDigit(ByVal sn As SelectNumber, ByVal d As Integer)
        ' Balls start 46 px from the left and are 30 px apart, and the +13 aims near a ball's
        ' centre, so digit 4 is clicked at x = 46 + 120 + 13 = 179.
        Click(sn, 46 + d * 30 + 13, sn.Height \ 2)
    End Sub

    Private Shared Sub ClickQuick(ByVal sn As SelectNumber, ByVal k As Integer)
        ' Quick buttons begin after the ten balls (46 + 300) and a 14 px gap and are 34 px apart,
        ' so k = 5 is clicked at x = 46 + 300 + 14 + 170 + 15 = 545.
        Click(sn, 46 + 300 + 14 + k * 34 + 15, sn.Height \ 2)
    End Sub

    Private Shared Function Button(ByVal m As MoNi, ByVal text As String) As MyButton
        ' First throws if no MyButton in the tree has this text.
        Return FindAll(Of MyButton)(m).First(Function(b) b.Text = text)
    End Function

    <Fact>
    Public Sub AddedPickIsReadBackByGetContent()
        Dim m As New MoNi
        Using Host(m)
            ' Before any tab is clicked, the default play shows a single picker headed 个.
            Assert.Equal("个", FindAll(Of SelectNumber)(m).Single().HeadText)
            ' Type tabs are 88 px wide, so x = 2 * 88 + 10 hits the third tab, whose play is 后三复式.
            Click(m.tbType, 2 * 88 + 10, 10)
            Assert.Equal("后三复式", m.tbContent.Tabs(m.tbContent.SelectTabIndex).Text)
            Dim pickers As List(Of SelectNumber) = FindAll(Of SelectNumber)(m)
            Assert.Equal({"百", "十", "个"}, pickers.Select(Function(p) p.HeadText))
            ClickDigit(pickers(0), 1)
            ClickDigit(pickers(0), 2)
            ClickDigit(pickers(1), 3)
            ClickDigit(pickers(2), 4)
            ClickDigit(pickers(2), 5)
            m.BEI = 3
            Button(m, "添加").PerformClick()

            Dim rows() As MoNi.CurrBettingInfo = m.GetContent()
            Assert.Equal(MoNi.BettingType.CQ后三复式, rows.Single().btp)
            ' Each position's digits are joined with "|", with empty fields for the positions not
            ' played.
            Assert.Equal("||12|3|45", rows(0).Content)
            Assert.Equal(4, rows(0).num)
            Assert.Equal(3, rows(0).bei)
            ' The digits give 2 × 1 × 2 = 4 bets, and with multiplier 3 the points come to 4 × 3 ×
            ' 2 = 24.
            Assert.Equal(24, rows(0).points)
            ' Adding a pick clears the pickers.
            Assert.Equal("", pickers(0).GetCheckNumberStr())

            ' Selecting a row shows its multiplier again.
            m.BEI = 1
            Dim grid As DataGridView = FindAll(Of DataGridView)(m).Single()
            grid.ClearSelection()
            grid.Rows(0).Selected = True
            ' Selecting the row restores its multiplier of 3 over the 1 just set.
            Assert.Equal(3, m.BEI)
        End Using
    End Sub

    <Fact>
    Public Sub SingleEntryOfWrongLengthIsRejected()
        Dim m As New MoNi
        Using Host(m)
            Click(m.tbType, 2 * 88 + 10, 10)
            ' Within 后三, x = 110 on the content tabs opens typed entry, which shows the txtnumber
            ' box.
            Click(m.tbContent, 100 + 10, 10)
            Dim box As TextBox = FindAll(Of TextBox)(m).Single(Function(t) t.Name = "txtnumber")
            box.Text = "12"
            ' A two-digit entry in a three-digit play brings one 提示 box and adds nothing.
            Assert.Equal({"提示"}, CloseMessageBoxes(Sub() Button(m, "添加").PerformClick()))
            Assert.Empty(m.GetContent())

            ' A separator typed after an entry stays, with the caret after it.
            box.Text = "123,"
            ' The comma is turned into a space, and the caret stays after it at index 4.
            Assert.Equal("123 ", box.Text)
            Assert.Equal(4, box.SelectionStart)
            box.Text = "123,456"
            Button(m, "添加").PerformClick()
            Assert.Equal("123 456", m.GetContent().Single().Content)
            ' Two entries separated by a space count as two bets.
            Assert.Equal(2, m.GetContent()(0).num)

            ' AddContent checks the length rule of the play it names, not of the selected one.
            Assert.Empty(CloseMessageBoxes(Sub() m.AddContent("后二单式", "12 34")))
            Assert.Equal("12 34", m.GetContent()(1).Content)
        End Using
    End Sub

    <Fact>
    Public Sub GroupPlaysCountTheirBets()
        Dim m As New MoNi
        Using Host(m)
            ' Four digits in 前三组三 give 4 × 3 = 12 bets, one for each ordered pair of a doubled
            ' digit and a different single one.
            Click(m.tbType, 5 * 88 + 10, 10)
            For Each d As Integer In {1, 2, 3, 4}
                ClickDigit(FindAll(Of SelectNumber)(m).Single(), d)
            Next
            Button(m, "添加").PerformClick()
            Click(m.tbType, 6 * 88 + 10, 10)
            ' Quick button 0 (全) selects all ten digits, and in 前三组六 they give C(10, 3) = 120
            ' bets.
            ClickQuick(FindAll(Of SelectNumber)(m).Single(), 0)
            Button(m, "添加").PerformClick()

            Dim rows() As MoNi.CurrBettingInfo = m.GetContent()
            Assert.Equal({"CQ前三组三", "CQ前三组六"}, rows.Select(Function(r) r.btp.ToString()))
            Assert.Equal({"1234", "0123456789"}, rows.Select(Function(r) r.Content))
            Assert.Equal({12, 120}, rows.Select(Function(r) r.num))
        End Using
    End Sub

    <Fact>
    Public Sub HeaderClickSelectsTheVisableTabUnderIt()
        ' Headers are 50 px wide and B is hidden, so x = 60 falls on the second visible header, C,
        ' whose index in Tabs is 2.
        Dim tc As New MyTabcontrol With {.HeaderWidth = 50, .Size = New Size(200, 30)}
        tc.Tabs.Add(New MyTabcontrol.TabHeader("A"))
        tc.Tabs.Add(New MyTabcontrol.TabHeader("B") With {.Visable = False})
        tc.Tabs.Add(New MyTabcontrol.TabHeader("C"))
        Dim raised As New List(Of Integer)
        AddHandler tc.SelectedIndexChanged, Sub(s, i) raised.Add(i)
        Click(tc, 60, 10)
        Assert.Equal(2, tc.SelectTabIndex)
        ' The event reports that index exactly once.
        Assert.Equal({2}, raised)
    End Sub

    <Fact>
    Public Sub QuickPicksSetTheDigits()
        Dim sn As New SelectNumber
        Dim changes As Integer = 0
        AddHandler sn.CheckedChange, Sub(s, v) changes += 1
        ' Button 1 selects 5 to 9, button 3 the odd digits and button 5 (清) clears, each press
        ' raising CheckedChange once.
        ClickQuick(sn, 1)
        Assert.Equal("56789", sn.GetCheckNumberStr())
        ClickQuick(sn, 3)
        Assert.Equal("13579", sn.GetCheckNumberStr())
        ClickQuick(sn, 5)
        Assert.Equal("", sn.GetCheckNumberStr())
        Assert.Equal(3, changes)
    End Sub
End Class
