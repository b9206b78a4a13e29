''' <summary>
''' Four display modes; the default zero value is KeinSchlag.
''' </summary>
Public Enum AnzeigeModi

    KeinSchlag
    Schlagkarte
    MultiWahl
    Extern

End Enum
