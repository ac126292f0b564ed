' Models a list row as a SubItem that also owns an ordered sub-item list, which is exposed through
' a SubItemCollect bound to this item. The row's Text lives in the first sub-item. When the list
' is empty, the row adds itself as that first entry once Text is set or SubItems is read.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.ComponentModel.Design
Namespace QFListView
Public Class QFListItem
    Inherits SubItem

    ''' <summary>
    ''' This backing list is shared: the SubItemCollect wrapper and designer serialization both work
    ''' on it directly.
    ''' </summary>
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property _SubItem() As List(Of SubItem) = New List(Of SubItem)
    Dim _SubItemColl As SubItemCollect
    Friend Rect As Rectangle
    Friend CheckRect As Rectangle

    Sub New()
        _SubItemColl = New SubItemCollect(Me)
    End Sub
    Sub New(text As String)
        _SubItemColl = New SubItemCollect(Me)
        Me.Text = text
    End Sub
    ''' <summary>
    ''' The given sub-item becomes entry 0, so Text then reports its text rather than this item's
    ''' inherited Text.
    ''' </summary>
    Sub New(si As SubItem)
        _SubItemColl = New SubItemCollect(Me)
        _SubItem.Add(si)
    End Sub
    Sub New(si As SubItem())
        _SubItemColl = New SubItemCollect(Me)
        _SubItem.AddRange(si)
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(False)> Public Property Statu As ItemStatu = ItemStatu.Normal
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(True)> Public Property TooltipText As String = String.Empty
    Public Property Text As String
        Get
            If _SubItem.Count > 0 Then
                Return _SubItem(0).Text
            Else
                Return String.Empty
            End If

        End Get
        Set(value As String)
            If _SubItem.Count = 0 Then _SubItem.Add(Me)
            ' Entry 0 is typed SubItem, so this calls the base SubItem.Text rather than this
            ' property and cannot recurse.
            _SubItem(0).Text = value
        End Set
    End Property
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Editor(GetType(SubItemEditor), GetType(UITypeEditor))> Public ReadOnly Property SubItems As SubItemCollect
        Get
            If _SubItem.Count = 0 Then _SubItem.Add(Me)
            Return _SubItemColl
        End Get
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property Selected As Boolean
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Public Property Checked As Boolean
    Public Property Name As String
    Public Overrides Function ToString() As String
        Return Me.Text
    End Function
End Class

End Namespace
