' Designer collection editor for the SubItems property. It limits the item type it creates and
' offers to SubItem and leaves creating each instance to the base editor.
Imports System.ComponentModel.Design
Namespace QFListView
Public Class SubItemEditor
    Inherits CollectionEditor
    Sub New(type As Type)
        MyBase.New(type)
    End Sub
    Shared types() As Type = {GetType(SubItem)}
    Protected Overrides Function CreateNewItemTypes() As Type()
        Return types
    End Function
    Protected Overrides Function CreateCollectionItemType() As System.Type
        Return GetType(SubItem)
    End Function
    Protected Overrides Function CreateInstance(itemType As System.Type) As Object
        Return MyBase.CreateInstance(itemType)
    End Function
End Class
End Namespace
