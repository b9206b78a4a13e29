' Kinds of storage action, 0 to 9. The later spellings are aliases for Luft (5) or Schädling (7),
' so they compare equal to those members.
Namespace Lagerung
Public Enum LagerAktionsTyp
    Reinigung
    Einlagerung
    Kontrolle
    Behandlung
    Vorfall
    Luft
    Auslagerung
    Schädling
    Umlagerung
    Einlagern
    Belueftung = Luft
    Belüftung = Luft
    Lüftung = Luft
    Schaedling = Schädling
    Schädlinge = Schädling
    Schädlingskontrolle = Schädling
End Enum
End Namespace
