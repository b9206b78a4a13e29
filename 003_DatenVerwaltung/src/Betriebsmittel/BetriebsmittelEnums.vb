' Declares two plain enums numbered from 0 in declaration order: one for supply categories and one
' for booking types.
Namespace Betriebsmittel

    Public Enum BetriebsmittelModus
        Pflanzenschutz
        Mineraldünger
        Saatgut
        Wasser
        Wirtschaftsdünger
        Zwischenfrüchte
    End Enum

    Public Enum BuchunsTypen
        Ausbringung
        Zugang
        Abgabe
    End Enum

End Namespace
