''' <summary>
''' Drawing modes, ordered to match the mode tab's indexes, plus BUModi.
''' </summary>
Public Enum ZeichenModus
    Skizzen
    Punkt
End Enum

Public Enum BUModi
    Pwerte
    Kwerte
    MGwerte
    Nmin
End Enum
