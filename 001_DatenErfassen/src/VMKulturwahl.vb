' Wraps one KulturGruppe as an item that can be selected, with a three-state Gewählt value. Each
' assignment to Gewählt raises KulturGewählt with the group and the new value, then a
' property-change notification. IstWählbar starts true and ShowWahlBox starts false; setting
' either one only sends a notification.
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.GrundDaten.Kulturen

Public Class VMKulturwahl
    Inherits ViewModelMaster


    Public Sub New()

    End Sub
    ''' <summary>
    ''' Aktiv may be Nothing, the undetermined third state of Gewählt.
    ''' </summary>
    Public Event KulturGewählt(value As KulturGruppe, Aktiv As Boolean?)

    Public Property KulturGruppe As KulturGruppe
    Private _Gewählt As Boolean?
    Public Property Gewählt As Boolean?
        Get
            Return _Gewählt
        End Get
        Set(value As Boolean?)
            _Gewählt = value
            ' The event fires on every assignment, even when the value is unchanged, and it fires
            ' before OnPropertyChanged.
            RaiseEvent KulturGewählt(KulturGruppe, _Gewählt)
            OnPropertyChanged("Gewählt")
        End Set
    End Property
    Private _IstWählbar As Boolean = True
    Public Property IstWählbar As Boolean
        Get
            Return _IstWählbar
        End Get
        Set(value As Boolean)
            _IstWählbar = value
            OnPropertyChanged("IstWählbar")
        End Set
    End Property
    Private _ShowWahlBox As Boolean = False
    Public Property ShowWahlBox As Boolean
        Get
            Return _ShowWahlBox
        End Get
        Set(value As Boolean)
            _ShowWahlBox = value
            OnPropertyChanged("ShowWahlBox")
        End Set
    End Property


End Class
