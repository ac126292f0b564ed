' Renders one line of text where each character that appears in MaskString is drawn inside its own
' filled box, in MaskFont and MaskForeColor on MaskBackColor, while the other characters are
' grouped into runs drawn in the control's Font and ForeColor. Each paint goes from OnPaint to
' DrawText, which clears to BackColor and asks DrawToImage for a bitmap of the line. DrawToImage
' measures the layout first, then has Draw paint onto that bitmap, and DrawText places the result
' by TextAlign. Every property setter invalidates, so a change shows on the next paint.
Imports System.ComponentModel, System.Drawing.Text, System.Drawing.Drawing2D, System.Drawing
Public Class MarkLabel
    Inherits Control
    Private agn As ContentAlignment = ContentAlignment.MiddleLeft
    Public Property TextAlign() As ContentAlignment
        Get
            Return agn
        End Get
        Set(ByVal value As ContentAlignment)
            agn = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Characters to be boxed. Each text character is looked up here with IndexOf, so order and
    ''' duplicates do not matter, and an empty value leaves the whole text as one plain run.
    ''' </summary>
    Private MS As String = String.Empty
    Private mbc As Color
    Public Property MaskBackColor() As Color
        Get
            Return mbc
        End Get
        Set(ByVal value As Color)
            mbc = value
            Invalidate()
        End Set
    End Property
    Private mf As Font
    Public Property MaskFont() As Font
        Get
            ' Until a mask font is set, the marked characters use the label's own Font.
            Return If(mf, Font)
        End Get
        Set(ByVal value As Font)
            mf = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Box size for each marked character. Its width sets how far a marked character advances, and
    ''' its height is used only to centre the box.
    ''' </summary>
    Private msize As Size
    ''' <summary>
    ''' Corner radius of the boxes. A value of 0 draws square boxes, and any other value goes
    ''' through RanderHelper.GetRoundedRectPath.
    ''' </summary>
    Private rds As Integer
    Private _autosize As Boolean
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    <Browsable(True)> Overrides Property AutoSize() As Boolean
        Get
            Return MyBase.AutoSize
        End Get
        Set(ByVal value As Boolean)
            ' When true, DrawToImage resizes the control to the measured line on every paint.
            MyBase.AutoSize = value
            Invalidate()
        End Set
    End Property
    Private mfc As Color
    Public Property MaskForeColor() As Color
        Get
            Return mfc
        End Get
        Set(ByVal value As Color)
            mfc = value
            Invalidate()
        End Set
    End Property
    Public Property MaskString() As String
        Get
            Return MS
        End Get
        Set(ByVal value As String)
            MS = value
            Invalidate()
        End Set
    End Property
    Public Property Radius() As Integer
        Get
            Return rds
        End Get
        Set(ByVal value As Integer)
            rds = value
            Invalidate()
        End Set
    End Property
    Public Property MaskSize() As Size
        Get
            Return msize
        End Get
        Set(ByVal value As Size)
            msize = value
            Invalidate()
        End Set
    End Property
    Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
            Invalidate()
        End Set
    End Property
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        DrawText(e.Graphics)
    End Sub
    Private Sub DrawText(ByVal gr As Graphics)
        ' Clearing the whole client area first removes the previous line, because the bitmap
        ' covers only the measured text.
        Using b As New SolidBrush(BackColor)
            gr.FillRectangle(b, ClientRectangle)
        End Using
        ' An empty text measures 0 by 0, and no bitmap can be made that small.
        If Text.Length = 0 Then Return
        Dim singleLineBitmap As Bitmap = DrawToImage(gr)
        ' Each case places the line bitmap by integer division. With Height 30 and a bitmap 17
        ' high, the vertical offset is (30 - 17) \ 2 = 6. A bitmap larger than the control gets a
        ' negative offset and is cut at the edges. The alignment starts as MiddleLeft.
        Select Case agn
            Case ContentAlignment.MiddleLeft
                gr.DrawImage(singleLineBitmap, New Rectangle(0, (Height - singleLineBitmap.Height) \ 2, singleLineBitmap.Width, singleLineBitmap.Height), New Rectangle(Point.Empty, singleLineBitmap.Size), GraphicsUnit.Pixel)
            Case ContentAlignment.MiddleRight
                gr.DrawImage(singleLineBitmap, New Rectangle(Width - singleLineBitmap.Width, (Height - singleLineBitmap.Height) \ 2, singleLineBitmap.Width, singleLineBitmap.Height), New Rectangle(Point.Empty, singleLineBitmap.Size), GraphicsUnit.Pixel)
            Case ContentAlignment.BottomCenter
                gr.DrawImage(singleLineBitmap, New Rectangle((Width - singleLineBitmap.Width) \ 2, Height - singleLineBitmap.Height, singleLineBitmap.Width, singleLineBitmap.Height), New Rectangle(Point.Empty, singleLineBitmap.Size), GraphicsUnit.Pixel)
            Case ContentAlignment.BottomLeft
                gr.DrawImage(singleLineBitmap, New Rectangle(0, Height - singleLineBitmap.Height, singleLineBitmap.Width, singleLineBitmap.Height), New Rectangle(Point.Empty, singleLineBitmap.Size), GraphicsUnit.Pixel)
            Case ContentAlignment.BottomRight
                gr.DrawImage(singleLineBitmap, New Rectangle(Width - singleLineBitmap.Width, Height - singleLineBitmap.Height, singleLineBitmap.Width, singleLineBitmap.Height), New Rectangle(Point.Empty, singleLineBitmap.Size), GraphicsUnit.Pixel)
            Case ContentAlignment.MiddleCenter
                gr.DrawImage(singleLineBitmap, New Rectangle((Width - singleLineBitmap.Width) \ 2, (Height - singleLineBitmap.Height) \ 2, singleLineBitmap.Width, singleLineBitmap.Height), New Rectangle(Point.Empty, singleLineBitmap.Size), GraphicsUnit.Pixel)
            Case ContentAlignment.TopCenter
                gr.DrawImage(singleLineBitmap, New Rectangle((Width - singleLineBitmap.Width) \ 2, 0, singleLineBitmap.Width, singleLineBitmap.Height), New Rectangle(Point.Empty, singleLineBitmap.Size), GraphicsUnit.Pixel)
            Case ContentAlignment.TopLeft
                gr.DrawImage(singleLineBitmap, New Rectangle(0, 0, singleLineBitmap.Width, singleLineBitmap.Height), New Rectangle(Point.Empty, singleLineBitmap.Size), GraphicsUnit.Pixel)
            Case ContentAlignment.TopRight
                gr.DrawImage(singleLineBitmap, New Rectangle(Width - singleLineBitmap.Width, 0, singleLineBitmap.Width, singleLineBitmap.Height), New Rectangle(Point.Empty, singleLineBitmap.Size), GraphicsUnit.Pixel)
        End Select
        ' A new bitmap is made on each paint and released here once it has been placed.
        singleLineBitmap.Dispose()
    End Sub
    Private Function DrawToImage(ByVal gr As Graphics) As Bitmap
        Dim bm As Bitmap
        Dim rerect As New Rectangle
        Dim i As Integer
        Dim str As String
        Dim plainRun As String = String.Empty
        Dim textSize As SizeF
        ' This first pass only measures. Runs of unmarked characters collect in plainRun and are
        ' measured as a whole when a marked character or the end of the text closes them.
        For i = 0 To Text.Length - 1
            str = Text.Substring(i, 1)
            If MS.IndexOf(str) > -1 Then
                If String.IsNullOrEmpty(plainRun) = False Then
                    textSize = gr.MeasureString(plainRun, Font, Point.Empty, StringFormat.GenericTypographic)
                    ' Integer plus Single gives a Single, which is rounded back into the Integer
                    ' width at each step. For example, a run measuring 20.4 adds 23.4, so a width
                    ' of 0 becomes 23.
                    rerect.Width += textSize.Width + 3
                    ' The height is the tallest measured text among the runs and marked
                    ' characters. MaskSize.Height does not enter it.
                    rerect.Height = Math.Max(rerect.Height, textSize.Height)
                    plainRun = String.Empty
                End If
                ' A marked character advances by the box width plus a 2 pixel gap, whatever its
                ' own width. For example, with MaskSize 16 wide, three marked characters add 54.
                rerect.Width += msize.Width + 2
                ' A marked character's height comes from MaskFont, so a larger mask font can make
                ' the line taller than the plain text.
                textSize = gr.MeasureString(str, MaskFont, Point.Empty, StringFormat.GenericTypographic)
                rerect.Height = Math.Max(rerect.Height, textSize.Height)
            Else
                plainRun &= str
            End If
        Next
        If String.IsNullOrEmpty(plainRun) = False Then
            textSize = gr.MeasureString(plainRun, Font, Point.Empty, StringFormat.GenericTypographic)
            ' A trailing run gets a 2 pixel margin, not the 3 used before a box.
            rerect.Width += textSize.Width + 2
            rerect.Height = Math.Max(rerect.Height, textSize.Height)
        End If
        ' A new Bitmap starts fully transparent, so the BackColor fill from DrawText shows around
        ' the boxes and text.
        bm = New Bitmap(rerect.Width, rerect.Height)
        Dim bmGraphics As Graphics = Graphics.FromImage(bm)
        ' Finally releases the bitmap's Graphics even if Draw throws, before the bitmap is
        ' returned to the caller.
        Try
            Draw(bmGraphics, rerect)
        Finally
            If bmGraphics IsNot Nothing Then
                bmGraphics.Dispose()
            End If
        End Try
        ' The resize happens while painting, and Update then repaints at once any area that the
        ' resize invalidated.
        If AutoSize = True Then
            Size = rerect.Size
            Update()
        End If
        Return bm
    End Function
    Private Sub Draw(ByVal gr As Graphics, ByVal rerect As Rectangle)
        ' These quality settings apply only to the bitmap's own Graphics, which DrawToImage
        ' creates new each time.
        gr.SmoothingMode = SmoothingMode.HighQuality
        gr.TextRenderingHint = TextRenderingHint.AntiAliasGridFit
        Dim str As String
        Dim plainRun As String = String.Empty
        Dim mkrect As Rectangle
        Dim textSize As SizeF
        Dim x As Single
        Using maskBrush As New SolidBrush(mbc)
            Using textBrush As New SolidBrush(ForeColor)
                Using maskTextBrush As New SolidBrush(MaskForeColor)
                    ' x is the running left edge. It follows the same advances as the measuring
                    ' pass in DrawToImage, so each piece lands inside the measured width.
                    x = 0
                    For i As Integer = 0 To Text.Length - 1
                        str = Text.Substring(i, 1)
                        If MS.IndexOf(str) > -1 Then
                            If String.IsNullOrEmpty(plainRun) = False Then
                                textSize = gr.MeasureString(plainRun, Font, Point.Empty, StringFormat.GenericTypographic)
                                ' The vertical offset uses \ on a Single, which is rounded to a
                                ' whole number before dividing. With a bitmap height of 17 and a
                                ' text height of 15.3, 17 - 15.3 = 1.7 rounds to 2, 2 \ 2 = 1, and
                                ' minus 1 gives 0.
                                gr.DrawString(plainRun, Font, textBrush, New Point(x, (rerect.Height - textSize.Height) \ 2 - 1))
                                plainRun = String.Empty
                                x += textSize.Width + 3
                            End If
                            ' The box is centred vertically in the bitmap and starts at the
                            ' current x, which is rounded to an integer for the Rectangle.
                            mkrect = New Rectangle(x, (rerect.Height - msize.Height) \ 2, msize.Width, msize.Height)
                            If Radius = 0 Then
                                gr.FillRectangle(maskBrush, mkrect)
                            Else
                                ' A path is created for each box and disposed right after filling.
                                Using pa As GraphicsPath = RanderHelper.GetRoundedRectPath(mkrect, Radius)
                                    gr.FillPath(maskBrush, pa)
                                End Using
                            End If

                            textSize = gr.MeasureString(str, MaskFont, Point.Empty, StringFormat.GenericTypographic)
                            ' The character is centred in its box with floating division and then
                            ' shifted by fixed offsets. A 16 wide box and an 8 wide character
                            ' start at x + (16 - 8 - 1) / 2 - 2 = x + 1.5.
                            gr.DrawString(str, MaskFont, maskTextBrush, New PointF(x + (msize.Width - textSize.Width - 1) / 2 - 2, (rerect.Height - textSize.Height - 1) / 2 - 1))
                            x += msize.Width + 2
                        Else
                            plainRun &= str
                        End If
                    Next
                    ' Text that ends in unmarked characters leaves a run the loop never flushed,
                    ' so it is drawn here.
                    If String.IsNullOrEmpty(plainRun) = False Then
                        textSize = gr.MeasureString(plainRun, Font, Point.Empty, StringFormat.GenericTypographic)
                        gr.DrawString(plainRun, Font, textBrush, New Point(x, (rerect.Height - textSize.Height) \ 2 - 1))
                        plainRun = String.Empty
                        x += textSize.Width + 3
                    End If
                End Using
            End Using
        End Using

    End Sub
End Class
