' Builds GraphicsPath outlines for rectangles with rounded corners and reads the screen's scaling
' factor. GetRoundedRectPath rounds all four corners or none. CreatePath picks which corners to
' round through the nested RoundStyle enum and can pull the right and bottom edges in by one
' pixel. The returned paths are disposable objects owned by the caller.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Public Class RanderHelper
    ''' <summary>
    ''' return a rounded rectangle gp
    ''' </summary>
    Public Shared Function GetRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
        ' The radius is used as the width and height of each corner's arc box, so the visible
        ' curve is half as wide. For example, rect (0,0,100,50) with radius 20 places arc boxes at
        ' (0,0), (80,0), (80,30) and (0,30), traced clockwise. The path joins the arcs with
        ' straight edges.
        Dim gp As GraphicsPath = New GraphicsPath
        If radius > 0 Then
            Dim ir As Rectangle = New Rectangle(rect.Location, New Size(radius, radius))
            gp.AddArc(ir, 180, 90)
            ir.X = (rect.Right - radius)
            gp.AddArc(ir, 270, 90)
            ir.Y = (rect.Bottom - radius)
            gp.AddArc(ir, 0, 90)
            ir.X = rect.Left
            gp.AddArc(ir, 90, 90)
            gp.CloseFigure()
        Else
            ' A radius of zero or less gives a plain rectangle.
            gp.AddRectangle(rect)
        End If
        Return gp
    End Function

    ''' <summary>
    ''' return dpi multiifier
    ''' </summary>
    Public Shared Function GetDpi() As Decimal
        ' A window handle of zero gives a Graphics for the whole screen. A DpiX of 144 returns
        ' 1.5, and 96 returns 1.
        Using g As Drawing.Graphics = Drawing.Graphics.FromHwnd(IntPtr.Zero)
            Return CDec(g.DpiX / 96)
        End Using
    End Function

    Public Shared Function CreatePath(ByVal rect As Rectangle, ByVal radius As Integer, ByVal style As RoundStyle, ByVal correction As Boolean) As GraphicsPath
        Dim path As GraphicsPath = New GraphicsPath()
        ' When correction is True, each right or bottom coordinate moves in by one, because
        ' Rectangle.Right and Bottom lie one pixel past the last column and row. For example, rect
        ' (0,0,100,40) with radius 10 places the top-right arc box at x 89 instead of 90.
        Dim cal As Integer = If(correction, 1, 0)
        Select Case style
            Case RoundStyle.None
                path.AddRectangle(rect)
            Case RoundStyle.All
                path.AddArc(rect.X, rect.Y, radius, radius, 180, 90)
                path.AddArc(rect.Right - radius - cal, rect.Y, radius, radius, 270, 90)
                path.AddArc(rect.Right - radius - cal, rect.Bottom - radius - cal, radius, radius, 0, 90)
                path.AddArc(rect.X, rect.Bottom - radius - cal, radius, radius, 90, 90)
            Case RoundStyle.Left
                ' In each one-side style, the two rounded corners are arcs and the square side is
                ' one line. The path links each piece to the next with a straight segment, and
                ' CloseFigure then joins the end back to the start, which completes the square
                ' corners.
                path.AddArc(rect.X, rect.Y, radius, radius, 180, 90)
                path.AddLine(rect.Right - cal, rect.Y, rect.Right - cal, rect.Bottom - cal)
                path.AddArc(rect.X, rect.Bottom - radius - cal, radius, radius, 90, 90)
            Case RoundStyle.Right
                path.AddArc(rect.Right - radius - cal, rect.Y, radius, radius, 270, 90)
                path.AddArc(rect.Right - radius - cal, rect.Bottom - radius - cal, radius, radius, 0, 90)
                path.AddLine(rect.X, rect.Bottom - cal, rect.X, rect.Y)
            Case RoundStyle.Top
                path.AddArc(rect.X, rect.Y, radius, radius, 180, 90)
                path.AddArc(rect.Right - radius - cal, rect.Y, radius, radius, 270, 90)
                path.AddLine(rect.Right - cal, rect.Bottom - cal, rect.X, rect.Bottom - cal)
            Case RoundStyle.Bottom
                path.AddArc(rect.Right - radius - cal, rect.Bottom - radius - cal, radius, radius, 0, 90)
                path.AddArc(rect.X, rect.Bottom - radius - cal, radius, radius, 90, 90)
                path.AddLine(rect.X, rect.Y, rect.Right - cal, rect.Y)
        End Select
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Selects the corners CreatePath rounds. None gives a plain rectangle, All rounds every
    ''' corner, and each side value rounds the two corners on that side.
    ''' </summary>
    Public Enum RoundStyle
        None
        All
        Left
        Right
        Top
        Bottom
    End Enum
End Class
