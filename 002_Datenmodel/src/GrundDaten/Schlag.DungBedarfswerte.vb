' Adds a Double share Anteil and a Datum to DetailDaten, alongside its BMTyp enum declared in
' another part.
Namespace GrundDaten
Partial Public Class Schlaege
    Inherits DatenMaster
    Partial Public Class Schlag
        Inherits SchlagSatzMaster
        Partial Public Class Organische3JahresDuengerWerte
            Partial Public Class DetailDaten

                Public Property Anteil As Double
                Public Property Datum As Date

            End Class
        End Class
    End Class
End Class
End Namespace
