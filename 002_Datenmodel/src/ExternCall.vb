''' <summary>
''' Kinds of external call, from Pflanzenschutzmittel (0) to IndikationenRecall (5) in the declared
''' order.
''' </summary>
Public Enum ExternCall
    Pflanzenschutzmittel
    PflanzenschutzIndikationen
    DatenZentralAblageCheck
    WirkstoffeNachpflegen
    AbgelaufenePSMittel
    IndikationenRecall
End Enum
