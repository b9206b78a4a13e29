' Two sketch sort orders; Sortiermodus replaces the drawing date with a number key.
Namespace Skizzen
    Public Enum SkizzenSortierung As Integer
        Name = 0
        Fläche = 1
        Zeichendatum = 2
    End Enum


    Public Enum Sortiermodus As Integer
        Name = 0
        Flaeche = 1
        Nummer = 2
    End Enum
End Namespace
