' Builds a yearly material-flow ledger for the current farm on a worksheet. It merges two sources
' for the year Jahr: visible StoffStromBuchung entries of the farm, and visible mineral or
' farm-manure movements where the farm is receiver or supplier. Each entry is wrapped in StoffBW
' so both kinds share one date. The combined list is sorted by that date, and the farm's address
' goes into B3 to B5 before rows are written from row 7.
Namespace ExportExcel
Public Class Stoffstrombuch
    Inherits ViewModelMaster

    ''' <summary>
    ''' xWS is late bound, so every Range(...).Value call is resolved at run time. Jahr is compared
    ''' with the calendar year of each Datum.
    ''' </summary>
    Public Sub New(xWS As Object, Jahr As Integer)
        Dim Buch = From S As Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung In Me.DModell.Grunddaten.StoffStromBuchungen.BuchungsListe.Values Where
                   S.Anzeigen = True AndAlso S.Datum.Year = Jahr AndAlso S.Betrieb Is Me.DModell.AktuellerBetrieb
                   Order By S.Datum
        Dim DAL As New List(Of StoffBW)
        For Each bu In Buch
            DAL.Add(New StoffBW(bu))
        Next

        Dim AbTr = From Z As Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge In Me.DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values Where
                   Z.Anzeigen = True AndAlso (Z.Aufnehmer Is Me.DModell.AktuellerBetrieb OrElse Z.Lieferant Is Me.DModell.AktuellerBetrieb) AndAlso
                   Z.Datum.Year = Jahr AndAlso (TypeOf Z.Mittel Is Datenmodel.Betriebsmittel.MineralDuenger OrElse
                   TypeOf Z.Mittel Is Datenmodel.Betriebsmittel.WirtschaftsDuenger)
        For Each z In AbTr
            ' Simulated manure movements are skipped by the empty Then branch; all other matching
            ' movements are added.
            If TypeOf z Is Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge AndAlso DirectCast(z, Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge).Simuliert = True Then
            Else
                DAL.Add(New StoffBW(z))
            End If
        Next

        xWS.Range("B3").Value = Me.DModell.AktuellerBetrieb.Name
        xWS.Range("B4").Value = Me.DModell.AktuellerBetrieb.Kontakt.Strasse
        xWS.Range("B5").Value = String.Format("{0} {1}", Me.DModell.AktuellerBetrieb.Kontakt.PLZ, Me.DModell.AktuellerBetrieb.Kontakt.Ort)

        ' Re-sorting the merged list interleaves both sources by date. List.Sort is not stable, so
        ' entries with equal dates may come out in any order.
        DAL.Sort(Function(x, y) x.Datum.CompareTo(y.Datum))

        Dim StartZeile = 7
        For Each SBW In DAL
            ' Each StoffBW has exactly one of StoffB or BM set, so a missing StoffB means a
            ' movement row.
            If Not SBW.StoffB Is Nothing Then
                Dim x = SBW.StoffB
                xWS.Range("B" & StartZeile).Value = x.Datum
                xWS.Range("C" & StartZeile).Value = If(x.Abgabe = True, "Abgabe", "Zugang")
                ' An own material's name takes precedence over the flow type's name.
                If x.EigenStoff Is Nothing Then
                    xWS.Range("D" & StartZeile).Value = x.StoffStromTyp.Name
                Else
                    xWS.Range("D" & StartZeile).Value = x.EigenStoff.Name
                End If
                xWS.Range("E" & StartZeile).Value = x.Menge
                xWS.Range("F" & StartZeile).Value = x.DosierEH.Name
                ' Column G stays empty when the price is zero or negative.
                If x.Preis > 0.0 Then xWS.Range("G" & StartZeile).Value = x.Preis
                StartZeile += 1
            Else
                Dim x = SBW.BM
                xWS.Range("B" & StartZeile).Value = x.Datum
                ' Direction comes from the supplier. If the current farm delivered, the row is an
                ' Abgabe, otherwise a Zugang.
                xWS.Range("C" & StartZeile).Value = If(x.Lieferant Is Me.DModell.AktuellerBetrieb, "Abgabe", "Zugang")
                xWS.Range("D" & StartZeile).Value = x.Mittel.Name
                xWS.Range("E" & StartZeile).Value = x.Menge
                xWS.Range("F" & StartZeile).Value = x.Mittel.DosierEH.Name
                ' Price and unit are written together, so a PreisEH named "t" gives "€/t" in H.
                If x.Preis IsNot Nothing Then
                    xWS.Range("G" & StartZeile).Value = x.Preis
                    xWS.Range("H" & StartZeile).Value = "€/" & x.Mittel.PreisEH.Name
                End If

                StartZeile += 1
            End If
        Next
    End Sub

    Private Class StoffBW
        Public Datum As Date
        Public StoffB As Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung
        Public BM As Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge
        Public Sub New(SBW As Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung)
            Me.Datum = SBW.Datum
            Me.StoffB = SBW
        End Sub
        Public Sub New(BMittel As Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge)
            Me.Datum = BMittel.Datum
            Me.BM = BMittel
        End Sub
    End Class
End Class
End Namespace
