' Holds one imported Schlag with its GeoID, RefID, Kultur code and a list of KatasterDaten
' entries; each entry splits its FSNummer text into Nummer and UnterNr whenever FSNummer is
' assigned.
Namespace Invekos
Public Class SchlagImport
    Public Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
    Public GeoID As Guid
    Public RefID As String
    Public Kultur As Integer
    Public KatasterInfo As New List(Of KatasterDaten)
End Class
Public Class KatasterDaten
    Public Gemarkung As Integer
    Public Fläche As Double
    Public Property FSNummer As String
        Set(value As String)
            _FSNummer = value
            ' For "123/4", Nummer becomes 123 and UnterNr becomes 4; any text after a second slash
            ' is ignored.
            If _FSNummer.Contains("/") Then
                Dim t() = _FSNummer.Split("/")
                Nummer = t(0)
                UnterNr = t(1)
            Else
                ' Without a slash there is no sub-number.
                Nummer = value
                UnterNr = Nothing
            End If
        End Set
        Get
            Return _FSNummer
        End Get
    End Property
    Private _FSNummer As String
    Public Nummer As Integer
    Public UnterNr As Integer?
End Class
End Namespace
