''' <summary>
''' Kinds of catch crop cultivation. keine is 0, followed by legume and non-legume variants by use,
''' frost kill, or incorporation in spring or autumn.
''' </summary>
Public Enum ZwischenfruchtAnbau
    keine
    Leguminose_mit_Nutzung
    Leguminose_abgefroren
    Leguminose_eingearbeitet_Frühjahr
    Legumionse_eingearbeitet_Herbst
    NichtLegu_mit_Nutzung
    NichtLegu_abgefroren
    NichtLegu_eingearbeitet_Frühjahr
    NichtLegu_eingearbeitet_Herbst
End Enum
