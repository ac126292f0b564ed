' A one-row digit picker made of a header cell, ten toggleable digit balls for 0 to 9, a blank gap
' and six quick-pick buttons, all painted by hand. InitRect rebuilds the shared rect array on each
' resize, and hit testing, hover tracking and draw all index into it. Cell 0 is the header, cells
' 1 to 10 map to CheckValue(0) to CheckValue(9), cell 11 is the gap and cells 12 to 17 are the
' buttons. Clicks change CheckValue and raise CheckedChange with that array. GetCheckNumber and
' GetCheckNumberStr read the array back.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Partial Public Class SelectNumber
    Inherits UserControl

    ''' <summary>
    ''' The live CheckValue array is passed itself, so handlers see the control's own state and any
    ''' change they make to it.
    ''' </summary>
    Public Event CheckedChange(ByVal sender As Object, ByVal value As Boolean())
    ''' <summary>
    ''' True between a mouse down and the next mouse up or leave; draw combines it with MouseP to
    ''' show the pressed image on a button cell.
    ''' </summary>
    Private isMouseDown As Boolean


    ''' <summary>
    ''' Each array must hold five colours to match the five blend positions that draw assigns; a
    ''' ColorBlend whose colours and positions differ in count is rejected.
    ''' </summary>
    Private _uncheckbackcolor As Color()
    Private _checkbackColor As Color()

    ''' <summary>
    ''' One flag per digit, indexed by the digit itself; cell i of rect shows CheckValue(i - 1).
    ''' </summary>
    Public CheckValue As Boolean()
    Private _uncheckforecolor, _checkforecolor As Color
    Private _headtext As String
    Private _btnSize As Size
    Private _Radius As Integer
    ''' <summary>
    ''' Last pointer position in client coordinates. It is reset to Point.Empty on leave, which lies
    ''' left of every cell because the first cell starts at x 2.
    ''' </summary>
    Private MouseP As Point
    Private rect As Rectangle()
    Private _index As Integer

    ''' <summary>
    ''' The cell sizes and colours are set before InitializeComponent, whose Size change already
    ''' lays out the cells.
    ''' </summary>
    Public Sub New()
        CheckValue = New Boolean(9) {}
        _uncheckbackcolor = New Color() {Color.FromArgb(255, 250, 205), Color.FromArgb(255, 236, 160), Color.FromArgb(253, 220, 120), Color.FromArgb(245, 200, 90), Color.FromArgb(235, 180, 70)}
        _checkbackColor = New Color() {Color.FromArgb(255, 150, 140), Color.FromArgb(240, 90, 80), Color.FromArgb(220, 40, 40), Color.FromArgb(190, 20, 20), Color.FromArgb(160, 10, 10)}
        _uncheckforecolor = Color.Black
        _checkforecolor = Color.White
        _btnSize = New Size(26, 26)
        _Radius = 6
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Lays the 18 cells out in one row: the header, the ten digit balls of ButtonSize, an empty
    ''' gap, then the six quick-pick buttons, all centred vertically.
    ''' </summary>
    Private Sub InitRect()
        rect = New Rectangle(17) {}
        ' Centres every cell vertically; with Height 40 and the default 26-pixel buttons, top is
        ' 7.
        Dim top As Integer = (Height - _btnSize.Height) \ 2
        Dim x As Integer = 2
        rect(0) = New Rectangle(x, top, 40, _btnSize.Height)
        ' The header is 40 wide, followed by a 4-pixel step, so the first ball starts at x 46.
        x += 44
        For i As Integer = 1 To 10
            rect(i) = New Rectangle(x, top, _btnSize.Width, _btnSize.Height)
            ' Balls step by width plus 4; with the defaults the tenth ball starts at 316, and x
            ' ends at 346 for the gap cell.
            x += _btnSize.Width + 4
        Next
        ' The gap cell is 10 wide and never gets an image or text; the buttons start 14 further
        ' on, at 360 with the defaults.
        rect(11) = New Rectangle(x, top, 10, _btnSize.Height)
        x += 14
        For i As Integer = 12 To 17
            ' Each quick-pick button is 30 wide on a 34-pixel step, so with the defaults the last
            ' one ends at 360 + 5 * 34 + 30 = 560.
            rect(i) = New Rectangle(x, top, 30, _btnSize.Height)
            x += 34
        Next
    End Sub

    Public Property HeadText() As String
        Get
            Return _headtext
        End Get
        Set(ByVal value As String)
            _headtext = value
            ' The place characters, from ten-thousands down to units, map to 0 to 4. The first
            ' match wins, so text containing two of them takes the higher place. Text with none
            ' leaves _index unchanged, and a Nothing value throws on IndexOf.
            If value.IndexOf("万") > -1 Then
                _index = 0
            ElseIf value.IndexOf("千") > -1 Then
                _index = 1
            ElseIf value.IndexOf("百") > -1 Then
                _index = 2
            ElseIf value.IndexOf("十") > -1 Then
                _index = 3
            ElseIf value.IndexOf("个") > -1 Then
                _index = 4
            End If
            Me.Invalidate()
        End Set
    End Property
    Public Property Index() As Integer
        Get
            Return _index
        End Get
        Set(ByVal value As Integer)
            _index = value
        End Set
    End Property
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        ' The cell layout depends on Height and ButtonSize, so rect is rebuilt after every size
        ' change.
        InitRect()
    End Sub
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        ' The old position is kept so that the cell the pointer just left is repainted too,
        ' clearing its hover highlight.
        Dim lastP As Point = MouseP
        MouseP = e.Location
        ' Repaints only when the pointer is over, or has just left, cells 1 to 17 other than 11.
        ' The header never gets a hover redraw.
        For i As Integer = 1 To 17
            If i <> 11 Then
                If rect(i).Contains(MouseP) OrElse rect(i).Contains(lastP) Then
                    ' One full invalidate repaints both the old and the new cell, so the loop
                    ' stops at the first hit.
                    Invalidate()
                    Return
                End If
            End If
        Next
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        ' Moving the point to (0, 0), outside every cell, makes sure no hover highlight remains
        ' after the pointer leaves.
        MouseP = Point.Empty
        isMouseDown = False
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        isMouseDown = False
        Invalidate()
    End Sub
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        isMouseDown = True
        Invalidate()
    End Sub
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' Clears the WS_CLIPCHILDREN window style, so this control's painting is not clipped
            ' around its child windows.
            cp.Style = cp.Style And (Not &H2000000)
            Return cp
        End Get
    End Property

    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' The cells do not overlap, so at most one matches. A click on the header or the gap still
        ' raises CheckedChange without changing any flag.
        For i As Integer = 0 To 17
            If rect(i).Contains(e.Location) Then
                Select Case i
                    Case 1 To 10
                        ' Cell i toggles digit i - 1; for example, cell 4 toggles digit 3.
                        CheckValue(i - 1) = Not CheckValue(i - 1)
                        Invalidate()

                    Case 12
                        For j As Integer = 0 To 9
                            CheckValue(j) = True
                        Next
                        Invalidate()
                    Case 13
                        ' Cell 13 checks digits 5 to 9 and clears 0 to 4; cell 14 below does the
                        ' reverse.
                        For j As Integer = 5 To 9
                            CheckValue(j) = True
                        Next
                        For j As Integer = 0 To 4
                            CheckValue(j) = False
                        Next
                        Invalidate()
                    Case 14
                        For j As Integer = 5 To 9
                            CheckValue(j) = False
                        Next
                        For j As Integer = 0 To 4
                            CheckValue(j) = True
                        Next
                        Invalidate()
                    Case 15
                        For j As Integer = 0 To 9
                            ' Cell 15 checks the odd digits 1, 3, 5, 7 and 9 and clears the even
                            ' ones; cell 16 below does the opposite.
                            If j Mod 2 = 0 Then
                                CheckValue(j) = False
                            Else
                                CheckValue(j) = True
                            End If
                        Next
                        Invalidate()
                    Case 16
                        For j As Integer = 0 To 9
                            If (j Mod 2 = 0) = False Then
                                CheckValue(j) = False
                            Else
                                CheckValue(j) = True
                            End If
                        Next
                        Invalidate()
                    Case 17
                        For j As Integer = 0 To 9
                            CheckValue(j) = False
                        Next
                        Invalidate()
                End Select
                RaiseEvent CheckedChange(Me, CheckValue)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Digits come back in ascending order; an empty list means no digit is checked.
    ''' </summary>
    Public Function GetCheckNumber() As List(Of Integer)
        Dim _list As New List(Of Integer)
        For i As Integer = 0 To 9
            If CheckValue(i) Then _list.Add(i)
        Next
        Return _list
    End Function
    ''' <summary>
    ''' Clears all ten flags and repaints, but raises no CheckedChange, so listeners are not told.
    ''' </summary>
    Public Sub ResetValue()
        For i As Integer = 0 To 9
            CheckValue(i) = False
        Next
        Invalidate()
    End Sub

    ''' <summary>
    ''' Joins the checked digits in ascending order; for example, 1, 4 and 7 give "147", and no
    ''' checked digits give an empty string.
    ''' </summary>
    Public Function GetCheckNumberStr() As String
        Dim str As String = ""
        For i As Integer = 0 To 9
            If CheckValue(i) Then
                str += i.ToString()
            End If
        Next
        Return str
    End Function
    Public Property Radius() As Integer
        Get
            Return _Radius
        End Get
        Set(ByVal value As Integer)
            _Radius = value
            Invalidate()
        End Set
    End Property
    Public Property ButtonSize() As Size
        Get
            Return _btnSize
        End Get
        Set(ByVal value As Size)
            _btnSize = value
            Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' The array is stored as given, so later edits to its elements show up at the next repaint.
    ''' </summary>
    Public Property UnCheckBackColor() As Color()
        Get
            Return _uncheckbackcolor
        End Get
        Set(ByVal value As Color())
            _uncheckbackcolor = value
            Invalidate()
        End Set
    End Property
    Public Property CheckBackColor() As Color()
        Get
            Return _checkbackColor
        End Get
        Set(ByVal value As Color())
            _checkbackColor = value
            Invalidate()
        End Set
    End Property

    Protected Overloads Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality
        draw(e.Graphics)
    End Sub


    Public Sub draw(ByVal g As Graphics)
        Dim txt As String = ""
        Dim sizef As SizeF
        Dim tox, toy As Single
        ' Builds the cells if draw runs before any size change has done so.
        If rect Is Nothing Then InitRect()
        For i As Integer = 0 To 17
            Dim rec As Rectangle = rect(i)
            Dim cb As New ColorBlend()
            cb.Colors = _uncheckbackcolor
            If i > 0 And i < 11 Then
                If CheckValue(i - 1) Then
                    cb.Colors = _checkbackColor
                End If
            End If
            cb.Positions = New Single() {0.0F, 0.2F, 0.5F, 0.8F, 1.0F}
            Using hgb As New LinearGradientBrush(rec, Color.Transparent, Color.Transparent, LinearGradientMode.Vertical)
                hgb.InterpolationColors = cb
                Using p As New Pen(Color.FromArgb(226, 162, 54), 1.5F)
                    ' Cells 0 and 12 to 17 use the button image. The gap cell 11 matches neither
                    ' branch and gets no image.
                    If i < 1 Or i > 11 Then
                        Dim bmp As Bitmap
                        ' The pressed image shows only while the button is held and the pointer is
                        ' still over this cell; the header cell can show it too.
                        If isMouseDown AndAlso rect(i).Contains(MouseP) Then
                            bmp = My.Resources.btnsmall_D
                        Else
                            bmp = My.Resources.btnsmall_n
                        End If
                        g.DrawImage(bmp, rect(i), New Rectangle(0, 0, bmp.Width, bmp.Height), GraphicsUnit.Pixel)
                        ' Each resource read makes a new bitmap, so it is let go once drawn.
                        bmp.Dispose()
                        ' On hover, a translucent white rounded overlay with corner radius _Radius
                        ' is laid over the cell.
                        If rect(i).Contains(MouseP) Then
                            Using b As New SolidBrush(Color.FromArgb(50, 255, 255, 255))
                                FillRoundRectangle(g, b, rect(i), _Radius)
                            End Using
                        End If
                    Else
                        If i > 0 And i < 11 Then
                            Dim ball As Bitmap
                            ' A checked digit gets the qiu_red image and an unchecked one gets
                            ' qiu_yellow; a 1.5-pixel outline ellipse is then drawn around either.
                            If CheckValue(i - 1) Then
                                ball = My.Resources.qiu_red
                            Else
                                ball = My.Resources.qiu_yellow
                            End If
                            g.DrawImage(ball, rect(i), New Rectangle(0, 0, ball.Width, ball.Height), GraphicsUnit.Pixel)
                            ball.Dispose()
                            If rect(i).Contains(MouseP) Then
                                Using b As New SolidBrush(Color.FromArgb(50, 255, 255, 255))
                                    FillRoundRectangle(g, b, rect(i), _Radius)
                                End Using
                            End If
                            g.DrawEllipse(p, rec)
                        End If
                    End If
                End Using
            End Using
            Select Case i
                Case 0
                    txt = _headtext
                ' Digit cells are labelled 0 to 9, one less than their cell index.
                Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10
                    txt = (i - 1).ToString()
                Case 11
                    txt = ""
                Case 12
                    ' The button labels match the click actions: 12 all, 13 high half, 14 low
                    ' half, 15 odd, 16 even, 17 clear.
                    txt = "全"
                Case 13
                    txt = "大"
                Case 14
                    txt = "小"
                Case 15
                    txt = "奇"
                Case 16
                    txt = "偶"
                Case 17
                    txt = "清"
            End Select
            ' The gap's empty text is skipped. A Nothing header also compares equal to "" in
            ' Visual Basic, so it is skipped as well.
            If txt <> "" Then
                ' A new 12-point bold font in the control's font family is created for each label
                ' and disposed once the label is drawn.
                Dim f As New System.Drawing.Font(Me.Font.Name, 12, FontStyle.Bold)
                Dim fc As Color = _uncheckforecolor
                If i > 0 And i < 11 Then
                    If CheckValue(i - 1) Then
                        fc = _checkforecolor
                    End If
                Else
                    ' Header and button text is always black; the two fore colours apply only to
                    ' digit balls.
                    fc = Color.Black
                End If
                Using b As New SolidBrush(fc)
                    sizef = g.MeasureString(txt, f)

                    ' Centres the text in its cell, then shifts it 1 pixel down; a 26-high cell
                    ' with 19-high text gives toy = rec.Y + 4.5.
                    tox = rec.X + (rec.Width - sizef.Width) / 2
                    toy = rec.Y + (rec.Height - sizef.Height) / 2 + 1

                    g.DrawString(txt, f, b, tox, toy)
                End Using
                f.Dispose()
            End If

        Next
    End Sub
    Public Sub DrawRoundRectangle(ByVal g As Graphics, ByVal Pen As Pen, ByVal rect As Rectangle, ByVal cornerRadius As Integer)
        Using graphicPath As GraphicsPath = CreateRoundedRectanglePath(rect, cornerRadius)
            g.DrawPath(Pen, graphicPath)
        End Using
    End Sub
    Public Sub FillRoundRectangle(ByVal g As Graphics, ByVal Brush As Brush, ByVal rect As Rectangle, ByVal cornerRadius As Integer)
        Using graphicPath As GraphicsPath = CreateRoundedRectanglePath(rect, cornerRadius)
            g.FillPath(Brush, graphicPath)
        End Using
    End Sub

    ''' <summary>
    ''' Each corner arc fits a square 2 * cornerRadius on a side, so radius 6 gives 12-pixel
    ''' squares. Consecutive lines and arcs form one figure, with GraphicsPath joining each end to
    ''' the next start, and CloseFigure joins the last point back to the first. The caller owns the
    ''' returned path; the two helpers above dispose it with Using.
    ''' </summary>
    Public Function CreateRoundedRectanglePath(ByVal rect As Rectangle, ByVal cornerRadius As Integer) As GraphicsPath
        Dim roundedRect As New GraphicsPath()

        roundedRect.AddArc(rect.X, rect.Y, cornerRadius * 2, cornerRadius * 2, 180, 90)
        roundedRect.AddLine(rect.X + cornerRadius, rect.Y, rect.Right - cornerRadius * 2, rect.Y)
        roundedRect.AddArc(rect.X + rect.Width - cornerRadius * 2, rect.Y, cornerRadius * 2, cornerRadius * 2, 270, 90)
        roundedRect.AddLine(rect.Right, rect.Y + cornerRadius * 2, rect.Right, rect.Y + rect.Height - cornerRadius * 2)
        roundedRect.AddArc(rect.X + rect.Width - cornerRadius * 2, rect.Y + rect.Height - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 0, 90)

        roundedRect.AddLine(rect.Right - cornerRadius * 2, rect.Bottom, rect.X + cornerRadius * 2, rect.Bottom)
        roundedRect.AddArc(rect.X, rect.Bottom - cornerRadius * 2, cornerRadius * 2, cornerRadius * 2, 90, 90)
        roundedRect.AddLine(rect.X, rect.Bottom - cornerRadius * 2, rect.X, rect.Y + cornerRadius * 2)
        roundedRect.CloseFigure()
        Return roundedRect
    End Function
    ''' <summary>
    ''' Like ResetValue, but it first checks for a Nothing or empty array and walks the array's own
    ''' length rather than a fixed ten. It raises no CheckedChange.
    ''' </summary>
    Public Sub clear()
        If CheckValue IsNot Nothing AndAlso CheckValue.Length > 0 Then
            For i As Integer = 0 To CheckValue.Length - 1
                CheckValue(i) = False
            Next
            Me.Invalidate()
        End If
    End Sub
End Class
