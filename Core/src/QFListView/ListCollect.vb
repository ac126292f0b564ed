' Holds the QFListItem entries of one QFList, admits only QFListItem objects, and raises
' CollectChanged after Add, Insert, Remove, indexed set and Clear. Add gives an item with an empty
' fore or back colour the owning list's colours.
Namespace QFListView
Public Class ListCollect
    Inherits System.Collections.CollectionBase


    Public Delegate Sub CollectChangedEventHandler()

    Public Event CollectChanged As CollectChangedEventHandler
    Private Owner As QFList


    Sub New(q As QFList)
        Owner = q
    End Sub
    Public Shadows Property Item(ByVal index As Integer) As QFListItem
        Get

            ' Out-of-range reads give Nothing instead of throwing: with three items, index 3 or -1
            ' both return Nothing.
            Return If(List.Count > index AndAlso index > -1, DirectCast(Me.List.Item(index), QFListItem), Nothing)
        End Get
        Set(ByVal Value As QFListItem)
            List(index) = Value
            RaiseEvent CollectChanged()
        End Set

    End Property

    Public Function Add(ByVal value As QFListItem) As Integer
        Dim v As Integer = List.Add(value)

        ' Colours are filled after the item is stored but before the event, so CollectChanged
        ' handlers see the final colours.
        With Owner
            If value.ForeColor = Color.Empty Then value.ForeColor = .ForeColor
            If value.BackColor = Color.Empty Then value.BackColor = .BackColor
        End With
        RaiseEvent CollectChanged()

        Return v
    End Function
    Public Function IndexOf(ByVal value As QFListItem) As Integer
        Return (Me.List.IndexOf(value))
    End Function
    Public Sub Insert(ByVal index As Integer, ByVal value As QFListItem)
        List.Insert(index, value)
        RaiseEvent CollectChanged()
    End Sub
    Public Sub Remove(ByVal value As QFListItem)
        List.Remove(value)
        RaiseEvent CollectChanged()
    End Sub
    Public Function Contains(ByVal value As QFListItem) As Boolean
        Return (Me.List.Contains(value))
    End Function
    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As Object)


    End Sub
    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As Object)


    End Sub
    Protected Overrides Sub OnSet(ByVal index As Integer, _
        ByVal oldValue As Object, ByVal newValue As Object)


    End Sub
    Protected Overrides Sub OnValidate(ByVal value As Object)
        ' CollectionBase calls this before each insert, set and remove, so a wrong type is
        ' rejected before the list changes.
        If Not (GetType(QFListItem).IsAssignableFrom(value.GetType)) Then
            Throw New System.ArgumentException("value must be of type tabpanel.", "value")
        End If
    End Sub

    ''' <summary>
    ''' CollectionBase calls this before clearing, so CollectChanged fires while the old items are
    ''' still present.
    ''' </summary>
    Protected Overrides Sub OnClear()
        MyBase.OnClear()
        RaiseEvent CollectChanged()
    End Sub



End Class
End Namespace
