' Design-time editor for TabGroup.Pages that offers GroupPage as the only type of new item and as
' the collection's item type, leaving instance creation to the base CollectionEditor.
Imports System.ComponentModel.Design

Public Class GroupPageCollectionEditor
    Inherits CollectionEditor
    Shared types() As Type = {GetType(GroupPage)}

    Public Sub New(ByVal type As Type)
        MyBase.New(type)

    End Sub

    Protected Overloads Overrides Function CreateNewItemTypes() As System.Type()

        Return types

    End Function

    Protected Overrides Function CreateCollectionItemType() As System.Type

        Return GetType(GroupPage)
    End Function

    Protected Overrides Function CreateInstance(ByVal itemType As System.Type) As Object
        Return MyBase.CreateInstance(itemType)

    End Function



End Class
