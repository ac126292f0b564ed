' Draws a badge over a given rectangle when StateValue is above zero. The badge is either
' StateImage scaled into Size, or a filled circle sized around the number's text; in the second
' case draw overwrites Size with the measured size. Either way, GetLocation pins the badge to one
' of nine positions in the rectangle according to Align, and Offset then shifts it. GetLocation
' reads Size, so Size must hold the badge size before the position is computed.
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
'''  绘制提示类,以提示的形式进行显示
''' </summary>
Public Class RedRanderer

    Public Property StateImage As Bitmap
    Public Property Size As Size
    Private _align As ContentAlignment = ContentAlignment.TopRight
    Public Property Align As ContentAlignment
        Get
            Return Me._align
        End Get
        Set(ByVal value As ContentAlignment)
            ' Zero matches no ContentAlignment member, so it falls back to the TopRight default.
            If value = 0 Then
                Me._align = ContentAlignment.TopRight
            Else
                Me._align = value
            End If
        End Set
    End Property
    Public Property Offset As System.Drawing.Point
    Public Property StateFont As Font = SystemFonts.DefaultFont
    Public Property StateBackColor As System.Drawing.Color = Color.Red
    Public Property StateForeColor As System.Drawing.Color = Color.White
    Public Property StateValue As Integer = 0
    ''' <summary>
    ''' Draw text.
    ''' </summary>
    Public Sub draw(ByVal gr As Graphics, ByVal rect As Rectangle)
        ' A StateValue of zero or less draws nothing.
        If Me.StateValue > 0 Then
            If StateImage IsNot Nothing Then
                Dim loc As Point = Me.GetLocation(rect)
                loc.Offset(Me.Offset)
                ' In image mode the caller must set Size, and the whole image is scaled into that
                ' size.
                gr.DrawImage(Me.StateImage, New Rectangle(loc, Me.Size), New Rectangle(Point.Empty, Me.StateImage.Size), GraphicsUnit.Pixel)
            Else
                gr.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                Dim textSize As Size = TextRenderer.MeasureText(gr, Me.StateValue, Me.StateFont)
                Dim rectstate As Rectangle
                ' The badge is the text size plus 4 pixels each way, widened to at least its
                ' height so short numbers get a circle. For example, text 9x13 becomes 13x17 and
                ' then 17x17. Wider numbers keep their width and give an ellipse.
                rectstate.Size = New Size(textSize.Width + 4, textSize.Height + 4)
                If rectstate.Width < rectstate.Height Then
                    rectstate.Width = rectstate.Height
                End If
                ' Size must be stored before GetLocation runs, because GetLocation uses it to
                ' align the badge.
                Me.Size = rectstate.Size
                Dim loc As Point = Me.GetLocation(rect)
                loc.Offset(Me.Offset)
                rectstate.Location = loc
                Using bb As New SolidBrush(Me.StateBackColor)
                    ' Sweeping 0 to 360 degrees fills the whole ellipse in rectstate.
                    gr.FillPie(bb, rectstate, 0, 360)
                End Using
                Using stringformat As New StringFormat
                    stringformat.Alignment = StringAlignment.Center
                    stringformat.LineAlignment = StringAlignment.Center
                    stringformat.Trimming = StringTrimming.None
                    stringformat.FormatFlags = StringFormatFlags.LineLimit
                    Using br As New SolidBrush(Me.StateForeColor)
                        ' The text is centred in the badge and then moved 2 pixels right and 1
                        ' down. The number is converted to a string for both measuring and
                        ' drawing.
                        TextRenderer.DrawText(gr, Me.StateValue, Me.StateFont, New Point(rectstate.X + (rectstate.Width - textSize.Width) \ 2 + 2, (rectstate.Y + (rectstate.Height - textSize.Height) \ 2) + 1), Me.StateForeColor)
                    End Using
                End Using
            End If
        End If
    End Sub

    Private Function GetLocation(ByVal rect As Rectangle) As Point
        Dim loc As Point
        ' Positions are computed relative to the rectangle and then shifted by its location. For
        ' example, rect (10,20,100,40) with Size 18x18 and TopRight gives (82,0), then (92,20).
        ' Values outside the nine alignments leave the point at the rectangle's top-left corner.
        Select Case Me.Align
            Case ContentAlignment.BottomCenter
                loc = New Point((rect.Width - Me.Size.Width) \ 2, rect.Height - Me.Size.Height)
            Case ContentAlignment.BottomLeft
                loc = New Point(0, rect.Height - Me.Size.Height)
            Case ContentAlignment.BottomRight
                loc = New Point(rect.Width - Me.Size.Width, rect.Height - Me.Size.Height)
            Case ContentAlignment.MiddleCenter
                loc = New Point((rect.Width - Me.Size.Width) \ 2, (rect.Height - Me.Size.Height) \ 2)
            Case ContentAlignment.MiddleLeft
                loc = New Point(0, (rect.Height - Me.Size.Height) \ 2)
            Case ContentAlignment.MiddleRight
                loc = New Point(rect.Width - Me.Size.Width, (rect.Height - Me.Size.Height) \ 2)
            Case ContentAlignment.TopCenter
                loc = New Point((rect.Width - Me.Size.Width) \ 2, 0)
            Case ContentAlignment.TopLeft
                loc = New Point(0, 0)
            Case ContentAlignment.TopRight
                loc = New Point(rect.Width - Me.Size.Width, 0)
        End Select
        loc.Offset(rect.Location)
        Return loc
    End Function

End Class
