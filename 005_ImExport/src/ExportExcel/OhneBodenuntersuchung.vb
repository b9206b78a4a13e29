Namespace ExportExcel
    ''' <summary>
    ''' The shown fields of the current farm and year without a valid soil test: none assigned, or
    ''' the newest one older than five years (the 60 months Bodenuntersuchungen marks red).
    ''' Same template as Bodenuntersuchungen.
    ''' </summary>
    Friend Class OhneBodenuntersuchung
        Inherits ViewModelMaster

        Public Sub New(xWS As Object)
            Try
                xWS.range("B1").Value = $"{DModell.AktuellerBetrieb.Kontakt.Vorname} {DModell.AktuellerBetrieb.Kontakt.Name}"
                xWS.range("B2").Value = $"{DModell.AktuellerBetrieb.Kontakt.Strasse}"
                xWS.range("B4").Value = $"{DModell.AktuellerBetrieb.Kontakt.PLZ} {DModell.AktuellerBetrieb.Kontakt.Ort}"
                xWS.range("B6").Value = $"Schläge ohne gültige Bodenuntersuchung"

                Dim Flächen = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values Where S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Erntejahr = DModell.AktuellesJahr AndAlso S.Anzeigen AndAlso S.NutzNummer = 0
                Dim Zl = 8
                xWS.range($"B{Zl}").Value = "Nr."
                xWS.range($"C{Zl}").Value = "Schlag"
                xWS.range($"E{Zl}").Value = "letzte Probe"
                For Each Schlag In Flächen.OrderBy(Function(S) S.SchlagNr)
                    Dim Datum = Schlag.NeuesteBUDatum
                    If Datum.HasValue AndAlso DateDiff(Microsoft.VisualBasic.DateInterval.Month, Datum.Value, Now) <= 60 Then Continue For
                    Zl += 1
                    xWS.range($"B{Zl}").Value = Schlag.SchlagNr
                    xWS.range($"C{Zl}").Value = Schlag.Name
                    If Datum.HasValue Then xWS.range($"E{Zl}").Value = Datum.Value.Date
                Next
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End Sub
    End Class
End Namespace
