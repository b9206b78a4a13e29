' Kinds of identifying number, from QSnummer = 1 to Biogas = 6.
Namespace Stammdaten
Public Enum NummernArt
    QSnummer = 1
    BioNummer
    EOnummer
    Valnonia
    Symedex
    Biogas
End Enum
End Namespace
