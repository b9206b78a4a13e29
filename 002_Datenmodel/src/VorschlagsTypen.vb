''' <summary>
''' Sources of a proposal: Berater 0 and Dienstleister 1.
''' </summary>
Public Enum VorschlagsTypen
    Berater
    Dienstleister
End Enum
