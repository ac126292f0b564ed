' Implements a self-drawn single-line text box that keeps its text in a StringBuilder and tracks
' the caret and selection as SelectedIndex and SelectedLenght. When the box is empty and
' unfocused, it shows a watermark instead. Typed characters, IME characters and a few key-downs
' arrive as window messages and go to the two AddStr overloads. These edit the buffer, move the
' caret, enforce MaxLen and raise TextChanged. Each paint rebuilds rectLst with one rectangle per
' character, and the mouse handlers hit-test those rectangles through GetCharIndexFromPoint, so
' mouse positions are read against the last paint. A timer tick toggles drawLine to blink the
' caret.
Option Strict On
Imports System.ComponentModel
Imports System.Text
<System.ComponentModel.DefaultProperty("Text")> <System.ComponentModel.DefaultBindingProperty("Text")>
Partial Public Class WaterTextBox
    Inherits Control
    Public Const WM_IME_SETCONTEXT As Integer = &H281
    Private Const WM_IME_CHAR As Integer = &H286
    Private Const WM_CHAR As Integer = &H102
    Private Const WM_IME_COMPOSITION As Integer = 271
    Private Const GCS_COMPSTR As Integer = 8
    Private Const PM_REMOVE As Integer = &H1
    ''' <summary>
    ''' Holds the text. The Text setter replaces it with a new builder, while every other edit
    ''' changes it in place.
    ''' </summary>
    Private sb As New StringBuilder
    ''' <summary>
    ''' Location of the last left press inside the text area. Point.Empty means no drag is in
    ''' progress, and OnMouseUp resets it to that.
    ''' </summary>
    Private downP As Point
    ''' <summary>
    ''' Screen rectangles per character, as built by the last DrawContent; characters before
    ''' DisplayIndex get Rectangle.Empty.
    ''' </summary>
    Private rectLst As New List(Of Rectangle)
    ''' <summary>
    ''' The fixed end of a mouse-drag selection, set on mouse-down.
    ''' </summary>
    Private anchorIndex As Integer

    Public Event TextChanged(sender As Object, e As EventArgs)
    Private ReadOnly Property SelectedText As String
        Get
            ' StringBuilder.ToString throws if the range runs past the buffer, so this relies on
            ' the selection staying inside the text.
            Return sb.ToString(SelectedIndex, SelectedLenght)
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        ' The control paints everything itself in OnPaint, and AllPaintingInWmPaint with double
        ' buffering skips the separate background erase.
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.Selectable, True)
    End Sub
    ''' <summary>
    ''' With SelectedLenght 0 this is the caret position, from 0 up to the text length; otherwise it
    ''' is where the selection starts.
    ''' </summary>
    Public Property SelectedIndex As Integer = 0
    Public Property SelectedLenght As Integer = 0
    Public Property DisplayIndex As Integer = 0
    <Browsable(True)> <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> Public Overrides Property Text As String
        Get
            Return sb.ToString
        End Get
        Set(value As String)
            ' Replacing the buffer clears the selection and clamps the caret, for example from 8
            ' to 3 when the new text is "abc".
            sb = New StringBuilder
            sb.Append(value)
            SelectedLenght = 0
            SelectedIndex = Math.Min(SelectedIndex, sb.Length)
            Invalidate()
            RaiseEvent TextChanged(Me, Nothing)

        End Set
    End Property
    ''' <summary>
    ''' Empty shows the text as typed. Otherwise every character is drawn as the first character of
    ''' this string, and Copy and Cut do nothing.
    ''' </summary>
    Private _pwdchar As String = String.Empty
    Public Property PasswordChar As String
        Get
            Return _pwdchar
        End Get
        Set(value As String)
            _pwdchar = value
            Invalidate()
        End Set
    End Property
    Public Property WaterMark As String
    Public Property WaterMarkColor As Color = Color.FromArgb(200, 200, 200)
    Public Property WaterMarkFont As Font
    Public Property LeftPadding As Integer = 10
    Public Property RightPadding As Integer = 10
    ''' <summary>
    ''' AddStr truncates inserted text to this length and rejects typed characters once it is
    ''' reached; the Text setter does not apply it.
    ''' </summary>
    Public Property MaxLen As Integer = 50

    Public Property SelectedColor As Color = Color.Black

    ''' <summary>
    ''' Caret blink phase, flipped by the timer. Mouse-down and key handling set it to True so the
    ''' caret shows at once.
    ''' </summary>
    Dim drawLine As Boolean
    Protected Overrides Sub OnMouseMove(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If downP <> Point.Empty Then
                ' Y is forced to 1 so the point falls inside the full-height character rectangles
                ' wherever the mouse is vertically; only X matters.
                Dim idx As Integer = GetCharIndexFromPoint(New Point(e.X, 1))
                Console.WriteLine(idx)

                ' anchorIndex is set at mouse-down, and the selection grows from it in
                ' either direction.
                If idx < anchorIndex Then
                    SelectedIndex = idx
                    ' Example: anchor 5 and mouse at boundary 2 give SelectedIndex 2 and length 3.
                    SelectedLenght = anchorIndex - SelectedIndex
                ElseIf idx > anchorIndex Then
                    SelectedIndex = anchorIndex
                    SelectedLenght = idx - SelectedIndex
                Else
                    SelectedLenght = 0
                End If
                Invalidate()
            End If
        End If

    End Sub

    Protected Overrides Sub OnLostFocus(e As System.EventArgs)
        MyBase.OnLostFocus(e)
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Presses in the left or right padding start no drag and leave the caret where it is.
            If e.Location.X > LeftPadding AndAlso e.Location.X < (Width - RightPadding) Then

                downP = e.Location
                drawLine = True
                Focus()
                ' Focus runs first, so OnGotFocus's select-all is overwritten here and the click
                ' just places the caret.
                SelectedIndex = Me.GetCharIndexFromPoint(e.Location)
                SelectedLenght = 0
                anchorIndex = SelectedIndex
                Invalidate()
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click on an unfocused box focuses it and selects everything.
            If Not Focused Then
                Focus()
                SelectAll()
                Invalidate()
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseDoubleClick(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDoubleClick(e)
        SelectAll()
    End Sub

    ''' <summary>
    ''' Returns a character boundary from 0 to the text length. The side of the hit rectangle is
    ''' chosen by distance from downP, not from p: for a rectangle spanning 20 to 30 with downP.X at
    ''' 22, the left edge is nearer, so the result is i. The loop stops at the shorter of rectLst
    ''' and the text, so stale rectangles are ignored.
    ''' </summary>
    Public Function GetCharIndexFromPoint(p As Point) As Integer
        Dim foundFlag As Boolean = False
        Dim index As Integer = 0
        For i As Integer = 0 To Math.Min(rectLst.Count - 1, Text.Length - 1)
            Dim r As Rectangle = rectLst(i)
            If r.Contains(p) Then
                If Math.Abs(r.X - downP.X) < Math.Abs(r.Right - downP.X) Then
                    index = i
                Else
                    index = i + 1
                End If
                foundFlag = True
                Exit For
            End If
        Next
        If Not foundFlag Then
            ' A miss at or left of LeftPadding+3, where DrawContent starts the first character,
            ' maps to 0; any other miss maps to the end of the text.
            If p.X <= LeftPadding + 3 Then
                index = 0

            Else
                index = Text.Length
            End If
        End If

        Return index
    End Function

    Protected Overrides Sub OnMouseUp(e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        downP = Point.Empty
        Invalidate()
    End Sub
    Public Sub DrawContent(gr As Graphics)
        ' Starts at 3 so the first character sits at LeftPadding+3, which matches the fallbacks in
        ' GetCharIndexFromPoint and the empty-box caret.
        Dim totalWidth As Single = 3.0F
        ' -1 means the caret boundary matched no drawn character; it is resolved after the loop.
        Dim caretLeft As Integer = -1
        Dim pt As Point = Point.Empty
        Dim s As String = Text.Substring(DisplayIndex)
        Dim wh As SizeF
        If Not String.IsNullOrEmpty(s) Then
            If Not String.IsNullOrEmpty(PasswordChar) Then
                ' Repeats PasswordChar's first character to s's length, so "*" with "abc" gives
                ' "***".
                s = PasswordChar.ToString.PadLeft(s.Length, CChar(PasswordChar))
            End If

            ' The measured height is used only to centre the text vertically.
            wh = TextRenderer.MeasureText(gr, s, Font, Nothing, TextFormatFlags.NoPadding)


            Dim flag As Boolean = False

            ' The highlight uses rectLst as built by the previous paint, because the rectangles
            ' are rebuilt only further down. It is filled before the text so the text draws over
            ' it. While the text has grown past those rectangles, it waits for the next paint.
            If Focused AndAlso SelectedLenght > 0 AndAlso rectLst.Count > 0 AndAlso SelectedIndex + SelectedLenght <= rectLst.Count Then

                Using b As New SolidBrush(SelectedColor)
                    ' Spans from the left of the first selected rectangle to one pixel past the
                    ' right of the last, over the full control height.
                    gr.FillRectangle(b, New Rectangle(rectLst(SelectedIndex).Location,
                                                      New Size(rectLst(SelectedIndex + SelectedLenght - 1).Right - rectLst(SelectedIndex).X + 1, Height)))
                End Using

            End If
            TextRenderer.DrawText(gr, s, Font, New Point(LeftPadding, CInt(Height - wh.Height) \ 2), ForeColor)
            ' Trims or pads rectLst at the end until it holds exactly one entry per character.
            While rectLst.Count <> Text.Length
                If rectLst.Count > Text.Length Then
                    rectLst.RemoveAt(rectLst.Count - 1)
                ElseIf rectLst.Count < Text.Length Then
                    rectLst.Add(New Rectangle)
                End If
            End While
            For i As Integer = 0 To DisplayIndex - 1
                rectLst(i) = Rectangle.Empty
            Next

            For i As Integer = DisplayIndex To Text.Length - 1
                s = Text(i)
                If Not String.IsNullOrEmpty(PasswordChar) Then
                    s = PasswordChar.ToString.PadLeft(s.Length, CChar(PasswordChar))
                End If
                ' Each character is measured alone and placed at the running total, so with
                ' LeftPadding 10 and widths 7 and 8 the first three characters start at 13, 20 and
                ' 28.
                wh = TextRenderer.MeasureText(gr, s, Font, New Size(LeftPadding, 0), TextFormatFlags.NoPadding)
                rectLst(i) = New Rectangle(CInt(totalWidth + LeftPadding), 0, CInt(wh.Width), Height)

                totalWidth += wh.Width
                ' The caret sits at the left edge of the character at SelectedIndex; a caret at
                ' the end of the text matches nothing here.
                If i = SelectedIndex Then
                    caretLeft = rectLst(i).Left
                End If
            Next
        End If
        If caretLeft = -1 Then
            If Text.Length > 0 Then
                ' At the end of the text the caret goes one pixel past the last character; an
                ' empty box puts it where the first character would start.
                caretLeft = rectLst(Text.Length - 1).Right + 1
            Else
                caretLeft = 3 + LeftPadding
            End If
        End If
        ' The caret shows only while focused, in the visible blink phase and with no selection.
        If Focused AndAlso drawLine AndAlso SelectedLenght = 0 Then
            gr.DrawLine(Pens.Black, New Point(caretLeft, 1), New Point(caretLeft, Height - 2))
        End If


    End Sub
    Public Sub DrawWaterMark(gr As Graphics)
        If Not String.IsNullOrEmpty(WaterMark) Then
            If WaterMarkFont Is Nothing Then
                ' Falls back to the control's Font and stores it in the property.
                WaterMarkFont = Font
            End If
            Dim wh As SizeF = TextRenderer.MeasureText(gr, WaterMark, WaterMarkFont, Nothing, TextFormatFlags.NoPadding)
            TextRenderer.DrawText(gr, WaterMark, WaterMarkFont, New Point(LeftPadding, CInt(Height - wh.Height) \ 2), WaterMarkColor)

        End If

    End Sub
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        ' A focused empty box draws its caret rather than the watermark.
        If Focused Or sb.Length > 0 Then
            DrawContent(e.Graphics)
        Else
            DrawWaterMark(e.Graphics)
        End If

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            ' Any WParam except 1 is inserted as one character and kept from the base handler; 1
            ' falls through to it.
            Case WM_IME_CHAR
                If m.WParam <> CType(1, IntPtr) Then
                    AddStr(ChrW(CInt(m.WParam)))
                    Return
                End If
            Case WM_CHAR
                ' Backspace (8) and printable ASCII (32–126) are handled in the integer overload;
                ' other codes only reset the blink and repaint. The message still reaches the base
                ' handler.
                AddStr(m.WParam.ToInt32)
            Case &H87
                m.Result = CType(1, IntPtr)
                Return
            Case &H100
                ' These key-downs go to the same integer handler as negative codes, where -46
                ' deletes forward, -37 moves left and -39 moves right, apart from the typed
                ' characters ".", "%" and "'", which arrive as WM_CHAR 46, 37 and 39.
                If (m.WParam = CType(&H2E, IntPtr)) Or (m.WParam = CType(&H25, IntPtr)) Or (m.WParam = CType(&H27, IntPtr)) Then
                    AddStr(-m.WParam.ToInt32)
                    m.Result = CType(1, IntPtr)
                End If
            Case Else
        End Select

        MyBase.WndProc(m)

    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean

        ' Reads the live modifier state and compares the key code in WParam. The base call still
        ' runs, so the shortcut is not consumed here.
        If ((Control.ModifierKeys And Keys.Control) = Keys.Control) Then
            If (msg.WParam.ToInt32 = Keys.C) Then
                Copy()
            ElseIf (msg.WParam.ToInt32 = Keys.X) Then
                Cut()
            ElseIf (msg.WParam.ToInt32 = Keys.V) Then
                Paste()
            End If
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        MyBase.OnGotFocus(e)
        If Text.Length > 0 Then
            ' Focusing a non-empty box, by tab or otherwise, selects all of it.
            SelectAll()
        End If
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        ' Each tick flips the caret phase and repaints, which makes the caret blink.
        drawLine = Not drawLine
        Invalidate()
    End Sub

    Private Sub SelectAll()
        SelectedIndex = 0
        SelectedLenght = Text.Length
        Invalidate()
    End Sub

    ''' <summary>
    ''' Replaces any selection, inserts, truncates to MaxLen and puts the caret after the insert,
    ''' clamped. Example: MaxLen 5, "abc" with the caret at 3, pasting "defg" gives "abcde" with the
    ''' caret at 5, not 7.
    ''' </summary>
    Private Sub AddStr(str As String)
        If SelectedLenght > 0 Then
            sb.Remove(SelectedIndex, SelectedLenght)
            SelectedLenght = 0
        End If
        sb.Insert(SelectedIndex, str)
        If MaxLen < Text.Length Then
            sb.Remove(MaxLen, sb.Length - MaxLen)
        End If
        SelectedIndex += str.Length
        If SelectedIndex > sb.Length Then
            SelectedIndex = sb.Length
        End If
        Invalidate()
        RaiseEvent TextChanged(Me, Nothing)

    End Sub

    ''' <summary>
    ''' Keyboard actions by code: positive codes come from WM_CHAR, negative ones from the key-downs
    ''' in WndProc.
    ''' </summary>
    Private Sub AddStr(keyCode As Integer)
        Select Case keyCode

            Case -46
                ' Forward delete removes the selection, or else the character after the caret if
                ' there is one.
                If SelectedLenght > 0 Then
                    sb.Remove(SelectedIndex, SelectedLenght)
                Else
                    If SelectedIndex < sb.Length Then
                        sb.Remove(SelectedIndex, 1)
                    End If
                End If
                SelectedLenght = 0
                RaiseEvent TextChanged(Me, Nothing)

            Case 8
                ' Backspace removes the selection, or else the character before the caret, moving
                ' the caret back by one.
                If SelectedLenght > 0 Then
                    sb.Remove(SelectedIndex, SelectedLenght)
                Else
                    If SelectedIndex > 0 Then
                        sb.Remove(SelectedIndex - 1, 1)
                        SelectedIndex -= 1
                    End If
                End If
                SelectedLenght = 0
                RaiseEvent TextChanged(Me, Nothing)

            Case -37
                ' Left with a selection collapses it to its start without moving.
                If SelectedLenght > 0 Then
                Else
                    If SelectedIndex > 0 Then
                        SelectedIndex -= 1
                    End If
                End If
                SelectedLenght = 0
                drawLine = True

            Case -39
                ' Right with a selection collapses it to its end, clamped to the text length.
                If SelectedLenght > 0 Then
                    SelectedIndex += SelectedLenght
                    If SelectedIndex > Text.Length Then
                        SelectedIndex = Text.Length
                    End If
                Else
                    If SelectedIndex < Text.Length Then
                        SelectedIndex += 1
                    End If
                End If
                SelectedLenght = 0
                drawLine = True

            Case 32 To 126
                ' A full box rejects the character, even one that would replace a selection, and
                ' returns without resetting the blink or repainting.
                If MaxLen <= Text.Length Then

                    Return
                End If
                If SelectedLenght > 0 Then
                    sb.Remove(SelectedIndex, SelectedLenght)
                    SelectedLenght = 0
                End If
                sb.Insert(SelectedIndex, ChrW(keyCode))
                SelectedIndex += 1
                RaiseEvent TextChanged(Me, Nothing)
        End Select
        ' Every key code, including unhandled ones, makes the caret visible and repaints.
        drawLine = True
        Invalidate()
    End Sub
    Private Sub tsmiCut_Click(sender As Object, e As EventArgs) Handles tsmiCut.Click
        ' The menu command acts only when something is selected.
        If SelectedText <> "" Then
            Cut()
        End If
    End Sub

    Private Sub tsmIcopy_Click(sender As Object, e As EventArgs) Handles tsmIcopy.Click
        If SelectedText <> "" Then
            Copy()
        End If
    End Sub
    Private Sub tsmIpaste_Click(sender As Object, e As EventArgs) Handles tsmIpaste.Click
        ' Paste is offered only when the clipboard holds text.
        If My.Computer.Clipboard.ContainsText Then
            Paste()
        End If
    End Sub

    Private Sub tsmIselectAll_Click(sender As Object, e As EventArgs) Handles tsmIselectAll.Click
        SelectAll()
    End Sub
    ''' <summary>
    ''' The clipboard is written first, so if SetText throws, the selected text stays in the box.
    ''' A masked box, like a password box, copies and cuts nothing.
    ''' </summary>
    Private Sub Cut()
        If Not String.IsNullOrEmpty(PasswordChar) Then Return
        Dim temp As String = SelectedText
        Try
            My.Computer.Clipboard.SetText(temp)
            sb.Remove(SelectedIndex, SelectedLenght)
            SelectedLenght = 0
            Invalidate()
            RaiseEvent TextChanged(Me, Nothing)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same masking rule as Cut; clipboard failures are ignored and change nothing.
    ''' </summary>
    Private Sub Copy()
        If Not String.IsNullOrEmpty(PasswordChar) Then Return
        Dim temp As String = SelectedText
        Try
            My.Computer.Clipboard.SetText(temp)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Paste()
        Try
            ' Goes through AddStr, so pasted text replaces the selection and is truncated to
            ' MaxLen.
            Dim s As String = My.Computer.Clipboard.GetText
            AddStr(s)
        Catch ex As Exception

        End Try


    End Sub
End Class
