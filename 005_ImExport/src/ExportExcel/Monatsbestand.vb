' Builds a monthly stock table for one year of the items of one type (Mineraldünger, PSMittel,
' Saatgut or the remaining case, Zwischenfruechte) and writes it into a late-bound worksheet
' object. The constructor does all the work in a fixed order. It writes the date header in row 6
' and chooses the farm scope from the settings for that type. It then creates one BMBestand per
' item and fills its cumulative month-end stock from the start quantity, stock movements and
' applications taken from collective bookings. Last, it writes one sorted row per item that has
' stock, with WriteValue putting each value and its unit into two adjacent columns.
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stammdaten

Namespace ExportExcel

    Class Monatsbestand
        Inherits ViewModelMaster

        ''' <summary>
        ''' Kept so WriteValue can reach the sheet; the constructor assigns it before any WriteValue
        ''' call.
        ''' </summary>
        Private WorkSheet As Object

        ''' <summary>
        ''' Creating the object is what fills the sheet. Parameter supplies the year and the item
        ''' type to list.
        ''' </summary>
        Public Sub New(xWS As Object, Parameter As MonatsBestandsParameter)
            WorkSheet = xWS
            Dim xJahr As Integer = Parameter.Jahr
            ' Row 6 holds the date headers; data rows start at row 8 further down.
            Dim xZeile As Integer = 6

            Dim xSpalte As String = "D"
            Dim xSpalte2 As String = "E"
            ' Converted from the string with the current culture, which must read it as
            ' day.month.year for this to be 1 January of xJahr.
            Dim StandMonatsersterTag As Date = "1.1." & xJahr
            ' Displayed, non-partner farms. Used only to filter movements when Einzelbetrieb is
            ' True.
            Dim Betriebe As New List(Of GrundDaten.Betriebe.Betrieb)
            For Each ixBetrieb In DModell.Grunddaten.Betriebe.BetriebsListe.Values
                If ixBetrieb.Anzeigen AndAlso Not ixBetrieb.IstPartner Then Betriebe.Add(ixBetrieb)
            Next

            xWS.Range(xSpalte & xZeile) = StandMonatsersterTag
            Dim MaxMonat As Integer
            For ixM As Integer = 1 To 12
                ' The loop stops one pass after MaxMonat is set, so no header is written past the
                ' capped month.
                If MaxMonat <> 0 Then Exit For
                ' The first day of the following month minus one day. For example, ixM = 2 gives 1
                ' March minus one day, which is the last day of February in leap years too.
                Dim MonatsEnde As DateTime = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, ixM, StandMonatsersterTag))
                ' A month end later than now is capped to today and marks the last month to
                ' report. With today in March of xJahr, month 3 shows today's date and MaxMonat
                ' becomes 3. For a future year MaxMonat becomes 1.
                If MonatsEnde > Now Then MonatsEnde = Now.Date : MaxMonat = ixM
                Select Case ixM
                    Case 1 : xSpalte = "F"
                    Case 2 : xSpalte = "H"
                    Case 3 : xSpalte = "J"
                    Case 4 : xSpalte = "L"
                    Case 5 : xSpalte = "N"
                    Case 6 : xSpalte = "P"
                    Case 7 : xSpalte = "R"
                    Case 8 : xSpalte = "T"
                    Case 9 : xSpalte = "V"
                    Case 10 : xSpalte = "X"
                    Case 11 : xSpalte = "Z"
                    Case 12 : xSpalte = "AB"
                        xSpalte2 = "AC"
                End Select
                xWS.Range(xSpalte & xZeile) = MonatsEnde
            Next
            ' Still 0 only when every month end is already past, so all twelve months are
            ' reported.
            If MaxMonat = 0 Then MaxMonat = 12
            Dim Bestaende As New List(Of BMBestand)

            Dim xBetrieb As GrundDaten.Betriebe.Betrieb
            Dim Einzelbetrieb As Boolean
            ' Element looked up by the key built from value 1. It becomes the scope when the
            ' per-type setting is off.
            Dim ABetriebAlle = DirectCast(DModell.Grunddaten.Betriebe.GetElement(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Betrieb, 1, Nothing)), GrundDaten.Betriebe.Betrieb)
            ' Every branch follows the same pattern. With the per-type setting on, only the
            ' current farm is used and Einzelbetrieb stays False. With it off, ABetriebAlle is
            ' used and Einzelbetrieb becomes True. The matching list then adds one empty entry per
            ' item.
            If Parameter.MittelTyp = MonatsBestandsParameter.MittelTypen.Mineraldünger Then
                If DModell.AktuelleSettings.MDLagerEinzelbetrieb Then
                    xBetrieb = DModell.AktuellerBetrieb
                Else
                    xBetrieb = ABetriebAlle
                    Einzelbetrieb = True
                End If
                For Each ixM In DModell.Betriebsmittel.Mineralduenger.MDListe.Values
                    Dim NeuerBestand As New BMBestand
                    NeuerBestand.Mittel = ixM
                    Bestaende.Add(NeuerBestand)
                Next
            ElseIf Parameter.MittelTyp = MonatsBestandsParameter.MittelTypen.PSMittel Then
                If DModell.AktuelleSettings.PSLagerEinzelbetrieb Then
                    xBetrieb = DModell.AktuellerBetrieb
                Else
                    xBetrieb = ABetriebAlle
                    Einzelbetrieb = True
                End If
                For Each ixPS In DModell.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values
                    Dim NeuerBestand As New BMBestand
                    NeuerBestand.Mittel = ixPS
                    Bestaende.Add(NeuerBestand)
                Next
            ElseIf Parameter.MittelTyp = MonatsBestandsParameter.MittelTypen.Saatgut Then
                If DModell.AktuelleSettings.SaatgutlagerEinzelbetrieb Then
                    xBetrieb = DModell.AktuellerBetrieb
                Else
                    xBetrieb = ABetriebAlle
                    Einzelbetrieb = True
                End If
                For Each ixPS In DModell.Betriebsmittel.Saatgut.SortenListe.Values
                    Dim NeuerBestand As New BMBestand
                    NeuerBestand.Mittel = ixPS
                    Bestaende.Add(NeuerBestand)
                Next
            Else
                If DModell.AktuelleSettings.ZFLagerEinzelbetrieb Then
                    xBetrieb = DModell.AktuellerBetrieb
                Else
                    xBetrieb = ABetriebAlle
                    Einzelbetrieb = True
                End If
                For Each ixPS In DModell.Betriebsmittel.Zwischenfruechte.ZFListe.Values
                    Dim NeuerBestand As New BMBestand
                    NeuerBestand.Mittel = ixPS
                    Bestaende.Add(NeuerBestand)
                Next
            End If
            '3 zu Abgänge beachten
            Dim xMengen As New Dictionary(Of GrundDaten.Betriebe.Betrieb, Double)
            ' Reused for every item and cleared at the start of each pass.
            Dim AListe As New List(Of Ausbringung)


            For Each x In Bestaende
                Dim xM As BetriebsmittelElementMaster = x.Mittel
                AListe.Clear()
                ' Each collective booking reports through xMengen how much of xM it used in xJahr
                ' for xBetrieb. Positive amounts become applications dated at the booking's first
                ' date.
                For Each xS In DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
                    xMengen.Clear()
                    ' Seeding the key with 0 keeps the indexer read below from failing when the
                    ' booking adds nothing for xBetrieb.
                    xMengen(xBetrieb) = 0
                    xS.BetriebsmittelMengeJahr(xMengen, xM, Not Einzelbetrieb, xBetrieb, xJahr)
                    Dim abMenge As Double = xMengen(xBetrieb)
                    If abMenge > 0 Then
                        AListe.Add(New Ausbringung With {.Datum = xS.FirstDate, .Menge = abMenge})
                    End If
                Next
                Dim StartM As Datenmodel.Betriebsmittel.BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge
                If Einzelbetrieb Then
                    ' Matched by reference on item and farm, plus the year. No match leaves StartM
                    ' as Nothing.
                    StartM = DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values.Where(Function(xMit) xMit.Mittel Is xM AndAlso xMit.Betrieb Is xBetrieb AndAlso xMit.Jahr = xJahr).FirstOrDefault
                Else
                    StartM = DModell.Betriebsmittel.JahresStartMengen.StartMengen.Values.Where(Function(xMit) xMit.Mittel Is xM AndAlso xMit.Betrieb Is xBetrieb AndAlso xMit.Jahr = xJahr).FirstOrDefault
                End If

                ' When StartM is Nothing the comparison yields Nothing, which If treats as False,
                ' so slot 0 stays 0.
                If StartM?.Menge > 0 Then x.MonatsMengen(0) = StartM.Menge

                ' Each month's value is cumulative from January: the start quantity, plus net
                ' movements, minus applications up to and including that month.
                For Monat = 1 To MaxMonat
                    Dim ZuAbMenge As Double

                    Dim zuMenge As Double
                    If Einzelbetrieb Then
                        ' Aggregated view. Incoming movements to any displayed non-partner farm
                        ' count here, and outgoing ones from any such farm count below, limited to
                        ' xJahr and months up to Monat.
                        zuMenge = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values.Where(Function(ZuAb) ZuAb.Anzeigen AndAlso Betriebe.Contains(ZuAb.Aufnehmer) AndAlso ZuAb.Datum.Year = xJahr AndAlso ZuAb.Datum.Month <= Monat AndAlso ZuAb.Mittel Is xM).Sum(Function(ZuAb) ZuAb.Menge)

                        Dim abMenge As Double = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values.Where(Function(ZuAb) ZuAb.Anzeigen AndAlso Betriebe.Contains(ZuAb.Lieferant) AndAlso ZuAb.Datum.Year = xJahr AndAlso ZuAb.Datum.Month <= Monat AndAlso ZuAb.Mittel Is xM).Sum(Function(ZuAb) ZuAb.Menge)
                        ZuAbMenge = zuMenge - abMenge
                    Else
                        ' Single-farm view. Only movements received by or supplied from xBetrieb
                        ' count.
                        zuMenge = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values.Where(Function(ZuAb) ZuAb.Anzeigen AndAlso ZuAb.Aufnehmer Is xBetrieb AndAlso ZuAb.Datum.Year = xJahr AndAlso ZuAb.Datum.Month <= Monat AndAlso ZuAb.Mittel Is xM).Sum(Function(ZuAb) ZuAb.Menge)

                        Dim abMenge As Double = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values.Where(Function(ZuAb) ZuAb.Anzeigen AndAlso ZuAb.Lieferant Is xBetrieb AndAlso ZuAb.Datum.Year = xJahr AndAlso ZuAb.Datum.Month <= Monat AndAlso ZuAb.Mittel Is xM).Sum(Function(ZuAb) ZuAb.Menge)
                        ZuAbMenge = zuMenge - abMenge
                    End If
                    ' Filtered by month only; the year was already passed to
                    ' BetriebsmittelMengeJahr when AListe was built.
                    Dim ausMenge As Double = AListe.Where(Function(Aus) Aus.Datum.Month <= Monat).Sum(Function(Aus) Aus.Menge)
                    Dim Neumenge As Double = x.MonatsMengen(0) + ZuAbMenge - ausMenge
                    ' Worked example: start 100, net movements by February +50 and applications by
                    ' February 130 give 20 for February. Results of 0.01 or less are not stored,
                    ' so the slot stays 0 and prints empty.
                    If Neumenge > 0.01 Then x.MonatsMengen(Monat) = Neumenge
                Next
            Next
            '1 Bestaende 

            Dim liBestaende As New System.Windows.Data.ListCollectionView(Bestaende)
            ' The property path sorts by the item's name. Enumerating the view below yields that
            ' order, while Bestaende itself keeps its original order.
            liBestaende.SortDescriptions.Add(New ComponentModel.SortDescription("Mittel.Name", ComponentModel.ListSortDirection.Ascending))

            '5 ENDE
            xZeile = 7
            ' Rows are numbered consecutively from 8. Only items with a filled slot get a row, so
            ' no blank rows appear between items.
            For Each x As BMBestand In liBestaende
                If x.HatBestand Then
                    xZeile += 1
                    xWS.Range("A" & xZeile) = x.Mittel.Name
                    Dim xPS As PsMittel = TryCast(x.Mittel, PsMittel)
                    If xPS IsNot Nothing Then
                        Dim Gefahren As String = ""

                        ' Hazard symbol names are joined by spaces, with a trailing space. Items
                        ' that are not PsMittel leave column C untouched.
                        For Each xG In xPS.GefahrenSymbole
                            Gefahren &= xG.Name & " "
                        Next
                        xWS.Range("C" & xZeile) = Gefahren

                    End If
                    ' Start stock goes to D/E. Months 1 to 12 go to the column pairs F/G through
                    ' AB/AC, matching the header dates written in row 6.
                    If x.MonatsMengen(0) > 0 Then WriteValue("D", "E", xZeile, x.MonatsMengen(0), x.Mittel.DosierEH)
                    For ixM As Integer = 1 To MaxMonat
                        Select Case ixM
                            Case 1
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("F", "G", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 2
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("H", "I", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 3
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("J", "K", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 4
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("L", "M", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 5
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("N", "O", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 6
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("P", "Q", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 7
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("R", "S", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 8
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("T", "U", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 9
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("V", "W", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 10
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("X", "Y", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 11
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("Z", "AA", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                            Case 12
                                If x.MonatsMengen(ixM) > 0 Then WriteValue("AB", "AC", xZeile, x.MonatsMengen(ixM), x.Mittel.DosierEH)
                        End Select
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Per-item accumulator. Slot 0 holds the start quantity and slots 1 to 12 the cumulative
        ''' stock at each month end.
        ''' </summary>
        Private Class BMBestand
            Property Mittel As BetriebsmittelElementMaster
            Public MonatsMengen(13) As Double

            ''' <summary>
            ''' Only positive values are ever stored, so the sum is positive exactly when at least
            ''' one slot was filled.
            ''' </summary>
            Public Function HatBestand() As Boolean
                Return MonatsMengen(0) + MonatsMengen(1) + MonatsMengen(2) + MonatsMengen(3) + MonatsMengen(4) + MonatsMengen(5) + MonatsMengen(6) + MonatsMengen(7) + MonatsMengen(8) + MonatsMengen(9) + MonatsMengen(10) + MonatsMengen(11) + MonatsMengen(12) > 0
            End Function
        End Class
        ''' <summary>
        ''' One application from a collective booking: its date and the positive amount used.
        ''' </summary>
        Private Class Ausbringung
            Property Datum As Date
            Public Property Menge As Double
        End Class

        ''' <summary>
        ''' Writes the rounded value and the unit's name side by side. It uses three decimals by
        ''' default and one when the unit factor is below 1. For example, 12.34567 becomes 12.346,
        ''' or 12.3 with a factor of 0.5.
        ''' </summary>
        Private Sub WriteValue(WertSpalte As String, EHSpalte As String, Zeile As Integer, value As Double, EH As Einheiten.Einheit)
            Dim xs As Integer = 3
            If EH.Faktor < 1 Then xs = 1
            WorkSheet.Range(WertSpalte & Zeile) = Math.Round(value, xs)
            WorkSheet.Range(EHSpalte & Zeile) = EH.Name
        End Sub
    End Class
End Namespace
