' Totals for one Wirkstoff: Menge from recorded bookings, PlanMenge from plans, and PSMListe
' naming each contributing PsMittel. VmSatzPS.Bewerten fills these three.
Imports Datenmodel
Public Class WirkStoffMenge
    Sub New(ws As Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff)
        Wirkstoff = ws
    End Sub
    Public Property Wirkstoff As Datenmodel.GrundDaten.PSWirkstoffe.PSwirkstoff
    Public Property PSMListe As List(Of Datenmodel.Betriebsmittel.PsMittel) = New List(Of Datenmodel.Betriebsmittel.PsMittel)
    Public Property Menge As Double
    Public Property PlanMenge As Double
    Public Property GesamtMenge As Double
    Public Property Einheit As Stammdaten.DosierEH


End Class
