' Declares one plain enum of recording modes, numbered 0 to 2 in declaration order.
Namespace Biogas

    Public Enum ErfassungsModi
        NaWaRo
        Aufnahme
        Abgabe
    End Enum

End Namespace
