' Stand-in for the client program that AutoUpdate updates, which is outside this project. When it
' starts it appends a line, its file name and process id, to started.log beside itself, so that a
' restart can be seen; then it runs until it is stopped.
Imports System.IO

Module Client
    Sub Main()
        Dim exe As String = Reflection.Assembly.GetEntryAssembly().Location
        File.AppendAllText(Path.Combine(Path.GetDirectoryName(exe), "started.log"), Path.GetFileName(exe) & " " & Process.GetCurrentProcess().Id & vbLf)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
