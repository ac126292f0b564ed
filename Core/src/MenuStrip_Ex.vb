' Menus are painted from a shared MenuStyleConfig by a ToolStripProfessionalRenderer subclass. On
' the top MenuStrip, the background and hot items get a top-to-bottom two-colour gradient that
' fades back to the start colour at both edges. Drop-downs get a flat colour or a stretched image,
' plus configured border, separator and margin colours. The context menu creates one config and
' hands that same instance to its renderer, so editing the control's StyleConfig changes what is
' painted. It also rebuilds its clipping Region from Radius and RoundStyle on every resize, move
' and invalidation.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class MyMenuRender
    Inherits ToolStripProfessionalRenderer

    Public Property StyleConfig As MenuStyleConfig '自定义样式配置

    Protected Overrides Sub OnRenderToolStripBackground(e As ToolStripRenderEventArgs)
        ' Set on every background paint, so the strip's text colour follows the config even after
        ' FontColor changes.
        e.ToolStrip.ForeColor = StyleConfig.FontColor
        If TypeOf e.ToolStrip Is ToolStripDropDown Then
            '背景颜色渲染
            If StyleConfig.DropDownBackImage Is Nothing Then
                Using b As New SolidBrush(StyleConfig.DropDownItemBackColor)
                    e.Graphics.FillRectangle(b, e.AffectedBounds)
                End Using
            Else
                '背景图片渲染
                e.Graphics.DrawImage(StyleConfig.DropDownBackImage, e.AffectedBounds, New Rectangle(Point.Empty, StyleConfig.DropDownBackImage.Size), GraphicsUnit.Pixel)
            End If
        ElseIf TypeOf e.ToolStrip Is MenuStrip Then
            '最上层菜单背景渲染 两色渲染 + 透明过渡
            Dim blend As Blend = New Blend()
            ' Each factor is the share of the end colour at that position. At the middle of a
            ' 24px-high strip, row 12 is 10% start colour and 90% end colour, while the top and
            ' bottom rows are pure start colour.
            Dim positions = New Single() {0.0F, 0.3F, 0.5F, 0.8F, 1.0F}
            Dim factors = New Single() {0.0F, 0.5F, 0.9F, 0.5F, 0.0F}
            blend.Positions = positions
            blend.Factors = factors
            ' An angle of 90 runs the gradient vertically, from start colour at the top to the
            ' blended end colour.
            Me.FillLineGradient(e.Graphics, e.AffectedBounds, StyleConfig.MainMenuStartColor, StyleConfig.MainMenuEndColor, 90, blend)
        Else
            '其他
            MyBase.OnRenderToolStripBackground(e)
        End If
    End Sub


    Protected Overrides Sub OnRenderImageMargin(e As ToolStripRenderEventArgs)
        '图片背景栏颜色渲染
        Me.FillLineGradient(e.Graphics, e.AffectedBounds, StyleConfig.MarginStartColor, StyleConfig.MarginEndColor, 0, Nothing)
    End Sub

    Protected Overrides Sub OnRenderMenuItemBackground(e As ToolStripItemRenderEventArgs)
        If TypeOf e.ToolStrip Is MenuStrip Then
            '最上层菜单
            If e.Item.Selected OrElse e.Item.Pressed Then
                '渲染 两色 + 透明过渡
                Dim blend As Blend = New Blend()
                Dim positions = New Single() {0.0F, 0.3F, 0.5F, 0.8F, 1.0F}
                ' Same shape as the strip background but peaking at 1.0, so a hot item's centre is
                ' exactly MenuItemEndColor.
                Dim factors = New Single() {0.0F, 0.5F, 1.0F, 0.5F, 0.0F}
                blend.Positions = positions
                blend.Factors = factors
                ' Item rendering draws in the item's own coordinates, so the rectangle starts at
                ' 0,0 and uses only the item size.
                Me.FillLineGradient(e.Graphics, New Rectangle(0, 0, e.Item.Size.Width, e.Item.Size.Height), StyleConfig.MenuItemStartColor, StyleConfig.MenuItemEndColor, 90, blend)
            Else
                '其他
                MyBase.OnRenderMenuItemBackground(e)
            End If
        ElseIf TypeOf e.ToolStrip Is ToolStripDropDown Then
            '下拉菜单
            If e.Item.Selected Then '如果下拉菜单被选中
                If StyleConfig.DropDownItemBackImg IsNot Nothing Then
                    '背景图片渲染
                    e.Graphics.DrawImage(StyleConfig.DropDownItemBackImg,
                                         New Rectangle(0, 0, e.Item.Size.Width, e.Item.Size.Height),
                                         New Rectangle(Point.Empty, StyleConfig.DropDownItemBackImg.Size),
                                         GraphicsUnit.Pixel
                                         )
                Else
                    '背景颜色渲染
                    Me.FillLineGradient(e.Graphics, New Rectangle(0, 0, e.Item.Size.Width, e.Item.Size.Height), StyleConfig.DropDownItemStartColor, StyleConfig.DropDownItemEndColor, 90, Nothing)
                End If

            End If
        Else
            '其他
            MyBase.OnRenderMenuItemBackground(e)
        End If
    End Sub

    Protected Overrides Sub OnRenderSeparator(e As ToolStripSeparatorRenderEventArgs)
        '分隔符颜色渲染
        Using p As New Pen(StyleConfig.SeparatorColor)
            ' Draws a one-pixel line two pixels down, spanning the full item width.
            e.Graphics.DrawLine(p, 0, 2, e.Item.Width, 2)
        End Using
    End Sub

    Protected Overrides Sub OnRenderToolStripBorder(e As ToolStripRenderEventArgs)
        If TypeOf e.ToolStrip Is ToolStripDropDown Then
            '下拉菜单边框颜色渲染
            Using p As New Pen(StyleConfig.DropDownBorder)
                ' Subtracting 1 keeps the right and bottom edges inside the bounds: for a
                ' 100px-wide drop-down the pen covers x 0 to 99.
                e.Graphics.DrawRectangle(p, 0, 0, e.AffectedBounds.Width - 1, e.AffectedBounds.Height - 1)
            End Using
        Else
            '其他
            MyBase.OnRenderToolStripBorder(e)
        End If
    End Sub

    Protected Overrides Sub OnRenderArrow(e As ToolStripArrowRenderEventArgs)
        '下拉子菜单箭头颜色渲染
        e.ArrowColor = Color.Red
        MyBase.OnRenderArrow(e)
    End Sub

    ''' <summary>
    ''' A Nothing blend leaves the brush's default even linear transition. SmoothingMode is set on
    ''' the caller's Graphics and stays set after return.
    ''' </summary>
    Private Sub FillLineGradient(ByVal g As Graphics, ByVal rect As Rectangle, ByVal startcolor As Color, ByVal endcolor As Color, ByVal angle As Single, blend As Blend)
        '线性背景色渲染
        Using mybrush As LinearGradientBrush = New LinearGradientBrush(rect, startcolor, endcolor, angle)

            If blend IsNot Nothing Then
                mybrush.Blend = blend
            End If
            Using path As GraphicsPath = New GraphicsPath()
                path.AddRectangle(rect)
                g.SmoothingMode = SmoothingMode.AntiAlias
                g.FillPath(mybrush, path)
            End Using
        End Using
    End Sub

    Public Sub New()
        StyleConfig = New MenuStyleConfig()
    End Sub

    Public Sub New(sy As MenuStyleConfig)
        ' Keeps the given instance rather than copying it, so later edits to that config affect
        ' painting.
        StyleConfig = sy
    End Sub
End Class

Public Class ContextMenuStrip_Ex
    Inherits ContextMenuStrip
    ''' <summary>
    ''' 渲染器使用的自定义样式属性
    ''' </summary>
    ''' <returns></returns>
    <DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Property StyleConfig As MenuStyleConfig
    ''' <summary>
    '''  ContextMenuStrip_Ex四个角的圆角样式
    ''' </summary>
    ''' <returns></returns>
    Public Property RoundStyle As RanderHelper.RoundStyle
    ''' <summary>
    ''' 控件边角弧度
    ''' </summary>
    ''' <returns></returns>
    Public Property Radius As Integer

    Public Sub New()
        StyleConfig = New MenuStyleConfig()
        RoundStyle = RanderHelper.RoundStyle.None
        Radius = 0
        ' Passing this control's StyleConfig makes the renderer and the designer-exposed property
        ' share one object.
        Renderer = New MyMenuRender(StyleConfig)
    End Sub

    '设置圆角Region
    Protected Overrides Sub OnSizeChanged(e As EventArgs)
        MyBase.OnSizeChanged(e)
        ' The Region clips painting and mouse input, and it is rebuilt from the current client
        ' size on each change. The old Region and the path are let go.
        Dim old As Region = Me.Region
        Using path As GraphicsPath = RanderHelper.CreatePath(Me.ClientRectangle, Radius, RoundStyle, True)
            Me.Region = New Region(path)
        End Using
        If old IsNot Nothing Then old.Dispose()
        ' All items are repainted so they redraw against the new clipped shape.
        For Each item As ToolStripItem In Me.Items
            item.Invalidate()
        Next
    End Sub

    Protected Overrides Sub OnLocationChanged(e As EventArgs)
        MyBase.OnLocationChanged(e)
        ' Same Region rebuild as on resize, but only menu items are invalidated afterwards.
        Dim old As Region = Me.Region
        Using path As GraphicsPath = RanderHelper.CreatePath(Me.ClientRectangle, Radius, RoundStyle, True)
            Me.Region = New Region(path)
        End Using
        If old IsNot Nothing Then old.Dispose()
        For Each item As ToolStripItem In Me.Items
            If TypeOf item Is ToolStripMenuItem Then
                item.Invalidate()
            End If
        Next
    End Sub

    Protected Overrides Sub OnInvalidated(e As InvalidateEventArgs)
        MyBase.OnInvalidated(e)
        ' Rebuilding on each invalidation keeps the Region in step with ClientRectangle, Radius or
        ' RoundStyle changes that raise no size event.
        Dim old As Region = Me.Region
        Using path As GraphicsPath = RanderHelper.CreatePath(Me.ClientRectangle, Radius, RoundStyle, True)
            Me.Region = New Region(path)
        End Using
        If old IsNot Nothing Then old.Dispose()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
    End Sub

End Class
