''' <summary>
''' The shell folders that hold the client's shortcuts.
''' </summary>
Public Class Shortcut
    ''' <summary>
    ''' The user's desktop folder.
    ''' </summary>
    Public Shared Function GetDeskTopPath() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    End Function

    ''' <summary>
    ''' The folder of a CSIDL number: 25 common desktop, 23 common programs, 22 common start menu.
    ''' Environment.SpecialFolder carries the same numbers.
    ''' </summary>
    Public Shared Function SHGetFolderPath(ByVal csidl As Integer) As String
        Return Environment.GetFolderPath(CType(csidl, Environment.SpecialFolder))
    End Function
End Class
