''' <summary>
''' Full spans the whole width of the TabGroup; Fit is only as wide as the headers that fit.
''' </summary>
Public Enum TitleStyle
    Full
    Fit
End Enum
