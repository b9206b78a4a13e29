' Fills two worksheet layouts, passed late-bound as Object, with data: a lease contract form and a
' planting report table. The lease form takes the lessor from the given contract and the lessee
' from the current farm in DModell, lists the chosen parcels from row 22, and hides the unused
' rows up to 221. The planting table runs a weekly report and writes one row per entry from row 8,
' adding coordinate columns.
Option Explicit On
Imports System.Drawing.Printing
Imports FENNETOComponents.TypeDetection
Imports System.Web
Imports MapWinFrm
Imports ImExport.Export
Imports ImExport.ExportExcel

Namespace ExportExcel


    Friend Class PachtVertrag
        Inherits ViewModelMaster

        Sub New(ByVal xWS As Object, ByVal Pacht As vmPachtvertrag)
            '...............Verpächter
            xWS.range("D4").Value = Pacht.AktuellerVerpächter.Kontakt.Vorname & " " & Pacht.AktuellerVerpächter.Kontakt.Name
            xWS.range("D6").Value = Pacht.AktuellerVerpächter.Kontakt.Strasse
            xWS.range("D7").Value = Pacht.AktuellerVerpächter.Kontakt.PLZ & " " & Pacht.AktuellerVerpächter.Kontakt.Ort

            '-----------Pächter
            xWS.range("D9").Value = DModell.AktuellerBetrieb.Kontakt.Vorname & " " & DModell.AktuellerBetrieb.Kontakt.Name
            xWS.range("D11").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
            xWS.range("D12").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort

            '------------Pachtflächen
            Dim Anfang = 21
            For Each Flch As vmPachtvertrag.PachtWahl In Pacht.FSView
                If Flch.Gewählt Then
                    ' The counter is raised before writing, so the first chosen parcel lands on
                    ' row 22 and unchosen parcels leave no gaps.
                    Anfang += 1
                    xWS.range("C" & Anfang).Value = Flch.Flurstück.Gemarkung.GemarkungsNr
                    Dim St As String = Flch.Flurstück.FlurstuecksNr
                    If Flch.Flurstück.UnterNr.HasValue Then
                        ' A sub-number is appended after a slash, e.g. parcel 123 with sub-number
                        ' 4 gives "123/4".
                        St += "/" & Flch.Flurstück.UnterNr
                    End If
                    xWS.range("E" & Anfang).Value = St
                    xWS.range("F" & Anfang).Value = Flch.Flurstück.Name
                    xWS.range("G" & Anfang).Value = Flch.Flurstück.NutzFlaeche
                    xWS.range("I" & Anfang).Value = Flch.Flurstück.Pachtpreis
                End If
            Next
            ' With no parcels at all, the counter jumps from 21 to 30, so hiding starts at row 32;
            ' if parcels exist but none is chosen, it stays at 21 and hiding starts at row 23.
            If Pacht.FSView.Count = 0 Then
                Anfang += 9
            End If
            ' Three chosen parcels end at row 24, so rows 26 to 221 are hidden.
            xWS.Range("A" & Anfang + 2 & ":A221").EntireRow.Hidden = True

            '---------------Rechts oben Ort und Datum
            xWS.range("B412").Value = DModell.AktuellerBetrieb.Kontakt.Ort
            xWS.range("F412").Value = Now.Date
        End Sub
    End Class

    Public Class Symedexanbau
        Inherits ViewModelMaster

        Sub New(ByVal xWS As Object)
            Dim M As New SymeDexMelden()
            ' The flag is set before Wochenmeldung runs, and MeldungsView is read only after that
            ' call.
            M.AllesMelden = True
            M.Wochenmeldung()
            xWS.range("N7").Value = "lat"
            xWS.range("O7").Value = "lng"
            Dim i As Integer = 8
            For Each E As SymeDexMelden.MeldeDetail In M.MeldungsView
                xWS.range("B" & i).Value = E.QS
                xWS.range("C" & i).Value = E.Parzelle
                xWS.range("D" & i).Value = E.Satznummer
                xWS.range("E" & i).Value = E.Kultur
                xWS.range("F" & i).Value = E.Sorte
                xWS.range("G" & i).Value = E.Pflanzdatum
                xWS.range("H" & i).Value = E.Fläche
                xWS.range("I" & i).Value = E.Pflanzen_ha
                xWS.range("J" & i).Value = E.Pflanzen
                xWS.range("K" & i).Value = E.Topf
                xWS.range("L" & i).Value = If(E.Verfrüht, "X", "")
                xWS.range("M" & i).Value = If(E.Gelöscht, "X", "")
                ' Latitude under "lat", longitude under "lng"; the decimal comma becomes a point,
                ' e.g. "49,35" becomes "49.35".
                xWS.range("N" & i).Value = (E.Breitengrad.Replace(",", "."))
                xWS.range("O" & i).Value = (E.Längengrad.Replace(",", "."))
                i += 1
            Next
            ' The new lat/lng header cells take the fill colour of header cell F7.
            Dim crFarbe = xWS.Range("F7").Interior.Color
            xWS.Range("N7:O7").Interior.Color = crFarbe
        End Sub
    End Class



End Namespace
