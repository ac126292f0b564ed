Imports System.IO
Imports AutoUpdate

''' <summary>
''' Runs the built AutoUpdate.exe under Mono in a folder of its own, with the stand-in client from
''' stubs/ under the client's names and versions, and HOME pointed at that folder.
''' </summary>
Public Class AutoUpdateTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own random folder under the temp path, so app, home and Desktop
    ''' never carry files over from another run, and Dispose deletes the whole tree.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly app As String = Path.Combine(root, "app")
    Private ReadOnly desktop As String = Path.Combine(root, "home", "Desktop")
    ''' <summary>
    ''' The test output folder holds the built AutoUpdate.exe, its companion files, the prepared
    ''' clients and the sample shortcut that the tests copy from.
    ''' </summary>
    Private Shared ReadOnly bin As String = AppDomain.CurrentDomain.BaseDirectory

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(app, "update"))
        Directory.CreateDirectory(desktop)
        ' The pattern "AutoUpdate.exe*" also takes files named after the executable, such as its
        ' .config, and the System.*.dll assemblies are copied beside them into app.
        For Each f As String In Directory.GetFiles(bin, "AutoUpdate.exe*").Concat(Directory.GetFiles(bin, "System.*.dll"))
            File.Copy(f, Path.Combine(app, Path.GetFileName(f)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(root, True)
    End Sub

    ''' <summary>
    ''' Puts the stand-in client built as name, at version, into the folder under app.
    ''' </summary>
    Private Sub PutClient(ByVal name As String, ByVal version As String, Optional ByVal folder As String = "")
        ' Clients live under bin as clients\<name>-<version>\<name>.exe, so ("神圣计划客户端", "1.2",
        ' "update") copies clients/神圣计划客户端-1.2/神圣计划客户端.exe to app/update/神圣计划客户端.exe, while the
        ' default folder "" puts it in app itself.
        File.Copy(Path.Combine(bin, "clients", name & "-" & version, name & ".exe"), Path.Combine(app, folder, name & ".exe"))
    End Sub

    Private Sub RunAutoUpdate(ByVal args As String)
        ' UseShellExecute must be False for the EnvironmentVariables below to reach the child
        ' process, and relative paths the updater uses resolve against app.
        Dim info As New ProcessStartInfo("mono", "AutoUpdate.exe " & args) With {.WorkingDirectory = app, .UseShellExecute = False}
        ' With HOME set to root/home, the Desktop folder prepared in the constructor is the one
        ' whose shortcuts the first test checks.
        info.EnvironmentVariables("HOME") = Path.Combine(root, "home")
        ' MONO_IOMAP=all makes Mono match paths without regard to case and accept backslash
        ' separators.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(info)
            ' The updater gets at most 60 seconds, and a False result fails the test.
            Assert.True(p.WaitForExit(60000))
        End Using
    End Sub

    Private Function Exes() As String()
        ' Only bare file names are returned, with the updater itself left out, so assertions
        ' compare lists such as {"神圣计划客户端.exe"} independent of the temp path.
        Return Directory.GetFiles(app, "*.exe").Select(Function(f) Path.GetFileName(f)).Where(Function(f) f <> "AutoUpdate.exe").ToArray()
    End Function

    <Fact>
    Public Sub UpdateMovesFilesKeepsTheNewestClientAndRestartsIt()
        PutClient("少女计划客户端", "1.0")
        ' The older client sits in app and the newer one in update, next to a data file and a
        ' nested folder, so one run checks both the move and the choice of version.
        PutClient("神圣计划客户端", "1.2", "update")
        File.WriteAllText(Path.Combine(app, "update", "data.txt"), "data")
        Directory.CreateDirectory(Path.Combine(app, "update", "sub"))
        File.WriteAllText(Path.Combine(app, "update", "sub", "file.txt"), "file")
        File.Copy(Path.Combine(bin, "少女计划.lnk"), Path.Combine(desktop, "少女计划.lnk"))
        ' A plain process under a name no other process on the machine has a part of.
        File.Copy("/bin/sleep", Path.Combine(root, "qzxwvictim"))
        ' The copied sleep binary is made executable and started for 600 seconds, so it is still
        ' running when the update runs unless something ends it.
        Process.Start("chmod", "+x " & Path.Combine(root, "qzxwvictim")).WaitForExit()
        Dim victim As Process = Process.Start(Path.Combine(root, "qzxwvictim"), "600")

        ' The test expects the process named after -r to be ended and a client to be started, both
        ' checked below.
        RunAutoUpdate("-r qzxwvictim")

        Dim errLog As String = Path.Combine(app, "UpdateErr.log")
        ' The log's contents serve as the failure message, so a failed run shows the updater's own
        ' error text.
        Assert.False(File.Exists(errLog), If(File.Exists(errLog), File.ReadAllText(errLog), ""))
        ' Left alone, the process would sleep for 600 seconds, so exiting within 5 seconds shows
        ' the update ended it.
        Assert.True(victim.WaitForExit(5000))
        Assert.Equal("data", File.ReadAllText(Path.Combine(app, "data.txt")))
        Assert.True(File.Exists(Path.Combine(app, "sub", "file.txt")))
        ' The update folder must be emptied but not removed.
        Assert.Empty(Directory.GetFileSystemEntries(Path.Combine(app, "update")))
        Assert.Equal({"神圣计划客户端.exe"}, Exes())
        Assert.Equal({"神圣计划.lnk"}, Directory.GetFiles(desktop).Select(Function(f) Path.GetFileName(f)))
        ' ShellLink reads the renamed shortcut back from disk, and its target must be the new
        ' client's full path in app.
        Assert.Equal(Path.Combine(app, "神圣计划客户端.exe"), New ShellLink(Path.Combine(desktop, "神圣计划.lnk")).ExecuteFile)

        Dim log As String = Path.Combine(app, "started.log")
        Dim until As Date = Now.AddSeconds(20)
        ' The started client writes started.log, and waiting for the trailing line feed avoids
        ' reading a half-written line; it is polled every 200 ms for up to 20 seconds.
        While Not (File.Exists(log) AndAlso File.ReadAllText(log).EndsWith(vbLf)) AndAlso Now < until
            Threading.Thread.Sleep(200)
        End While
        ' The log line has the form "<exe name> <pid>", for example "神圣计划客户端.exe 4242", and is
        ' split on its single space.
        Dim started() As String = File.ReadAllText(log).TrimEnd().Split(" "c)
        ' The client is killed before the name assertion, so a failed assertion does not leave it
        ' running.
        Process.GetProcessById(CInt(started(1))).Kill()
        Assert.Equal("神圣计划客户端.exe", started(0))
    End Sub

    <Fact>
    Public Sub NoClientIsLoggedAndNothingStarts()
        RunAutoUpdate("-r")
        ' With no client executable in app, the run must end with this exception logged.
        Assert.Contains("ArgumentOutOfRangeException", File.ReadAllText(Path.Combine(app, "UpdateErr.log")))
        Assert.False(File.Exists(Path.Combine(app, "started.log")))
    End Sub

    <Fact>
    Public Sub NamedClientSortsFirstThenNewestVersion()
        PutClient("少女计划客户端", "1.3.0")
        PutClient("神圣计划客户端", "1.2.10")
        ' Of two clients, only 少女计划客户端 at 1.3.0 is kept over 神圣计划客户端 at 1.2.10.
        RunAutoUpdate("")
        Assert.Equal({"少女计划客户端.exe"}, Exes())

        PutClient("神圣计划", "1.0")
        ' A client named exactly 神圣计划 wins at version 1.0 over the 1.3.0 client left from the
        ' first run.
        RunAutoUpdate("")
        Assert.Equal({"神圣计划.exe"}, Exes())
    End Sub

    <Fact>
    Public Sub ShellLinkIsRetargeted()
        Dim lnk As String = Path.Combine(desktop, "少女计划.lnk")
        File.Copy(Path.Combine(bin, "少女计划.lnk"), lnk)
        Dim link As New ShellLink(lnk)
        ' The sample shortcut points at a Windows path that does not exist here, so reading it
        ' depends only on the .lnk file.
        Assert.Equal("C:\Program Files\少女计划\少女计划客户端.exe", link.ExecuteFile)
        link.ExecuteFile = "D:\游戏\神圣计划客户端.exe"
        ' A fresh ShellLink reads the file again, which shows Save wrote the new target to disk
        ' and did not only change the property in memory.
        link.Save()
        Assert.Equal("D:\游戏\神圣计划客户端.exe", New ShellLink(lnk).ExecuteFile)
    End Sub
End Class
