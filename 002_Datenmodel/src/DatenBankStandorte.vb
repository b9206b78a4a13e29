''' <summary>
''' Database location setups: 0 and 1, then AllesAccess 11, HalbHalb 21 and AllesServer 22.
''' </summary>
Public Enum DatenBankStandorte
    Unbekannt = 0
    NeuNichtAngelegt
    AllesAccess = 11
    HalbHalb = 21
    AllesServer
End Enum
