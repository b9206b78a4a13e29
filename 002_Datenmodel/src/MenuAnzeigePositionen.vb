''' <summary>
''' Where the menu is shown: Links 0 or Oben 1.
''' </summary>
Public Enum MenuAnzeigePositionen
    Links = 0
    Oben
End Enum
