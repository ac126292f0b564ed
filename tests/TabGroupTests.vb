Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports Core

Public Class TabGroupTests
    Private Shared Function Group(ByVal ParamArray texts() As String) As TabGroup
        Dim tg As New TabGroup
        For Each t As String In texts
            tg.Pages.Add(New GroupPage With {.Text = t})
        Next
        Return tg
    End Function

    <Fact>
    Public Sub HeaderClickSelectsAroundAHiddenPage()
        Dim tg As TabGroup = Group("A", "B", "C")
        tg.Pages(1).IsVisible = False
        Dim raised As GroupPageSelectedIndexChangeEventArgs = Nothing
        AddHandler tg.SelectedIndexChanged, Sub(s, e) raised = e
        Click(tg, 150, 10)
        Assert.Equal(2, tg.SelectedIndex)
        Assert.Equal(2, raised.Index)
        Assert.Same(tg.Pages(2), raised.GP)
        Assert.Equal({False, False, True}, tg.GetTabPages().Select(Function(p) p.Visible))
    End Sub

    <Fact>
    Public Sub CloseBoxRaisesButtonClickOnly()
        Dim tg As TabGroup = Group("A", "B")
        tg.TitleHaveCloseBtn = True
        tg.TitleCloseBtnRect = New Rectangle(78, 7, 16, 16)
        Dim buttons As New List(Of Integer), items As New List(Of Integer)
        AddHandler tg.ButtonClick, Sub(s, i) buttons.Add(i)
        AddHandler tg.ItemClick, Sub(s, i) items.Add(i)
        Using Host(tg)
            Click(tg, 100 + 85, 15)
            Assert.Equal({1}, buttons)
            Assert.Empty(items)
            Click(tg, 100 + 20, 15)
            Assert.Equal({1}, items)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveAtSelectsThePageBefore()
        Dim tg As TabGroup = Group("A", "B", "C", "D")
        tg.SelectedIndex = 3
        tg.Pages.RemoveAt(2)
        Assert.Equal(1, tg.SelectedIndex)
        Assert.Equal("B", tg.SelectGroup.Text)
        tg.Pages.RemoveAt(0)
        Assert.Equal(0, tg.SelectedIndex)
        Assert.Equal("B", tg.SelectGroup.Text)
    End Sub

    <Fact>
    Public Sub PagesEditorAddsAGroupPage()
        Dim tg As TabGroup = Group("A")
        Dim pages As PropertyDescriptor = TypeDescriptor.GetProperties(tg)("Pages")
        Dim editor As UITypeEditor = CType(pages.GetEditor(GetType(UITypeEditor)), UITypeEditor)
        Dim service As New EditorService With {.Instance = tg, .PropertyDescriptor = pages}
        editor.EditValue(service, service, tg.Pages)
        Assert.Equal(2, tg.Pages.Count)
        Assert.IsType(Of GroupPage)(tg.Pages(1))
    End Sub

    ''' <summary>
    ''' What a property grid hands an editor: the property edited and a dialog service whose
    ''' ShowDialog presses the editor form's Add button, then its OK button.
    ''' </summary>
    Private Class EditorService
        Implements IServiceProvider, ITypeDescriptorContext, IWindowsFormsEditorService
        Public Property Instance As Object Implements ITypeDescriptorContext.Instance
        Public Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor

        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            AddHandler dialog.Shown, Sub()
                                         Dim buttons As List(Of Button) = FindAll(Of Button)(dialog)
                                         buttons.First(Function(b) b.Text = "Add").PerformClick()
                                         buttons.First(Function(b) b.Text = "OK").PerformClick()
                                     End Sub
            Return dialog.ShowDialog()
        End Function

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function

        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub
        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub
        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
        End Sub
    End Class
End Class
