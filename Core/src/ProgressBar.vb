' Draws a rounded progress bar with a border, an inner track, a gradient fill for the Value
' percentage, a shadow band along the top of the track, and centered text. CaleRegion turns the
' current size, BorderWidth, Round, ShodawHeight and Value into regions and rectangles held in
' fields. OnPaint only fills those, so any setter that changes the geometry calls CaleRegion
' before invalidating. The color properties are read at paint time, and the control is
' double-buffered and repainted on resize.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Partial Public Class ProgressBar
    Inherits Control

    Public Sub New()
        ' User painting with optimized double buffering avoids flicker, and ResizeRedraw repaints
        ' the whole control whenever its size changes.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or _
        ControlStyles.OptimizedDoubleBuffer Or _
        ControlStyles.ResizeRedraw Or _
        ControlStyles.UserPaint Or _
        ControlStyles.SupportsTransparentBackColor, _
        True)
    End Sub

    Private _round As Integer = 16
    Private _value As Integer = 0
    Private _sh As Integer = 10
    Public Overloads Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            Me.Invalidate()
        End Set
    End Property
    Public Property BorderColor() As Color = Color.White
    Public Property BorderWidth() As Integer = 2
    ''' <summary>
    ''' Stops for the Colors gradient; GDI+ needs as many positions as colors, starting at 0 and
    ''' ending at 1.
    ''' </summary>
    Public Property Postions() As Single() = New Single() {0.0F, 0.25F, 0.5F, 0.75F, 1.0F}
    Public Property ValueColor() As Color = Color.FromArgb(191, 213, 171)
    Public Property Colors() As Color() = New Color() {Color.FromArgb(227, 249, 202), _
    Color.FromArgb(217, 238, 193), Color.FromArgb(187, 207, 165), Color.FromArgb(167, 187, 148), _
    Color.FromArgb(145, 163, 124)}
    Public Property InnerColor() As Color = Color.FromArgb(219, 219, 219)
    Public Property ShadowColor() As Color = Color.Silver

    Private borderRegon, InnerRegon, ValueRegon, shadowRegon As Region
    Private rect As Rectangle
    Private shadowpath As GraphicsPath
    Private valueRect As Rectangle
    Private shadowRect As Rectangle

    Public Property ShodawHeight() As Integer
        Get
            Return _sh
        End Get
        Set(ByVal value As Integer)
            _sh = value
            CaleRegion()
            Me.Invalidate()
        End Set
    End Property

    Public Property Round() As Integer
        Get
            Return _round
        End Get
        Set(ByVal value As Integer)
            _round = value
            CaleRegion()
            Me.Invalidate()
        End Set
    End Property

    Public Property Value() As Integer
        Get
            Return _value
        End Get
        Set(ByVal value As Integer)
            ' Held to 0..100 because CaleRegion uses it as a percentage of the inner width.
            _value = Math.Max(0, Math.Min(100, value))
            Me.CaleRegion()
            Me.Invalidate()

        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        e.Graphics.SmoothingMode = SmoothingMode.HighQuality

        'paint boder 
        Using b As New SolidBrush(Me.BorderColor)
            e.Graphics.FillRegion(b, borderRegon)
        End Using
        'paint inner 
        Using b As New SolidBrush(Me.InnerColor)
            e.Graphics.FillRegion(b, InnerRegon)
        End Using

        'paint shadow
        If Not Me.shadowRegon Is Nothing Then
            ' In a path gradient blend, position 0 is the path's outline and 1 is its center, so
            ' the band is transparent at its edges and reaches ShadowColor toward its middle.
            Using brush As New PathGradientBrush(Me.shadowpath)
                Dim blend As New ColorBlend()
                blend.Positions = New Single() {0, 0.1F, 0.5F, 0.8F, 1.0F}
                blend.Colors = New Color() {Color.FromArgb(0, 0, 0, 0), Color.FromArgb(100, ShadowColor.R, ShadowColor.G, ShadowColor.B), ShadowColor, ShadowColor, ShadowColor}
                brush.InterpolationColors = blend
                e.Graphics.FillRegion(brush, Me.shadowRegon)
            End Using
        End If

        'paint value
        If Not Me.ValueRegon Is Nothing Then
            ' Clipping to the rounded inner area trims the square value rectangle to the track's
            ' corners.
            e.Graphics.Clip = InnerRegon
            Using b As New SolidBrush(Me.ValueColor)
                e.Graphics.FillRegion(b, Me.ValueRegon)
            End Using

            ' The gradient runs top to bottom over the value area; the Colors blend set below
            ' replaces Aqua and Azure.
            Using brush As New LinearGradientBrush(New Point(Me.valueRect.X, Me.valueRect.Y - 1), New Point(valueRect.X, valueRect.Bottom), Color.Aqua, Color.Azure)
                Dim blend As New ColorBlend()
                blend.Colors = Me.Colors
                blend.Positions = Me.Postions
                brush.InterpolationColors = blend
                e.Graphics.FillRegion(brush, Me.ValueRegon)
            End Using
        End If

        Dim showText As String = Me.Text
        If String.IsNullOrEmpty(showText) Then
            ' With no Text set, the label is the percentage, for example "30%".
            showText = Me.Value & "%"
        End If

        Dim sf As SizeF = e.Graphics.MeasureString(showText, Me.Font)
        Using b As New SolidBrush(Me.ForeColor)
            ' The label is centered in the client area, and CLng makes the halving an integer
            ' division.
            e.Graphics.DrawString(showText, Me.Font, b, Me.rect.X + CLng(rect.Width - sf.Width) \ 2, Me.rect.Y + CLng(rect.Height - sf.Height) \ 2)
        End Using

    End Sub


    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        ' A zero-area control keeps its previous regions.
        If Me.Width <= 0 Or _
        Me.Height <= 0 Then
            Return
        End If
        Me.CaleRegion()
    End Sub

    ''' <summary>
    ''' Builds what OnPaint fills: the rounded border, the inner area inset by BorderWidth, the
    ''' left Value % of it, and a ShodawHeight band along its top for the shadow.
    ''' </summary>
    Private Sub CaleRegion()
        rect = Me.ClientRectangle
        Dim inner As Rectangle = rect
        inner.Inflate(-BorderWidth, -BorderWidth)
        borderRegon = New Region(RanderHelper.GetRoundedRectPath(rect, Round))
        InnerRegon = New Region(RanderHelper.GetRoundedRectPath(inner, Round))

        ' With a client width of 204 and BorderWidth 2, the inner width is 200, so Value 30 gives
        ' a fill 200 * 30 \ 100 = 60 pixels wide.
        valueRect = New Rectangle(inner.X, inner.Y, inner.Width * Value \ 100, inner.Height)
        If Value > 0 Then
            ValueRegon = New Region(valueRect)
        Else
            ' No region means OnPaint skips the fill when Value is 0.
            ValueRegon = Nothing
        End If

        shadowRect = New Rectangle(inner.X, inner.Y, inner.Width, ShodawHeight)
        If ShodawHeight > 0 AndAlso inner.Width > 0 Then
            shadowpath = New GraphicsPath()
            shadowpath.AddRectangle(shadowRect)
            ' The shadow follows the inner area's rounded corners but covers only its top
            ' ShodawHeight rows.
            shadowRegon = InnerRegon.Clone()
            shadowRegon.Intersect(shadowRect)
        Else
            shadowpath = Nothing
            shadowRegon = Nothing
        End If
    End Sub

End Class
