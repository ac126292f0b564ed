''' <summary>
''' The colours and images that MyMenuRender draws a menu with.
''' </summary>
Public Class MenuStyleConfig
    Public Property FontColor As Color = Color.Black
    Public Property MainMenuStartColor As Color = Color.White
    Public Property MainMenuEndColor As Color = Color.FromArgb(253, 220, 167)
    Public Property MarginStartColor As Color = Color.FromArgb(255, 245, 225)
    Public Property MarginEndColor As Color = Color.FromArgb(253, 220, 167)
    Public Property MenuItemStartColor As Color = Color.FromArgb(255, 236, 160)
    Public Property MenuItemEndColor As Color = Color.FromArgb(245, 200, 90)
    Public Property DropDownItemBackColor As Color = Color.White
    Public Property DropDownItemStartColor As Color = Color.FromArgb(255, 236, 160)
    Public Property DropDownItemEndColor As Color = Color.FromArgb(245, 200, 90)
    Public Property SeparatorColor As Color = Color.FromArgb(229, 140, 35)
    Public Property DropDownBorder As Color = Color.FromArgb(229, 140, 35)
    ''' <summary>
    ''' Stretched over the drop-down instead of DropDownItemBackColor when set.
    ''' </summary>
    Public Property DropDownBackImage As Image
    ''' <summary>
    ''' Stretched over the selected drop-down item instead of its gradient when set.
    ''' </summary>
    Public Property DropDownItemBackImg As Image
End Class
