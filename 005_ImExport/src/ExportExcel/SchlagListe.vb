' Fills a worksheet, handed in as a late-bound object, with field data, and does all the work in
' the constructors. SchlagListe writes one row for each field it is given, from row 5 down.
' SchlagMitFlurstueck writes the current farm's address at the top. It then picks the current
' year's visible main fields of that farm, optionally limited to one crop, sorts them by field
' number and writes a block of parcel rows for each. Both classes read the current farm and year
' from DModell, so those must be set before a constructor runs.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Linq
Imports System.Windows
Imports System.Windows.Data
Imports Datenmodel
Imports EGIS.ShapeFileLib
Imports MapViewer

Namespace ExportExcel
Public Class SchlagListe
    Inherits ViewModelMaster
    Sub New(ByVal xWS As Object, ByVal SchlagListe As List(Of Datenmodel.GrundDaten.Schlaege.Schlag))
        ' The counter is raised before each write, so rows 1 to 4 stay untouched and the first
        ' field lands in row 5.
        Dim AktZeile As Integer = 4

        For Each Schlag In SchlagListe
            AktZeile += 1
            xWS.Range("B" & AktZeile) = Schlag.SchlagNr
            ' A NutzNummer of 0 leaves column C empty; any other value shows as, for example,
            ' "/2".
            If Schlag.NutzNummer <> 0 Then
                xWS.Range("C" & AktZeile) = "/" & Schlag.NutzNummer
            End If
            xWS.Range("D" & AktZeile) = Schlag.Name
            xWS.Range("E" & AktZeile) = Schlag.Hauptkultur.Name
            xWS.Range("F" & AktZeile) = Schlag.Flaeche
            ' Variety names are joined with a trailing space after each, for example "A B ".
            ' Column G is written only when at least one name is not blank.
            Dim Sorten As String = ""
            For Each s In Schlag.Sorten
                Sorten &= s.Name & " "
            Next
            If Not String.IsNullOrWhiteSpace(Sorten) Then xWS.Range("G" & AktZeile) = Sorten
        Next
    End Sub
End Class

Friend Class SchlagMitFlurstueck
    Inherits ViewModelMaster
    Public Sub New(ByVal xWS As Object,
                   ByVal Kultur As Datenmodel.GrundDaten.Kulturen.Kultur)


        ' Row 3 is not written: the street goes to B2, and the postcode and town go to B4.
        xWS.range("B1").Value = DModell.AktuellerBetrieb.Name

        xWS.range("B2").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
        xWS.range("B4").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort

        Dim _S As List(Of Datenmodel.GrundDaten.Schlaege.Schlag)
        ' A Nothing crop means all crops are taken. Both queries keep only fields whose NutzNummer
        ' is 0.
        If Kultur Is Nothing Then
            _S = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                  Where S.Erntejahr = DModell.AktuellesJahr AndAlso
                      S.Betrieb Is DModell.AktuellerBetrieb AndAlso
                      S.Anzeigen AndAlso S.NutzNummer = 0).ToList
        Else
            _S = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                  Where S.Erntejahr = DModell.AktuellesJahr AndAlso
                      S.Betrieb Is DModell.AktuellerBetrieb AndAlso
                      S.Anzeigen AndAlso S.Hauptkultur Is Kultur AndAlso S.NutzNummer = 0).ToList
        End If

        ' Wrapping the list in a ListCollectionView lets the SortDescription order the loop by
        ' SchlagNr without reordering _S itself.
        Dim S1 = New System.Windows.Data.ListCollectionView(_S)
        S1.SortDescriptions.Add(New SortDescription("SchlagNr", ListSortDirection.Ascending))


        ' Each block starts one row below the counter, so the first block begins at row 6.
        Dim _AktZeile As Integer = 5
        For Each Schlag As Datenmodel.GrundDaten.Schlaege.Schlag In S1
            ' Fields without parcel assignments get no block at all.
            If Schlag.FlurstueckZuordnungen IsNot Nothing AndAlso Schlag.FlurstueckZuordnungen.Count > 0 Then
                _AktZeile += 1
                xWS.range("B" & CStr(_AktZeile)).Value = Schlag.SchlagNr
                xWS.range("D" & CStr(_AktZeile)).Value = Schlag.Name
                xWS.range("L" & CStr(_AktZeile)).Value = Schlag.Hauptkultur.Name
                ' The block's header row copies the fill colour of K2, so the template's K2 cell
                ' sets the block colour.
                Dim backColor = xWS.Range("K2").Interior.Color
                xWS.Range("B" & CStr(_AktZeile) & ":L" & CStr(_AktZeile)).Interior.Color = backColor
                _AktZeile += 1
                xWS.range("B" & CStr(_AktZeile)).Value = "Gemarkung"
                xWS.range("C" & CStr(_AktZeile)).Value = "Gemarkungsnummer"
                xWS.range("D" & CStr(_AktZeile)).Value = "Flur-Nr."
                xWS.range("E" & CStr(_AktZeile)).Value = "Flst.-Nr."
                xWS.range("F" & CStr(_AktZeile)).Value = "UnterNr."
                xWS.range("G" & CStr(_AktZeile)).Value = "Bezeichnung"
                xWS.range("K" & CStr(_AktZeile)).Value = "Fläche ha"
                xWS.range("L" & CStr(_AktZeile)).Value = "Nutzfläche ha"
                For Each ZuOrdnung In Schlag.FlurstueckZuordnungen
                    ' Hidden assignments are skipped and take no row.
                    If ZuOrdnung.Anzeigen Then
                        _AktZeile += 1
                        xWS.range("B" & CStr(_AktZeile)).Value = ZuOrdnung.Flurstueck.Gemarkung.Name
                        xWS.range("C" & CStr(_AktZeile)).Value = ZuOrdnung.Flurstueck.Gemarkung.GemarkungsNr
                        xWS.range("D" & CStr(_AktZeile)).Value = ZuOrdnung.Flurstueck.FlurNr
                        xWS.range("E" & CStr(_AktZeile)).Value = ZuOrdnung.Flurstueck.FlurstuecksNr
                        xWS.range("F" & CStr(_AktZeile)).Value = ZuOrdnung.Flurstueck.UnterNr
                        xWS.range("G" & CStr(_AktZeile)).Value = ZuOrdnung.Flurstueck.Name
                        xWS.range("K" & CStr(_AktZeile)).Value = ZuOrdnung.Flurstueck.KatasterFlaeche
                        xWS.range("L" & CStr(_AktZeile)).Value = ZuOrdnung.Flaeche
                    End If
                Next
                _AktZeile += 1
                xWS.range("K" & CStr(_AktZeile)).Value = "Gesamtfläche"
                ' The total is the field's own area, not a sum of the listed rows. The increment
                ' after it leaves one blank row: a field with two parcels uses rows 6 to 10, and
                ' the next block starts at 12.
                xWS.range("L" & CStr(_AktZeile)).Value = Schlag.Flaeche
                _AktZeile += 1

            End If
        Next

    End Sub

End Class
End Namespace
