Imports System.ComponentModel
Imports System.Drawing.Design
Imports Core.QFListView

Public Class QFListTests
    ''' <summary>
    ''' The list is 300 × 150 with three columns, the third of link type, and four rows 项目0 to 项目3
    ''' whose second cell holds the row index and third holds 查看.
    ''' </summary>
    Private Shared Function List(ByVal checkBoxes As Boolean) As QFList
        Dim l As New QFList With {.Size = New Size(300, 150), .CheckBoxes = checkBoxes}
        l.Columns.Add(New QFListColumn With {.Text = "名称"})
        l.Columns.Add(New QFListColumn With {.Text = "数量"})
        l.Columns.Add(New QFListColumn With {.Text = "操作", .ColumnTP = QFListColumn.ColumnType.Link})
        For i As Integer = 0 To 3
            Dim it As New QFListItem("项目" & i)
            it.SubItems.Add(CStr(i))
            it.SubItems.Add("查看")
            l.Items.Add(it)
        Next
        Return l
    End Function

    Private Shared Function Centre(ByVal r As Rectangle) As Point
        Return New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Function

    <Fact>
    Public Sub AddedItemTakesTheListColours()
        Dim l As New QFList With {.ForeColor = Color.Red, .BackColor = Color.Yellow}
        Dim it As New QFListItem("x")
        l.Items.Add(it)
        ' An added item takes the list's ForeColor and BackColor.
        Assert.Equal(Color.Red, it.ForeColor)
        Assert.Equal(Color.Yellow, it.BackColor)
    End Sub

    <Fact>
    Public Sub CheckBoxClickTogglesAndRaisesItemChecked()
        Dim l As QFList = List(True)
        Dim raised As New List(Of QFListItemCheckedEventArgs)
        AddHandler l.ItemChecked, Sub(s, e) raised.Add(e)
        ' x = 10 falls in the checkbox area, and y is 1.5 rows below the header, the middle of row
        ' 1.
        Click(l, 10, l.HeaderHeight + l.RowHeight + l.RowHeight \ 2)
        Assert.True(l.Items.Item(1).Checked)
        Assert.Same(l.Items.Item(1), raised.Single().Item)
        Assert.Equal(1, raised(0).index)
        ' Checking the box must not select the row.
        Assert.False(l.Items.Item(1).Selected)
    End Sub

    <Fact>
    Public Sub LinkCellClickRaisesLinkClicked()
        Dim l As QFList = List(False)
        Dim raised As New List(Of QFListLinkClickedEventArgs)
        AddHandler l.LinkClicked, Sub(s, e) raised.Add(e)
        ' Bound is the cell's rectangle in list coordinates, so its centre hits row 2's link cell.
        Dim p As Point = Centre(l.Items.Item(2).SubItems(2).Bound)
        Click(l, p.X, p.Y)
        Assert.Equal(2, raised.Single().ColIndex)
        Assert.Equal(2, raised(0).RowIndex)
        Assert.Same(l.Items.Item(2).SubItems(2), raised(0).Item)
        Assert.True(l.Items.Item(2).Selected)

        ' A click on a non-link cell selects its row, moves the selection off row 2 and raises no
        ' further LinkClicked.
        p = Centre(l.Items.Item(3).SubItems(1).Bound)
        Click(l, p.X, p.Y)
        Assert.Single(raised)
        Assert.True(l.Items.Item(3).Selected)
        Assert.False(l.Items.Item(2).Selected)
    End Sub

    <Fact>
    Public Sub HandledItemPaintDrawsItsOwnCell()
        Dim l As QFList = List(False)
        ' Setting Handle tells the list that the handler painted this one cell, row 2 and column
        ' 1, itself.
        AddHandler l.ItemPaint, Sub(s, e)
                                    If e.ColIndex = 1 AndAlso e.RowIndex = 2 Then
                                        e.Graphics.FillRectangle(Brushes.Lime, e.Item.Bound)
                                        e.Handle = True
                                    End If
                                End Sub
        Using bmp As Bitmap = Render(l)
            Dim p As Point = Centre(l.Items.Item(2).SubItems(1).Bound)
            Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(p.X, p.Y).ToArgb())
            p = Centre(l.Items.Item(1).SubItems(1).Bound)
            ' The same cell in row 1 is painted normally.
            Assert.NotEqual(Color.Lime.ToArgb(), bmp.GetPixel(p.X, p.Y).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub SubItemAddedBeforeItsItemIsDrawnInTheListForeColor()
        Dim l As New QFList With {.Size = New Size(200, 60), .ForeColor = Color.Red, .Font = New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)}
        l.Columns.Add(New QFListColumn With {.Text = "名称"})
        l.Columns.Add(New QFListColumn With {.Text = "数量"})
        Dim it As New QFListItem("x")
        ' The sub item is added before its item joins the list and must still be drawn in the
        ' list's ForeColor.
        it.SubItems.Add("888")
        l.Items.Add(it)
        Using bmp As Bitmap = Render(l)
            Dim r As Rectangle = it.SubItems(1).Bound
            Dim red As Integer = 0
            ' Exactly red pixels inside the cell are counted.
            For x As Integer = r.Left To r.Right - 1
                For y As Integer = r.Top To r.Bottom - 1
                    If bmp.GetPixel(x, y).ToArgb() = Color.Red.ToArgb() Then red += 1
                Next
            Next
            Assert.True(red > 0)
        End Using
    End Sub

    <Fact>
    Public Sub HiddenColumnGivesItsWidthToTheOthers()
        Dim l As QFList = List(False)
        Using Host(l)
            ' Three visible columns share 300 px at 100 px each.
            Assert.Equal(100, l.Items.Item(0).SubItems(1).Bound.Width)
            ' Hiding column 0 empties its bound and splits the 300 px between the other two, 150
            ' each, with the first starting at x = 0.
            l.Columns(0).IsVisible = False
            l.Refresh()
            Assert.True(l.Items.Item(0).SubItems(0).Bound.IsEmpty)
            Assert.Equal(150, l.Items.Item(0).SubItems(1).Bound.Width)
            Assert.Equal(0, l.Items.Item(0).SubItems(1).Bound.X)
        End Using
    End Sub

    <Fact>
    Public Sub SubItemsEditorAddsASubItem()
        Dim it As New QFListItem("行")
        it.SubItems.Add("7")
        Dim subItems As PropertyDescriptor = TypeDescriptor.GetProperties(it)("SubItems")
        ' The editor comes from the property's UITypeEditor attribute, and EditorService's
        ' ShowDialog presses Add and then OK, so one sub item is appended.
        Dim editor As UITypeEditor = CType(subItems.GetEditor(GetType(UITypeEditor)), UITypeEditor)
        Dim service As New EditorService With {.Instance = it, .PropertyDescriptor = subItems}
        editor.EditValue(service, service, it.SubItems)
        Assert.Equal(3, it.SubItems.Count)
        ' Index 0 holds the item itself, so "7" is at index 1 and the new sub item at index 2.
        Assert.Same(it, it.SubItems(0))
        Assert.Equal("7", it.SubItems(1).Text)
        ' The new entry must be exactly SubItem, not a derived type.
        Assert.Equal(GetType(SubItem), it.SubItems(2).GetType())
    End Sub
End Class
