' Draws a progress value from 0 to 100 in one of two styles: a sliding button image over a
' stretched background (Block), or a filled pie wedge (PIE). OnSizeChanged keeps an off-screen
' bitmap the size of the control. OnPaint redraws the chosen style into that bitmap and then
' copies only the invalidated area to the screen. A timer advances the value by one per tick,
' wrapping from 99 back to 0, and each property setter invalidates so the next paint shows the
' change. Turning Enable off stops the timer and resets the value.
Imports System.Drawing.Imaging

Public Class Progress
    Dim img As Bitmap

    Public Sub New()
        InitializeComponent()
    End Sub

    Enum ProgressType
        Block = 0
        PIE = 1
    End Enum
    ''' <summary>
    ''' Chooses which branch of OnPaint draws; Block is the default.
    ''' </summary>
    Public Property DrawType() As ProgressType = ProgressType.Block
    Private _backimage As Image
    Private _buttonimage As Image

    Public Property BackImage() As Image
        Get
            Return _backimage
        End Get
        Set(ByVal value As Image)
            _backimage = value
            Invalidate()
        End Set
    End Property

    Public Property ButtonImage() As Image
        Get
            Return _buttonimage
        End Get
        Set(ByVal value As Image)
            _buttonimage = value
            Invalidate()
        End Set
    End Property

    Private _value As Integer
    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            _value = value
            Invalidate()
        End Set
    End Property
    Private _Speed As Integer
    Public Property Speed() As Integer
        Get
            Return _Speed
        End Get
        Set(ByVal value As Integer)
            _Speed = value
            Invalidate()
        End Set
    End Property
    Private _inval As Integer
    Public Property Interval() As Integer
        Get
            Return Timer1.Interval
        End Get
        Set(ByVal value As Integer)
            Timer1.Interval = value
            Invalidate()
        End Set
    End Property
    Private _enable As Boolean
    ''' <summary>
    ''' Creates the timer on demand if it is missing; its Handles clause hooks Tick. Turning it off
    ''' resets the value to 0.
    ''' </summary>
    Public Property Enable() As Boolean
        Get
            If Timer1 IsNot Nothing Then
                Return Timer1.Enabled
            End If
            Return False
        End Get
        Set(ByVal value As Boolean)
            If Timer1 Is Nothing Then
                Timer1 = New System.Windows.Forms.Timer()
            End If
            Timer1.Enabled = value
            If Not Timer1.Enabled Then
                _value = 0
            End If
            Invalidate()
        End Set
    End Property
    Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
        MyBase.OnSizeChanged(e)
        ' The buffer must match the new size, or the copy in OnPaint would crop or leave gaps. A
        ' control of no area keeps its old buffer, since no bitmap can be made that small.
        If Me.Width <= 0 OrElse Me.Height <= 0 Then Return
        If img IsNot Nothing Then img.Dispose()
        img = New Bitmap(Me.Width, Me.Height)
    End Sub
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Select Case DrawType
            Case ProgressType.Block

                Using g As Graphics = Graphics.FromImage(img)
                    g.Clear(Me.BackColor)


                    If _backimage IsNot Nothing Then
                        ' The whole back image is scaled to fill the client area.
                        g.DrawImage(_backimage, Me.ClientRectangle, New Rectangle(0, 0, _backimage.Width, BackImage.Height), GraphicsUnit.Pixel)
                    End If
                    ' The button is drawn only while the timer is running.
                    If Enable AndAlso _buttonimage IsNot Nothing Then
                        ' The button's left edge runs from one button width off the left side to
                        ' just past the right side. With Width 200 and a button 20 wide, Value 0
                        ' puts it at -20, Value 50 at 220 * 50 \ 100 - 20 = 90, and Value 100 at
                        ' 200.
                        g.DrawImage(_buttonimage, New Rectangle((Me.Width + _buttonimage.Width) * _value \ 100 - _buttonimage.Width, 0, _buttonimage.Width, _buttonimage.Height), New Rectangle(0, 0, _buttonimage.Width, ButtonImage.Height), GraphicsUnit.Pixel)

                    End If

                End Using

            Case ProgressType.PIE
                Using g As Graphics = Graphics.FromImage(img)
                    g.Clear(Me.BackColor)

                    Dim rect As Rectangle = Me.DisplayRectangle
                    ' Shrinks by 5 pixels on every side, so the red wedge leaves a rim of the
                    ' outer wedge showing around it.
                    rect.Inflate(-5, -5)
                    Using outer As New System.Drawing.SolidBrush(Control.DefaultForeColor), inner As New System.Drawing.SolidBrush(Color.Red)
                        ' The sweep starts at the 3 o'clock direction and grows clockwise; Value
                        ' 25 gives 25 * 360 \ 100 = 90 degrees.
                        g.FillPie(outer, Me.DisplayRectangle, 0, Value * 360 \ 100)
                        g.FillPie(inner, rect, 0, Value * 360 \ 100)
                    End Using
                End Using
        End Select
        ' Copies only the clip rectangle, since the buffer and the screen share the same
        ' coordinates.
        e.Graphics.DrawImage(img, e.ClipRectangle, e.ClipRectangle, GraphicsUnit.Pixel)
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        _value += 1
        ' Keeps the tick-driven value within 0..99.
        If _value >= 100 Then
            _value = 0
        End If
        Invalidate()
    End Sub

End Class
