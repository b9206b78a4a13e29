' Holds one ValnoniaKultur as a bindable property and reports each replacement through
' ViewModelMaster's OnPropertyChanged.
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.BolpapKulturen

Namespace Valnonia
Public Class AlternativeKultur
    Inherits ViewModelMaster

    Private _ValnoniaKultur As ValnoniaKultur
    Public Property ValnoniaKultur As ValnoniaKultur
        Get
            Return _ValnoniaKultur
        End Get
        Set(value As ValnoniaKultur)
            _ValnoniaKultur = value
            ' Runs on every assignment, even when the same value is set again, because the setter
            ' does not compare old and new values.
            OnPropertyChanged("ValnoniaKultur")
        End Set
    End Property

End Class

End Namespace
