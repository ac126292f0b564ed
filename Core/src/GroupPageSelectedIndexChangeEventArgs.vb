''' <summary>
''' Holds the index and page that TabGroup reports when its selection changes.
''' </summary>
Public Class GroupPageSelectedIndexChangeEventArgs
    Public Property Index As Integer
    Public Property GP As GroupPage
    Public Sub New(ByVal I As Integer, ByVal G As GroupPage)
        MyBase.New()
        Index = I
        GP = G
    End Sub

End Class
