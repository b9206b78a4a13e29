' Writes the current farm's contact details and a soil-sample report into a worksheet that is
' passed in as a late-bound object. It covers displayed fields of the current year with NutzNummer
' 0. For each one that has sample assignments and BUwerte, it writes a highlighted summary row of
' P, K and Mg class ids, then a header row, then one row per displayed sample. Fill colours are
' copied from cells I3 and J3 of the same sheet, so those cells must already be coloured. Any
' exception ends the export and is shown in a message box.
Namespace ExportExcel
Friend Class Bodenuntersuchungen
    Inherits ViewModelMaster
    Public Sub New(xWS As Object)
        Try
            xWS.range("B1").Value = $"{DModell.AktuellerBetrieb.Kontakt.Vorname} {DModell.AktuellerBetrieb.Kontakt.Name}"
            xWS.range("B2").Value = $"{DModell.AktuellerBetrieb.Kontakt.Strasse}"
            xWS.range("B4").Value = $"{DModell.AktuellerBetrieb.Kontakt.PLZ} {DModell.AktuellerBetrieb.Kontakt.Ort}"
            xWS.range("B6").Value = $"Bodenprobenergebnisse / Zuordnungen"

            Dim Flächen = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = DModell.AktuellesJahr AndAlso S.Anzeigen AndAlso S.NutzNummer = 0

            ' Zl is the last used row and is raised before each write, so the first field row is 8
            ' and row 7 stays empty.
            Dim Zl = 7
            For Each Schlag In Flächen
                If Schlag.BodenUntersuchungsZuordnungen IsNot Nothing AndAlso Schlag.BodenUntersuchungsZuordnungen.Count > 0 AndAlso Schlag.BUwerte IsNot Nothing Then
                    Zl += 1
                    xWS.range($"B{Zl}").Value = Schlag.SchlagNr
                    xWS.range($"C{Zl}").Value = Schlag.Name
                    xWS.range($"E{Zl}").Value = $"P:"
                    If Schlag.BUwerte?.PKlasseAusgabe IsNot Nothing Then xWS.range($"F{Zl}").Value = Schlag.BUwerte.PKlasseAusgabe.Id
                    xWS.range($"G{Zl}").Value = $"K:"
                    If Schlag.BUwerte?.KKlasseAusgabe IsNot Nothing Then xWS.range($"H{Zl}").Value = Schlag.BUwerte.KKlasseAusgabe.Id
                    xWS.range($"I{Zl}").Value = $"Mg:"
                    If Schlag.BUwerte?.MgKlasseAusgabe IsNot Nothing Then xWS.range($"J{Zl}").Value = Schlag.BUwerte.MgKlasseAusgabe.Id
                    Dim Hellgelb = xWS.Range("I3").Interior.Color
                    xWS.Range($"B{Zl}:L{Zl}").Interior.Color = Hellgelb

                    Zl += 1
                    xWS.range($"B{Zl}").Value = $"Datum"
                    xWS.range($"C{Zl}").Value = $"Probe"
                    xWS.range($"E{Zl}").Value = $"P2O5"
                    xWS.range($"G{Zl}").Value = $"K2O"
                    xWS.range($"I{Zl}").Value = $"MgO"
                    xWS.range($"K{Zl}").Value = $"pH-Wert"
                    xWS.range($"L{Zl}").Value = $"Kalkbedarf"
                    ' Dat starts at Now, whose time part usually keeps it from matching the first
                    ' date-only sample date. After that, a date is written only when it differs
                    ' from the previous displayed sample's date.
                    Dim Dat = Now
                    For Each BuZ In Schlag.BodenUntersuchungsZuordnungen
                        If BuZ.Anzeigen Then
                            Zl += 1
                            If BuZ.Probe.Datum.Date <> Dat Then
                                Dat = BuZ.Probe.Datum.Date
                                xWS.range($"B{Zl}").Value = BuZ.Probe.Datum.Date
                                ' DateDiff by month counts calendar month boundaries crossed, so a
                                ' sample 61 boundaries back gives 61 and its date cell turns red.
                                Dim dd = DateDiff(Microsoft.VisualBasic.DateInterval.Month, BuZ.Probe.Datum, Now)
                                If dd > 60 Then
                                    Dim Rot = xWS.Range("J3").Interior.Color
                                    xWS.Range($"B{Zl}:B{Zl}").Interior.Color = Rot
                                End If
                            End If
                            xWS.range($"C{Zl}").Value = $"{BuZ.Probe.ProbenNr} {BuZ.Probe.Name}"
                            xWS.range($"E{Zl}").Value = BuZ.Probe.P2O5Gehalt
                            xWS.range($"F{Zl}").Value = BuZ.Probe.PKlasse.Id
                            xWS.range($"G{Zl}").Value = BuZ.Probe.K2OGehalt
                            xWS.range($"H{Zl}").Value = BuZ.Probe.KKlasse.Id
                            xWS.range($"I{Zl}").Value = BuZ.Probe.MgGehalt
                            xWS.range($"J{Zl}").Value = BuZ.Probe.MgKlasse.Id
                            xWS.range($"K{Zl}").Value = BuZ.Probe.pHWert
                            ' A lime requirement of zero or less leaves column L empty.
                            If BuZ.Probe.KalkBedarf > 0 Then xWS.range($"L{Zl}").Value = BuZ.Probe.KalkBedarf
                        End If
                    Next
                End If
                ' This runs for every field, including skipped ones, so each skipped field still
                ' adds one blank row.
                Zl += 1
            Next


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

End Class
End Namespace
