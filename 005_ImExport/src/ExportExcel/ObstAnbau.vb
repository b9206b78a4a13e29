' Writes the current farm's fruit-growing plots for the current year into a late-bound worksheet,
' all inside the constructor. The farm name and number go at the top, then one row per plot and
' one row per visible planting set below it. Tree forms seen along the way are collected and
' listed as a legend at the end.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports ImExport.Datenexport
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace ExportExcel


    Friend Class ObstAnbau
        Inherits ViewModelMaster

        ''' <summary>
        ''' xWS is used late-bound, so it only needs to offer range(address).Value.
        ''' </summary>
        Public Sub New(xWS As Object)

            xWS.range("D2").Value = DModell.AktuellerBetrieb.Name
            xWS.range("D3").Value = DModell.AktuellerBetrieb.BetriebsNummer

            ' Keeps only plots that have a SatzListe, so the inner loop never iterates Nothing.
            Dim lSList = (From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                         Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen AndAlso S.Hauptkultur.Dauerkultur AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso S.SatzListe IsNot Nothing)
            Dim lWSList = New ListCollectionView(lSList.ToList)
            ' The ListCollectionView exists only to sort the plots by SchlagNr ascending before
            ' they are written.
            lWSList.SortDescriptions.Add(New SortDescription("SchlagNr", ListSortDirection.Ascending))
            ' The counter is raised before each write, so the first plot lands on row 6.
            Dim lZähler As Integer = 5
            Dim lBFListe As New Dictionary(Of String, String)
            For Each lS As GrundDaten.Schlaege.Schlag In lWSList


                lZähler += 1
                xWS.range("A" & lZähler).Value = lS.SchlagNr
                xWS.range("B" & lZähler).Value = lS.Name
                xWS.range("E" & lZähler).Value = lS.Flaeche

                For Each lSa As GrundDaten.Saetze.Satz In lS.SatzListe
                    If lSa.Anzeigen Then
                        lZähler += 1
                        xWS.range("B" & lZähler).Value = lSa.KW
                        xWS.range("C" & lZähler).Value = lSa.MutantSorte
                        If lSa.Unterlage IsNot Nothing Then xWS.range("D" & lZähler).Value = lSa.Unterlage.Name
                        xWS.range("E" & lZähler).Value = lSa.Flaeche
                        xWS.range("F" & lZähler).Value = lSa.Pflanzjahr
                        xWS.range("G" & lZähler).Value = lSa.Reihenabstand
                        xWS.range("H" & lZähler).Value = lSa.Pflanzabstand
                        xWS.range("I" & lZähler).Value = lSa.Kronenhoehe
                        ' An explicit Baumzahl takes precedence over AnzahlBäume.
                        If lSa.Baumzahl.HasValue Then
                            xWS.range("J" & lZähler).Value = lSa.Baumzahl
                        Else
                            xWS.range("J" & lZähler).Value = lSa.AnzahlBäume
                        End If
                        ' "KEI" is not written; each other Id is stored once for the legend.
                        If lSa.Baumform IsNot Nothing AndAlso Not lSa.Baumform.Id = "KEI" Then
                            xWS.range("K" & lZähler).Value = lSa.Baumform.Id
                            If Not lBFListe.ContainsKey(lSa.Baumform.Id) Then lBFListe(lSa.Baumform.Id) = lSa.Baumform.Name
                        End If
                        If lSa.Wasserfuehrung IsNot Nothing AndAlso lSa.Wasserfuehrung.Id > 0 Then xWS.range("L" & lZähler).Value = lSa.Wasserfuehrung.KurzName


                        ' Two flags become text such as "+ / -".
                        xWS.range("M" & lZähler).Value = If(lSa.Saumstruktur, "+", "-") & " / " & If(lSa.Drainage, "+", "-")
                    End If
                Next
                lZähler += 1

            Next

            ' The legend starts after one blank row, with the Id in column B and the name in
            ' column C.
            If lBFliste.Count > 0 Then
                lZähler += 1
                xWS.range("B" & lZähler).Value = "Baumformen"
                For Each lKVP In lBFListe
                    lZähler += 1
                    xWS.range("B" & lZähler).Value = lKVP.Key
                    xWS.range("C" & lZähler).Value = lKVP.Value
                Next
            End If
        End Sub
    End Class

End Namespace
