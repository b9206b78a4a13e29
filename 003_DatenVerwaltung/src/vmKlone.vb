''' <summary>
''' Wraps one SortenKlon record for editing. ItemCheck validates only the "Name" column through
''' Prüfen.WertCheck and stores the outcome for DatenOK, which stays False until Name is checked. It
''' raises DatenOK's change notification for every column.
''' </summary>
Public Class vmKlone
    Inherits ViewModellMaster
    Public Property Daten As Datenmodel.Betriebsmittel.SortenKlone.SortenKlon
    Dim bName As Boolean
    Public ReadOnly Property DatenOK As Boolean
        Get
            Return bName

        End Get
    End Property
    Public Function ItemCheck(columnName As String) As String
        Dim sFehler As String = ""
        If columnName = "Name" Then bName = Prüfen.WertCheck(Daten.Name, sFehler, 3, False, False, Nothing, 0, False)

        OnPropertyChanged("DatenOK")
        Return sFehler
    End Function
End Class
