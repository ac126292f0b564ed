' Describes one list column: header text, type (text or link), colours, font, background image,
' alignment, width, fill weight and visibility.
Namespace QFListView
    Public Class QFListColumn
        Public Enum ColumnType
            Text
            Link
        End Enum
        Public Property ColumnTP As ColumnType
        Public Property Text As String
        Public Property Font As Font
        Public Property Backcolor As Color = Color.White
        Public Property ForeColor As Color = Color.Black
        Public Property Width As Integer = 50
        Public Property FillWeight As Integer = 100
        Public Property BackImg As Bitmap
        Public Property TextAlign As StringAlignment = StringAlignment.Center
        Public Property IsVisible As Boolean = True
        ''' <summary>
        ''' Friend, so only code in this assembly can set the column's layout rectangle.
        ''' </summary>
        Friend Rect As Rectangle
    End Class
End Namespace
