' View model for the dialog that edits one BetriebsNummer, opened by VMBetrieb.OnNummerEdit after
' it has set Daten. Nummer and ZuNummer (the number type) write straight through to the record.
' NummernHinweis turns the selected type's length rules into a hint text. The IDataErrorInfo
' indexer validates both fields and stores one flag for each, and DatenOK combines the two flags.
Imports System.ComponentModel
Imports Datenmodel
Imports Datenmodel.GrundDaten.BetriebsNummern
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.StammdatenMaster
Imports Datenmodel.Stammdaten.ZugeordneteNummern

Namespace Betriebsdaten
    Public Class VmBetriebsNummer
        Inherits ViewModellMaster
        Implements IDataErrorInfo

        ''' <summary>
        ''' Must be assigned before binding, because every property reads through it.
        ''' </summary>
        Public Daten As BetriebsNummer
    Public Property Nummer As String
        Get
            Return Daten.Nummer
        End Get
        Set(value As String)
            Daten.Nummer = value
        End Set
    End Property

    Public Property ZuNummer As ZugeordneteNummer
        Get
            Return Daten.ZugeordneteNummer
        End Get
        Set(value As ZugeordneteNummer)
            Daten.ZugeordneteNummer = value
            ' Raising Nummer makes the binding validate the current number again under the newly
            ' chosen type's rules.
            OnPropertyChanged("Nummer")
            OnPropertyChanged("NummernHinweis")
        End Set
    End Property

    Public ReadOnly Property NummernHinweis As String
        Get
            If ZuNummer IsNot Nothing Then

                Dim T = ""
                ' Example: LaengeVon 8 and LaengeBis 8 with Nummerisch give "8 Zahlen"; 4 and 6
                ' without Nummerisch give "4 bis 6 Zeichen"; 5 and 0 give "Mindestens 5 …".
                ' LaengeVon 0 gives an empty hint.
                If ZuNummer.LaengeVon > 0 Then
                    If ZuNummer.LaengeVon = ZuNummer.LaengeBis Then
                        T = $"{ZuNummer.LaengeVon} {If(ZuNummer.Nummerisch, "Zahlen", "Zeichen")}"
                    Else
                        If ZuNummer.LaengeBis > 0 Then
                            T = $"{ZuNummer.LaengeVon} bis {ZuNummer.LaengeBis} {If(ZuNummer.Nummerisch, "Zahlen", "Zeichen")}"
                        Else
                            T = $"Mindestens {ZuNummer.LaengeVon} {If(ZuNummer.Nummerisch, "Zahlen", "Zeichen")}"
                        End If

                    End If

                End If
                Return T
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' Both flags start False and are only set by the indexer, so DatenOK stays False until
            ' both fields have been validated.
            Return bNummer And bName
        End Get
    End Property

    Private bNummer, bName As Boolean

    Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim FehlerText As String = ""
            Select Case columnName
                Case "Nummer"
                    ' Types with Id 5 or 4 pass their own LaengeVon, LaengeBis and Nummerisch to
                    ' WertCheck. Any other type, or none selected, passes the fixed value 3 and no
                    ' type-specific bounds. The result is stored in bName.
                    If ZuNummer IsNot Nothing AndAlso ZuNummer.Id = 5 Then
                        bName = WertCheck(Nummer, FehlerText, ZuNummer.LaengeVon, False, False, Nothing, ZuNummer.LaengeBis, ZuNummer.Nummerisch)
                    ElseIf ZuNummer IsNot Nothing AndAlso ZuNummer.Id = 4 Then
                        bName = WertCheck(Nummer, FehlerText, ZuNummer.LaengeVon, False, False, Nothing, ZuNummer.LaengeBis, ZuNummer.Nummerisch)
                    Else
                        bName = WertCheck(Nummer, FehlerText, 3, False, False, Nothing, 0, False)
                    End If
                Case "ZuNummer"
                    ' No type selected produces the error text "Eintrag wählen" and a False
                    ' bNummer.
                    If ZuNummer Is Nothing Then
                        FehlerText = "Eintrag wählen"
                        bNummer = False
                    Else
                        bNummer = True
                    End If
            End Select

            ' Raised after every column check so the dialog's OK state follows the latest result.
            OnPropertyChanged("DatenOK")
            Return FehlerText
        End Get

    End Property
        Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
            Get
                Return Nothing
            End Get
        End Property
    End Class
End Namespace
