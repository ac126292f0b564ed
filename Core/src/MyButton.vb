''' <summary>
''' A button drawn from one image per state, stretched over it, with its Text centred on top.
''' </summary>
Public Class MyButton
    Inherits Button

    Public Property img_Default As Bitmap
    Public Property img_MouseMove As Bitmap
    Public Property img_MouseDown As Bitmap
    Public Property img_NoEnable As Bitmap

    Private isMouseOver As Boolean
    Private isMouseDown As Boolean

    Protected Overrides Sub OnMouseEnter(ByVal e As System.EventArgs)
        MyBase.OnMouseEnter(e)
        isMouseOver = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        isMouseOver = False
        isMouseDown = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        isMouseDown = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        isMouseDown = False
        Invalidate()
    End Sub

    ''' <summary>
    ''' The base face is not drawn: the background, the state image and the text make the button.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaintBackground(e)
        Dim img As Bitmap = img_Default
        If Not Enabled Then
            img = img_NoEnable
        ElseIf isMouseDown Then
            img = img_MouseDown
        ElseIf isMouseOver Then
            img = img_MouseMove
        End If
        If img IsNot Nothing Then
            e.Graphics.DrawImage(img, ClientRectangle, New Rectangle(Point.Empty, img.Size), GraphicsUnit.Pixel)
        End If
        TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub
End Class
