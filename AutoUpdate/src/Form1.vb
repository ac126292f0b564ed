''' <summary>
''' Never shown: Module1 uses its default instance only for the tray icon whose balloons report
''' the update's progress.
''' </summary>
Public Class Form1

End Class
