''' <summary>
''' A paging bar whose Count and PageLimit setters recompute the page total and reset to the first
''' page, or to page 0 when there are no records. The buttons and the page box move the current
''' page, then call UpdateState to refresh the buttons and the label, and then raise PageChangeed
''' with the new page number. Only the Count and PageLimit changes skip the event, so a caller that
''' sets them must reload its data itself.
''' </summary>
Public Class dataPaper
    Private _currpg As Integer = 1
    Private totalPg As Integer = 1
    Private _count As Integer = 0
    Private _pagelimit As Integer = 100
    Event PageChangeed(ByVal sender As Object, ByVal Pg As Integer)
    Public Property CurrPage As Integer
        Get
            Return _currpg
        End Get
        Set(value As Integer)
            ' The value is stored without clamping, and the event fires even when the page is
            ' unchanged.
            _currpg = value
            UpdateState()
            RaiseEvent PageChangeed(Me, _currpg)
        End Set
    End Property
    Public Property Count As Integer
        Get
            Return _count
        End Get
        Set(value As Integer)
            _count = value
            Me.tslTotalRecord.Text = "共" & _count & "条记录"
            ' cale puts the page back to 1 but raises no PageChangeed.
            cale()
        End Set
    End Property
    Public Property PageLimit As Integer
        Get
            Return _pagelimit
        End Get
        Set(value As Integer)
            _pagelimit = value
            cale()
        End Set
    End Property
    Public Overrides Property BackColor As Color
        Get
            Return MyBase.BackColor
        End Get
        Set(value As Color)
            ' Sets the tool strip colour too, so it matches the control's background.
            Me.ToolStrip1.BackColor = value
            MyBase.BackColor = value
        End Set
    End Property
    Public Property Img_First As Image
        Get
            ' Both image properties return Nothing and ignore sets while the tool strip field is
            ' unset.
            If (Me.ToolStrip1 IsNot Nothing) Then
                Return Me.tsbfirst.Image
            Else
                Return Nothing
            End If
        End Get
        Set(value As Image)
            If (Me.ToolStrip1 IsNot Nothing) Then
                Me.tsbfirst.Image = value
            End If
        End Set
    End Property
    Public Property Img_End As Image
        Get
            If (Me.ToolStrip1 IsNot Nothing) Then
                Return Me.tsbend.Image
            Else
                Return Nothing
            End If
        End Get
        Set(value As Image)
            If (Me.ToolStrip1 IsNot Nothing) Then
                Me.tsbend.Image = value
            End If
        End Set
    End Property
    Private Sub cale()
        ' Count 250 with limit 100 gives 2.5, rounded up to 3 pages; a Count of 0 gives 0 pages.
        totalPg = Math.Ceiling(Me.Count / _pagelimit)
        If (totalPg = 0) Then
            _currpg = 0
        Else
            _currpg = 1
        End If
        UpdateState()
    End Sub
    Sub UpdateState()
        ' On page 0 of 0 pages, all four navigation buttons end up disabled.
        Me.tsbNext.Enabled = _currpg < totalPg
        Me.tsbend.Enabled = Me.tsbNext.Enabled
        Me.tsbPre.Enabled = _currpg > 1
        Me.tsbfirst.Enabled = Me.tsbPre.Enabled
        Me.tslcurr.Text = "第" & _currpg & "页 / 共" & totalPg & "页"
    End Sub

    Private Sub tsbPre_Click(sender As System.Object, e As System.EventArgs) Handles tsbPre.Click
        If (_currpg > 1) Then
            _currpg -= 1
            UpdateState()
            RaiseEvent PageChangeed(Me, _currpg)
        End If
    End Sub

    Private Sub tsbNext_Click(sender As System.Object, e As System.EventArgs) Handles tsbNext.Click
        If (_currpg < totalPg) Then
            _currpg += 1
            UpdateState()
            RaiseEvent PageChangeed(Me, _currpg)
        End If

    End Sub

    Private Sub txtpg_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtpg.KeyPress

        Dim c As Integer = Asc(e.KeyChar)
        ' Only digits are let through; Enter commits the typed page, Backspace is left to the text
        ' box, and every other key is swallowed.
        If c < 48 OrElse c > 57 Then
            If (c = 13) Then
                Dim v As Integer
                ' Empty or unparseable text falls back to the current page.
                If Not Integer.TryParse(txtpg.Text, v) Then v = _currpg
                ' With no pages the page stays 0, as cale sets it, and no page is asked for.
                v = Math.Min(totalPg, Math.Max(1, v))
                ' With 3 pages, typing 7 gives 3 and typing 0 gives 1.
                _currpg = v
                UpdateState()
                ' Unlike the buttons, Enter raises the event even if the page did not change.
                If v > 0 Then RaiseEvent PageChangeed(Me, _currpg)
                e.Handled = True
            ElseIf (c = 8) Then

            Else
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub tsbfirst_Click(sender As System.Object, e As System.EventArgs) Handles tsbfirst.Click
        ' The guard keeps a click on the first page from raising a needless event.
        If (_currpg > 1) Then
            _currpg = 1
            UpdateState()
            RaiseEvent PageChangeed(Me, _currpg)
        End If
    End Sub

    Private Sub tsbend_Click(sender As System.Object, e As System.EventArgs) Handles tsbend.Click
        If (_currpg < totalPg) Then
            _currpg = totalPg
            UpdateState()
            RaiseEvent PageChangeed(Me, _currpg)
        End If
    End Sub
End Class
