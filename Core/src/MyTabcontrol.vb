Imports System.ComponentModel

''' <summary>
''' A strip of clickable headers, HeaderWidth wide each, laid out from the left. Only headers with
''' Visable True take a slot, and a click on one selects its index in Tabs.
''' </summary>
<DefaultEvent("SelectedIndexChanged")> _
Public Class MyTabcontrol
    Inherits Control

    ''' <summary>
    ''' One header in Tabs. A header with Visable False keeps its index, so SelectTabIndex still
    ''' counts it, but it gets no slot and cannot be clicked.
    ''' </summary>
    Public Class TabHeader
        Public Property Text As String
        Public Property Visable As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal t As String)
            Text = t
        End Sub
    End Class

    ''' <summary>
    ''' Raised on every set of SelectTabIndex, also when the index does not change.
    ''' </summary>
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal index As Integer)

    ''' <summary>
    ''' Starts at 0, so the first header is drawn checked before any click. No header is checked
    ''' when the index is out of range.
    ''' </summary>
    Private _selectIndex As Integer
    ''' <summary>
    ''' (-1, -1) lies outside every slot, since slots start at 0, 0, so no header looks hovered
    ''' until the pointer enters.
    ''' </summary>
    Private MouseP As Point = New Point(-1, -1)
    Private isMouseDown As Boolean

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
        ControlStyles.ResizeRedraw Or ControlStyles.UserPaint Or ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    ''' <summary>
    ''' Content serialization has the designer save the headers themselves. The list object is never
    ''' replaced.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Tabs As New List(Of TabHeader)

    Public Property SelectTabIndex As Integer
        Get
            Return _selectIndex
        End Get
        Set(ByVal value As Integer)
            ' There is no range check and no equality check: any value is stored, a repaint is
            ' queued and the event fires.
            _selectIndex = value
            Invalidate()
            RaiseEvent SelectedIndexChanged(Me, value)
        End Set
    End Property

    Public Property HeaderWidth As Integer = 100
    ''' <summary>
    ''' Text colour of the selected header; the others use ForeColor.
    ''' </summary>
    Public Property CheckedColor As Color = Color.Black
    Public Property Img_Backgound As Bitmap
    Public Property Img_Normal As Bitmap
    Public Property Img_MouseMove As Bitmap
    Public Property Img_MouseDown As Bitmap
    Public Property Img_Checked As Bitmap
    Public Property Img_Noable As Bitmap

    ''' <summary>
    ''' The slot of tab i: one HeaderWidth for each Visable tab before it.
    ''' </summary>
    Private Function GetHeaderRect(ByVal i As Integer) As Rectangle
        ' With HeaderWidth 100 and tabs that are visible, hidden, visible, tab 2 starts at x =
        ' 100, since the hidden tab adds nothing.
        Dim x As Integer = 0
        For j As Integer = 0 To i - 1
            If Tabs(j).Visable Then x += HeaderWidth
        Next
        Return New Rectangle(x, 0, HeaderWidth, Height)
    End Function

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        If Img_Backgound IsNot Nothing Then
            e.Graphics.DrawImage(Img_Backgound, ClientRectangle, New Rectangle(Point.Empty, Img_Backgound.Size), GraphicsUnit.Pixel)
        End If
        For i As Integer = 0 To Tabs.Count - 1
            If Tabs(i).Visable Then
                Dim r As Rectangle = GetHeaderRect(i)
                Dim img As Bitmap = Img_Normal
                ' Disabled beats selected and selected beats hover, so the selected header never
                ' shows the hover or pressed image. A Nothing image leaves only text over the
                ' background, with no fallback to Img_Normal.
                If Not Enabled Then
                    img = Img_Noable
                ElseIf i = SelectTabIndex Then
                    img = Img_Checked
                ElseIf r.Contains(MouseP) Then
                    ' isMouseDown is not tied to a header, so dragging a press across the strip
                    ' shows the pressed image on whichever header is under the pointer.
                    img = If(isMouseDown, Img_MouseDown, Img_MouseMove)
                End If
                If img IsNot Nothing Then
                    e.Graphics.DrawImage(img, r, New Rectangle(Point.Empty, img.Size), GraphicsUnit.Pixel)
                End If
                TextRenderer.DrawText(e.Graphics, Tabs(i).Text, Font, r, If(i = SelectTabIndex, CheckedColor, ForeColor), _
                                      TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
        Next
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        MouseP = e.Location
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        MouseP = New Point(-1, -1)
        isMouseDown = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        isMouseDown = True
        Invalidate()
    End Sub

    ''' <summary>
    ''' Press and release only change images. Selection is made in OnMouseClick.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        isMouseDown = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' Slots do not overlap, so the first match is the only one. A click past the last slot
        ' selects nothing, and a click with any mouse button selects.
        For i As Integer = 0 To Tabs.Count - 1
            If Tabs(i).Visable AndAlso GetHeaderRect(i).Contains(e.Location) Then
                SelectTabIndex = i
                Exit For
            End If
        Next
    End Sub
End Class
