Imports System.Windows.Forms.Design

''' <summary>
''' Lets the designer drop controls onto the pages of a TabGroup.
''' </summary>
Public Class TabGroupDesignder
    Inherits ParentControlDesigner
End Class
