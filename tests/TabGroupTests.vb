Imports System.ComponentModel
Imports System.Drawing.Design
Imports Core

Public Class TabGroupTests
    ''' <summary>
    ''' Builds a TabGroup with one GroupPage per text, added in argument order, so that page indices
    ''' match argument positions.
    ''' </summary>
    Private Shared Function Group(ByVal ParamArray texts() As String) As TabGroup
        Dim tg As New TabGroup
        For Each t As String In texts
            tg.Pages.Add(New GroupPage With {.Text = t})
        Next
        Return tg
    End Function

    <Fact>
    Public Sub HeaderClickSelectsAroundAHiddenPage()
        Dim tg As TabGroup = Group("A", "B", "C")
        ' Hiding B leaves A and C as the only shown headers, and the test expects a click at x 150
        ' to select C at index 2.
        tg.Pages(1).IsVisible = False
        Dim raised As GroupPageSelectedIndexChangeEventArgs = Nothing
        AddHandler tg.SelectedIndexChanged, Sub(s, e) raised = e
        Click(tg, 150, 10)
        Assert.Equal(2, tg.SelectedIndex)
        Assert.Equal(2, raised.Index)
        Assert.Same(tg.Pages(2), raised.GP)
        ' After the click, only the selected page among the tab pages is visible.
        Assert.Equal({False, False, True}, tg.GetTabPages().Select(Function(p) p.Visible))
    End Sub

    <Fact>
    Public Sub CloseBoxRaisesButtonClickOnly()
        Dim tg As TabGroup = Group("A", "B")
        tg.TitleHaveCloseBtn = True
        ' The close box spans x 78 to 94 and y 7 to 23. Adding 85 to the 100 offset puts the first
        ' click inside the box, and adding 20 puts the second click outside it.
        tg.TitleCloseBtnRect = New Rectangle(78, 7, 16, 16)
        Dim buttons As New List(Of Integer), items As New List(Of Integer)
        AddHandler tg.ButtonClick, Sub(s, i) buttons.Add(i)
        AddHandler tg.ItemClick, Sub(s, i) items.Add(i)
        Using Host(tg)
            Click(tg, 100 + 85, 15)
            Assert.Equal({1}, buttons)
            Assert.Empty(items)
            Click(tg, 100 + 20, 15)
            Assert.Equal({1}, items)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveAtSelectsThePageBefore()
        Dim tg As TabGroup = Group("A", "B", "C", "D")
        tg.SelectedIndex = 3
        ' D at index 3 is selected, and C at index 2 is removed, so the selection moves to B at
        ' index 1. It does not follow D to index 2.
        tg.Pages.RemoveAt(2)
        Assert.Equal(1, tg.SelectedIndex)
        Assert.Equal("B", tg.SelectGroup.Text)
        ' Removing A shifts B down to index 0, and B stays selected.
        tg.Pages.RemoveAt(0)
        Assert.Equal(0, tg.SelectedIndex)
        Assert.Equal("B", tg.SelectGroup.Text)
    End Sub

    <Fact>
    Public Sub InsertedPageFillsTheGroupAndStaysHidden()
        Dim tg As TabGroup = Group("A", "B")
        Dim page As New GroupPage With {.Text = "新"}
        ' The inserted page is docked to Fill and stays hidden, because A remains the selected
        ' page.
        tg.Pages.Insert(1, page)
        Assert.Equal({"A", "新", "B"}, tg.GetTabPages().Select(Function(p) p.Text))
        Assert.Equal(DockStyle.Fill, page.Dock)
        Assert.Equal({True, False, False}, tg.GetTabPages().Select(Function(p) p.Visible))
    End Sub

    <Fact>
    Public Sub PagesEditorAddsAGroupPage()
        Dim tg As TabGroup = Group("A")
        ' The editor comes from the Pages property descriptor.
        Dim pages As PropertyDescriptor = TypeDescriptor.GetProperties(tg)("Pages")
        Dim editor As UITypeEditor = CType(pages.GetEditor(GetType(UITypeEditor)), UITypeEditor)
        Dim service As New EditorService With {.Instance = tg, .PropertyDescriptor = pages}
        ' The service object is passed both as the context and as the provider.
        editor.EditValue(service, service, tg.Pages)
        Assert.Equal(2, tg.Pages.Count)
        Assert.IsType(Of GroupPage)(tg.Pages(1))
    End Sub

    <Fact>
    Public Sub SettingAPageReplacesItInPlace()
        Dim tg As TabGroup = Group("A", "B", "C")
        tg.SelectedIndex = 1
        Dim b As GroupPage = tg.Pages(1)
        Dim changed As GroupPage = Nothing
        AddHandler tg.ControlChanged, Sub(g) changed = g
        Dim page As New GroupPage With {.Text = "新"}
        ' Index 1 is selected, so the replacement detaches B, becomes visible and selected in its
        ' place, and raises ControlChanged with the new page.
        tg.Pages(1) = page
        Assert.Equal({"A", "新", "C"}, tg.GetTabPages().Select(Function(p) p.Text))
        Assert.Same(page, tg.Pages(1))
        Assert.Null(b.Parent)
        Assert.Equal({False, True, False}, tg.GetTabPages().Select(Function(p) p.Visible))
        Assert.Same(page, tg.SelectGroup)
        Assert.Same(page, changed)
    End Sub
End Class
