Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

''' <summary>
''' 圆角无Panel
''' </summary>
<Designer("System.Windows.Forms.Design.ParentControlDesigner, System.Design")> _
Public Partial Class RoundPanel
    Inherits UserControl
 
    Private _bdcolor As Color
    ''' <summary>
    ''' Gets or sets the color of border
    ''' </summary>
    Public Property BorderColor As Color
        Get
            Return Me._bdcolor
        End Get
        Set(ByVal value As Color)
            Me._bdcolor = value
            Me.Invalidate()
        End Set
    End Property

    Private _round As Integer
    ''' <summary>
    ''' Gets or sets the radius of round
    ''' </summary>
    Public Property Round As Integer
        Get
            Return Me._round
        End Get
        Set(ByVal value As Integer)
            Me._round = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the image of head of this control.
    ''' </summary>
    Public Property HeadBackImage As Bitmap

    Private _headft As Font
    ''' <summary>
    ''' Gets or sets the font of head of this control.
    ''' </summary>
    Public Property HeadFont As Font
        Get
            ' Until a head font is set, the head text uses the panel's own Font.
            Return If(Me._headft, Me.Font)
        End Get
        Set(ByVal value As Font)
            Me._headft = value
            Me.Invalidate()
        End Set
    End Property

    Private _headtxt As String
    ''' <summary>
    ''' Gets or sets the text of head of this control.
    ''' </summary>
    Public Property HeadText As String
        Get
            Return Me._headtxt
        End Get
        Set(ByVal value As String)
            Me._headtxt = value
            Me.Invalidate()
        End Set
    End Property

    Private _headfc As Color
    ''' <summary>
    ''' Gets or sets the color of head
    ''' </summary>
    Public Property HeadForeColor As Color
        Get
            Return Me._headfc
        End Get
        Set(ByVal value As Color)
            Me._headfc = value
            Me.Invalidate()
        End Set
    End Property

    Private _icon As Bitmap
    ''' <summary>
    ''' Gets or sets the icon of head
    ''' </summary>
    Public Property Icon As Bitmap
        Get
            Return Me._icon
        End Get
        Set(ByVal value As Bitmap)
            Me._icon = value
            Me.Invalidate()
        End Set
    End Property

    Private _iconSz As Size
    ''' <summary>
    ''' Gets or sets the icon size
    ''' </summary>
    Public Property IconSize As Size
        Get
            Return Me._iconSz
        End Get
        Set(ByVal value As Size)
            Me._iconSz = value
            Me.Invalidate()
        End Set
    End Property

    Private _headH As Integer
    ''' <summary>
    ''' Gets or sets the height of Head
    ''' </summary>
    Public Property HeadHeight As Integer
        Get
            Return Me._headH
        End Get
        Set(ByVal value As Integer)
            Me._headH = value
            Me.Invalidate()
        End Set
    End Property

    Private _iconidt As Integer
    ''' <summary>
    ''' Gets or sets the indent of icon
    ''' </summary>
    Public Property IconIndent As Integer
        Get
            Return Me._iconidt
        End Get
        Set(ByVal value As Integer)
            Me._iconidt = value
            Me.Invalidate()
        End Set
    End Property

    Private _textidt As Integer
    ''' <summary>
    ''' Gets or sets the indent of text
    ''' </summary>
    Public Property TextIndent As Integer
        Get
            Return Me._textidt
        End Get
        Set(ByVal value As Integer)
            Me._textidt = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        ' The Region clips the control to the rounded shape. It is rebuilt on every resize because
        ' the path depends on the client size.
        Dim old As Region = Me.Region
        Using gp As GraphicsPath = Me.GetRoundedRectPath(Me.ClientRectangle, Me.Round)
            Me.Region = New Region(gp)
        End Using
        If old IsNot Nothing Then old.Dispose()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The paint order is header image, icon, text, then border. The border comes last so it
        ' lies over the header contents.
        MyBase.OnPaint(e)
        If Me.HeadBackImage IsNot Nothing Then
            Using ia As ImageAttributes = New ImageAttributes
                ' TileFlipXY stops the stretched edges from blending with empty pixels beyond the
                ' image, which would otherwise leave a faint border where the header image is
                ' scaled.
                ia.SetWrapMode(WrapMode.TileFlipXY)
                ' The whole header image is stretched to the control width by HeadHeight, whatever
                ' its aspect ratio.
                e.Graphics.DrawImage(Me.HeadBackImage, New Rectangle(0, 0, Me.Width, Me.HeadHeight),
                            0, 0, Me.HeadBackImage.Width, Me.HeadBackImage.Height, GraphicsUnit.Pixel, ia)
            End Using

        End If
        If Me.Icon IsNot Nothing Then
            ' The icon is centered vertically in the header. With HeadHeight 30 and IconSize
            ' height 16, y is 7.
            e.Graphics.DrawImage(Me.Icon,
                                 New Rectangle(Me.IconIndent, (Me.HeadHeight - Me.IconSize.Height) \ 2, Me.IconSize.Width, Me.IconSize.Height),
                                 New Rectangle(Point.Empty, Me.Icon.Size), GraphicsUnit.Pixel)
        End If
        If Not String.IsNullOrEmpty(Me.HeadText) Then
            ' Text starts after the icon, plus TextIndent. With IconIndent 8, icon width 16 and
            ' TextIndent 4 it starts at 28. Without an icon it starts at TextIndent alone.
            Dim idx As Integer = If(Me.Icon Is Nothing, 0, Me.IconSize.Width + Me.IconIndent)
            Dim lidx As Integer = idx + Me.TextIndent
            Using sf As StringFormat = New StringFormat
                sf.Alignment = StringAlignment.Near
                sf.LineAlignment = StringAlignment.Center
                sf.Trimming = StringTrimming.EllipsisCharacter
                Using br As SolidBrush = New SolidBrush(HeadForeColor)
                    ' Text is vertically centered in the header, starting 1 pixel down. Text that
                    ' is too long is cut with an ellipsis at the right edge.
                    e.Graphics.DrawString(Me.HeadText, Me.HeadFont, br, New Rectangle(lidx, 1, Me.Width - lidx, Me.HeadHeight - 1), sf)
                End Using
            End Using
        End If
        ' The 2-pixel pen is centered on the path edge. The outer half lies outside the client
        ' area and the Region, so about 1 pixel of border shows.
        Using p As Pen = New Pen(BorderColor, 2), gp As GraphicsPath = Me.GetRoundedRectPath(Me.ClientRectangle, Me.Round)
            e.Graphics.DrawPath(p, gp)
        End Using
    End Sub

    ''' <summary>
    ''' This uses the same geometry as RanderHelper.GetRoundedRectPath: Round is the side of each
    ''' corner's arc box, and zero or less gives a plain rectangle.
    ''' </summary>
    Private Function GetRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim gp As GraphicsPath = New GraphicsPath
        If radius > 0 Then
            Dim ir As Rectangle = New Rectangle(rect.Location, New Size(radius, radius))
            gp.AddArc(ir, 180, 90)
            ir.X = rect.Right - radius
            gp.AddArc(ir, 270, 90)
            ir.Y = rect.Bottom - radius
            gp.AddArc(ir, 0, 90)
            ir.X = rect.Left
            gp.AddArc(ir, 90, 90)
            gp.CloseFigure()
        Else
            gp.AddRectangle(rect)
        End If
        Return gp
    End Function

End Class
