''' <summary>
''' The view-model base the files of this part name: Datenmodel's ViewModellMaster (DModell, OnPropertyChanged).
''' </summary>
Public Class ViewModelMaster
    Inherits Datenmodel.ViewModellMaster
End Class
