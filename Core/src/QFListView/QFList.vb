Namespace QFListView
''' <summary>
''' A list view drawn by itself: a header row of Columns, then one row of RowHeight per item in
''' Items. Sub-item i of an item belongs to column i.
''' </summary>
Public Class QFList
    Inherits Control

    Public Event ItemPaint(ByVal sender As Object, ByVal e As QFListItemPaintEventArgs)
    Public Event ItemChecked(ByVal sender As Object, ByVal e As QFListItemCheckedEventArgs)
    Public Event LinkClicked(ByVal sender As Object, ByVal e As QFListLinkClickedEventArgs)

    Private _columns As New QFListColumnCollect
    Private _items As ListCollect
    Private tip As New ToolTip
    Private hoverItem As QFListItem

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
        ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        _items = New ListCollect(Me)
        AddHandler _columns.CollectChanged, AddressOf CollectChanged
        AddHandler _items.CollectChanged, AddressOf CollectChanged
    End Sub

    Public ReadOnly Property Columns As QFListColumnCollect
        Get
            Return _columns
        End Get
    End Property

    Public ReadOnly Property Items As ListCollect
        Get
            Return _items
        End Get
    End Property

    Public Property HeaderHeight As Integer = 26
    Public Property RowHeight As Integer = 24
    ''' <summary>
    ''' Shows a check box at the left of each row, in a margin before the first column.
    ''' </summary>
    Public Property CheckBoxes As Boolean
    ''' <summary>
    ''' Source of the images named by SubItem.ImageIndex, ImageKey, HovorImagekey and SelectImageKey.
    ''' </summary>
    Public Property ImageList As ImageList

    Private Sub CollectChanged()
        LayoutList()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Sets each column's Rect, each item's Rect and CheckRect and each sub-item's Bound. Visible
    ''' columns share the width by FillWeight, none narrower than its Width.
    ''' </summary>
    Private Sub LayoutList()
        Dim left As Integer = If(CheckBoxes, 20, 0)
        Dim weight As Integer = 0
        For Each c As QFListColumn In Columns
            If c.IsVisible Then weight += c.FillWeight
        Next
        Dim x As Integer = left
        For Each c As QFListColumn In Columns
            If c.IsVisible AndAlso weight > 0 Then
                Dim w As Integer = Math.Max(c.Width, (ClientSize.Width - left) * c.FillWeight \ weight)
                c.Rect = New Rectangle(x, 0, w, HeaderHeight)
                x += w
            Else
                c.Rect = Rectangle.Empty
            End If
        Next
        For r As Integer = 0 To Items.Count - 1
            Dim it As QFListItem = Items.Item(r)
            it.Rect = New Rectangle(0, HeaderHeight + r * RowHeight, ClientSize.Width, RowHeight)
            it.CheckRect = If(CheckBoxes, New Rectangle(4, it.Rect.Y + (RowHeight - 13) \ 2, 13, 13), Rectangle.Empty)
            For i As Integer = 0 To it.SubItems.Count - 1
                Dim b As Rectangle = If(i < Columns.Count, Columns(i).Rect, Rectangle.Empty)
                it.SubItems(i).Bound = If(b.IsEmpty, Rectangle.Empty, New Rectangle(b.X, it.Rect.Y, b.Width, RowHeight))
            Next
        Next
    End Sub

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        LayoutList()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        LayoutList()
        Dim g As Graphics = e.Graphics
        For Each c As QFListColumn In Columns
            If Not c.Rect.IsEmpty Then
                If c.BackImg IsNot Nothing Then
                    g.DrawImage(c.BackImg, c.Rect, New Rectangle(Point.Empty, c.BackImg.Size), GraphicsUnit.Pixel)
                Else
                    Using b As New SolidBrush(c.Backcolor)
                        g.FillRectangle(b, c.Rect)
                    End Using
                End If
                DrawText(g, c.Text, If(c.Font, Font), c.ForeColor, c.Rect, c.TextAlign)
            End If
        Next
        For r As Integer = 0 To Items.Count - 1
            Dim it As QFListItem = Items.Item(r)
            For i As Integer = 0 To it.SubItems.Count - 1
                Dim si As SubItem = it.SubItems(i)
                If Not si.Bound.IsEmpty Then
                    Dim pe As New QFListItemPaintEventArgs(si, g, i, r)
                    RaiseEvent ItemPaint(Me, pe)
                    If Not pe.Handle Then DrawCell(g, it, si, Columns(i))
                End If
            Next
            If CheckBoxes Then
                ControlPaint.DrawCheckBox(g, it.CheckRect, If(it.Checked, ButtonState.Checked Or ButtonState.Flat, ButtonState.Flat))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Back colour (the selected row marked), the state's image, then the text; a Link column's
    ''' text is drawn as a link.
    ''' </summary>
    Private Sub DrawCell(ByVal g As Graphics, ByVal it As QFListItem, ByVal si As SubItem, ByVal c As QFListColumn)
        Dim bound As Rectangle = si.Bound
        Using b As New SolidBrush(si.BackColor)
            g.FillRectangle(b, bound)
        End Using
        If it.Selected Then
            Using b As New SolidBrush(Color.FromArgb(80, SystemColors.Highlight))
                g.FillRectangle(b, bound)
            End Using
        End If
        Dim img As Image = Nothing
        If ImageList IsNot Nothing Then
            Dim key As String = si.ImageKey
            If it.Statu = ItemStatu.Selected AndAlso Not String.IsNullOrEmpty(si.SelectImageKey) Then
                key = si.SelectImageKey
            ElseIf it.Statu = ItemStatu.Hover AndAlso Not String.IsNullOrEmpty(si.HovorImagekey) Then
                key = si.HovorImagekey
            End If
            If Not String.IsNullOrEmpty(key) AndAlso ImageList.Images.ContainsKey(key) Then
                img = ImageList.Images(key)
            ElseIf si.ImageIndex > -1 AndAlso si.ImageIndex < ImageList.Images.Count Then
                img = ImageList.Images(si.ImageIndex)
            End If
        End If
        If img IsNot Nothing Then
            g.DrawImage(img, bound.X + 2, bound.Y + (bound.Height - img.Height) \ 2, img.Width, img.Height)
            bound = New Rectangle(bound.X + img.Width + 4, bound.Y, bound.Width - img.Width - 4, bound.Height)
        End If
        Dim ft As Font = If(si.Font, Font)
        Dim fc As Color = If(si.ForeColor.IsEmpty, ForeColor, si.ForeColor)
        If c.ColumnTP = QFListColumn.ColumnType.Link Then
            ft = New Font(ft, FontStyle.Underline)
            fc = Color.Blue
        End If
        DrawText(g, si.Text, ft, fc, bound, If(si.TextAlign = -1, c.TextAlign, si.TextAlign))
    End Sub

    Private Sub DrawText(ByVal g As Graphics, ByVal txt As String, ByVal ft As Font, ByVal fc As Color, ByVal r As Rectangle, ByVal align As StringAlignment)
        Using sf As New StringFormat(StringFormatFlags.NoWrap), b As New SolidBrush(fc)
            sf.Alignment = align
            sf.LineAlignment = StringAlignment.Center
            sf.Trimming = StringTrimming.EllipsisCharacter
            g.DrawString(txt, ft, b, r, sf)
        End Using
    End Sub

    Private Function GetItemIndex(ByVal p As Point) As Integer
        For r As Integer = 0 To Items.Count - 1
            If Items.Item(r).Rect.Contains(p) Then Return r
        Next
        Return -1
    End Function

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        SetHover(Items.Item(GetItemIndex(e.Location)))
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        SetHover(Nothing)
    End Sub

    ''' <summary>
    ''' The row under the pointer gets Hover and shows its TooltipText; a selected row keeps
    ''' Selected, and the others go back to Normal.
    ''' </summary>
    Private Sub SetHover(ByVal over As QFListItem)
        For Each it As QFListItem In Items
            If it.Selected Then
                it.Statu = ItemStatu.Selected
            ElseIf it Is over Then
                it.Statu = ItemStatu.Hover
            Else
                it.Statu = ItemStatu.Normal
            End If
        Next
        If over IsNot hoverItem Then
            hoverItem = over
            tip.SetToolTip(Me, If(over Is Nothing, String.Empty, over.TooltipText))
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' A click in a row's CheckRect toggles Checked; any other click selects the row, and a click
    ''' on a cell of a Link column raises LinkClicked.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim r As Integer = GetItemIndex(e.Location)
        If r = -1 Then Return
        Dim it As QFListItem = Items.Item(r)
        If CheckBoxes AndAlso it.CheckRect.Contains(e.Location) Then
            it.Checked = Not it.Checked
            RaiseEvent ItemChecked(Me, New QFListItemCheckedEventArgs(it, r))
        Else
            For Each other As QFListItem In Items
                other.Selected = other Is it
                other.Statu = If(other Is it, ItemStatu.Selected, ItemStatu.Normal)
            Next
            For i As Integer = 0 To Math.Min(it.SubItems.Count, Columns.Count) - 1
                If Columns(i).ColumnTP = QFListColumn.ColumnType.Link AndAlso it.SubItems(i).Bound.Contains(e.Location) Then
                    RaiseEvent LinkClicked(Me, New QFListLinkClickedEventArgs(it.SubItems(i), i, r))
                End If
            Next
        End If
        Invalidate()
    End Sub
End Class

''' <summary>
''' The state of a row: Hover while the pointer is over it, Selected once it is clicked.
''' </summary>
Public Enum ItemStatu
    Normal
    Hover
    Selected
End Enum
End Namespace
