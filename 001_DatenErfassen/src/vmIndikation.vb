Imports Datenmodel.Betriebsmittel

''' <summary>
''' One indication (use) of a plant-protection product in the product dialogs, with the user's
''' choice. Choosing one makes the product dialog recount its chosen indications.
''' </summary>
Public Class vmIndikation
    Inherits ViewModelMaster

    Private ReadOnly Parent As vmPSDetail

    ''' <param name="P">The product dialog that recounts on a change; Nothing for seed dressing.</param>
    Public Sub New(P As vmPSDetail, Indikation As PsIndikation)
        Parent = P
        Daten = Indikation
    End Sub

    Public Property Daten As PsIndikation

    ''' <summary>
    ''' Expired indications stay listed when booked but cannot be chosen again.
    ''' </summary>
    Public ReadOnly Property Waehlbar As Boolean
        Get
            Return Not Daten.Abgelaufen
        End Get
    End Property

    Private _Gewählt As Boolean
    Public Property Gewählt As Boolean
        Get
            Return _Gewählt
        End Get
        Set(value As Boolean)
            If _Gewählt = value Then Exit Property
            _Gewählt = value
            OnPropertyChanged("Gewählt")
            Parent?.IndikationenZählen()
        End Set
    End Property
End Class
