' Builds a worksheet of vegetable sowing and planting quantities for the current farm and year.
' Header cells are filled first. Plots for the current harvest year and farm, marked visible and
' with main-crop category "G", are then scanned for their order bookings. Variety details from
' those bookings are summed into a dictionary keyed by crop group and then by variety. Each group
' is then written as a block starting at row 8: a header row with the group's total area, one row
' per variety, and a SUM row when every variety in the group maps to the same unit.
Imports Datenmodel
Imports Datenmodel.GrundDaten

Namespace ExportExcel

    Public Class GemueseSorten
        Inherits ViewModelMaster



        ''' <summary>
        ''' Accumulates, for one variety within one crop group, the summed quantity and the summed
        ''' allocation area.
        ''' </summary>
        Private Class DetailInfo
            Property Menge As Double

            Property Fläche As Double
        End Class

        ''' <summary>
        ''' xWS is typed Object, so every Range call is resolved late at run time against whatever
        ''' worksheet object is passed in.
        ''' </summary>
        Sub New(xWS As Object)

            xWS.Range("A1").Value = "Gemüse Aussaat-/ Pflanzmengen"
            xWS.Range("B3").Value = DModell.AktuellerBetrieb.Name
            xWS.Range("B4").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
            xWS.Range("B5").Value = $"{DModell.AktuellerBetrieb.Kontakt.PLZ} {DModell.AktuellerBetrieb.Kontakt.Ort}"

            ' The query is deferred and only runs when the loop below enumerates it.
            Dim xSchläge As IEnumerable(Of Datenmodel.GrundDaten.Schlaege.Schlag) =
                (From S As Datenmodel.GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
                 Where S.Erntejahr = DModell.AktuellesJahr _
            AndAlso S.Betrieb Is DModell.AktuellerBetrieb _
            AndAlso S.Anzeigen _
            AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G")


            Dim xDic As New Dictionary(Of KulturGruppen.KulturGruppe, Dictionary(Of Datenmodel.Betriebsmittel.Sorten.Sorte, DetailInfo))
            For Each xSchlag In xSchläge


                For Each Zuo In xSchlag.BuchungsZuordnungen.Values
                    ' Only bookings in the Bestellung area count, and only when both the
                    ' allocation and the plot are visible.
                    If Zuo.Sammelbuchung.Bereich = Buchen.BuchungsBereich.Bestellung AndAlso Zuo.Anzeigen AndAlso xSchlag.Anzeigen Then

                        For Each xDe In Zuo.Sammelbuchung.Details
                            Dim xDetail = TryCast(xDe, Buchen.BeDetail)
                            ' Details that are not BeDetail, are hidden, or are intermediate crops
                            ' are skipped.
                            If xDetail Is Nothing OrElse xDetail.Anzeigen = False OrElse xDetail.IstZwischenfrucht Then Continue For

                            Dim xSorte = TryCast(xDetail.Mittel, Datenmodel.Betriebsmittel.Sorten.Sorte)
                            If xSorte IsNot Nothing Then

                                If xDic.ContainsKey(xSorte.KulturGruppe) = False Then xDic(xSorte.KulturGruppe) = New Dictionary(Of Datenmodel.Betriebsmittel.Sorten.Sorte, DetailInfo)

                                Dim xMenge As Double
                                ' Without a total quantity, it is derived from area × base
                                ' quantity × share; for example, 2 × 50 × 0.5 gives 50.
                                If xDetail.GesamtMenge.HasValue Then
                                    xMenge = xDetail.GesamtMenge.Value
                                Else
                                    xMenge = Zuo.Einsatzflaeche * xDetail.GrundMenge * xDetail.Anteil
                                End If
                                If xDic(xSorte.KulturGruppe).ContainsKey(xSorte) = False Then
                                    xDic(xSorte.KulturGruppe).Add(xSorte, New DetailInfo())
                                End If
                                Dim xDi = xDic(xSorte.KulturGruppe)(xSorte)
                                xDi.Menge += xMenge
                                ' Area is added once per matching detail, not once per allocation.
                                xDi.Fläche += Zuo.Einsatzflaeche
                            End If
                        Next
                    End If
                Next

            Next

            ' Group blocks start at row 8, below the header rows.
            Dim zeile As Integer = 8


            For Each k In xDic

                xWS.range($"B{zeile}").Value = k.Key.Name
                zeile += 1
                ' e is the first variety row, so e - 1 is the group's header row.
                Dim e As Integer = zeile
                Dim xFl As Double = 0.0
                Dim xSTD_EH As Datenmodel.Stammdaten.Einheiten.Einheit = Nothing
                Dim xSTD_Gemischt = False
                Dim ersteStandardEH As Datenmodel.Stammdaten.Einheiten.Einheit = Nothing

                For Each kk In k.Value
                    Dim xSEH As Datenmodel.Stammdaten.Einheiten.Einheit = kk.Key.DosierEH
                    xWS.range($"C{zeile}").Value = kk.Key.Name

                    ' Weight and volume quantities are divided by 1000 and rounded to one decimal,
                    ' e.g. 2540 becomes 2.5. They are shown with the unit of the same type whose
                    ' Faktor is 1000; First throws if no such unit exists.
                    If xSEH.EHTyp = Datenmodel.Stammdaten.Einheiten.Einheit.EinheitTyp.Gewicht Or xSEH.EHTyp = Datenmodel.Stammdaten.Einheiten.Einheit.EinheitTyp.Volumen Then
                        xWS.range($"E{zeile}").Value = Math.Round(kk.Value.Menge / 1000, 1)
                        xSTD_EH = DModell.Stammdaten.DosierEH.MapObject.Values.Select(Function(EH) CType(EH, Datenmodel.Stammdaten.Einheiten.Einheit)) _
            .Where(Function(EH) EH.EHTyp = xSEH.EHTyp AndAlso EH.Faktor = 1000).First

                        xWS.range($"F{zeile}").Value = xSTD_EH.Name
                    Else
                        xWS.range($"E{zeile}").Value = Math.Round(kk.Value.Menge, 1)
                        xSTD_EH = DModell.Stammdaten.DosierEH.MapObject.Values.Select(Function(EH) CType(EH, Datenmodel.Stammdaten.Einheiten.Einheit)) _
            .Where(Function(EH) EH.EHTyp = xSEH.EHTyp AndAlso EH.Faktor = 1).First

                        xWS.range($"F{zeile}").Value = xSTD_EH.Name
                    End If


                    ' Compares unit objects by reference to detect whether a group mixes units.
                    If ersteStandardEH Is Nothing Then
                        ersteStandardEH = xSTD_EH
                    ElseIf ersteStandardEH IsNot xSTD_EH Then
                        xSTD_Gemischt = True
                    End If

                    xFl += kk.Value.Fläche
                    zeile += 1
                Next
                ' Leaves one empty row after the last variety.
                zeile += 1
                ' The group's total area goes into the header row, next to the group name.
                xWS.range($"D{e - 1}") = xFl
                xWS.range($"E{e - 1}") = "ha"
                xWS.range($"E{e - 1}:F{e - 1}").Font.Bold = True
                ' With mixed units a sum would be meaningless, so only a spacer row is added.
                If xSTD_Gemischt Then
                    zeile += 1
                Else
                    xWS.range($"C{zeile}").Value = $"Summe {k.Key.Name}"
                    ' Example: header at row 8 and varieties in rows 9–11 put this formula in row
                    ' 13 as =SUM(E9:E12), with row 12 blank; the next group then starts at row 15.
                    xWS.range($"E{zeile}") = $"=SUM(E{e}:E{zeile - 1})"
                    xWS.range($"F{zeile}").Value = xSTD_EH.Name
                    xWS.range($"E{zeile}:F{zeile}").Font.Bold = True
                    zeile += 2
                End If

            Next

        End Sub

    End Class

End Namespace
