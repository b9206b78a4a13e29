Imports Datenmodel.GrundDaten

Namespace Duengebedarf
    ''' <summary>
    ''' One crop offered for a batch calculation; AuswahlGeaendert fires when it is ticked or
    ''' unticked.
    ''' </summary>
    Public Class VmKultur
        Inherits ViewModellMaster
        Public Event AuswahlGeaendert()
        Public Property Kultur As Kulturen.Kultur
        Private _Gewaehlt As Boolean
        Public Property Gewaehlt As Boolean
            Get
                Return _Gewaehlt
            End Get
            Set(value As Boolean)
                _Gewaehlt = value
                OnPropertyChanged("Gewaehlt")
                RaiseEvent AuswahlGeaendert()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One field offered for a batch calculation.
    ''' </summary>
    Public Class vmSchlagWahl
        Inherits ViewModellMaster
        Public Property Schlag As Schlaege.Schlag
        Private _Gewaehlt As Boolean
        Public Property Gewaehlt As Boolean
            Get
                Return _Gewaehlt
            End Get
            Set(value As Boolean)
                _Gewaehlt = value
                OnPropertyChanged("Gewaehlt")
            End Set
        End Property
    End Class
End Namespace
