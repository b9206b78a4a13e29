' Fills a late-bound Excel worksheet with the current farm's address in the top rows, then lists
' every displayed parcel sorted by district number, Flur, parcel number and sub-number. A colored
' header row starts each new district. Each parcel gets a caption row and a data row, then one row
' for each visible field assignment linked to it. The assignments come from the current year's
' farm fields with NutzNummer 0. The only shared state is the running row counter xRow.
Imports System.Windows.Data
Imports System.ComponentModel
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Flurstuecke


Namespace ExportExcel
    Friend Class FlurstueckSchlaege
        Inherits ViewModelMaster

        ''' <summary>
        ''' xWS is typed Object, so every range call binds at run time, which needs Option Strict
        ''' Off.
        ''' </summary>
        Public Sub New(xWS As Object)

            xWS.range("B1").Value = DModell.AktuellerBetrieb.Name
            xWS.range("B2").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
            xWS.range("B4").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort

            ' This LINQ query is deferred, so it runs again for every parcel in the loop below.
            Dim xSchlagListeBetrieb = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen AndAlso S.NutzNummer = 0
            Dim xFlurstueckListe = From F In DModell.Grunddaten.Flurstuecke.FlurstuecksListe.Values Where F.Anzeigen Select F

            ' The ListCollectionView is used only for its multi-key sort; "Gemarkung.GemarkungsNr"
            ' is a nested property path.
            Dim xView As New ListCollectionView(xFlurstueckListe.ToList)
            xView.SortDescriptions.Add(New SortDescription("Gemarkung.GemarkungsNr", System.ComponentModel.ListSortDirection.Ascending))
            xView.SortDescriptions.Add(New SortDescription("FlurNr", System.ComponentModel.ListSortDirection.Ascending))
            xView.SortDescriptions.Add(New SortDescription("FlurstuecksNr", System.ComponentModel.ListSortDirection.Ascending))
            xView.SortDescriptions.Add(New SortDescription("UnterNr", System.ComponentModel.ListSortDirection.Ascending))


            ' Every write increments xRow first, so the first row written is 6.
            Dim xRow As Integer = 5

            Dim xGemark As Gemarkungen.Gemarkung = Nothing
            For Each xFS As Flurstuecke.Flurstueck In xView
                ' The districts are compared by reference, so a header appears whenever the
                ' district object changes between neighbouring sorted parcels.
                If xFS.Gemarkung IsNot xGemark Then
                    xGemark = xFS.Gemarkung
                    xRow += 1
                    xWS.range("B" & xRow).Value = "Gemarkung"
                    xWS.range("D" & xRow).Value = xFS.Gemarkung.Name
                    xWS.range("F" & xRow).Value = "GemarkungsNr."
                    xWS.range("H" & xRow).Value = xFS.Gemarkung.GemarkungsNr
                    xWS.range("J" & xRow).Value = xFS.Gemarkung.Bundesland
                    ' The header color is copied from template cell K3, so the workbook template
                    ' controls the styling.
                    Dim xFarbe As Object = xWS.Range("K3").Interior.Color
                    xWS.Range("B" & xRow & ":L" & xRow).Interior.Color = xFarbe
                End If
                ' For example, the first parcel in a new district puts the header in row 6, the
                ' caption in row 7, the data in row 8 and its fields from row 9 on.
                xRow += 1
                xWS.range("B" & xRow).Value = "Flur-Nr."
                xWS.range("C" & xRow).Value = "Flst.-Nr."
                xWS.range("D" & xRow).Value = "UnterNr."
                xWS.range("E" & xRow).Value = "KatasterFläche"
                xWS.range("G" & xRow).Value = "Bezeichnung"
                xWS.range("L" & xRow).Value = "Eigentümer"
                Dim Farbe As Object = xWS.Range("K2").Interior.Color
                xWS.Range("B" & xRow & ":L" & xRow).Interior.Color = Farbe


                xRow += 1
                xWS.range("B" & xRow).Value = xFS.FlurNr
                xWS.range("C" & xRow).Value = xFS.FlurstuecksNr
                xWS.range("D" & xRow).Value = xFS.UnterNr
                xWS.range("E" & xRow).Value = xFS.KatasterFlaeche
                xWS.range("F" & xRow).Value = "ha"
                xWS.range("G" & xRow).Value = xFS.Name
                ' The owner is optional, and column L stays empty without one.
                If xFS.Eigentuemer IsNot Nothing Then
                    xWS.range("L" & xRow).Value = xFS.Eigentuemer.Name
                End If

                For Each xSchlag In xSchlagListeBetrieb
                    If xSchlag.FlurstueckZuordnungen IsNot Nothing Then
                        For Each xFSz In xSchlag.FlurstueckZuordnungen
                            ' Each matching visible assignment writes its own row, so a field
                            ' assigned twice to this parcel appears twice.
                            If xFSz.Anzeigen AndAlso xFSz.Flurstueck Is xFS Then
                                xRow += 1
                                xWS.range("C" & xRow).Value = xSchlag.SchlagNr
                                xWS.range("D" & xRow).Value = xSchlag.Name
                                xWS.range("H" & xRow).Value = xSchlag.Hauptkultur.Name
                                xWS.range("K" & xRow).Value = xFSz.Flaeche
                                xWS.range("L" & xRow).Value = "ha"
                            End If
                        Next
                    End If
                Next
                ' This leaves a blank spacer row after each parcel's block.
                xRow += 1
            Next
        End Sub

    End Class

End Namespace
