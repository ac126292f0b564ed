' Applies a staged update to the folder it runs from. main turns the command line into an order
' flag and an optional string of process names. AutoUpdate then kills matching processes and moves
' everything from the update subfolder up into the program folder. It keeps one client executable,
' chosen by SortExe and FileVersionOf, and points shortcuts at it through ChangeShortCut; with the
' order -r it also restarts it. Progress and errors appear as balloon tips on Form1's tray icon,
' and an unhandled failure is appended to UpdateErr.log before the application exits.
Imports System.Threading
Imports System.IO
Module Module1

    Sub main()
        ' Command() returns the arguments without the program path, while GetCommandLineArgs
        ' includes it at index 0, so args.Length > 2 means at least two real arguments.
        Dim commandLine As String = Command()
        Dim args() As String = Environment.GetCommandLineArgs
        If args.Length > 2 Then
            Call AutoUpdate(args(1), args(2))
        Else
            ' With one argument such as "r" the order becomes "-r"; with none it becomes "-". That
            ' order shows error balloons, which need only a non-empty order, but no progress
            ' balloons, which need exactly "-r".
            If commandLine.StartsWith("-") = False Then commandLine = "-" & commandLine
            Call AutoUpdate(commandLine, "")
        End If

    End Sub

    ''' <summary>
    ''' Any exception from the kills through the restart lands in the outer Catch, which logs it;
    ''' either way the icon is hidden and the application exits. A missing update folder, for
    ''' example, makes GetFiles throw, so nothing is replaced, deleted or restarted.
    ''' </summary>
    Sub AutoUpdate(ByVal Order As String, ByVal KillName As String)
        Dim rootPath As String = My.Application.Info.DirectoryPath
        For Each exeName As String In My.Computer.FileSystem.GetFiles(Application.StartupPath, FileIO.SearchOption.SearchTopLevelOnly, "*.exe")
            exeName = Path.GetFileNameWithoutExtension(exeName)
            ' Names are appended with no separator, so KillName becomes one long string.
            ' Executables whose names contain this program's own assembly name are left out, so
            ' the updater does not kill itself.
            If exeName.IndexOf(My.Application.Info.AssemblyName) = -1 Then KillName += exeName
        Next

        If Order = "-r" Then Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "开始更新", ToolTipIcon.Info)

        Thread.Sleep(2000)
        Try
            Dim i As Integer

            If Order = "-r" Then Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "正在终止软件运行", ToolTipIcon.Info)
            For Each p As Process In Process.GetProcesses
                ' A process is killed when its name appears anywhere inside KillName: with
                ' KillName "abClient", processes named "Client" or "ab" both match. Kill failures
                ' are ignored.
                If KillName.IndexOf(p.ProcessName) > -1 Then
                    Try
                        p.Kill()
                        Thread.Sleep(500)
                    Catch ex As Exception

                    End Try
                End If
            Next
            ' The pauses give killed processes time to release their files before the moves.
            Thread.Sleep(1000)

            If Order = "-r" Then Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "替换更新文件", ToolTipIcon.Info)

            For Each updateFile As String In My.Computer.FileSystem.GetFiles(rootPath & "\update", FileIO.SearchOption.SearchTopLevelOnly)
                i = 0
                Do
                    Try
                        My.Computer.FileSystem.MoveFile(updateFile, updateFile.Replace(Path.DirectorySeparatorChar & "update" & Path.DirectorySeparatorChar, Path.DirectorySeparatorChar), True)
                        i = 0
                    Catch ex As Exception
                        Thread.Sleep(500)
                        i += 1
                    End Try
                    ' i counts failed attempts, and success resets it to 0. After the third
                    ' failure (i = 3) the error balloon shows and this entry is skipped, so one
                    ' locked file costs about 1.5 seconds before the next is tried.
                    If i > 2 Then
                        If Order <> "" Then Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "复制文件出错", ToolTipIcon.Error)
                        Thread.Sleep(500)
                    End If
                Loop Until i = 0 Or i > 2

            Next


            i = 0
            For Each tmpdir In My.Computer.FileSystem.GetDirectories(rootPath & "\update", FileIO.SearchOption.SearchTopLevelOnly)
                i = 0
                Do
                    Try
                        ' Subfolders move the same way and merge into any existing folder of the
                        ' same name, overwriting files.
                        My.Computer.FileSystem.MoveDirectory(tmpdir, tmpdir.Replace(Path.DirectorySeparatorChar & "update" & Path.DirectorySeparatorChar, Path.DirectorySeparatorChar), True)
                        i = 0
                    Catch ex As Exception
                        Thread.Sleep(500)
                        i += 1
                    End Try
                    If i > 2 Then
                        If Order <> "" Then Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "复制文件出错", ToolTipIcon.Error)
                        Thread.Sleep(500)
                    End If
                Loop Until i = 0 Or i > 2
            Next


            Dim FList As New List(Of FileVersionInfo)
            If Order = "-r" Then
                Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "处理更改...", ToolTipIcon.Info)
                Thread.Sleep(500)
            End If
            For Each exeFile As String In My.Computer.FileSystem.GetFiles(rootPath, FileIO.SearchOption.SearchTopLevelOnly, "*.exe")
                Dim info As FileVersionInfo = FileVersionInfo.GetVersionInfo(exeFile)
                ' Only executables whose embedded InternalName is one of the three client names
                ' compete; the file name on disk does not matter.
                If info.InternalName = "神圣计划.exe" Or info.InternalName = "少女计划客户端.exe" Or info.InternalName = "神圣计划客户端.exe" Then
                    FList.Add(info)
                End If

            Next


            ' The executable whose InternalName is the first of the three names always sorts
            ' first. The others sort by file version, newest first. For example, 1.3.0 beats
            ' 1.2.10.
            FList.Sort(AddressOf SortExe)

            If FList.Count > 0 Then
                If Order = "-r" Then
                    Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "删除旧文件...", ToolTipIcon.Info)
                End If
                ' Index 0 is the sort winner; every other candidate is deleted, and a failed
                ' delete leaves that file in place without stopping the update.
                For i1 As Integer = 1 To FList.Count - 1
                    Try
                        My.Computer.FileSystem.DeleteFile(FList(i1).FileName)
                    Catch ex As Exception

                    End Try
                Next

                Try
                    If Order = "-r" Then Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "处理更改...", ToolTipIcon.Info)
                    Dim linkFolder As String = Shortcut.GetDeskTopPath()
                    ' deep 1 scans only the top level of the user's desktop, while the common
                    ' locations below pass 2 and are searched through all subfolders. Each
                    ' location has its own Try, so one failing folder does not stop the rest.
                    Call ChangeShortCut(linkFolder, FList(0).FileName, 1)
                Catch ex As Exception

                End Try

                Try
                    If Order = "-r" Then Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "处理更改...", ToolTipIcon.Info)
                    Dim linkFolder As String = Shortcut.SHGetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory)
                    Call ChangeShortCut(linkFolder, FList(0).FileName, 2)
                Catch ex As Exception

                End Try
                Try
                    If Order = "-r" Then Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "处理更改...", ToolTipIcon.Info)
                    Dim linkFolder As String = Shortcut.SHGetFolderPath(Environment.SpecialFolder.CommonPrograms)
                    Call ChangeShortCut(linkFolder, FList(0).FileName, 2)

                Catch ex As Exception

                End Try
                Try
                    If Order = "-r" Then Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "处理更改...", ToolTipIcon.Info)
                    Dim linkFolder As String = Shortcut.SHGetFolderPath(Environment.SpecialFolder.CommonStartMenu)
                    Call ChangeShortCut(linkFolder, FList(0).FileName, 2)

                Catch ex As Exception

                End Try

            End If


            If Order = "-r" Then
                Form1.NotifyIcon1.ShowBalloonTip(5000, "更新进度", "重新启动软件", ToolTipIcon.Info)
                Thread.Sleep(1000)
                Dim ProcessInfo As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo
                ' If no candidate executable was found, FList(0) throws here and the outer Catch
                ' logs it instead of restarting.
                ProcessInfo.FileName = FList(0).FileName
                Process.Start(ProcessInfo)
            End If


        Catch ex As Exception
            My.Computer.FileSystem.WriteAllText(rootPath & "\UpdateErr.log", ex.ToString, True)
        End Try
        Form1.NotifyIcon1.Visible = False
        Application.Exit()
    End Sub



    Sub ChangeShortCut(ByVal folder As String, ByVal fullname As String, ByVal deep As Integer)
        Try
            For Each lnkFile As String In My.Computer.FileSystem.GetFiles(folder, FileIO.SearchOption.SearchTopLevelOnly, "*.lnk")
                Dim Lnk As New ShellLink(lnkFile)
                ' ToLower makes the path match case-insensitive; only shortcuts pointing at one of
                ' the client executables are touched.
                If Lnk.ExecuteFile.ToLower.EndsWith("少女计划客户端.exe") OrElse Lnk.ExecuteFile.ToLower.EndsWith("神圣计划客户端.exe") OrElse Lnk.ExecuteFile.ToLower.EndsWith("神圣计划.exe") Then
                    ' Saving only when the target differs leaves already-correct shortcuts
                    ' unwritten.
                    If Lnk.ExecuteFile.ToLower <> fullname.ToLower Then
                        Lnk.ExecuteFile = fullname
                        Lnk.Save()
                    End If
                    Try
                        ' Every matching shortcut gets the same fixed name, so when one folder
                        ' holds two, the second rename fails because the name is taken, and that
                        ' failure is swallowed.
                        If My.Computer.FileSystem.GetName(lnkFile) <> "神圣计划.lnk" Then My.Computer.FileSystem.RenameFile(lnkFile, "神圣计划.lnk")
                    Catch ex As Exception
                        '快捷方式被占用
                    End Try
                End If

            Next
        Catch ex As Exception

        End Try

        ' deep is passed on unchanged, so any value above 1 recurses through the whole tree;
        ' folders that cannot be listed are skipped.
        If deep > 1 Then
            Try
                For Each subFolder As String In Directory.GetDirectories(folder)
                    ChangeShortCut(subFolder, fullname, deep)
                Next
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Comparator for List.Sort, where a negative result puts x first. An executable with the first
    ''' client name beats any other regardless of version: at 1.0 against another at 2.0 it still
    ''' gives -1.
    ''' </summary>
    Private Function SortExe(ByVal x As FileVersionInfo, ByVal y As FileVersionInfo) As Int32
        If x.InternalName = "神圣计划.exe" And y.InternalName <> "神圣计划.exe" Then
            Return -1
        End If
        If x.InternalName <> "神圣计划.exe" And y.InternalName = "神圣计划.exe" Then
            Return 1
        End If
        ' The version parts are compared one by one, major first, so 1.3.0 beats 1.2.10.
        If FileVersionOf(x) > FileVersionOf(y) Then
            Return -1
        End If
        If FileVersionOf(x) = FileVersionOf(y) Then
            Return 0
        End If
        Return 1
    End Function

    Private Function FileVersionOf(ByVal f As FileVersionInfo) As Version
        ' All four FileVersionInfo parts feed the Version, so the comparison uses the version
        ' stored in the file's resources, not the file name.
        Return New Version(f.FileMajorPart, f.FileMinorPart, f.FileBuildPart, f.FilePrivatePart)
    End Function


End Module
