' Shows an image in a control sized to fit it, and animates the image when it has several frames.
' The image comes from the constructor, the Image property or the file named by Path. The Image
' and Path setters stop any running animation before they swap the image. Painting starts
' animation on demand: OnPaint registers OnFrameChanged with ImageAnimator, which invalidates the
' control on each frame change, and the next paint advances the frame and draws it.
Imports System
Imports System.Windows.Forms
Imports System.Drawing

Public Class MyGifBox : Inherits Control
    Private img As Image
    Public Property Path() As String
        Get
            Path = _path
        End Get
        Set(ByVal Value As String)
            _path = Value
            ' Assigning Path reloads the image at once, so a file that cannot be read throws from
            ' this setter.
            UpdatePath()
        End Set
    End Property
    Private _path As String


    ''' <summary>
    ''' True while OnFrameChanged is registered with ImageAnimator for img, so registration happens
    ''' once per image and StopAnimate only unregisters what was registered.
    ''' </summary>
    Private currentlyAnimating As Boolean = False


    Public Sub New(ByVal timg As Image)
        currentlyAnimating = False
        BackColor = Color.White

        img = timg

        If Not img Is Nothing Then
            Width = img.Width
            Height = img.Height
        End If
    End Sub


    Public Property Image() As Image
        Get
            Return img
        End Get
        Set(ByVal value As Image)
            StopAnimate()
            img = value
            If img IsNot Nothing Then
                Me.Width = img.Width
                Me.Height = img.Height
            End If
        End Set
    End Property
    Public Sub UpdatePath()
        StopAnimate()
        img = System.Drawing.Image.FromFile(_path)
        If Not img Is Nothing Then
            Width = img.Width
            Height = img.Height
        End If
    End Sub

    Public Sub AnimateImage()
        If Not currentlyAnimating Then
            System.Drawing.ImageAnimator.Animate(img, AddressOf Me.OnFrameChanged)
            currentlyAnimating = True
        End If
    End Sub

    ''' <summary>
    ''' Lets go of the image that is shown now, so that the next paint animates the new one.
    ''' </summary>
    Private Sub StopAnimate()
        If currentlyAnimating Then System.Drawing.ImageAnimator.StopAnimate(img, AddressOf Me.OnFrameChanged)
        currentlyAnimating = False
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        StopAnimate()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub OnFrameChanged(ByVal o As Object, ByVal e As EventArgs)
        ' ImageAnimator raises frame changes on its own thread, so the call is posted to the
        ' control's UI thread before Invalidate runs.
        If Me.InvokeRequired Then
            Dim d As New EventHandler(AddressOf OnFrameChanged)
            Me.BeginInvoke(d, New Object() {o, e})
        Else
            Invalidate()
        End If
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If img Is Nothing Then
            Return
        End If

        Try
            AnimateImage()

            ' UpdateFrames moves the image to the frame that is due now; single-frame images skip
            ' it.
            If ImageAnimator.CanAnimate(img) Then
                ImageAnimator.UpdateFrames(img)
            End If

            e.Graphics.DrawImage(img, Point.Empty)
        Catch ex As Exception

        End Try
    End Sub
End Class
