' Holds the display data of one cell: text, colours, font, image index and keys, alignment, a tag
' and a bounding rectangle. The constructors set different combinations of these.
Imports System.Drawing

Namespace QFListView
Public Class SubItem
    Sub New()
    End Sub
    Sub New(t As String)
        Text = t
    End Sub
    ''' <summary>
    ''' The overloads differ in whether a font and an image key are supplied, and values not
    ''' supplied keep their defaults.
    ''' </summary>
    Sub New(t As String, bc As Color, fc As Color, ft As Font, imgi As Integer, imgk As String, ta As StringAlignment)
        Text = t : BackColor = bc : ForeColor = fc : ImageIndex = imgi : ImageKey = imgk : Font = ft : TextAlign = ta
    End Sub
    Sub New(t As String, bc As Color, fc As Color, imgi As Integer, imgk As String, ta As StringAlignment)
        Text = t : BackColor = bc : ForeColor = fc : ImageIndex = imgi : ImageKey = imgk : TextAlign = ta
    End Sub
    Sub New(t As String, bc As Color, fc As Color, ft As Font, imgi As Integer, ta As StringAlignment)
        Text = t : BackColor = bc : ForeColor = fc : ImageIndex = imgi : Font = ft : TextAlign = ta
    End Sub
    Sub New(t As String, bc As Color, fc As Color, imgi As Integer, ta As StringAlignment)
        Text = t : BackColor = bc : ForeColor = fc : ImageIndex = imgi : TextAlign = ta
    End Sub

    Public Tag As Object
    Public Property Text As String = String.Empty
    ''' <summary>
    ''' Color.Empty and ImageIndex -1 are the defaults when no colour or image is given.
    ''' </summary>
    Public Property BackColor As Color = Color.Empty
    Public Property ForeColor As Color = Color.Empty
    Public Property Font As Font
    Public Property ImageIndex As Integer = -1
    Public Property ImageKey As String
    Public Property HovorImagekey As String
    Public Property SelectImageKey As String
    ''' <summary>
    ''' The default of -1 lies outside StringAlignment's defined values Near, Center and Far.
    ''' </summary>
    Public Property TextAlign As StringAlignment = CType((-1), StringAlignment)
    Public Bound As Rectangle
End Class
End Namespace
