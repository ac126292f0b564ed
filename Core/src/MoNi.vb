' Lets a user build bets by picking digits for up to five positions or typing entries, then
' collects them in the dgv grid. Choosing a group tab in tbType fills tbContent with sub-types,
' and choosing a sub-type rebuilds the flp panel with digit pickers or one free-text box. Each
' picker change or text edit recounts the bets into lbltip2, whose Tag carries the count to
' btnAdd_Click and nudBei_ValueChanged. Adding a bet stores a NumberInfo in the new row's Tag, and
' CaleTotal, GetContent and dgv_SelectionChanged read those tags back. Sub-type tab texts must
' equal BettingType member names without the CQ prefix, because Enum.Parse maps one to the other.
Imports System.ComponentModel

Public Class MoNi
    ''' <summary>
    ''' The window style is read each time a handle is created, so the change applies to every
    ''' handle this control gets.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim Result As CreateParams = MyBase.CreateParams
            ' Clears WS_CLIPCHILDREN only, and every other style bit from the base class is kept.
            Result.Style = Result.Style And (Not &H2000000)
            Return Result
        End Get
    End Property

    ''' <summary>
    ''' The numeric values become the first field of CurrBettingInfo.ToString. The names, minus the
    ''' CQ prefix, must match the tbContent tab texts and NumberInfo.Name so that Enum.Parse in
    ''' btnAdd_Click, AddContent and GetContent can find them.
    ''' </summary>
    Public Enum BettingType
        CQ后三复式 = 1
        CQ后三单式 = 2
        CQ前三复式 = 3
        CQ前三单式 = 4
        CQ后二复式 = 5
        CQ后二单式 = 6
        CQ前二复式 = 7
        CQ前二单式 = 8
        CQ五星定位 = 9
        CQ前一 = 10
        CQ后一 = 11
        CQ前三组三 = 12
        CQ中三组三 = 13
        CQ后三组三 = 14

        CQ前三组六 = 15
        CQ中三组六 = 16
        CQ后三组六 = 17
        CQ前四复式 = 18
        CQ后四复式 = 19
        CQ前四单式 = 20
        CQ后四单式 = 21
        CQ五星单式 = 22
        CQ五星复式 = 23

    End Enum
    ''' <summary>
    ''' One bet as handed out by GetContent and the BettingClick event.
    ''' </summary>
    Public Structure CurrBettingInfo
        Public btp As BettingType
        Public Content As String
        Public bei As Integer
        Public num As Integer
        Public points As Integer
        ''' <summary>
        ''' Joins the fields with # in this order: type number, content, count, multiple, points.
        ''' For example, btp CQ后三复式, Content "1|2|3", num 1, bei 2 and points 4 give
        ''' "1#1|2|3#1#2#4".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return CInt(btp) & "#" & Content & "#" & num & "#" & bei & "#" & points
        End Function
    End Structure
    ''' <summary>
    ''' Raised by btnSelectNum_Click only when at least one grid bet has points above zero, and it
    ''' carries just those bets.
    ''' </summary>
    Public Event BettingClick(ByVal sender As Object, ByVal e() As CurrBettingInfo)


    ''' <summary>
    ''' Convert.ToInt32 rounds a fractional Decimal to the nearest even integer. Setting a value
    ''' outside the NumericUpDown's Minimum and Maximum throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Property BEI() As Integer
        Get
            Return Convert.ToInt32(nudBei.Value)
        End Get
        Set(ByVal value As Integer)
            nudBei.Value = value
        End Set
    End Property

    Private Sub tbType_SelectedIndexChanged(ByVal sender As System.Object, ByVal index As Integer) Handles tbType.SelectedIndexChanged
        ' The sub-type tabs are cleared before the guard below, so an invalid group index leaves
        ' tbContent empty.
        tbContent.Tabs.Clear()

        If tbType.Tabs.Count <= 0 OrElse tbType.Tabs.Count <= tbType.SelectTabIndex Then Exit Sub
        Dim s As String = tbType.Tabs(tbType.SelectTabIndex).Text
        If s = "一星" Then
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("后一"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("前一"))
        ElseIf s = "二星" Then
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("后二复式"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("后二单式"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("前二复式"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("前二单式"))
        ElseIf s = "三星" Then
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("后三复式"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("后三单式"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("前三复式"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("前三单式"))
        ElseIf s = "五星" Then
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("五星定位"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("五星复式"))
        ElseIf s = "四星" Then
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("前四复式"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("后四复式"))
        ElseIf s = "组三" Then
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("前三组三"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("中三组三"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("后三组三"))
        ElseIf s = "组六" Then
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("前三组六"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("中三组六"))
            tbContent.Tabs.Add(New MyTabcontrol.TabHeader("后三组六"))
        End If
        ' Selects the first sub-type of the new group. If the group text matched none of the
        ' branches above, the list is empty, and tbContent_SelectedIndexChanged builds nothing
        ' because it checks Tabs.Count.
        tbContent.SelectTabIndex = 0
    End Sub

    Private Sub tbContent_SelectedIndexChanged(ByVal sender As System.Object, ByVal index As Integer) Handles tbContent.SelectedIndexChanged
        If tbContent.SelectTabIndex > -1 And tbContent.Tabs.Count > 0 Then
            ' Disposing a control removes it from its parent's Controls, so the loop walks a
            ' copied array instead of the live collection.
            For Each old As Control In flp.Controls.Cast(Of Control).ToArray()
                old.Dispose()
            Next
            flp.Controls.Clear()
            ' The pending count shows zero until the new inputs are used.
            lbltip2.Text = String.Format("您选择了{0}注,共{1}金币", 0, 0)
            Dim s As String = tbContent.Tabs(tbContent.SelectTabIndex).Text
            ' Each picker's HeadText names its position. The compound branches add pickers from
            ' the highest position in use down to the lowest, and that order is the order
            ' NumberCheckedChange multiplies over.
            If s = "后三复式" Then
                Dim sn As New SelectNumber
                sn.HeadText = "百"
                flp.Controls.Add(sn)
                Dim sn2 As New SelectNumber
                sn2.HeadText = "十"
                flp.Controls.Add(sn2)
                Dim sn3 As New SelectNumber
                sn3.HeadText = "个"
                flp.Controls.Add(sn3)
            ElseIf s = "后四复式" Then
                Dim sn4 As New SelectNumber
                sn4.HeadText = "千"
                flp.Controls.Add(sn4)
                Dim sn As New SelectNumber
                sn.HeadText = "百"
                flp.Controls.Add(sn)
                Dim sn2 As New SelectNumber
                sn2.HeadText = "十"
                flp.Controls.Add(sn2)
                Dim sn3 As New SelectNumber
                sn3.HeadText = "个"
                flp.Controls.Add(sn3)
            ElseIf s = "前四复式" Then
                Dim sn4 As New SelectNumber
                sn4.HeadText = "万"
                flp.Controls.Add(sn4)
                Dim sn3 As New SelectNumber
                sn3.HeadText = "千"
                flp.Controls.Add(sn3)
                Dim sn As New SelectNumber
                sn.HeadText = "百"
                flp.Controls.Add(sn)
                Dim sn2 As New SelectNumber
                sn2.HeadText = "十"
                flp.Controls.Add(sn2)

            ElseIf s = "后二复式" Then
                Dim sn2 As New SelectNumber
                sn2.HeadText = "十"
                flp.Controls.Add(sn2)
                Dim sn3 As New SelectNumber
                sn3.HeadText = "个"
                flp.Controls.Add(sn3)
            ElseIf s = "五星定位" OrElse s = "五星复式" Then
                Dim sn4 As New SelectNumber
                sn4.HeadText = "万"
                flp.Controls.Add(sn4)
                Dim sn As New SelectNumber
                sn.HeadText = "千"
                flp.Controls.Add(sn)
                Dim sn2 As New SelectNumber
                sn2.HeadText = "百"
                flp.Controls.Add(sn2)
                Dim sn3 As New SelectNumber
                sn3.HeadText = "十"
                flp.Controls.Add(sn3)
                Dim sn5 As New SelectNumber
                sn5.HeadText = "个"
                flp.Controls.Add(sn5)
            ElseIf s = "前三复式" Then
                Dim sn4 As New SelectNumber
                sn4.HeadText = "万"
                flp.Controls.Add(sn4)
                Dim sn3 As New SelectNumber
                sn3.HeadText = "千"
                flp.Controls.Add(sn3)
                Dim sn As New SelectNumber
                sn.HeadText = "百"
                flp.Controls.Add(sn)
            ElseIf s = "前二复式" Then
                Dim sn4 As New SelectNumber
                sn4.HeadText = "万"
                flp.Controls.Add(sn4)
                Dim sn3 As New SelectNumber
                sn3.HeadText = "千"
                flp.Controls.Add(sn3)
            ElseIf s = "后一" Then
                Dim sn4 As New SelectNumber
                sn4.HeadText = "个"
                flp.Controls.Add(sn4)
            ElseIf s = "前一" Then
                Dim sn4 As New SelectNumber
                sn4.HeadText = "万"
                flp.Controls.Add(sn4)
            ElseIf s = "前三单式" OrElse s = "后三单式" OrElse "前二单式" = s OrElse "后二单式" = s OrElse s = "五星单式" Then
                ' Text-entry sub-types get one multiline box. AddDanshiText and btnAdd_Click find
                ' it by the name txtnumber, and TextChange recounts the entries on every edit.
                Dim txtnumber As New TextBox
                txtnumber.Name = "txtnumber"
                txtnumber.Multiline = True
                txtnumber.BorderStyle = BorderStyle.FixedSingle
                txtnumber.BackColor = Color.White
                txtnumber.ForeColor = Color.Red
                AddHandler txtnumber.TextChanged, AddressOf TextChange
                txtnumber.Size = New Size(670, 100)
                flp.Controls.Add(txtnumber)
            ElseIf s = "前三组三" OrElse s = "中三组三" OrElse s = "后三组三" OrElse s = "前三组六" OrElse s = "中三组六" OrElse s = "后三组六" Then

                ' Group plays use a single picker. NumberCheckedChange turns the number of digits
                ' picked on it into a bet count.
                Dim sn As New SelectNumber
                sn.HeadText = "号"
                flp.Controls.Add(sn)

            End If

            ' Every picker added above is wired to NumberCheckedChange. The text box is skipped by
            ' the type test because it already has TextChange.
            Dim obj As Object
            For Each obj In flp.Controls
                If TypeOf (obj) Is SelectNumber Then
                    AddHandler CType(obj, SelectNumber).CheckedChange, AddressOf NumberCheckedChange
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Fills the free-text box when the current sub-type has one. Controls("txtnumber") gives
    ''' Nothing for the picker sub-types, and any exception is swallowed. Setting Text raises
    ''' TextChange, which normalises the entries and updates the bet count.
    ''' </summary>
    Public Sub AddDanshiText(ByVal str As String)
        Try
            Dim tb As System.Windows.Forms.TextBox

            tb = CType(flp.Controls("txtnumber"), TextBox)
            If tb IsNot Nothing Then
                tb.Text = str
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Counts the ways to choose three distinct digits from l picked ones, C(l, 3), by walking
    ''' every a &lt; b &lt; c. For example, l = 4 gives 4 and l = 5 gives 10. Any l below 3 gives 0
    ''' because the outer loop never runs.
    ''' </summary>
    Private Function GetZ6Num(ByVal l As Integer) As Integer
        Dim total As Integer = 0
        For a As Integer = 0 To l - 3
            For b As Integer = a + 1 To l - 2
                For c As Integer = b + 1 To l - 1
                    total += 1
                Next
            Next

        Next
        Return total

    End Function

    ''' <summary>
    ''' Handles CheckedChange for every picker. The v argument is not read; counts come from the
    ''' length of each picker's GetCheckNumberStr.
    ''' </summary>
    Public Sub NumberCheckedChange(ByVal sender As Object, ByVal v() As Boolean)
        Dim s As String = tbContent.Tabs(tbContent.SelectTabIndex).Text
        ' Compound plays multiply the picked-digit counts of all pickers. Picks of 3, 2 and 4
        ' digits give 24 bets, and any empty position makes the product 0.
        If s = "后三复式" OrElse s = "后二复式" OrElse s = "前三复式" OrElse s = "前二复式" OrElse s = "前一" OrElse s = "后一" OrElse s = "前四复式" OrElse s = "后四复式" OrElse "五星复式" = s Then
            Dim n As Integer = 1
            Dim obj As Object
            For Each obj In flp.Controls
                If TypeOf (obj) Is SelectNumber Then
                    Dim sn As SelectNumber = CType(obj, SelectNumber)
                    n *= sn.GetCheckNumberStr.Length()
                End If
            Next

            ' The cost is the multiple times two coins per bet, so 24 bets at multiple 3 show 144.
            lbltip2.Text = String.Format("您选择了{0}注,共{1}金币", n, nudBei.Value * (n * 2))
            ' The Tag keeps the count for btnAdd_Click and nudBei_ValueChanged, and an empty
            ' selection disables adding.
            lbltip2.Tag = n
            If n > 0 Then
                btnAdd.Enabled = True
            Else
                btnAdd.Enabled = False
            End If
        ElseIf s = "五星定位" Then
            ' The position play counts only the picker that raised the event and clears every
            ' other picker, so picks live in one position at a time. Three digits there give 3
            ' bets.
            Dim total As Integer = 0
            Dim obj As Object
            For Each obj In flp.Controls
                If TypeOf (obj) Is SelectNumber Then
                    If obj Is sender Then
                        Dim sn As SelectNumber = CType(obj, SelectNumber)
                        total += sn.GetCheckNumberStr.Length()
                    Else
                        CType(obj, SelectNumber).clear()
                    End If
                End If
            Next
            lbltip2.Text = String.Format("您选择了{0}注,共{1}金币", total, nudBei.Value * (total * 2))
            lbltip2.Tag = total
            If total > 0 Then
                btnAdd.Enabled = True
            Else
                btnAdd.Enabled = False
            End If

        ElseIf s = "前三组三" OrElse s = "中三组三" OrElse s = "后三组三" Then
            Dim total As Integer = 0
            Dim obj As Object
            For Each obj In flp.Controls
                If TypeOf (obj) Is SelectNumber Then
                    If obj Is sender Then
                        Dim sn As SelectNumber = CType(obj, SelectNumber)
                        ' Group-three counts ordered pairs of distinct picked digits, n × (n − 1).
                        ' Three digits give 6 bets, and a single digit gives 0.
                        total += sn.GetCheckNumberStr.Length() * (sn.GetCheckNumberStr.Length - 1)
                    Else
                        CType(obj, SelectNumber).clear()
                    End If
                End If
            Next
            lbltip2.Text = String.Format("您选择了{0}注,共{1}金币", total, nudBei.Value * (total * 2))
            lbltip2.Tag = total
            If total > 0 Then
                btnAdd.Enabled = True
            Else
                btnAdd.Enabled = False
            End If

        ElseIf s = "前三组六" OrElse s = "中三组六" OrElse s = "后三组六" Then
            Dim total As Integer = 0
            Dim obj As Object
            For Each obj In flp.Controls
                If TypeOf (obj) Is SelectNumber Then
                    If obj Is sender Then
                        Dim sn As SelectNumber = CType(obj, SelectNumber)
                        ' Group-six counts unordered triples through GetZ6Num, so 5 digits give 10
                        ' bets.
                        total += GetZ6Num(sn.GetCheckNumberStr.Length())
                    Else
                        CType(obj, SelectNumber).clear()
                    End If
                End If
            Next
            lbltip2.Text = String.Format("您选择了{0}注,共{1}金币", total, nudBei.Value * (total * 2))
            lbltip2.Tag = total
            If total > 0 Then
                btnAdd.Enabled = True
            Else
                btnAdd.Enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Turns commas, line breaks and tabs into single spaces and counts one bet per entry. For
    ''' example, "123,456\r\n789" becomes "123 456 789", which is 3 bets. A separator typed after
    ''' the last entry stays as one space, so the next entry can be typed after it.
    ''' </summary>
    Public Sub TextChange(ByVal sender As Object, ByVal e As EventArgs)
        Dim tb As TextBox = CType(sender, TextBox)

        Dim str As String = tb.Text
        ' Blank text exits before the label is touched, so a box emptied after adding a bet keeps
        ' whatever label the adding code set.
        If str.Trim = "" Then Exit Sub
        str = str.Replace(",", " ")
        str = str.Replace(vbCrLf, " ")
        str = str.Replace(vbCr, " ")
        str = str.Replace(vbLf, " ")
        str = str.Replace(vbTab, " ")
        ' Each pass shortens runs of spaces. Three spaces become two, then one, and the loop stops
        ' when a pass changes nothing.
        Do
            Dim tempstr As String = str.Replace("  ", " ")
            If tempstr = str Then Exit Do
            str = tempstr
        Loop
        str = str.TrimStart()

        ' The split uses a trimmed copy, so a trailing separator does not count as an entry.
        Dim s() As String = Split(str.Trim, " ")
        ' Writing Text re-enters this handler. The normalised string is stable under these
        ' replacements, so the second pass yields the same text. The caret goes back to the end.
        If tb.Text <> str Then
            tb.Text = str
            tb.SelectionStart = str.Length
        End If
        ' Shows the entry count with no coin cost and enables adding. The count is kept in the Tag
        ' for btnAdd_Click.
        If s IsNot Nothing AndAlso s.Length > 0 Then
            lbltip2.Text = "您选择了" & s.Length & "注"
            lbltip2.Tag = s.Length
            btnAdd.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Splits on single spaces, so the text is expected to be normalised already by TextChange. A
    ''' double space would give an empty entry, which fails the numeric check.
    ''' </summary>
    Public Function CheckYanzheng(ByVal s As String, Optional ByVal nm As String = Nothing) As Object
        Return CheckYanzheng(Split(s, " "), nm)
    End Function

    ''' <summary>
    ''' Returns a Boolean as Object. A sub-type name containing 三 needs 3-digit entries, one
    ''' containing 二 needs 2, and any other name defaults to 3. The name is nm, or the selected
    ''' sub-type when nm is Nothing. The first failing entry shows a message and stops the check.
    ''' </summary>
    Public Function CheckYanzheng(ByVal ss() As String, Optional ByVal nm As String = Nothing) As Object
        Dim len = 3
        If nm Is Nothing Then nm = tbContent.Tabs(tbContent.SelectTabIndex).Text
        If nm.IndexOf("三") > -1 Then
            len = 3
        ElseIf nm.IndexOf("二") > -1 Then
            len = 2
        End If
        For Each s As String In ss
            If Not IsNumeric(s) Then
                MessageBox.Show("您的输入不是纯数字", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
            If s.Length <> len Then
                MessageBox.Show("投注号码长度不符", "提示", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Adds a bet from a sub-type name and one digit string without using the on-screen inputs.
    ''' Enum.Parse throws ArgumentException for a name that is not a BettingType member after the CQ
    ''' prefix, and that exception is not caught here.
    ''' </summary>
    Public Sub AddContent(ByVal nm As String, ByVal content As String)
        Dim ni As New NumberInfo()
        ni.Name = nm
        Select Case CType([Enum].Parse(GetType(BettingType), ("CQ" & ni.Name)), BettingType)
            Case BettingType.CQ前一
                ' IsNumeric rejects empty content, so a blank entry shows a message and adds
                ' nothing.
                If Not IsNumeric(content) Then
                    MessageBox.Show("输入的内容有非数字,添加未成功", "提示", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Exit Sub
                End If
                ' Number always has five bar-separated slots, from the highest position to the
                ' lowest, the same layout MakeFormatNumber gives in btnAdd_Click. Here "37"
                ' becomes "37||||" with 2 bets.
                ni.Number = content & "||||"
                ni.Total = content.Length
                ni.Bei = Convert.ToInt32(nudBei.Value)

            Case BettingType.CQ后一

                If Not IsNumeric(content) Then
                    MessageBox.Show("输入的内容有非数字,添加未成功", "提示", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Exit Sub
                End If
                ni.Number = "||||" & content
                ni.Total = content.Length
                ni.Bei = Convert.ToInt32(nudBei.Value)

            Case BettingType.CQ后二复式
                If Not IsNumeric(content) Then
                    MessageBox.Show("输入的内容有非数字,添加未成功", "提示", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Exit Sub
                End If
                ' The same digits fill both positions, so "123" becomes "|||123|123" with 3 × 3 =
                ' 9 bets.
                ni.Number = "|||" & content & "|" & content
                ni.Total = content.Length() * content.Length()
                ni.Bei = Convert.ToInt32(nudBei.Value)
            Case BettingType.CQ前二复式
                If Not IsNumeric(content) Then
                    MessageBox.Show("输入的内容有非数字,添加未成功", "提示", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Exit Sub
                End If
                ni.Number = content & "|" & content & "|||"
                ni.Total = content.Length() * content.Length()
                ni.Bei = Convert.ToInt32(nudBei.Value)
            Case BettingType.CQ后三复式

                If Not IsNumeric(content) Then
                    MessageBox.Show("输入的内容有非数字,添加未成功", "提示", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Exit Sub
                End If

                ' All three positions share the digits, so "12" gives "||12|12|12" with 8 bets.
                ni.Number = "||" & content & "|" & content & "|" & content
                ni.Total = content.Length() * content.Length() * content.Length()
                ni.Bei = Convert.ToInt32(nudBei.Value)
            Case BettingType.CQ前三复式

                If Not IsNumeric(content) Then
                    MessageBox.Show("输入的内容有非数字,添加未成功", "提示", MessageBoxButtons.OK, MessageBoxIcon.Hand)
                    Exit Sub
                End If

                ni.Number = content & "|" & content & "|" & content & "||"
                ni.Total = content.Length() * content.Length() * content.Length()
                ni.Bei = Convert.ToInt32(nudBei.Value)
            Case BettingType.CQ后三单式, BettingType.CQ前三单式, BettingType.CQ后二单式, BettingType.CQ前二单式
                ' Validates against nm rather than the selected tab. The bet count is the number
                ' of space-separated entries.
                If CheckYanzheng(content, nm) = False Then Exit Sub
                ni.Number = content
                ni.Total = Split(content, " ").Length
                ni.Bei = Convert.ToInt32(nudBei.Value)

            Case Else
                ' The group, four-star and five-star plays are added through the pickers only.
                Exit Sub
        End Select
        ' The cells hold display text with unit suffixes. The NumberInfo in Tag is what CaleTotal,
        ' GetContent and dgv_SelectionChanged read back.
        Dim index As Integer = dgv.Rows.Add()
        Dim row As DataGridViewRow = dgv.Rows(index)
        row.Cells(0).Value = ni.Name
        row.Cells(1).Value = ni.Number
        row.Cells(2).Value = ni.Total & "注"
        row.Cells(3).Value = ni.Bei & "倍"
        row.Cells(4).Value = ni.Price & "金币"
        row.Tag = ni


        ' Resets every picker and box so the next bet starts from empty inputs.
        Dim obj As Object
        For Each obj In flp.Controls
            If TypeOf (obj) Is SelectNumber Then
                CType(obj, SelectNumber).ResetValue()
            ElseIf TypeOf (obj) Is TextBox Then
                CType(obj, TextBox).Text = ""
            End If
        Next

        ' The Tag becomes 0 here but Nothing in btnAdd_Click, and nudBei_ValueChanged treats both
        ' as zero.
        lbltip2.Tag = 0
        lbltip2.Text = ""
        btnAdd.Enabled = False
        CaleTotal()
    End Sub

    ''' <summary>
    ''' Builds a bet from the visible inputs of the selected sub-type. The bet count comes from
    ''' lbltip2.Tag, which NumberCheckedChange or TextChange set.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim num As New NumberInfo()
        ' Five slots, indexes 0 to 4. Any slot no picker fills stays Nothing.
        Dim strNumber(4) As String
        num.Name = tbContent.Tabs(tbContent.SelectTabIndex).Text
        Dim o As Object
        Select Case CType([Enum].Parse(GetType(BettingType), ("CQ" & num.Name)), BettingType)
            Case BettingType.CQ五星复式, _
                BettingType.CQ五星定位, BettingType.CQ后三复式, BettingType.CQ后二复式, BettingType.CQ前二复式, BettingType.CQ前三复式, _
                BettingType.CQ前一, BettingType.CQ后一, BettingType.CQ前四复式, BettingType.CQ后四复式
                Dim total As Integer = 1
                For Each o In flp.Controls
                    If TypeOf (o) Is SelectNumber Then
                        Dim sn As SelectNumber = CType(o, SelectNumber)
                        ' Each picker's Index chooses its slot, so positions without a picker stay
                        ' empty between the bars.
                        strNumber(sn.Index) = sn.GetCheckNumberStr
                        total *= strNumber(sn.Index).Length()
                    End If
                Next
                ' If the pickers fill slots 3 and 4 with "12" and "5", the result is "|||12|5".
                num.Number = MakeFormatNumber(strNumber)
                num.Total = lbltip2.Tag
                num.Bei = Convert.ToInt32(nudBei.Value)
            Case BettingType.CQ前三组三, BettingType.CQ中三组三, BettingType.CQ后三组三

                Dim total As Integer = 0
                For Each o In flp.Controls
                    If TypeOf (o) Is SelectNumber Then
                        Dim sn As SelectNumber = CType(o, SelectNumber)
                        strNumber(sn.Index) = sn.GetCheckNumberStr
                        total += sn.GetCheckNumberStr.Length() * (sn.GetCheckNumberStr.Length() - 1)
                    End If
                Next

                ' Group plays store only slot 0's digits, with no bar layout.
                num.Number = strNumber(0)
                num.Total = lbltip2.Tag
                num.Bei = Convert.ToInt32(nudBei.Value)
            Case BettingType.CQ前三组六, BettingType.CQ中三组六, BettingType.CQ后三组六
                Dim total As Integer = 0
                For Each o In flp.Controls
                    If TypeOf (o) Is SelectNumber Then
                        Dim sn As SelectNumber = CType(o, SelectNumber)
                        strNumber(sn.Index) = sn.GetCheckNumberStr
                        total += GetZ6Num(sn.GetCheckNumberStr.Length())
                    End If
                Next

                num.Number = strNumber(0)
                num.Total = lbltip2.Tag
                num.Bei = Convert.ToInt32(nudBei.Value)
            Case BettingType.CQ后三单式, BettingType.CQ前三单式, BettingType.CQ后二单式, BettingType.CQ前二单式
                Dim tb As System.Windows.Forms.TextBox
                tb = CType(flp.Controls("txtnumber"), TextBox)
                If tb IsNot Nothing Then
                    ' Validates against the selected sub-type. A failure returns before any row is
                    ' added and leaves the inputs as they are.
                    If CheckYanzheng(tb.Text.Trim) = False Then Exit Sub
                    num.Number = tb.Text.Trim
                    num.Total = lbltip2.Tag
                    num.Bei = Convert.ToInt32(nudBei.Value)

                Else
                    Exit Sub
                End If
        End Select

        ' Uses the same row layout as AddContent, with the NumberInfo kept in Tag.
        Dim index As Integer = dgv.Rows.Add()
        Dim row As DataGridViewRow = dgv.Rows(index)
        row.Cells(0).Value = num.Name
        row.Cells(1).Value = num.Number
        row.Cells(2).Value = num.Total & "注"
        row.Cells(3).Value = num.Bei & "倍"
        row.Cells(4).Value = num.Price & "金币"

        row.Tag = num

        Dim obj As Object
        For Each obj In flp.Controls
            If TypeOf (obj) Is SelectNumber Then
                Dim sn As SelectNumber = CType(obj, SelectNumber)
                sn.ResetValue()
            ElseIf TypeOf (obj) Is TextBox Then
                CType(obj, TextBox).Text = ""
            End If
        Next
        ' Clearing the Tag makes nudBei_ValueChanged show zero until a new selection is counted.
        lbltip2.Tag = Nothing
        lbltip2.Text = String.Format("您选择了{0}注,共{1}金币", 0, 0)
        btnAdd.Enabled = False
        CaleTotal()
    End Sub

    ''' <summary>
    ''' Joins the entries with "|" and adds no trailing bar. For example, {"12","3","","",""} gives
    ''' "12|3|||", and a Nothing entry appends nothing, just like an empty one.
    ''' </summary>
    Public Function MakeFormatNumber(ByVal v() As String) As String
        Dim sb As New System.Text.StringBuilder
        For i As Integer = 0 To v.Length - 1
            sb.Append(v(i))
            If i < v.Length() - 1 Then sb.Append("|")
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Sums Price and Total over the NumberInfo in every row's Tag. Any exception during the sum
    ''' skips both label updates, so they keep their earlier text.
    ''' </summary>
    Sub CaleTotal()
        Dim totalpoint As Integer = 0
        Dim totalcount As Integer = 0

        Try
            For Each row As DataGridViewRow In dgv.Rows
                Dim ni As NumberInfo = row.Tag
                totalpoint += ni.Price
                totalcount += ni.Total
            Next
            lbltotalNum.Text = "投注数:" & totalcount & "注"
            lbltotalPoints.Text = "合计:" & totalpoint & "金币"
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the cost of the pending selection only, from the count in lbltip2.Tag, with
    ''' Nothing counting as 0. Rows already in the grid keep their own multiple. A count of 6 at
    ''' multiple 3 shows 36.
    ''' </summary>
    Private Sub nudBei_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudBei.ValueChanged
        Dim n As Integer = 0
        If lbltip2.Tag IsNot Nothing Then
            n = lbltip2.Tag
        End If
        lbltip2.Text = String.Format("您选择了{0}注,共{1}金币", n, nudBei.Value * (n * 2))
    End Sub


    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDel.Click

        ' Only the first selected row is removed, even when several rows are selected.
        If dgv.SelectedRows.Count > 0 Then
            dgv.Rows.RemoveAt(dgv.SelectedRows(0).Index)
        End If

        CaleTotal()
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        dgv.Rows.Clear()
        CaleTotal()
    End Sub

    ''' <summary>
    ''' Has the same effect as btnClear_Click and can be called from outside the control.
    ''' </summary>
    Public Sub ClearContent()
        dgv.Rows.Clear()
        CaleTotal()
    End Sub

    ''' <summary>
    ''' Builds bets from the grid's cell text rather than from the row tags. Val reads the leading
    ''' digits of a cell such as "3注", giving 3. Every bet takes its multiple from nudBei, not from
    ''' its row.
    ''' </summary>
    Private Sub btnSelectNum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sl As New List(Of CurrBettingInfo)
        Dim row As DataGridViewRow
        For Each row In dgv.Rows
            Dim bet As New CurrBettingInfo()
            bet.btp = CType([Enum].Parse(GetType(BettingType), (row.Cells(0).Value)), BettingType)
            bet.Content = row.Cells(1).Value
            bet.num = Val(row.Cells(2).Value)
            bet.points = Val(row.Cells(3).Value)
            bet.bei = Convert.ToInt32(nudBei.Value)
            If bet.points > 0 Then sl.Add(bet)
        Next

        If sl.Count > 0 Then
            RaiseEvent BettingClick(Me, sl.ToArray)
        End If

    End Sub

    ''' <summary>
    ''' Calls nudBei_ValueChanged first to refresh the pending label, then converts each row's
    ''' NumberInfo, adding the CQ prefix before Enum.Parse. Rows whose price is not above zero are
    ''' left out. An exception stops the loop, and the bets gathered so far are returned.
    ''' </summary>
    Public Function GetContent() As CurrBettingInfo()
        nudBei_ValueChanged(Nothing, Nothing)
        Dim ns As List(Of CurrBettingInfo) = New List(Of CurrBettingInfo)
        Try
            For Each row As DataGridViewRow In dgv.Rows
                Dim bet As New CurrBettingInfo()
                Dim nf As NumberInfo
                nf = row.Tag
                bet.btp = CType([Enum].Parse(GetType(BettingType), "CQ" & nf.Name), BettingType)
                bet.Content = nf.Number
                bet.num = nf.Total
                bet.points = nf.Price
                bet.bei = nf.Bei
                If bet.points > 0 Then ns.Add(bet)
            Next
        Catch ex As Exception

        End Try
        Return ns.ToArray
    End Function

    ''' <summary>
    ''' Selecting a row copies its multiple into nudBei, which raises nudBei_ValueChanged and sets
    ''' the multiple for the next bet. Failures, such as a value outside nudBei's range, are
    ''' swallowed.
    ''' </summary>
    Private Sub dgv_SelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dgv.SelectionChanged
        Try
            If dgv.SelectedRows.Count > 0 Then
                Dim row As DataGridViewRow = dgv.SelectedRows(0)
                Dim ni As NumberInfo = CType(row.Tag, NumberInfo)
                nudBei.Value = ni.Bei
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Selects the first group tab at load. The sub-type list and the inputs are built only by the
    ''' two SelectedIndexChanged handlers above.
    ''' </summary>
    Private Sub MoNi_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        tbType.SelectTabIndex = 0
    End Sub
End Class
