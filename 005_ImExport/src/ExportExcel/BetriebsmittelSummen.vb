' Builds a sheet of resource totals per farm from collective bookings and writes it into a
' worksheet passed in as a late-bound object. The constructor does all the work in three steps: it
' selects bookings by scope (harvest year, calendar year, date range or chosen fields), sums each
' resource's quantity per farm, then writes the totals sorted by farm, resource type and name. The
' scope heading goes into B4 and data rows start at row 6.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Betriebe

Namespace ExportExcel


    Friend Class BetriebsmittelSummen

        Inherits ViewModelMaster

        ''' <summary>
        ''' One accumulated total per pairing of resource and farm; Preis holds the highest unit
        ''' price seen among the contributing booking details, not an average.
        ''' </summary>
        Public Class MittelMengen

            Public Property Mittel As BetriebsmittelElementMaster
            Public Property Betrieb As Betrieb
            Public Property Menge As Double
            Public Property Preis As Double

        End Class

        ''' <summary>
        ''' xWS is late bound, so each range call is resolved at run time against whatever worksheet
        ''' object is passed.
        ''' </summary>
        Public Sub New(xWS As Object, Umfang As ExportUmfang, Von As DateTime, Bis As DateTime,
                       Optional SchlagListe As List(Of Schlaege.Schlag) = Nothing)
            Dim Sammelbuchungen As List(Of Buchen.Sammelbuchung)
            ' The chosen fields' allocations of each booking; Nothing when no field list is given.
            Dim Gewaehlt As Dictionary(Of Buchen.Sammelbuchung, List(Of BuchungsZuordnung)) = Nothing

            Select Case Umfang
                Case ExportUmfang.Erntejahr
                    ' A booking belongs to the harvest year of the field in its first allocation;
                    ' bookings without allocations are left out.
                    Sammelbuchungen = (From S In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
                                       Where S.Anzeigen AndAlso S.Zuordnungen.Count > 0 AndAlso S.Zuordnungen(0).Schlag.Erntejahr = DModell.AktuellesJahr).ToList
                    xWS.range("B4").Value = "Erntejahr " & DModell.AktuellesJahr
                Case ExportUmfang.Kalenderjahr
                    Sammelbuchungen = (From S In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
                                       Where S.Anzeigen AndAlso S.FirstDate.Year = DModell.AktuellesJahr).ToList
                    xWS.range("B4").Value = "Kalenderjahr " & DModell.AktuellesJahr
                ' With a field list any other scope takes this branch; without one, -1 matches no scope.
                ' This branch writes no heading into B4. It adds each collective booking once, even
                ' when several allocations of the chosen fields point to it, and keeps those
                ' allocations, so only the chosen fields' share is totalled.
                Case If(SchlagListe Is Nothing, -1, Umfang)
                    Sammelbuchungen = New List(Of Buchen.Sammelbuchung)
                    Gewaehlt = New Dictionary(Of Buchen.Sammelbuchung, List(Of BuchungsZuordnung))
                    For Each Schlag As Schlaege.Schlag In SchlagListe
                        For Each G In (From S In Schlag.BuchungsZuordnungen.Values
                                       Where S.Anzeigen).GroupBy(Function(S) S.Sammelbuchung, Function(Sammelbuchung, b) New With {Sammelbuchung, b.ToList}).ToList
                            If Not Sammelbuchungen.Contains(G.Sammelbuchung) Then Sammelbuchungen.Add(G.Sammelbuchung) : Gewaehlt(G.Sammelbuchung) = New List(Of BuchungsZuordnung)
                            Gewaehlt(G.Sammelbuchung).AddRange(G.ToList)
                        Next
                    Next
                Case Else
                    ' Both ends of the range are inclusive and are compared against the booking's
                    ' first date by day.
                    Sammelbuchungen = (From S In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
                                       Where S.Anzeigen AndAlso S.FirstDate.Date >= Von AndAlso S.FirstDate.Date <= Bis).ToList
                    xWS.range("B4").Value = "Zeitraum " & Von.Date & " - " & Bis.Date
            End Select

            Dim MiBetrieb As New Dictionary(Of Betrieb, Double)

            Dim aktBetrieb As Betrieb = DModell.AktuellerBetrieb
            Dim Mittel As New List(Of MittelMengen)
            For Each S In Sammelbuchungen
                For Each D As BuchungsDetailElementMaster In S.Details
                    If D.Mittel IsNot Nothing AndAlso D.Mittel.MittelTyp <> 0 Then
                        ' Cleared for each detail so the call below reports only that detail's
                        ' amounts; the current farm is seeded with 0 so it always has an entry.
                        MiBetrieb.Clear()
                        MiBetrieb(aktBetrieb) = 0
                        ' Every booking in a field-list run has a key in Gewaehlt, so the lookup
                        ' cannot miss; otherwise Nothing is passed. The loop below reads whatever
                        ' farm totals the call leaves in MiBetrieb.
                        S.BetriebsmittelMenge(MiBetrieb, D.Mittel, True, aktBetrieb, If(Gewaehlt Is Nothing, Nothing, Gewaehlt(S)))
                        For Each KV In MiBetrieb
                            ' Entries are matched by object identity of resource and farm, so the
                            ' same resource booked on two farms gives two rows.
                            Dim Eintrag As MittelMengen = Mittel.FirstOrDefault(Function(M) M.Mittel Is D.Mittel AndAlso M.Betrieb Is KV.Key)
                            If Eintrag Is Nothing Then
                                Eintrag = New MittelMengen With {.Betrieb = KV.Key, .Mittel = D.Mittel}
                                Mittel.Add(Eintrag)
                            End If
                            Eintrag.Menge += KV.Value
                            If D.Preis IsNot Nothing AndAlso Eintrag.Preis < D.Preis Then Eintrag.Preis = D.Preis
                        Next
                    End If
                Next D
            Next S

            ' The loop below writes a header whenever the farm or type changes, so it relies on
            ' this sort order (sorted without WPF's views, so the sheet is written without WPF too).
            Dim Q = Mittel.OrderBy(Function(M) M.Betrieb.Name).ThenBy(Function(M) M.Mittel.MittelTyp).ThenBy(Function(M) M.Mittel.Name)

            ' Z is raised before each write, so the first farm lands on row 6. For example, its
            ' header goes in A6, the type header in B7 and the first resource in C8.
            Dim Z As Integer = 5
            Dim aktBetr As Betrieb = Nothing
            ' Resources with type 0 are filtered out above, so 0 never equals a real type and each
            ' farm's first resource always gets a type header.
            Dim aktMittel As MittelTypen = 0


            For Each M As MittelMengen In Q
                ' Totals of zero or less write nothing, not even a farm or type header.
                If M.Menge > 0.0 Then
                    Z += 1
                    If M.Betrieb IsNot aktBetr Then
                        aktBetr = M.Betrieb
                        xWS.range("A" & Z).Value = M.Betrieb.Name & ", " & M.Betrieb.Kontakt.Ort
                        aktMittel = 0
                        Z += 1
                    End If
                    If M.Mittel.MittelTyp <> aktMittel Then
                        aktMittel = M.Mittel.MittelTyp
                        xWS.range("B" & Z).Value = aktMittel.ToString
                        Z += 1
                    End If
                    xWS.range("C" & Z).Value = M.Mittel.Name
                    xWS.range("F" & Z).Value = Math.Round(M.Menge, 2)
                    xWS.range("G" & Z).Value = M.Mittel.DosierEH.Name
                    If M.Preis > 0.0 Then
                        xWS.range("H" & Z).Value = M.Preis
                        xWS.range("I" & Z).Value = "€/" & M.Mittel.DosierEH.Name
                    End If
                End If
            Next M

        End Sub

    End Class

End Namespace
