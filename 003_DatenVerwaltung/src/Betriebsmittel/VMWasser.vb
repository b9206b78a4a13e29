' Validates the name of a Wasser record for its edit form, keeping the result in a flag that
' DatenOK exposes and announcing a DatenOK change after every check.
Imports Datenmodel.Betriebsmittel
Namespace Betriebsmittel
Public Class VMWasser
    Inherits ViewModellMaster


    Public Property Daten() As Wasser

    Private bName As Boolean

    Public Function ItemCheck(ByVal columName As String) As String

        Dim Meldung As String = ""

        Select Case columName

            Case "Name"
                bName = Prüfen.WertCheck(Daten.Name, Meldung, 3, False, False, Nothing, 0, False)

            Case "Preis"


        End Select

        OnPropertyChanged("DatenOK")
        Return Meldung

    End Function

    ''' <summary>
    ''' Stays False until ItemCheck has run for "Name" and that check passed.
    ''' </summary>
    ReadOnly Property DatenOK As Boolean
        Get
            Return bName
        End Get
    End Property


End Class
End Namespace
