' Wraps one field record for the plan, exposing its planned variety and a display flag.
Namespace Anbauplan
Public Class VMAnbauSchlag
    Public Property Daten As Datenmodel.GrundDaten.Schlaege.Schlag
    Public Property FSZeigen As Boolean
    Public ReadOnly Property Sorte As Datenmodel.Betriebsmittel.Sorten.Sorte
        Get
            Return Daten.PlanSorte
        End Get
    End Property
End Class
End Namespace
