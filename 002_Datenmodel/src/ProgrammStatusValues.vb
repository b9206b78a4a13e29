''' <summary>
''' Program states: modes 0 to 2, then TrialOverTime to SchulversionAbgelaufen as the powers of two
''' 4 to 32.
''' </summary>
Public Enum ProgrammStatusValues
    DemoModus
    TrialModus
    VollModus

    TrialOverTime = 4
    Gesperrt = 8
    VollVerändert = 16
    SchulversionAbgelaufen = 32
End Enum
