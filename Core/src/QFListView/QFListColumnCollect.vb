' Holds a typed list of QFListColumn objects and raises CollectChanged after each add, insert,
' remove or item assignment, so an owner can refresh when the column set changes. Type checking is
' done in OnValidate, which the base collection runs before it stores a value.
Namespace QFListView
'+通过继承CollectionBase可以自己达到对集合的管理
'但能实现的功能有限,很难达到定制化
'鉴于以上原因,必须实现全新的集合功能满足定制要求
Public Class QFListColumnCollect
    Inherits System.Collections.CollectionBase

    '成员更新 事件委托
    Public Delegate Sub CollectChangedEventHandler()
    '成员更新 事件定义
    Public Event CollectChanged As CollectChangedEventHandler


    '+基本的指定位置操作(插入,删除,获取)必须实现
    '索引访问,可以用Item或其它名称访问,但是必须使用Default属性
    Default Public Property Item(ByVal index As Integer) As QFListColumn
        Get
            ' An index at or past the end returns Nothing instead of throwing; a negative index
            ' still goes to the list.
            If List.Count > index Then
                Return CType(List.Item(index), QFListColumn)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As QFListColumn)
            List.Item(index) = value
            RaiseEvent CollectChanged()
        End Set
    End Property

    '添加操作
    Public Function Add(ByVal value As QFListColumn) As Integer
        ' Returns the new item's index; the event fires only after the list has actually changed.
        Add = List.Add(value)
        RaiseEvent CollectChanged()
    End Function

    '获取指定值的索引
    Public Function IndexOf(ByVal value As QFListColumn) As Integer
        IndexOf = List.IndexOf(value)
    End Function

    '插入操作
    Public Sub Insert(ByVal index As Integer, ByVal value As QFListColumn)
        List.Insert(index, value)
        RaiseEvent CollectChanged()
    End Sub

    '删除指定值
    Public Sub Remove(ByVal value As QFListColumn)
        List.Remove(value)
        RaiseEvent CollectChanged()
    End Sub

    Public Function Contains(ByVal value As QFListColumn) As Boolean
        Return List.Contains(value)
    End Function

    '插入发生在插入元素之前
    Protected Overrides Sub OnInsert(ByVal index As Integer, ByVal value As [Object])
    End Sub

    '删除发生在删除元素之前
    Protected Overrides Sub OnRemove(ByVal index As Integer, ByVal value As [Object])
    End Sub

    '设置发生在元素被赋值之前
    Protected Overrides Sub OnSet(ByVal index As Integer, ByVal oldValue As [Object], ByVal newValue As [Object])
    End Sub

    '验证函数
    Protected Overrides Sub OnValidate(ByVal value As [Object])
        ' Any value that is not a QFListColumn or a subclass is rejected before the list changes;
        ' a null value fails earlier, at GetType.
        If (Not GetType(QFListColumn).IsAssignableFrom(value.GetType())) Then
            Throw New ArgumentException("value must be of type tabpanel.", "value")
        End If
    End Sub
End Class
End Namespace
