Imports Datenmodel.GrundDaten.Betriebe

Public Class VMBetrieb
    Public Sub New()

    End Sub
    Public Property Daten As Betrieb
    Public Event AuswahlGeändert(Betrieb As Betrieb, Gewählt As Boolean)
    Private _Gewählt As Boolean
    Public Property Gewählt As Boolean
        Get
            Return _Gewählt
        End Get
        Set(value As Boolean)
            _Gewählt = value
            RaiseEvent AuswahlGeändert(Daten, _Gewählt)
        End Set
    End Property
End Class
