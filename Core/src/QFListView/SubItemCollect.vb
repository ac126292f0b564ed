' Presents a QFListItem's sub-item list as a non-generic IList without any storage of its own:
' every read and write goes to the owner's _SubItem list. Each mutating call raises CollectChanged
' after the change, and reads raise nothing. The typed methods do the work, and the IList members
' ending in 1 forward to them after a type check or cast. Reading past the end by index yields
' Nothing, and writing past the end is ignored.
Imports System.Collections
Namespace QFListView
Public Class SubItemCollect
    Implements IList, ICollection, IEnumerable

    Private owner As QFListItem
    Public Event CollectChanged()
    ''' <summary>
    ''' Builds a SubItem from the text and copies the owner's fore colour, font and back colour,
    ''' which the owner inherits as a SubItem. It then goes through the typed Add so that the event
    ''' fires.
    ''' </summary>
    Public Function Add(T As String) As Integer
        Dim si As New SubItem(T)
        si.ForeColor = owner.ForeColor
        si.Font = owner.Font

        si.BackColor = owner.BackColor
        Return Me.Add(si)
    End Function
    Public Function Add(value As SubItem) As Integer
        owner._SubItem.Add(value)
        ' The new entry's index is the last one: for example, 3 when the list held 3 items before
        ' the add.
        Dim i As Integer = owner._SubItem.Count - 1
        RaiseEvent CollectChanged()
        Return i
    End Function

    Public Function IndexOf(value As SubItem) As Integer
        Return owner._SubItem.IndexOf(value)
    End Function

    Public Sub Insert(index As Integer, value As SubItem)
        owner._SubItem.Insert(index, value)
        RaiseEvent CollectChanged()
    End Sub

    Public Sub Remove(value As SubItem)
        owner._SubItem.Remove(value)
        RaiseEvent CollectChanged()
    End Sub

    Public Function Contains(value As SubItem) As Boolean
        Return owner._SubItem.Contains(value)
    End Function

    Sub New(li As QFListItem)
        owner = li
    End Sub

    Public Sub CopyTo(array As System.Array, index As Integer) Implements System.Collections.ICollection.CopyTo
        DirectCast(owner._SubItem, System.Collections.ICollection).CopyTo(array, index)
    End Sub

    Public ReadOnly Property Count As Integer Implements System.Collections.ICollection.Count
        Get
            Return owner._SubItem.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot As Object Implements System.Collections.ICollection.SyncRoot
        Get
            ' The owning item serves as the lock object, but no locking is done here.
            Return owner
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        ' Enumerates a snapshot array, so changing the collection inside a For Each does not
        ' disturb the loop.
        Dim s As SubItem() = owner._SubItem.ToArray
        Return s.GetEnumerator
    End Function


    ''' <summary>
    ''' A value that is not a SubItem is not added, and the call returns -1 instead of an index.
    ''' </summary>
    Public Function Add1(value As Object) As Integer Implements System.Collections.IList.Add
        If TypeOf value Is SubItem Then
            Return Add(DirectCast(value, SubItem))
        Else
            Return -1
        End If
    End Function

    Public Sub Clear() Implements System.Collections.IList.Clear
        owner._SubItem.Clear()
        RaiseEvent CollectChanged()
    End Sub

    Public Function Contains1(value As Object) As Boolean Implements System.Collections.IList.Contains
        ' A value of another type fails the DirectCast with an InvalidCastException, while Nothing
        ' passes through.
        Return Contains(DirectCast(value, SubItem))
    End Function

    Public Function IndexOf1(value As Object) As Integer Implements System.Collections.IList.IndexOf
        Return IndexOf(DirectCast(value, SubItem))
    End Function

    Public Sub Insert1(index As Integer, value As Object) Implements System.Collections.IList.Insert
        ' Values of any other type are silently dropped.
        If TypeOf value Is SubItem Then Insert(index, DirectCast(value, SubItem))
    End Sub

    Public ReadOnly Property IsFixedSize As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements System.Collections.IList.IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Property Item(index As Integer) As Object Implements System.Collections.IList.Item
        Get
            ' Checking that Count exceeds index admits indexes 0 to Count-1; with 2 entries, index
            ' 2 returns Nothing.
            If owner._SubItem.Count > index Then
                Return owner._SubItem(index)
            Else
                Return Nothing
            End If
        End Get
        Set(value As Object)
            If owner._SubItem.Count > index Then
                owner._SubItem(index) = DirectCast(value, SubItem)
                RaiseEvent CollectChanged()
            End If
        End Set
    End Property
    Default Public Property Items(index As Integer) As SubItem
        Get
            If owner._SubItem.Count > index Then
                Return owner._SubItem(index)
            Else
                Return Nothing
            End If
        End Get
        Set(value As SubItem)
            ' An out-of-range write does nothing and raises no event.
            If owner._SubItem.Count > index Then
                owner._SubItem(index) = value
                RaiseEvent CollectChanged()
            End If
        End Set
    End Property
    Public Sub Remove1(value As Object) Implements System.Collections.IList.Remove
        Remove(DirectCast(value, SubItem))
    End Sub

    Public Sub RemoveAt(index As Integer) Implements System.Collections.IList.RemoveAt
        ' Unlike the indexer, an index outside the list makes List.RemoveAt throw.
        owner._SubItem.RemoveAt(index)
        RaiseEvent CollectChanged()
    End Sub
End Class
End Namespace
