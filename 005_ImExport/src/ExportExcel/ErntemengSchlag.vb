' Fills an Excel worksheet with a harvest report for the current farm and year. The constructor
' writes the farm's contact details into the header cells. It then walks through the visible
' fields whose main crop is in category "O", sorted by field number. For each visible planting it
' lists the harvest bookings grouped by usage type, with per-line quantities, SUM formulas per
' group, per planting and per field, and, when a tree count exists, the yield per tree. Area and
' quantity are totalled per crop in a dictionary that is printed as a summary block after all
' fields. One running row counter drives the layout, so each block's position depends on the rows
' used before it.
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stammdaten
Imports System.ComponentModel
Imports System.Windows.Data

Namespace ExportExcel
''' <summary>
''' All of the work happens in the constructor. The worksheet is passed as Object, so every Range,
''' Value and Interior access is resolved late, at run time.
''' </summary>
Friend Class ErntemengSchlag
    Inherits ViewModelMaster

    ''' <summary>
    ''' Running totals for one crop across all fields. Menge sums the rounded harvest amounts.
    ''' Fläche sums planting areas, and a planting's area is added only when that planting has at
    ''' least one usage-type group.
    ''' </summary>
    Private Class ErnteMengeInfo
        Public Menge As Double
        Public Fläche As Double
    End Class

    ''' <summary>
    ''' Pairs a harvest detail with the assignment it came from, so the assignment's date and used
    ''' area are at hand when the detail row is written.
    ''' </summary>
    Private Class DetailErnte
        Public Zuordnung As BuchungsZuordnung
        Public EDetail As Datenmodel.Buchen.ErDetail
    End Class
    ''' <summary>
    ''' The farm contact goes into B1, B2 and B4; row 3 is left untouched here.
    ''' </summary>
    Public Sub New(xWS As Object)
        'Kunde eingeben 
        xWS.range("B1").Value = DModell.AktuellerBetrieb.Kontakt.Vorname & " " & DModell.AktuellerBetrieb.Kontakt.Name
        xWS.range("B2").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
        xWS.range("B4").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort

        Dim q = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen AndAlso
                S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso
                                S.SatzListe IsNot Nothing

        ' The view is used to sort by SchlagNr, and the loop enumerates the view, so fields appear
        ' in ascending field-number order.
        Dim sList As New ListCollectionView(q.ToList)
        sList.SortDescriptions.Add(New SortDescription("SchlagNr", System.ComponentModel.ListSortDirection.Ascending))
        'Kopfzeile
        Dim Zeilennummer As Integer
        Dim SatzNr, Sbig, sklein As Integer
        Dim einheit As String = ""
        ' Fill colours are copied from the template cells J3 and K3. The sheet must already carry
        ' them.
        Dim SchlagHintergrundFarbe = xWS.Range("J3").Interior.Color
        Dim NummerHintergrund = xWS.Range("K3").Interior.Color

        'Liste der order die mit Kulturen aufgebaut wird
        Dim KulturListe = New Dictionary(Of Kultur, ErnteMengeInfo)

        ' Each field increments the counter first, so the first field header lands on row 6.
        Zeilennummer = 5
        For Each schlag As Schlag In sList
            Zeilennummer += 1
            ' SatzNr is the first row the field total sums. With the header on row 6 it is 9, the
            ' column-heading row of the field's first planting.
            SatzNr = Zeilennummer + 3
            xWS.range("B" & Zeilennummer).Value = schlag.SchlagNr
            xWS.range("C" & Zeilennummer).Value = schlag.Name


            xWS.range("F" & Zeilennummer).Value = "Schlagfläche"
            xWS.range("G" & Zeilennummer).Value = schlag.Flaeche
            xWS.range("H" & Zeilennummer).Value = "ha"
            xWS.Range("B" & Zeilennummer & ":L" & Zeilennummer).Interior.Color = NummerHintergrund
            For Each Satz As Satz In schlag.SatzListe
                Dim FlächeSatz As Double = 0.0
                If Satz.Anzeigen Then
                    Zeilennummer += 2
                    xWS.range("B" & Zeilennummer).Value = Satz.Name & " " & Satz.KW
                    xWS.range("G" & Zeilennummer).Value = Satz.Flaeche
                    xWS.range("H" & Zeilennummer).Value = "ha"
                    xWS.Range("B" & Zeilennummer & ":L" & Zeilennummer).Interior.Color = SchlagHintergrundFarbe


                    Zeilennummer += 1

                    xWS.range("B" & Zeilennummer).Value = "Erntedatum"
                    xWS.range("D" & Zeilennummer).Value = "Menge"
                    xWS.range("G" & Zeilennummer).Value = "Summe"
                    Sbig = Zeilennummer
                    sklein = Zeilennummer
                    '***************************************************************************************
                    'Alternative Erfassung der Flächen
                    Dim Detaillist = New Dictionary(Of StammdatenMaster.StammdatenElement, List(Of DetailErnte))
                    Detaillist.Clear()


                    ' Candidate assignments are this field's visible assignments whose collective
                    ' booking is a visible harvest booking with at least one detail. Ordering by
                    ' date makes the detail rows chronological.
                    Dim ZList = (From Z In schlag.BuchungsZuordnungen.Values
                                 Where Z.Sammelbuchung.Bereich = BuchungsBereich.Ernte AndAlso Z.Sammelbuchung.Details.Count > 0 AndAlso Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen
                                  Order By Z.Datum).ToList

                    For Each ZU In ZList
                        ' Details are collected only when a visible sibling assignment of the same
                        ' collective booking points at this planting and the candidate assignment
                        ' itself belongs to this planting.
                        For Each ZS As Datenmodel.Buchen.BuchungsZuordnung In ZU.Sammelbuchung.Zuordnungen
                            Debug.WriteLine($"{ZS.Schlag.Name} Satz: {ZS.Satz?.Name}")
                            If ZS.Satz Is Satz AndAlso ZS.Anzeigen Then
                                ' Only ErDetail entries carry harvest quantities, so other detail
                                ' types are filtered out before the cast.
                                Dim ErDetailListe = From ed In ZU.Sammelbuchung.Details Where TypeOf ed Is Datenmodel.Buchen.ErDetail
                                For Each ed As Datenmodel.Buchen.BuchungsDetailElementMaster In ErDetailListe
                                    Dim Ed01 As Datenmodel.Buchen.ErDetail = CType(ed, Datenmodel.Buchen.ErDetail)
                                    If Not Ed01 Is Nothing Then
                                        Dim Nt = Ed01.NutzungsTyp
                                        ' A detail without a usage type is grouped under the
                                        ' element returned by GetElement(0), so it still gets
                                        ' printed.
                                        If Nt Is Nothing Then
                                            Nt = DModell.Stammdaten.NutzungsTyp.GetElement(0)
                                        End If

                                        Dim dList As List(Of DetailErnte)
                                        If Detaillist.ContainsKey(Nt) Then
                                            dList = Detaillist(Nt)
                                        Else
                                            dList = New List(Of DetailErnte)
                                            Detaillist.Add(Nt, dList)
                                        End If
                                        If ZU.Satz Is Satz Then
                                            dList.Add(New DetailErnte With {.EDetail = Ed01, .Zuordnung = ZU})
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    Next
                    ' **************************************************************************************************************
                    Dim saetze = New List(Of Satz)
                    ' Each usage type gets a name row, one row per detail, and then a subtotal
                    ' formula in column I.
                    For Each KD In Detaillist
                        Zeilennummer += 1
                        xWS.range("B" & Zeilennummer).Value = KD.Key.Name
                        Dim Kl As ErnteMengeInfo
                        If Not KulturListe.ContainsKey(Satz.Kultur) Then
                            Kl = New ErnteMengeInfo
                            KulturListe(Satz.Kultur) = Kl
                        Else
                            Kl = KulturListe(Satz.Kultur)
                        End If

                        If Not saetze.Contains(Satz) Then
                            saetze.Add(Satz)
                            Kl.Fläche += Satz.Flaeche
                        End If

                        For Each ED In KD.Value

                            Zeilennummer += 1
                            Dim Rundung As Integer
                            ' The number of decimal places depends on the dosing unit Id: 24 gives
                            ' 2, 22 gives 3, and any other gives 0. The same rounding applies to
                            ' the base quantity and to the harvested amount.
                            If CType(ED.EDetail, Datenmodel.Buchen.BuchungsDetailElementMaster).Mittel.DosierEH.Id = 24 Then
                                Rundung = 2
                            ElseIf CType(ED.EDetail, Datenmodel.Buchen.BuchungsDetailElementMaster).Mittel.DosierEH.Id = 22 Then
                                Rundung = 3
                            Else
                                Rundung = 0
                            End If

                            einheit = CType(ED.EDetail, Datenmodel.Buchen.BuchungsDetailElementMaster).Mittel.DosierEH.Name

                            xWS.range("B" & Zeilennummer).Value = ED.Zuordnung.Datum.Date
                            xWS.range("D" & Zeilennummer).Value = Math.Round(CType(ED.EDetail, Datenmodel.Buchen.BuchungsDetailElementMaster).GrundMenge, Rundung)
                            xWS.range("E" & Zeilennummer).Value = einheit
                            If Not ED.EDetail.NutzungsNr Is Nothing Then
                                xWS.range("F" & Zeilennummer).Value = ED.EDetail.NutzungsNr.Name
                            End If
                            ' The harvested amount is the per-hectare quantity times the
                            ' assignment's used area. For example, 12.4 × 0.8 = 9.92 prints as 10
                            ' when Rundung is 0. The same rounded value is added to the crop and
                            ' planting totals, so those totals match the printed rows.
                            xWS.range("G" & Zeilennummer).Value = Math.Round(ED.EDetail.Menge * ED.Zuordnung.Einsatzflaeche, Rundung)
                            Kl.Menge += Math.Round(ED.EDetail.Menge * ED.Zuordnung.Einsatzflaeche, Rundung)
                            FlächeSatz += Math.Round(ED.EDetail.Menge * ED.Zuordnung.Einsatzflaeche, Rundung)
                            xWS.range("H" & Zeilennummer) = einheit
                            ' Column E ends up showing the unit per hectare, replacing the plain
                            ' unit written earlier in the same row.
                            xWS.range("E" & Zeilennummer).Value = einheit & "/ha"
                        Next
                        ' For a first group with headings on row 9, the name on row 10 and details
                        ' on rows 11–12, the result is =SUM(G9:G12); SUM skips the heading text.
                        ' sklein then becomes 13, which is the next group's name row.
                        xWS.range("I" & Zeilennummer) = "=SUM(G" & sklein & ":G" & Zeilennummer & ")"
                        xWS.range("J" & Zeilennummer) = einheit
                        sklein = Zeilennummer + 1
                    Next

                    '***************************************************************************************

                    xWS.range("K" & Zeilennummer) = "=SUM(G" & Sbig & ":G" & Zeilennummer & ")"
                    ' The planting total in K sums column G from the heading row through the last
                    ' detail row, across all groups. The unit shown is the last one assigned,
                    ' which can be carried over from an earlier planting.
                    xWS.range("L" & Zeilennummer).Value = einheit
                    xWS.Range("K" & Zeilennummer & ":L" & Zeilennummer).Interior.Color = SchlagHintergrundFarbe
                    'Benötigte Anzahl der Bäume 
                    If Satz.AnzahlBäume().HasValue Then
                        Zeilennummer += 1
                        xWS.range("E" & Zeilennummer + 1).Value = Satz.AnzahlBäume().Value
                        xWS.range("F" & Zeilennummer + 1).Value = "Bäume"
                        xWS.range("G" & Zeilennummer + 1).Value = Math.Round(FlächeSatz / Satz.AnzahlBäume().Value, 1)
                        xWS.range("H" & Zeilennummer + 1).Value = "kg/Baum"
                        Zeilennummer += 1
                    End If
                End If
            Next
            ' After a blank row, the field total sums column K from SatzNr through the row above
            ' it, which picks up every planting total of this field.
            Zeilennummer += 2
            xWS.range("H" & Zeilennummer).Value = "Gesamtsumme"
            xWS.range("K" & Zeilennummer) = "=SUM(K" & SatzNr & ":K" & Zeilennummer - 1 & ")"
            xWS.range("L" & Zeilennummer).Value = einheit
            xWS.range("B" & Zeilennummer).Value = schlag.SchlagNr
            xWS.range("C" & Zeilennummer).Value = schlag.Name
            xWS.Range("B" & Zeilennummer & ":L" & Zeilennummer).Interior.Color = NummerHintergrund
            Zeilennummer += 1
        Next


        ' The summary appears only when at least one planting produced a usage-type group. Crops
        ' are listed in the order they were first met.
        If KulturListe.Count > 0 Then
            Zeilennummer += 1
            xWS.Range("B" & Zeilennummer & ":L" & Zeilennummer).Interior.Color = NummerHintergrund
            xWS.range("B" & Zeilennummer).Value = "Erntemengen nach Kulturen"
            Zeilennummer += 2

            For Each [mE] As KeyValuePair(Of Kultur, ErnteMengeInfo) In KulturListe

                xWS.range("B" & Zeilennummer).Value = [mE].Key.Name
                xWS.range("D" & Zeilennummer).Value = [mE].Value.Fläche
                xWS.range("E" & Zeilennummer).Value = "ha"
                xWS.range("G" & Zeilennummer).Value = Math.Round([mE].Value.Menge, 0)
                xWS.range("H" & Zeilennummer).Value = "kg gesamt"
                ' Yield per hectare is the total quantity divided by the summed area, rounded to a
                ' whole number; for example, 24000 kg on 3 ha gives 8000.
                xWS.range("I" & Zeilennummer).Value = Math.Round([mE].Value.Menge / [mE].Value.Fläche, 0)
                xWS.range("J" & Zeilennummer).Value = "kg/ha"

                Zeilennummer += 1
            Next
            Zeilennummer += 1
            ' A coloured row closes the summary block.
            xWS.Range("B" & Zeilennummer & ":L" & Zeilennummer).Interior.Color = NummerHintergrund
        End If
    End Sub
End Class
End Namespace
