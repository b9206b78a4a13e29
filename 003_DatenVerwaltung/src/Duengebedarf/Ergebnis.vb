' Collects the results of one fertilizer-requirement round in an observable collection and
' supplies German tooltip texts for each detail category of a result. It also declares two events:
' one lets a handler confirm an edit of a message through the ByRef flag, and the other removes a
' message by category and condition id.
Imports System.Collections.ObjectModel
Namespace Duengebedarf
    ''' <summary>
    ''' Ergebnisse einer Düngebedarf Runde
    ''' </summary>
    Public Class Ergebnis
        Public Sub New()
            ' Created here so Ergebnisse is not Nothing when results are added right after
            ' construction.
            Ergebnisse = New ObservableCollection(Of BerechnungErgebnis)
        End Sub
        ''' <summary>
        ''' ObservableCollection notifies bound views when results are added or removed.
        ''' </summary>
        Public Property Ergebnisse As ObservableCollection(Of BerechnungErgebnis)
        Public Property ShowHinweis As Boolean

        ''' <summary>
        ''' Maps a detail category to its explanation. Any category without a Case falls through to
        ''' the empty string returned at the end.
        ''' </summary>
        Public Function ToolTipText(kat As BerechnungErgebnis.Detailwert.Kategorien) As String
            Select Case kat
                Case BerechnungErgebnis.Detailwert.Kategorien.Bodenart
                    ' The concatenated literals form a single sentence, and the split carries no
                    ' meaning.
                    Return "Die Bodenart wird für die " + "Bewertung der Nährstoff-Nachlieferung des Bodens " + "benötigt."
                Case BerechnungErgebnis.Detailwert.Kategorien.Bodenuntersuchung
                    Return "Bodenuntersuchungsergebnisse " + "liefern Werte für die Berechnung der " + "Grundnährstoffe P K Mg."
                Case BerechnungErgebnis.Detailwert.Kategorien.Bodenzahl
                    Return "Die Bodenzahl wird f" + "ür die Bewertung der Nährstoff-Nachl" + "ieferung des Bodens benötigt."

                Case BerechnungErgebnis.Detailwert.Kategorien.Gemarkung
                    Return "Die Gemarkung wird für das Festlegen des Vergleichsgebietes benötigt. Aus den Vergleichsgebieten wird der maximal mögliche Ertrag und die Höchstdüngermenge abgeleitet."
                Case BerechnungErgebnis.Detailwert.Kategorien.Kultur
                    Return "Kultur"
                Case BerechnungErgebnis.Detailwert.Kategorien.Nmin
                    Return "Der N-min Wert wird zur Errechnung des N-Düngebedarfs benötigt!"
                Case BerechnungErgebnis.Detailwert.Kategorien.Schlagfolge
                    Return "Anhand der mehrjährigen Schlagfolge, kann festgestellt werden, ob in den letzten Jahren organische Dünger ausgebracht wurden."
                Case BerechnungErgebnis.Detailwert.Kategorien.Vorkultur
                    ' From here on the texts describe a missing or exceptional finding rather than
                    ' why the value is needed.
                    Return "Die angebaute Vorfrucht wurde nicht in den Standard-Vorkulturen gefunden!"
                Case BerechnungErgebnis.Detailwert.Kategorien.Organisch
                    Return "Es wurde keine Informationen zur Ausbringung von Wirtschaftsdüngern gefunden!"
                Case BerechnungErgebnis.Detailwert.Kategorien.OrganischVorjahr
                    Return "Es wurde keine Informationen zur Ausbringung von Wirtschaftsdüngern im Vorjahr gefunden!"

                Case BerechnungErgebnis.Detailwert.Kategorien.ZuvielWD
                    ' With three different manures applied, only the two with the largest amounts
                    ' enter the calculation.
                    Return "Es wurden mehr als zwei verschiedene Wirtschaftsdünger ausgebracht. Es werden nur die zwei Wirtschaftsdünger mit den höchsten Ausbringmengen berücksichtigt!"
            End Select
            Return ""
        End Function


        ''' <summary>
        ''' OK is ByRef so a handler can report back whether the edit was accepted.
        ''' </summary>
        Public Event MeldungEdit(Erg As BerechnungErgebnis, Det As BerechnungErgebnis.Detailwert, ByRef OK As Boolean)
        ''' <summary>
        ''' Mit Kat ist gemeint: N-Bedarf, P-Bedarf usw!
        ''' </summary>
        ''' <param name="BedID">ID der Art der Bedingung: z.B. zu viel Wirtschaftsdünger</param>
        Public Event MeldungRemove(Kat As Integer, BedID As Integer)
    End Class
End Namespace
