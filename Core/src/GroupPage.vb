''' <summary>
''' One page of a TabGroup. Its Text is the header shown in the title bar, and Box is the close
''' button drawn in that header when the TabGroup has TitleHaveCloseBtn.
''' </summary>
Public Class GroupPage
    Inherits Panel

    ''' <summary>
    ''' A page with IsVisible False keeps its place in Pages but takes no header slot.
    ''' </summary>
    Public Property IsVisible As Boolean = True

    ''' <summary>
    ''' Owned by the page, so Draw maps the cursor through the page's Parent, the TabGroup.
    ''' </summary>
    Public ReadOnly Property Box As New BoxRanderer(Me) With {.Style = BoxRanderer.BoxStyle.Close}
End Class
