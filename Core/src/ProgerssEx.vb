' Draws a horizontal gradient band that scrolls sideways on a timer, as a busy indicator rather
' than a measure of progress. PaintBackground renders the Color1-to-Color2 gradient into a bitmap
' the size of the control. Each timer tick moves the offset sleft right by StepValue times
' stepPixels and repaints. OnPaint draws that bitmap twice, at sleft and one width to its left, so
' the band wraps around without a gap. Changing either color or the size rebuilds the bitmap, and
' StartRun and StopRun both put the offset back to 0.
Imports System.Drawing.Drawing2D
Public Class ProgerssEx
    Private img1 As Bitmap
    Private img2 As Bitmap

    ''' <summary>
    ''' Pixel offset of the leading copy of the band; the tick keeps it below Width so the two
    ''' copies in OnPaint cover the whole control.
    ''' </summary>
    Private sleft As Integer = 0
    Private c1 As Color
    Private c2 As Color
    Private stp As Integer
    ''' <summary>
    ''' Pixels per step unit, one hundredth of the width in whole pixels; a control narrower than
    ''' 100 pixels gets 0 and the band stands still.
    ''' </summary>
    Private stepPixels As Integer

    Public Property Interval() As Integer
        Set(ByVal value As Integer)
            Timer1.Interval = value
        End Set
        Get
            Return Timer1.Interval
        End Get
    End Property

    Public Property Color1() As Color
        Set(ByVal value As Color)
            c1 = value
            PaintBackground(c1, c2)
            Invalidate()
        End Set
        Get
            Return c1
        End Get
    End Property

    Public Property Color2() As Color
        Set(ByVal value As Color)
            c2 = value
            PaintBackground(c1, c2)
            Invalidate()
        End Set
        Get
            Return c2
        End Get
    End Property

    Public Property StepValue() As Integer
        Set(ByVal value As Integer)
            ' Held to 1..99, so every tick moves the band by at least one unit.
            stp = Math.Max(Math.Min(value, 99), 1)
        End Set
        Get
            Return stp
        End Get
    End Property

    Public Property Value() As Integer
        Set(ByVal value As Integer)
            ' The number set here is used directly as the pixel offset, held to 0..100.
            sleft = Math.Max(Math.Min(value, 100), 0)
            Invalidate()
        End Set
        Get
            Return sleft
        End Get
    End Property

    <System.ComponentModel.Browsable(True)> _
    Public Overloads Property Visible() As Boolean
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
        Get
            Return MyBase.Visible
        End Get
    End Property

    Public Property Enabled() As Boolean
        Set(ByVal value As Boolean)
            If value Then
                StartRun()
            Else
                StopRun()
            End If
        End Set
        Get
            Return Timer1.Enabled
        End Get
    End Property

    Public Sub StartRun()
        Value = 0
        Timer1.Enabled = True
    End Sub

    Public Sub StopRun()
        Value = 0
        Timer1.Enabled = False
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not img2 Is Nothing Then
            ' With Width 200 and sleft 50, one copy covers x 50..249 and the other x -150..49, so
            ' the visible 0..199 is fully drawn.
            e.Graphics.DrawImage(img2, sleft, 0)
            e.Graphics.DrawImage(img2, sleft - Me.Width, 0)

            If sleft >= Me.Width Then
                sleft = 0
            End If
        End If
    End Sub

    Protected Sub PaintBackground(ByVal c1 As Color, ByVal c2 As Color)
        If Me.Width = 0 Or Me.Height = 0 Then Return
        If img1 IsNot Nothing Then img1.Dispose()
        If img2 IsNot Nothing Then img2.Dispose()
        img1 = New Bitmap(Me.Width * 2, Me.Height)
        img2 = New Bitmap(Me.Width, Me.Height)

        Dim G As Graphics = Graphics.FromImage(img2)
        Dim r As New Rectangle(0, 0, img2.Width, img2.Height)
        Dim b As LinearGradientBrush

        b = New LinearGradientBrush(r, c1, c2, LinearGradientMode.Horizontal)
        ' A sigma bell with focus 0.5 puts Color2 in the middle and fades to Color1 at both edges,
        ' so the two side-by-side copies meet without a seam.
        b.SetSigmaBellShape(0.5F)
        G.FillRectangle(b, r)
        b.Dispose()
        G.Dispose()
    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()
        c1 = Color.White
        c2 = Color.FromArgb(255, 142, 35)
        stepPixels = Me.Width \ 100
        stp = 2
        PaintBackground(c1, c2)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' With Width 250, stepPixels is 2, and the default step of 2 moves the band 4 pixels per
        ' tick.
        sleft += stp * stepPixels
        ' A step that passes the width carries on from the same place in the next copy.
        If sleft >= Me.Width Then sleft -= Me.Width
        Invalidate()
    End Sub

    Private Sub ProgerssEx_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        stepPixels = Me.Width \ 100
        PaintBackground(c1, c2)
    End Sub
End Class
