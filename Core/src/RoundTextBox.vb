' A text input that draws its own rounded, bordered background around an inner text box named txt,
' and passes that box's text, focus and events off as its own. Round drives two things:
' ResetRegion, which sets the padding, and OnPaint, which fills and outlines the rounded path.
' Resizing reruns ResetRegion. The base background stays transparent, while the shadowing
' BackColor stores the fill colour and also gives it to txt.
Imports System.Drawing
Public Class RoundTextBox
    Inherits System.Windows.Forms.UserControl

#Region "Public Events"
    Public Shadows Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region "Public Variables"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The base colour is left transparent so the area outside the rounded path shows whatever
        ' lies behind the control; the fill colour is kept in _bc instead.
        MyBase.BackColor = System.Drawing.Color.Transparent
    End Sub

    Public Overrides Property Text() As String
        Get
            Return txt.Text
        End Get
        Set(ByVal value As String)
            txt.Text = value
        End Set
    End Property

    Private _rd As Integer
    Public Property Round() As Integer
        Get
            Return _rd
        End Get
        Set(ByVal value As Integer)
            _rd = value
            ResetRegion()
            Me.Invalidate()
        End Set
    End Property

    Public ReadOnly Property Focused() As Boolean
        Get
            Return txt.Focused
        End Get
    End Property

    Public Shadows Sub Focus()
        txt.Focus()
    End Sub

    Private _bc As Color = Color.White
    Public Shadows Property BackColor() As Color
        Get
            Return _bc
        End Get
        Set(ByVal value As Color)
            ' Only fully opaque colours are accepted; any other value is ignored, leaving _bc and
            ' the inner box unchanged.
            If value.A = 255 Then
                txt.BackColor = value
                _bc = value
                Me.Invalidate()
            End If
        End Set
    End Property

    Private _bdc As Color
    Public Property BorderColor() As Color
        Get
            Return _bdc
        End Get
        Set(ByVal value As Color)
            _bdc = value
            Me.Invalidate()
        End Set
    End Property
#End Region

#Region "Private Events"
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        ResetRegion()
    End Sub


    Public Sub ResetRegion()
        ' The vertical inset centres txt: Height 30 and txt.Height 20 give 5. Each side is at
        ' least 1, so Round 0 or a txt taller than the control still gives 1.
        Dim topm As Integer = (Me.Height - txt.Height) \ 2
        Me.Padding = New Padding(System.Math.Max(1, Round \ 2), System.Math.Max(1, topm), System.Math.Max(1, Round \ 2), System.Math.Max(1, topm))
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        e.Graphics.FillRectangle(Brushes.Transparent, Me.ClientRectangle)
        ' One pixel is taken off the width and height so the 1-pixel border drawn along the path
        ' stays inside the client area.
        Dim rect As New Rectangle(0, 0, Width - 1, Height - 1)
        Using ro As System.Drawing.Drawing2D.GraphicsPath = RanderHelper.GetRoundedRectPath(rect, Round)
            Using bb As New SolidBrush(BackColor)
                e.Graphics.FillPath(bb, ro)
            End Using
            Using b As New Pen(BorderColor, 1)
                e.Graphics.DrawPath(b, ro)
            End Using
        End Using
    End Sub

    Private Sub txt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt.LostFocus
        Me.OnLostFocus(e)
    End Sub

    Private Sub txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt.TextChanged
        RaiseEvent TextChanged(Me, e)
    End Sub
#End Region
End Class
