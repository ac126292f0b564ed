' Provides a self-painted UserControl that holds GroupPage children and draws a rounded frame and
' a title bar of HeadWidth-wide header slots. Its own Controls collection is the page store,
' reached through GroupPageCollection, which calls back into startControlAdd and
' startControlRemove. SetSelect hides every page but the selected one, and SetTabPage keeps that
' rule when a page is swapped. OnPaint, OnMouseDown and OnMouseClick each walk the children in
' order and advance a slot only for pages whose IsVisible is true, so drawing and hit testing
' agree on slot positions. Appearance setters call Invalidate so each change repaints.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Drawing.Design
<DefaultEvent("SelectedIndexChanged")> _
<Designer(GetType(TabGroupDesignder))> _
Partial Public Class TabGroup
    Inherits UserControl

    ''' <summary> 
    ''' Raised when a control is added to the ControlCollection. 
    ''' </summary> 
    Public Event ControlAdd(ByVal g As GroupPage)

    ''' <summary> 
    ''' Raised when a control in the ControlCollection changes. 
    ''' </summary> 
    Public Event ControlChanged(ByVal g As GroupPage)

    ''' <summary> 
    ''' Raised when a control is removed from the ControlCollection. 
    ''' </summary> 
    Public Event ControlRemove(ByVal g As GroupPage)

    ''' <summary>
    ''' Raised when SelectedItem Changed
    ''' </summary>
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As GroupPageSelectedIndexChangeEventArgs)

    ''' <summary>
    ''' Raised when itemclick
    ''' </summary>
    Public Event ItemClick(ByVal sender As Object, ByVal e As Integer)
    ''' <summary>
    ''' The styles set below let OnPaint draw the whole surface, fold background erasing into the
    ''' paint and draw through a back buffer, so the frequent title repaints from mouse moves do not
    ''' flicker.
    ''' </summary>
    Sub New()


        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化

        ' 启用自定义绘制
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or
                    ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    ''' <summary>
    ''' Raised When buttonclick
    ''' </summary>
    Public Event ButtonClick(ByVal tabGroup As Object, ByVal pgindex As Integer)

    Private _bdcolor As Color = Color.Black

    Private _innerColor As Color = Color.White
    Private _round As Integer = 10
    Private _titlecolorFrom As Color = Color.Gold
    Private _titlecolorTo As Color = Color.White
    Private _titleHeight As Integer = 30
    ''' <summary>
    ''' Title-bar area, used to paint the header, as the hit area in OnMouseDown and as the repaint
    ''' area in OnMouseMove; GetTitleRect rebuilds it on resize, on a TitleStyle change and on every
    ''' paint.
    ''' </summary>
    Private titleRect As Rectangle
    Private contentRect As Rectangle
    Private _pages As New GroupPageCollection(Me)
    Private MSPos As MouseEventArgs
    Private _titleFont As Font
    ''' <summary>
    ''' Selected page index, -1 until a page is selected; GroupPageCollection.Add sets it to 0 when
    ''' the first page arrives.
    ''' </summary>
    Private _si As Integer = -1
    Private _titlesty As TitleStyle = Core.TitleStyle.Full

    ''' <summary>
    ''' 获取或设置标题是否有关闭按钮
    ''' </summary>
    Public Property TitleHaveCloseBtn As Boolean

    ''' <summary>
    ''' 获取或设置标题关闭按钮正常图像
    ''' </summary>
    Public Property TitleCloseBtnNormal As Bitmap

    ''' <summary>
    ''' 获取或设置标题关闭按钮悬停图像
    ''' </summary>
    Public Property TitleCloseBtnMove As Bitmap

    ''' <summary>
    ''' 获取或设置标题关闭按钮按下图像
    ''' </summary>
    Public Property TitleCloseBtnDown As Bitmap

    ''' <summary>
    ''' 获取或设置标题关闭按钮区域
    ''' </summary>
    Public Property TitleCloseBtnRect As Rectangle

    ''' <summary>
    ''' 获取或设置边框颜色
    ''' </summary>
    Public Property BorderColor As Color
        Get

            Return Me._bdcolor
        End Get
        Set(ByVal value As Color)
            Me._bdcolor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置内部颜色
    ''' </summary>
    Public Property InnerColor As Color
        Get

            Return Me._innerColor
        End Get
        Set(ByVal value As Color)
            Me._innerColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置边框-内部圆弧角度
    ''' </summary>
    Public Property Round As Integer
        Get
            Return Me._round
        End Get
        Set(ByVal value As Integer)
            Me._round = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置标题栏渐变起台颜色
    ''' </summary>
    Public Property TitleColorForm As Color
        Get
            Return Me._titlecolorFrom
        End Get
        Set(ByVal value As Color)
            Me._titlecolorFrom = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置标题栏渐变终止颜色
    ''' </summary>
    Public Property TitleColorTo As Color
        Get
            Return Me._titlecolorTo
        End Get
        Set(ByVal value As Color)
            Me._titlecolorTo = value
            Invalidate()
        End Set
    End Property

    Public ReadOnly Property TitleHeight As Integer
        Get
            Return Me._titleHeight
        End Get

    End Property

    ''' <summary>
    ''' 获取或设置标题字体
    ''' </summary>
    Public Property TitleFont As Font
        Get
            ' With no title font set, the control's Font is stored and returned, so later Font
            ' changes no longer reach the title until TitleFont is assigned.
            If _titleFont Is Nothing Then _titleFont = Me.Font
            Return _titleFont
        End Get
        Set(ByVal value As Font)
            _titleFont = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 获取或设置标题背景图
    ''' </summary>
    Public Property TitleBack As Bitmap

    ''' <summary>
    ''' 获取或设置标题样式
    ''' </summary>
    Public Property TitleStyle As TitleStyle
        Get
            Return _titlesty
        End Get
        Set(ByVal value As TitleStyle)
            _titlesty = value
            titleRect = GetTitleRect()
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' 获取分页集合
    ''' </summary>
    <Editor(GetType(GroupPageCollectionEditor), GetType(UITypeEditor))> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Pages() As GroupPageCollection
        Get
            Return _pages
        End Get

    End Property

    ''' <summary>
    ''' 当前选中的分页
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Property SelectGroup As GroupPage

    ''' <summary>
    ''' 获取或设置当前的选中分页索引
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <Browsable(False)> _
    Public Property SelectedIndex As Integer
        Get
            Return Me._si
        End Get
        Set(ByVal value As Integer)
            ' Only values below the child count are taken; others are ignored with no event. The
            ' index is stored before SetSelect shows the page, and SelectedIndexChanged fires even
            ' when the value is unchanged.
            If value < Controls.Count Then
                _si = value
                SetSelect(value)
                SelectGroup = Pages.Item(_si)

                RaiseEvent SelectedIndexChanged(Me, New GroupPageSelectedIndexChangeEventArgs(_si, SelectGroup))
            End If

        End Set
    End Property

    ''' <summary>
    ''' 获取或设置标题单元宽度
    ''' </summary>
    Public Property HeadWidth As Integer = 100

    ''' <summary>
    ''' 获取空间集合
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
Public ReadOnly Property Controls As Control.ControlCollection
        Get
            ' Returns the base collection unchanged; with the Hidden attribute above, the designer
            ' persists pages through Pages, marked Content, instead of through Controls.
            Return MyBase.Controls
        End Get

    End Property

    Public Property HeadTextVeticalOffset As Integer = 0
    Public Property HeadTextAlign As StringAlignment = StringAlignment.Near
    Protected Overrides Sub OnSizeChanged(ByVal e As System.EventArgs)
        MyBase.OnSizeChanged(e)
        ' A zero or negative size is skipped. Otherwise the control is clipped to a Region built
        ' from RanderHelper.GetRoundedRectPath with Round, the title rectangle follows the new
        ' width, and the old Region is disposed once replaced.
        If Me.Width <= 0 Or Me.Height <= 0 Then
        Else
            Dim old As Region = Me.Region
            Using gp As GraphicsPath = RanderHelper.GetRoundedRectPath(Me.ClientRectangle, Round)

                titleRect = GetTitleRect()
                Me.Region = New Region(gp)
            End Using
            If old IsNot Nothing Then old.Dispose()
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)
        MSPos = e
        ' Only the title is repainted, since hover highlighting is drawn only there; OnMouseLeave
        ' clears MSPos so that no slot is lit.
        Invalidate(titleRect)


    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        MSPos = Nothing
        Invalidate()
    End Sub


    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        MSPos = e
        ' Only presses inside the title rectangle change the selection, and the control is
        ' repainted afterwards even if no slot was hit.
        If titleRect.Contains(e.Location) Then
            Dim r As New Rectangle(0, 0, HeadWidth, TitleHeight)

            Dim gp As GroupPage
            ' Slots advance by HeadWidth only for pages whose IsVisible is true, as in OnPaint.
            ' Example: HeadWidth 100, pages 0 and 2 visible and page 1 not; page 0 owns x 0 to 99
            ' and page 2 owns x 100 to 199, so a press at x 150 sets SelectedIndex to 2.
            For i As Integer = 0 To Controls.Count - 1
                gp = Controls.Item(i)

                If gp.IsVisible Then
                    If r.Contains(e.Location) Then
                        SelectedIndex = i
                        Exit For
                    End If
                    r.X += HeadWidth
                End If


            Next
            Invalidate() 'zhixingchongxina
        End If
    End Sub
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseClick(e)
        ' No title-rectangle check is made here, and both events carry the child index i rather
        ' than the slot position.
        Dim r As New Rectangle(0, 0, HeadWidth, TitleHeight)

        Dim gp As GroupPage
        For i As Integer = 0 To Controls.Count - 1
            gp = Controls.Item(i)

            If gp.IsVisible Then
                If TitleHaveCloseBtn = False Then
                    If r.Contains(e.Location) Then
                        RaiseEvent ItemClick(Me, i)
                        Exit For
                    End If
                Else
                    ' The close box is tested before the slot, so a click on it raises ButtonClick
                    ' only. OutRect holds the position OnPaint last gave it.
                    If gp.Box.OutRect.Contains(e.Location) Then
                        RaiseEvent ButtonClick(Me, i)
                        Exit For
                    End If
                    If r.Contains(e.Location) Then
                        RaiseEvent ItemClick(Me, i)
                        Exit For
                    End If
                End If


                r.X += HeadWidth
            End If


        Next
    End Sub

    ''' <summary>
    ''' Draws the title bar, the content area and the border, then one HeadWidth-wide header slot
    ''' for each page with IsVisible, laid out as OnMouseDown and OnMouseClick lay them out.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.HighQuality
        ' In the other style the title width follows the pages, so it is rebuilt on every paint.
        titleRect = GetTitleRect()
        ' The content area starts below the title and is one pixel narrower and shorter than the
        ' control, so its right and bottom border lines fall inside the client area.
        contentRect = New Rectangle(0, TitleHeight, Width - 1, Height - TitleHeight - 1)
        Using p As New Pen(BorderColor), b As New SolidBrush(InnerColor), cp As GraphicsPath = GetBottomRoundedRectPath(contentRect, Round)
            g.FillPath(b, cp)
            g.DrawPath(p, cp)
            ' A zero-width title is not drawn; GetTitleRect gives one in the non-Full style when
            ' no slot fits.
            If titleRect.Width > 0 Then
                Using tp As GraphicsPath = GetTopRoundedRectPath(titleRect, Round)
                    If TitleBack IsNot Nothing Then
                        g.SetClip(tp)
                        ' The whole bitmap is stretched into the title rectangle and clipped to
                        ' the rounded top path; the clip is reset before the border and slots are
                        ' drawn.
                        g.DrawImage(TitleBack, titleRect, New Rectangle(Point.Empty, TitleBack.Size), GraphicsUnit.Pixel)
                        g.ResetClip()
                    Else
                        Using lb As New LinearGradientBrush(titleRect, TitleColorForm, TitleColorTo, LinearGradientMode.Vertical)
                            g.FillPath(lb, tp)
                        End Using
                    End If
                    g.DrawPath(p, tp)
                End Using
            End If
        End Using

        Dim r As New Rectangle(0, 0, HeadWidth, TitleHeight)
        Dim gp As GroupPage
        For i As Integer = 0 To Controls.Count - 1
            gp = Controls.Item(i)
            If gp.IsVisible Then
                ' The selected slot is marked and the one under the pointer lit.
                Dim alpha As Integer = 0
                ' Selection takes precedence over hover, and both overlays are translucent white
                ' so the title background shows through.
                If i = SelectedIndex Then
                    alpha = 160
                ElseIf MSPos IsNot Nothing AndAlso r.Contains(MSPos.Location) Then
                    alpha = 80
                End If
                If alpha > 0 Then
                    Using b As New SolidBrush(Color.FromArgb(alpha, Color.White))
                        g.FillRectangle(b, r)
                    End Using
                End If
                Using sf As New StringFormat, b As New SolidBrush(ForeColor)
                    sf.Alignment = HeadTextAlign
                    sf.LineAlignment = StringAlignment.Center
                    g.DrawString(gp.Text, TitleFont, b, New Rectangle(r.X, r.Y + HeadTextVeticalOffset, r.Width, r.Height), sf)
                End Using
                If TitleHaveCloseBtn Then
                    ' Each page's close box is reconfigured from the shared TitleCloseBtn settings
                    ' on every paint. OutRect is the slot origin plus the TitleCloseBtnRect
                    ' offset, so a slot at X 200 with TitleCloseBtnRect (80, 8, 16, 16) gets
                    ' OutRect (280, 8, 16, 16), which OnMouseClick then hit-tests.
                    gp.Box.NormalImg = TitleCloseBtnNormal
                    gp.Box.HoverImg = TitleCloseBtnMove
                    gp.Box.PressImg = TitleCloseBtnDown
                    gp.Box.Size = TitleCloseBtnRect.Size
                    gp.Box.InnerRect = New Rectangle(Point.Empty, TitleCloseBtnRect.Size)
                    gp.Box.OutRect = New Rectangle(r.X + TitleCloseBtnRect.X, r.Y + TitleCloseBtnRect.Y, TitleCloseBtnRect.Width, TitleCloseBtnRect.Height)
                    gp.Box.Draw(g)
                End If
                r.X += HeadWidth
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds the title outline with rounded top corners and a straight bottom. The radius is used
    ''' as the arc's bounding width, so Round 10 draws corners of 5-pixel radius; zero or less gives
    ''' a plain rectangle.
    ''' </summary>
    Private Function GetTopRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath

        Dim path As New GraphicsPath
        Dim diameter As Integer = radius

        If diameter > 0 Then
            Dim arcRect As New Rectangle(rect.Location, New Size(diameter, diameter))

            ' top left

            path.AddArc(arcRect, 180, 90)

            ' top right

            arcRect.X = rect.Right - diameter

            path.AddArc(arcRect, 270, 90)

            ' bottom 

            path.AddLine(New Point(rect.Right, rect.Bottom), New Point(rect.X, rect.Bottom))

            ' complete


            path.CloseFigure()

        Else

            path.AddRectangle(rect)

        End If

        Return path

    End Function

    ''' <summary>
    ''' Mirrors GetTopRoundedRectPath with a straight top edge and arcs at bottom right (0 to 90
    ''' degrees) and bottom left (90 to 180). The same Round-as-width rule applies.
    ''' </summary>
    Private Function GetBottomRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath

        Dim path As New GraphicsPath
        If radius > 0 Then
            Dim diameter As Integer = radius
            Dim arcRect As Rectangle

            arcRect = New Rectangle(rect.Location, New Size(diameter, diameter))

            path.AddLine(rect.Location, New Point(rect.Right, rect.Top))

            arcRect.X = rect.Right - diameter

            arcRect.Y = rect.Bottom - diameter

            path.AddArc(arcRect, 0, 90)

            ' bottom left

            arcRect.X = rect.Left

            path.AddArc(arcRect, 90, 90)


            path.CloseFigure()

        Else

            path.AddRectangle(rect)

        End If

        Return path

    End Function


    ''' <summary>
    ''' Hides every page but the chosen one, then shows it. Controls.Item throws for an index
    ''' outside the children, so the index must be valid.
    ''' </summary>
    Private Sub SetSelect(ByVal i As Integer)
        Dim toSelect As GroupPage = Controls.Item(i)
        For Each gp As GroupPage In Controls
            If gp IsNot toSelect Then
                gp.Visible = False
            End If
        Next
        toSelect.Visible = True
        SelectGroup = toSelect
    End Sub

    ''' <summary>
    ''' Use to startControlChangeEvent
    ''' </summary>
    Public Sub startControlChanged(ByVal value As GroupPage)
        RaiseEvent ControlChanged(value)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Use to RaiseEvent ControlAdd
    ''' </summary>
    Public Sub startControlAdd(ByVal value As GroupPage)
        RaiseEvent ControlAdd(value)
        Me.Invalidate()
    End Sub

    Public Sub startControlRemove(ByVal value As GroupPage)
        RaiseEvent ControlRemove(value)
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' 获取所有分页
    ''' </summary>
    Public Function GetTabPages() As GroupPage()
        ' With no children, array(-1) is an empty array and the copy is skipped, so callers get an
        ' empty array rather than Nothing. The array is a snapshot that later changes to Controls
        ' do not affect.
        Dim array(Controls.Count - 1) As GroupPage
        If Controls.Count > 0 Then Controls.CopyTo(array, 0)
        Return array
    End Function

    ''' <summary>
    ''' 获取指定索引分页，并且指定分页
    ''' </summary>
    Public Sub SetTabPage(ByVal index As Integer, ByVal value As GroupPage)
        ' Replaces the page at index: the old page is removed, and the new one is added at the end
        ' and moved to index. Example: pages A, B, C with index 1 and page D give A, C, then A, C,
        ' D, then A, D, C. ControlChanged is raised for the new page.
        Dim g As GroupPage = Controls.Item(index)
        Controls.Remove(g)
        Controls.Add(value)
        Controls.SetChildIndex(value, index)
        value.Dock = DockStyle.Fill
        ' If the slot was selected, SetSelect shows the new page and updates SelectGroup;
        ' otherwise the new page stays hidden.
        If index = SelectedIndex Then SetSelect(index) Else value.Visible = False
        startControlChanged(value)
    End Sub

    Private Function GetTitleRect() As Rectangle
        ' In any other style, the width grows by HeadWidth per visible page while the remaining
        ' width is strictly greater than HeadWidth. Example: Width 250, HeadWidth 100 and three
        ' visible pages give 100, then 200, then stop with 50 left, so the title is 200 wide.
        ' Width 200 with two pages gives 100, since 100 is not greater than 100.
        If Me.TitleStyle = Core.TitleStyle.Full Then
            Return New Rectangle(0, 0, Me.Width, TitleHeight)
        Else
            Dim i As Integer = 0
            For Each g As GroupPage In Pages
                If g.IsVisible Then
                    If Me.Width - i > HeadWidth Then
                        i += HeadWidth
                    Else
                        Exit For
                    End If
                End If
            Next
            Return New Rectangle(0, 0, i, TitleHeight)
        End If

    End Function
End Class
