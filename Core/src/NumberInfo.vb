''' <summary>
''' One row of MoNi's grid: the play, its numbers, the bet count and the multiplier.
''' </summary>
Public Class NumberInfo
    Public Property Name As String
    Public Property Number As String
    Public Property Total As Integer
    Public Property Bei As Integer

    ''' <summary>
    ''' Cost in coins is multiplier × bets × 2, the rule the tip label shows.
    ''' </summary>
    Public ReadOnly Property Price As Integer
        Get
            Return Total * Bei * 2
        End Get
    End Property
End Class
