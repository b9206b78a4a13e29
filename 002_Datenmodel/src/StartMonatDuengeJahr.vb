''' <summary>
''' Starting month of the fertiliser year. JANUAR is 0, so the calendar month number is the value
''' plus one.
''' </summary>
Public Enum StartMonatDuengeJahr
    JANUAR
    FEBRUAR
    MAERZ
    APRIL
    MAI
    JUNI
    JULI
    AUGUST
    SEPTEMBER
    OKTOBER
    NOVEMBER
    DEZEMBER
End Enum
