' Draws a small square button onto a Graphics with one of eight vector glyphs (such as a cross,
' bar, rectangles or triangles) or with one of three user bitmaps. The look is chosen from the
' live cursor position and the left mouse button. Draw first works out State, then renders into an
' offscreen bitmap of Size. It stretches the image for that state across the bitmap, or calls
' DrawBox when there is none, and finally copies the bitmap's InnerRect region onto OutRect.
' OutRect, InnerRect and Size must be set before Draw is called, and the owner must have a Parent.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class BoxRanderer
    Private owner As Control

    Public Sub New(ByVal o As Control)
        owner = o
        ' Without images the glyph is drawn in these colours.
        NormalForeColor = Color.DimGray
        HoverForeColor = Color.White
        HoverBackColor = Color.IndianRed
        HoverBorderColor = Color.IndianRed
        PressForeColor = Color.White
        PressBackColor = Color.DarkRed
        PressBorderColor = Color.DarkRed
    End Sub

    ''' <summary>
    ''' OutRect is in owner.Parent's client coordinates, because the hit test maps the cursor there.
    ''' InnerRect is a region of the offscreen bitmap, which DrawBox also fills as the background.
    ''' </summary>
    Public OutRect, InnerRect As Rectangle
    Public Size As Size

    Public Enum BoxStyle As Integer
        Close
        Max
        MaxRes
        Min
        Left
        Right
        Up
        Down
    End Enum

    Public Enum MouseState As Integer
        Normal
        Hover
        Press
    End Enum

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Style As BoxStyle
    Public Property State As MouseState

    Public Property NormalForeColor As Color
    Public Property NormalBackColor As Color
    Public Property NormalBorderColor As Color

    Public Property HoverForeColor As Color
    Public Property HoverBackColor As Color
    Public Property HoverBorderColor As Color

    Public Property PressForeColor As Color
    Public Property PressBackColor As Color
    Public Property PressBorderColor As Color

    Public Property NormalImg As Bitmap
    Public Property HoverImg As Bitmap
    Public Property PressImg As Bitmap

    Public Sub Draw(gr As Graphics)
        ' If owner has no Parent, this throws a NullReferenceException.
        Dim cursorPoint = owner.Parent.PointToClient(Cursor.Position)

        If OutRect.Contains(cursorPoint) Then
            ' This is an equality test, so the left button held together with another button
            ' counts as Hover, not Press.
            If Control.MouseButtons = System.Windows.Forms.MouseButtons.Left Then
                State = MouseState.Press
            Else
                State = MouseState.Hover
            End If
        Else
            State = MouseState.Normal
        End If

        ' A zero width or height in Size makes the Bitmap constructor throw.
        Using bmp As New Bitmap(Size.Width, Size.Height)
            Using g = Graphics.FromImage(bmp)
                g.SmoothingMode = SmoothingMode.AntiAlias
                Dim img As Bitmap = Nothing

                Select Case State
                    Case MouseState.Normal
                        img = NormalImg
                    Case MouseState.Press
                        img = PressImg
                    Case MouseState.Hover
                        img = HoverImg
                End Select

                If img IsNot Nothing Then
                    ' The image is stretched to the whole of Size whatever its own dimensions, so
                    ' a 16x16 image on a 24x24 Size is scaled up.
                    g.DrawImage(img, New Rectangle(Point.Empty, Size), New Rectangle(Point.Empty, img.Size), GraphicsUnit.Pixel)
                Else
                    DrawBox(g)
                End If
            End Using

            ' Only InnerRect of the bitmap reaches the target, scaled to OutRect. With InnerRect
            ' equal to (0,0,Size) and OutRect the same size, the copy is 1:1.
            gr.DrawImage(bmp, OutRect, InnerRect, GraphicsUnit.Pixel)
        End Using
    End Sub

    Private Sub DrawBox(g As Graphics)
        ' New Color is Color.Empty, whose alpha is 0. The Normal back and border colours are never
        ' set in the constructor, so the Normal state shows no background or border until they are
        ' assigned.
        Dim backColor As New Color
        Dim foreColor As New Color
        Dim borderColor As New Color

        Select Case State
            Case MouseState.Hover
                backColor = HoverBackColor
                foreColor = HoverForeColor
                borderColor = HoverBorderColor

            Case MouseState.Normal
                backColor = NormalBackColor
                foreColor = NormalForeColor
                borderColor = NormalBorderColor

            Case MouseState.Press
                backColor = PressBackColor
                foreColor = PressForeColor
                borderColor = PressBorderColor
        End Select

        Using b As New SolidBrush(backColor)
            g.FillRectangle(b, InnerRect)
        End Using

        Using p As New Pen(borderColor, 1)
            ' Width and height are reduced by 1 so the right and bottom edges of the 1-pixel pen
            ' fall inside the bitmap.
            g.DrawRectangle(p, New Rectangle(0, 0, Size.Width - 1, Size.Height - 1))
        End Using

        ' Glyphs are drawn in a fixed 18x18 cell centred in Size. For example, Size 30x24 gives x
        ' = 12 >> 1 = 6 and y = 6 >> 1 = 3. A Size smaller than 18 makes the offsets negative, and
        ' the glyph is clipped.
        Dim imageSize As New Size(18, 18)
        Dim x = (Size.Width - imageSize.Width) >> 1
        Dim y = (Size.Height - imageSize.Height) >> 1

        Select Case Style
            Case BoxStyle.Close
                Using p As New Pen(foreColor, 2)
                    ' The two diagonals run from (4,4) to (13,13) and from (4,13) to (13,4) within
                    ' the cell.
                    g.DrawLine(p, New Point(4 + x, 4 + y), New Point(imageSize.Width - 5 + x, imageSize.Height - 5 + y))
                    g.DrawLine(p, New Point(4 + x, imageSize.Height - 5 + y), New Point(imageSize.Width - 5 + x, 4 + y))
                End Using

            Case BoxStyle.Min
                ' Antialiasing is switched off here so that axis-aligned edges stay sharp. The
                ' setting only affects this temporary Graphics.
                g.SmoothingMode = SmoothingMode.None
                Using b As New SolidBrush(foreColor)
                    ' The bar is 9x3 pixels at (4,7) in the cell.
                    g.FillRectangle(b, New Rectangle(x + 4, y + 7, imageSize.Width - 9, 3))
                End Using

            Case BoxStyle.Max
                g.SmoothingMode = SmoothingMode.None
                Using p As New Pen(foreColor, 2)
                    g.DrawRectangle(p, New Rectangle(x + 4, y + 5, imageSize.Width - 9, imageSize.Height - 11))
                End Using

            Case BoxStyle.MaxRes
                g.SmoothingMode = SmoothingMode.None
                Using p As New Pen(foreColor, 2)
                    ' The front rectangle is 5x5 at (5,8). The polyline from (6,5) to (13,5) to
                    ' (13,12) draws the top and right edges of a second rectangle behind it.
                    g.DrawRectangle(p, New Rectangle(x + 5, y + 8, imageSize.Width - 13, imageSize.Height - 13))

                    g.DrawLines(p, New Point() {New Point(x + 6, y + 5), _
                                                 New Point(x + imageSize.Width - 5, y + 5), _
                                                 New Point(x + imageSize.Width - 5, y + imageSize.Height - 6)})
                End Using

            Case BoxStyle.Left
                Using b As New SolidBrush(foreColor)
                    ' The vertical edge lies at x=12 from y=5 to y=12, and the tip is at (5,9).
                    ' Right mirrors this with its edge at x=5 and its tip at (12,9).
                    g.FillPolygon(b, New Point() {New Point(imageSize.Width - 6 + x, 5 + y), _
                                                  New Point(imageSize.Width - 6 + x, imageSize.Height - 6 + y), _
                                                  New Point(5 + x, imageSize.Height \ 2 + y)})
                End Using

            Case BoxStyle.Right
                Using b As New SolidBrush(foreColor)
                    g.FillPolygon(b, New Point() {New Point(5 + x, 5 + y), _
                                                  New Point(5 + x, imageSize.Height - 6 + y), _
                                                  New Point(imageSize.Width - 6 + x, imageSize.Height \ 2 + y)})
                End Using
            Case BoxStyle.Up
                Using b As New SolidBrush(foreColor)
                    ' The base lies at y=11 from x=4 to x=13, and the apex is at (9,5). Down flips
                    ' this with its base at y=6 and its tip at (9,11).
                    g.FillPolygon(b, New Point() {New Point(4 + x, imageSize.Height - 7 + y), _
                                                  New Point(imageSize.Width - 5 + x, imageSize.Height - 7 + y), _
                                                  New Point(imageSize.Width \ 2 + x, 5 + y)})
                End Using

            Case BoxStyle.Down
                Using b As New SolidBrush(foreColor)
                    g.FillPolygon(b, New Point() {New Point(4 + x, 6 + y), _
                                                  New Point(imageSize.Width - 5 + x, 6 + y), _
                                                  New Point(imageSize.Width \ 2 + x, imageSize.Height - 7 + y)})
                End Using
        End Select
    End Sub
End Class
