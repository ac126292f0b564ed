Public Class DatagridviewEx
    Inherits DataGridView
    Private _headbackcolor1 As Color = Color.FromArgb(96, 0, 87)
    Private _headbackcolor2 As Color = Color.FromArgb(30, 16, 0)
    Property HeadBackImg As Image
    Public Property HeadBackcolor1 As Color
        Get
            Return _headbackcolor1
        End Get
        Set(value As Color)
            _headbackcolor1 = value
            Me.Invalidate()
        End Set
    End Property
    Public Property HeadBackcolor2 As Color
        Get
            Return _headbackcolor2
        End Get
        Set(value As Color)
            _headbackcolor2 = value
            Me.Invalidate()
        End Set
    End Property
    Protected Overrides Sub OnCellPainting(e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)
        MyBase.OnCellPainting(e)
        If e.RowIndex = -1 Then
            e.PaintBackground(e.ClipBounds, True)
            If (Me.HeadBackImg IsNot Nothing) Then
                Using atr As New Imaging.ImageAttributes
                    atr.SetWrapMode(Drawing2D.WrapMode.TileFlipX)
                    e.Graphics.DrawImage(Me.HeadBackImg, e.CellBounds, 0, 0, Me.HeadBackImg.Width, Me.HeadBackImg.Height, GraphicsUnit.Pixel, atr)
                    e.PaintContent(e.CellBounds)
                    e.Handled = True
                End Using
            Else

                Using br As New System.Drawing.Drawing2D.LinearGradientBrush(Point.Empty, New Point(0, e.CellBounds.Height), _headbackcolor1, _headbackcolor2)
                    e.Graphics.FillRectangle(br, e.CellBounds)
                End Using
                e.PaintContent(e.CellBounds)
                e.Handled = True
            End If
        End If
    End Sub

End Class
