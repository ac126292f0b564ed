' Draws a transparent, double-buffered container in one of two shapes: a group box whose header
' tab rises at the top-left above a wider body, or a plain rounded panel. The outline is built
' once as a GraphicsPath in OnSizeChanged and kept in BorderPath. Setters that change the shape
' (Style, Round, HeadHeight, Text) call OnSizeChanged(Nothing) to rebuild it, while the colour
' setters only repaint. OnPaint fills that path, draws the optional icon and the header text, then
' strokes the border. The ParentControlDesigner attribute lets child controls be dropped onto it
' in the forms designer.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing

<Designer("System.Windows.Forms.Design.ParentControlDesigner, System.Design")> _
Partial Public Class ss_Group
    Inherits UserControl
    Public Sub New()
        InitializeComponent()
        ' User painting with double buffering avoids flicker, and SupportsTransparentBackColor
        ' must be set before the transparent colour below is accepted.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint _
        Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.SupportsTransparentBackColor, True)
        ' The base colour stays transparent so the parent shows outside the outline; the shadowing
        ' BackColor property only fills the inside of BorderPath.
        MyBase.BackColor = Color.Transparent
    End Sub
    Public Enum GroupStyle
        Group = 0
        Panel = 1
    End Enum
    Private _bdcolor As Color = Color.FromArgb(229, 140, 35)
    Private _round As Int32 = 4
    Private _style As GroupStyle = GroupStyle.Group
    Private _headc As Color = Color.FromArgb(168, 38, 45)
    Private _headH As Int32 = 30
    Private _backcolor As Color
    Public Overloads Property BackColor() As Color
        Get
            Return _backcolor
        End Get
        Set(ByVal Value As Color)
            _backcolor = Value
            Invalidate()
        End Set
    End Property
    Public Property Style() As GroupStyle
        Get
            Return _style
        End Get
        Set(ByVal Value As GroupStyle)
            _style = Value
            ' The outline depends on Style, so BorderPath is rebuilt; OnSizeChanged passes only a
            ' real size change on to the base, so Nothing rebuilds the outline alone.
            OnSizeChanged(Nothing)
            Invalidate()
        End Set
    End Property
    Public Property BorderColor() As Color
        Get
            Return _bdcolor
        End Get
        Set(ByVal Value As Color)
            _bdcolor = Value
            Invalidate()
        End Set
    End Property
    Public Property BorderWidth() As Int32 = 1
    Public Property Round() As Int32
        Get
            Return _round
        End Get
        Set(ByVal Value As Int32)
            _round = Value
            OnSizeChanged(Nothing)
            Invalidate()
        End Set
    End Property
    Public Property Icon() As Bitmap
    Public Property IconSize() As Size = New Size(18, 18)
    Public Property HeadHeight() As Integer
        Get
            Return _headH
        End Get
        Set(ByVal Value As Integer)
            _headH = Value
            OnSizeChanged(Nothing)
            Invalidate()
        End Set
    End Property
    Public Property HeadFont() As Font = Control.DefaultFont
    Public Property HeadForeColor() As Color
        Get
            Return _headc
        End Get
        Set(ByVal Value As Color)
            _headc = Value
            Invalidate()
        End Set
    End Property
    Public Property IconIndent() As Int32 = 5
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal Value As String)
            MyBase.Text = Value
            OnSizeChanged(Nothing)
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' This is the width of the box the header text is centred in. It is set as a side effect of
    ''' building the outline: text width plus 30 in Group style, and plain text width in Panel
    ''' style.
    ''' </summary>
    Private Property HeadWidth() As Integer
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        ' Setters pass Nothing, so the Resize and SizeChanged events are raised only for real size
        ' changes.
        If e IsNot Nothing Then MyBase.OnSizeChanged(e)
        If BorderPath IsNot Nothing Then BorderPath.Dispose()
        ' The rectangle is shrunk by BorderWidth so the stroked border stays inside the control's
        ' bounds.
        Dim rec As New Rectangle(0, 0, Width - BorderWidth, Height - BorderWidth)
        If Style = GroupStyle.Group Then
            BorderPath = GetGroupPath(rec, Round)
        Else
            BorderPath = GetRoundedRectPath(rec, Round)
            HeadWidth = GetHeadWidth()
        End If
        Invalidate()
    End Sub
    Private BorderPath As Drawing2D.GraphicsPath
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Using b As New SolidBrush(BackColor)
            e.Graphics.FillPath(b, BorderPath)
        End Using

        If Not Icon Is Nothing Then
            ' The icon is centred vertically in the header; with HeadHeight 30 and IconSize 18 its
            ' top is (30 - 18) \ 2 = 6.
            Dim ImageRect As New Rectangle(IconIndent, (HeadHeight - IconSize.Height) \ 2, IconSize.Width, IconSize.Height)
            e.Graphics.DrawImage(Icon, ImageRect, New Rectangle(Point.Empty, Icon.Size), GraphicsUnit.Pixel)
        End If

        Using sf As New StringFormat(), sb As New SolidBrush(HeadForeColor)
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Center
            ' The text is centred in a HeadWidth by HeadHeight box, so in Panel style, where
            ' HeadWidth is only the text width, it starts at the left edge.
            e.Graphics.DrawString(Text, HeadFont, sb, New Rectangle(0, 0, HeadWidth, HeadHeight), sf)
        End Using

        Using pen As New Pen(BorderColor, BorderWidth)
            e.Graphics.DrawPath(pen, BorderPath)
        End Using
    End Sub
    Private Function GetRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As Drawing2D.GraphicsPath
        Dim path As New Drawing2D.GraphicsPath()
        If radius > 0 Then
            ' Round is the side of the arc's bounding square, so each corner's radius is half of
            ' it; Round 4 gives a 2-pixel curve.
            Dim arcRect As New Rectangle(rect.Location, New Size(radius, radius))
            path.AddArc(arcRect, 180, 90)
            arcRect.X = rect.Right - radius
            path.AddArc(arcRect, 270, 90)
            arcRect.Y = rect.Bottom - radius
            path.AddArc(arcRect, 0, 90)
            arcRect.X = rect.Left
            path.AddArc(arcRect, 90, 90)
            path.CloseFigure()
        Else
            path.AddRectangle(rect)
        End If
        Return path
    End Function
    ''' <summary>
    ''' The arcs run clockwise: the top-left corner, the tab's top-right corner, a curve at the
    ''' tab's foot, then the body's top-right, bottom-right and bottom-left corners.
    ''' </summary>
    Private Function GetGroupPath(ByVal rect As Rectangle, ByVal radius As Integer) As Drawing2D.GraphicsPath
        Dim path As New Drawing2D.GraphicsPath()
        If radius > 0 Then
            Dim lblSize As Size = TextRenderer.MeasureText(Text, HeadFont)
            ' The 30 pixels pad the tab around its label; a label 60 pixels wide makes a tab
            ' spanning 0 to 90.
            HeadWidth = lblSize.Width + 30
            Dim arcRect As New Rectangle(rect.Location, New Size(radius, radius))
            path.AddArc(arcRect, 180, 90)
            arcRect.X = HeadWidth - radius
            path.AddArc(arcRect, 270, 90)
            arcRect.X = HeadWidth
            arcRect.Y = HeadHeight - radius
            ' The negative sweep runs the arc backwards, giving a concave curve where the tab
            ' meets the body's top edge.
            path.AddArc(arcRect, 180, -90)
            arcRect.X = rect.Right - radius
            arcRect.Y = HeadHeight
            path.AddArc(arcRect, 270, 90)
            arcRect.Y = rect.Bottom - radius
            path.AddArc(arcRect, 0, 90)
            arcRect.X = rect.Left
            path.AddArc(arcRect, 90, 90)
            path.CloseFigure()
        Else
            HeadWidth = TextRenderer.MeasureText(Text, HeadFont).Width + 30
            ' With no rounding, the same outline is six straight-edged points: the tab's corners,
            ' then the body's corners at HeadHeight and the bottom.
            path.AddPolygon(New Point() {rect.Location, New Point(HeadWidth, 0), New Point(HeadWidth, HeadHeight), New Point(rect.Width, _
                         HeadHeight), New Point(rect.Width, rect.Height), New Point(0, rect.Height)})
            path.CloseFigure()
        End If
        Return path
    End Function
    Private Function GetHeadWidth() As Integer
        ' Unlike the Group outline, no padding is added here.
        Return TextRenderer.MeasureText(Text, HeadFont).Width
    End Function
End Class
