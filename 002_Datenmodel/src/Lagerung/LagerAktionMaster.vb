' Base type shared by every storage action: it records the time, the employee, the storage use it
' belongs to and the kind of action.
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Mitarbeitende
Imports Datenmodel.Stammdaten
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.Datenbank

Namespace Lagerung
    Public Class LagerAktionMaster
        Inherits DatenElemetMaster


        Public Property Datum As DateTime
        Public Property Mitarbeiter As Mitarbeiter
        Public Property LagerNutzung As LagerNutzungen.LagerNutzung
        Public Property AktionsTyp As LagerAktionsTyp

    End Class

End Namespace
