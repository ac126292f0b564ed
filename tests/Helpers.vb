Imports System.ComponentModel
Imports System.Reflection
Imports System.Windows.Forms.Design

' WinForms under Mono keeps one set of windows: the tests run one at a time, on one thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True, MaxParallelThreads:=1)>

''' <summary>
''' What the tests share: a window to host a control, a mouse click, a rendered picture and the
''' closing of message boxes.
''' </summary>
Module Helpers
    ''' <summary>
    ''' Shows the control in a form of its own, so it gets a handle, its Load and a first paint.
    ''' </summary>
    Function Host(ByVal c As Control) As Form
        Dim f As New Form With {.ClientSize = New Size(Math.Max(c.Width, 100), Math.Max(c.Height, 100))}
        f.Controls.Add(c)
        f.Show()
        c.Refresh()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' A left click at (x, y) as the control receives it: down, click, up.
    ''' </summary>
    Sub Click(ByVal c As Control, ByVal x As Integer, ByVal y As Integer)
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        For Each name As String In {"OnMouseDown", "OnMouseClick", "OnMouseUp"}
            GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, New Object() {e})
        Next
    End Sub

    Function Render(ByVal c As Control) As Bitmap
        Dim bmp As New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(bmp, New Rectangle(Point.Empty, c.Size))
        Return bmp
    End Function

    Function CountPixels(ByVal bmp As Bitmap, ByVal match As Func(Of Color, Boolean)) As Integer
        Dim n As Integer = 0
        For x As Integer = 0 To bmp.Width - 1
            For y As Integer = 0 To bmp.Height - 1
                If match(bmp.GetPixel(x, y)) Then n += 1
            Next
        Next
        Return n
    End Function

    Function FindAll(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then found.Add(CType(c, T))
            found.AddRange(FindAll(Of T)(c))
        Next
        Return found
    End Function

    ''' <summary>
    ''' Runs the action and closes each message box it opens, returning their captions.
    ''' </summary>
    Function CloseMessageBoxes(ByVal action As Action) As List(Of String)
        Dim captions As New List(Of String)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If f.Modal Then
                                           captions.Add(f.Text)
                                           f.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            action()
        End Using
        Return captions
    End Function
End Module

''' <summary>
''' What a property grid hands an editor: the property edited and a dialog service whose
''' ShowDialog presses the editor form's Add button, then its OK button.
''' </summary>
Friend Class EditorService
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
