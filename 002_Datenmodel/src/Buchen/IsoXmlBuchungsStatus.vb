' States of an ISOXML booking, numbered 0 to 2 in the declared order.
Namespace Buchen
Public Enum IsoXmlBuchungsStatus
    Gebucht = 0
    VorschlagGebucht
    UngebuchtFehlerhaft
End Enum
End Namespace
