' A radio button that can cover its standard look with caller-supplied images and that blocks
' several kinds of input. WndProc drops text-query and click messages, and ProcessCmdKey and
' OnKeyDown both intercept the arrow keys. OnPaint lets the base control paint first and then
' layers images on top. Each image setter calls Invalidate, so a change shows on the next paint.
Imports System.Windows.Forms

Public Class RadioEx
    Inherits RadioButton
    Public Const WM_GETTEXT As Integer = &HD
    Public Const WM_GETTEXTLENGTH As Integer = &HE
    Public Const WM_KEYDOWN As Integer = &H100
    Public Const BM_CLICK As Integer = &HF5

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' WM_GETTEXT, WM_GETTEXTLENGTH and BM_CLICK never reach the base procedure. Those messages
        ' get no default reply, and a BM_CLICK does not change the checked state. All other
        ' messages are handled normally.
        If m.Msg = WM_GETTEXT Then
        ElseIf m.Msg = WM_GETTEXTLENGTH Then
        ElseIf m.Msg = BM_CLICK Then
        Else
            MyBase.WndProc(m)
        End If
    End Sub

    Private _normalimg As System.Drawing.Image
    Public Property UnCheckedImg() As System.Drawing.Image
        Get
            Return Me._normalimg
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me._normalimg = value
            Me.Invalidate()
        End Set
    End Property
    Private _mousemoveimg As System.Drawing.Image
    Public Property MouseMoveImg() As System.Drawing.Image
        Get
            Return Me._mousemoveimg
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me._mousemoveimg = value
            Me.Invalidate()
        End Set
    End Property
    Private _mousedownimg As System.Drawing.Image
    Public Property MouseDownImg() As System.Drawing.Image
        Get
            Return Me._mousedownimg
        End Get
        Set(ByVal value As System.Drawing.Image)
            Me._mousedownimg = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' WParam values 37 to 40 are the Windows virtual-key codes for the arrow keys. Returning
        ' True marks the key as handled, so it goes no further in key processing.
        If (msg.Msg = WM_KEYDOWN AndAlso (msg.WParam = 37 Or msg.WParam = 39 Or msg.WParam = 38 Or msg.WParam = 40)) Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Protected Overrides Sub OnKeyDown(ByVal kevent As System.Windows.Forms.KeyEventArgs)
        If (kevent.KeyCode = Keys.Left OrElse kevent.KeyCode = Keys.Right OrElse kevent.KeyCode = Keys.Up OrElse kevent.KeyCode = Keys.Down) Then
            kevent.Handled = True
        End If
        MyBase.OnKeyDown(kevent)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' MouseDownImg is drawn when the button is checked and UnCheckedImg when it is not. Both
        ' are drawn unscaled at the top-left corner.
        If Me.Checked Then
            If Me._mousedownimg IsNot Nothing Then
                e.Graphics.DrawImage(Me._mousedownimg, Point.Empty)
            End If
        Else
            If Me._normalimg IsNot Nothing Then
                e.Graphics.DrawImage(Me._normalimg, Point.Empty)
            End If
        End If

        If Me._mousemoveimg IsNot Nothing Then
            ' The cursor is read at paint time, so the hover image matches the mouse position only
            ' when a repaint happens.
            Dim mpos As Point = Me.PointToClient(Control.MousePosition)
            Dim rect As Rectangle = Me.ClientRectangle
            If rect.Contains(mpos) Then
                e.Graphics.DrawImage(Me._mousemoveimg, Point.Empty)
            End If
        End If
    End Sub
End Class
