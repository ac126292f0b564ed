' Event argument classes that carry what an event concerns: a sub-item with its column and row
' indexes for painting and link clicks, and a list item with an index for check changes.
Namespace QFListView
    Public Class QFListItemPaintEventArgs
        Public Graphics As System.Drawing.Graphics
        Public Item As SubItem
        Public ColIndex As Integer
        Public RowIndex As Integer
        Public Handle As Boolean
        Sub New(it As SubItem, gr As System.Drawing.Graphics, i As Integer, ri As Integer)
            ' Handle starts False for every paint event, and a handler may set this public field.
            Handle = False
            Graphics = gr
            Item = it
            ColIndex = i
            RowIndex = ri
        End Sub
    End Class

    Public Class QFListLinkClickedEventArgs
        Public Item As SubItem
        Public ColIndex As Integer
        Public RowIndex As Integer
        Sub New(i As SubItem, ci As Integer, ri As Integer)
            Item = i
            ColIndex = ci
            RowIndex = ri
        End Sub
    End Class

    Public Class QFListItemCheckedEventArgs
        Public Item As QFListItem
        Public index As Integer
        Sub New(i As QFListItem, v As Integer)
            Item = i
            index = v
        End Sub
    End Class
End Namespace
