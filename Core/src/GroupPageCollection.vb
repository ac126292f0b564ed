''' <summary>
''' Exposes the owning TabGroup's child controls as a list of pages, so indexes and order are those
''' of owner.Controls. Add and Insert dock the page to fill and hide it. When it is the only child,
''' they select index 0 and show it, then call owner.startControlAdd, which raises ControlAdd and
''' repaints; Add skips a page that is already a child. The Object-typed IList members check for
''' GroupPage before forwarding to the typed ones. Enumerators and ICollection.CopyTo work over
''' array snapshots. RemoveAt moves the selection to the preceding page, or to 0 when the first page
''' was removed and pages remain.
''' </summary>
Public Class GroupPageCollection
Implements System.Collections.IList

    Private owner As TabGroup
    Public Sub New(ByVal o As TabGroup)
        owner = o

    End Sub

    Protected ReadOnly Property List() As System.Collections.IList
        Get
            Return owner.Controls
        End Get
    End Property

    Public Sub Add(ByVal value As GroupPage)
        If Not owner.Controls.Contains(value) Then


            owner.Controls.Add(value)
            value.Dock = DockStyle.Fill
            value.Visible = False
            If owner.Controls.Count = 1 Then
                owner.SelectedIndex = 0
                value.Visible = True
            End If
            owner.startControlAdd(value)
            owner.Invalidate()
        End If

    End Sub

    Public Function Contains(ByVal value As GroupPage) As Boolean
        Return owner.Controls.Contains(value)
    End Function

    Public Sub CopyTo(ByVal array() As GroupPage, ByVal arrayIndex As Integer)
        owner.Controls.CopyTo(array, arrayIndex)
    End Sub

    Public ReadOnly Property IsReadOnly() As Boolean
        Get
            Return owner.Controls.IsReadOnly
        End Get
    End Property

    Public Function Remove(ByVal value As GroupPage) As Boolean
        owner.Controls.Remove(value)
        owner.startControlRemove(value)
        Return True
    End Function

    Public Function GetEnumerator1() As System.Collections.Generic.IEnumerator(Of GroupPage)
        Dim array(owner.Controls.Count - 1) As GroupPage
        owner.Controls.CopyTo(array, 0)
        Return DirectCast(array, IEnumerable(Of GroupPage)).GetEnumerator()
    End Function

    Public ReadOnly Property Count1() As Integer
        Get
            Return owner.Controls.Count
        End Get
    End Property

    Public Sub CopyTo1(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        If Me.Count > 0 Then System.Array.Copy(owner.GetTabPages, 0, array, index, Count)
    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return owner.Controls.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Me
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Dim vl() As GroupPage = owner.GetTabPages
        If vl IsNot Nothing Then
            Return vl.GetEnumerator
        Else
            Return New GroupPage() {}.GetEnumerator
        End If
    End Function

    Public Function Add1(ByVal value As Object) As Integer Implements System.Collections.IList.Add
        If TypeOf value Is GroupPage Then
            Add(DirectCast(value, GroupPage))
            Return IndexOf(CType(value, GroupPage))
        Else
            Throw New ArgumentException("value add")
        End If
    End Function

    Public Sub Clear() Implements System.Collections.IList.Clear
        owner.Controls.Clear()
    End Sub

    Public Function Contains1(ByVal value As Object) As Boolean Implements System.Collections.IList.Contains
        Return owner.Controls.Contains(value)
    End Function

    Public Function IndexOf(ByVal value As Object) As Integer Implements System.Collections.IList.IndexOf
        Return owner.Controls.IndexOf(value)
    End Function

    Public Sub Insert1(ByVal index As Integer, ByVal value As Object) Implements System.Collections.IList.Insert
        Try
            If TypeOf value Is GroupPage Then
                Insert(index, value)
            Else
                Throw New ArgumentException("grouppage")
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Public Sub Insert(ByVal index As Integer, ByVal tabPage As GroupPage)
        owner.Controls.Add(tabPage)
        owner.Controls.SetChildIndex(tabPage, index)
        ' Like Add, the page fills the control and stays hidden unless it is the only one.
        tabPage.Dock = DockStyle.Fill
        tabPage.Visible = False
        If owner.Controls.Count = 1 Then
            owner.SelectedIndex = 0
            tabPage.Visible = True
        End If
        owner.startControlAdd(tabPage)
    End Sub


    Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IList.IsFixedSize
        Get
            Return False
        End Get
    End Property

    Private ReadOnly Property IsReadOnly_1() As Boolean Implements System.Collections.IList.IsReadOnly
        Get
            Return owner.Controls.IsReadOnly
        End Get
    End Property

    Private Property Item_1(ByVal index As Integer) As Object Implements System.Collections.IList.Item
        Get
            Return Item(index)
        End Get
        Set(ByVal value As Object)


            If TypeOf value Is GroupPage Then
                Item(index) = DirectCast(value, GroupPage)
            Else
                Throw New ArgumentException("value333")
            End If
        End Set
    End Property


    Default Public Overridable Property Item(ByVal index As Integer) As GroupPage
        Get
            If index > -1 And index < owner.Controls.Count Then
                Return owner.GetTabPages(index)
            End If
            Return Nothing
        End Get
        Set(ByVal value As GroupPage)
            owner.SetTabPage(index, value)
        End Set
    End Property

    Public Sub Remove1(ByVal value As Object) Implements System.Collections.IList.Remove
        If TypeOf value Is GroupPage Then
            owner.Controls.Remove(value)

        End If
    End Sub

    Public Sub RemoveAt(ByVal index As Integer) Implements System.Collections.IList.RemoveAt
        owner.Controls.RemoveAt(index)
        If index > 0 Then
            owner.SelectedIndex = index - 1
        ElseIf index = 0 Then
            If Count > 0 Then owner.SelectedIndex = 0
        End If
    End Sub
End Class
