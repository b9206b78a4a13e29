' Kinds of contact, starting at Schlag = 1. Eigentümer is an alias for Eigentuemer, so both are 3.
Namespace GrundDaten
Public Enum KontakType
    Schlag = 1
    Betrieb
    Eigentuemer
    Mitarbeiter
    PSHersteller
    Eigentümer = Eigentuemer
End Enum
End Namespace
