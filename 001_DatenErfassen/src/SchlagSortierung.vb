''' <summary>
''' Sort keys for a field list, such as number, name, crop, area.
''' </summary>
Public Enum SchlagSortierung

    Nummer
    Name
    Kultur
    Fläche
    Aussaat
    Erntebeginn
    Wartezeit
    Bemerkung
    Bewässerung
    Nmin
    Letzte

End Enum
