' Fills Excel worksheets, passed in late-bound as Object, with crop data from the shared DModell.
' Each of the three classes does all its work in its constructor: it writes header cells, then
' walks a filtered and sorted set of fields or bookings and writes rows addressed as column letter
' plus a running row counter. Anbauplanung writes four years of crop groups per field and derives
' a rotation level and humus-effect shares. AnbauUmfang lists the fields of the given farms
' grouped by main crop, with area subtotals. Aussaat lists sowing bookings with seed and amount
' per field, so the sheet layout must match these fixed cells and start rows.
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.GrundDaten.Kulturen

Namespace ExportExcel
	Class Anbauplanung
		Inherits ViewModelMaster
		''' <summary>
		''' Every item of Schlagview must be a Schlag, and the sheet must define the named ranges
		''' written below; Jahr1 to Jahr4 run from the current year back three years.
		''' </summary>
		Public Sub New(ByVal xWS As Object, Schlagview As Object) ' a ListCollectionView of the fields

			xWS.range("Name").Value = DModell.AktuellerBetrieb.Name
			xWS.range("UNummer").Value = DModell.AktuellerBetrieb.BetriebsNummer
			xWS.range("Jahr1").Value = DModell.AktuellesJahr
			xWS.range("Jahr2").Value = DModell.AktuellesJahr - 1
			xWS.range("Jahr3").Value = DModell.AktuellesJahr - 2
			xWS.range("Jahr4").Value = DModell.AktuellesJahr - 3
			xWS.range("L7").Value = DModell.AktuellesJahr + 1

			' The counter is raised before each write, so the first field lands in row 8.
			Dim Zeile = 7
			For Each s As Datenmodel.GrundDaten.Schlaege.Schlag In Schlagview
				' Other fields get no row at all.
				If s.NutzNummer = 0 AndAlso Not s.Hauptkultur.Dauerkultur Then
					Zeile += 1
					xWS.range("A" & Zeile).Value = $"{s.SchlagNr} {s.Name} ({s.Flaeche:0.00} ha)"
					xWS.range("F" & Zeile).Value = s.Hauptkultur.Kulturgruppe.Name
					xWS.range("E" & Zeile).Value = s.Vorkultur.Kulturgruppe.Name
					xWS.range("D" & Zeile).Value = s.VorVorkultur.Kulturgruppe.Name
					' Uses the direct Vorschlag if its NutzNummer is 0, otherwise that one's own
					' Vorschlag; the chain is followed at most two steps.
					Dim vorschlag As Datenmodel.GrundDaten.Schlaege.Schlag = Nothing
					If s.Vorschlag IsNot Nothing Then
						If s.Vorschlag.NutzNummer = 0 Then
							vorschlag = s.Vorschlag
						Else
							If s.Vorschlag.Vorschlag IsNot Nothing Then
								vorschlag = s.Vorschlag.Vorschlag
							End If
						End If
					End If
					' Without a usable vorschlag, or when its VorVorkultur has AltId 219, columns
					' C and G to J stay empty for this row.
					If (vorschlag IsNot Nothing) AndAlso (Not vorschlag.VorVorkultur.AltId = 219) Then
						xWS.range("C" & Zeile).Value = vorschlag.VorVorkultur.Kulturgruppe.Name

						' Index 0 is unused; slots 1 to 4 hold the crop groups from the current
						' year backwards, compared by reference below.
						Dim kulturen(4) As Datenmodel.GrundDaten.KulturGruppen.KulturGruppe
						kulturen(1) = s.Hauptkultur.Kulturgruppe
						kulturen(2) = s.Vorkultur.Kulturgruppe
						kulturen(3) = s.VorVorkultur.Kulturgruppe
						kulturen(4) = vorschlag.VorVorkultur.Kulturgruppe

						' Each of slots 1 to 3 adds one when its group does not recur in a later
						' slot, so stufe equals the number of distinct groups, e.g. A, B, A, C
						' gives 3.
						Dim stufe = 1
						If kulturen(1) IsNot kulturen(2) AndAlso kulturen(1) IsNot kulturen(3) AndAlso kulturen(1) IsNot kulturen(4) Then stufe += 1
						If kulturen(2) IsNot kulturen(3) AndAlso kulturen(2) IsNot kulturen(4) Then stufe += 1
						If kulturen(3) IsNot kulturen(4) Then stufe += 1

						' Each year weighs 25, so the three shares add up to 100; e.g. two
						' positive, one negative, one neutral gives H=50, I=25, J=25, and a zero
						' count leaves its cell blank.
						Dim Plus = 0
						Dim minus = 0
						Dim neutral = 0
						For i = 1 To 4
							If kulturen(i).Humuswirkung = KulturGruppe.Humuswirkungen.Negativ Then
								minus += 1
							ElseIf kulturen(i).Humuswirkung = KulturGruppe.Humuswirkungen.Positiv Then
								Plus += 1
							Else
								neutral += 1
							End If
						Next
						xWS.range("G" & Zeile).Value = stufe
						If Plus > 0 Then xWS.range("H" & Zeile).Value = 25 * Plus
						If minus > 0 Then xWS.range("I" & Zeile).Value = 25 * minus
						If neutral > 0 Then xWS.range("J" & Zeile).Value = 25 * neutral
					End If
				End If
			Next
		End Sub
	End Class
	Class AnbauUmfang
		Inherits ViewModelMaster
		Public Sub New(ByVal xWS As Object, Betriebe As List(Of Datenmodel.GrundDaten.Betriebe.Betrieb))
			' Only shown fields of the current harvest year that belong to one of the given farms.
			Dim schlagquelle As IEnumerable(Of Datenmodel.GrundDaten.Schlaege.Schlag) = From S As Datenmodel.GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
																			 Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Anzeigen AndAlso Betriebe.Contains(S.Betrieb)
			Dim Schlagview As New ListCollectionView(schlagquelle.ToList)
			' Sorting by crop name keeps fields of the same crop adjacent, which the group break
			' below relies on.
			Schlagview.SortDescriptions.Add(New SortDescription("Hauptkultur.Name", ListSortDirection.Ascending))
			Schlagview.SortDescriptions.Add(New SortDescription("SchlagNr", ListSortDirection.Ascending))
			Dim text As String = ""
			For Each b As Datenmodel.GrundDaten.Betriebe.Betrieb In Betriebe
				text &= b.Name & " "
			Next
			xWS.range("D2").Value = text
			' For the first field the group break skips row 5, so it lands in row 6.
			Dim zeile = 4
			Dim kultur As Kultur = Nothing
			Dim kulturFlaeche As Double
			For Each S As Datenmodel.GrundDaten.Schlaege.Schlag In Schlagview
				' On each change of main crop one row is skipped; from the second group on, that
				' row gets the previous group's total area in G.
				If kultur IsNot S.Hauptkultur Then
					zeile += 1
					If kultur IsNot Nothing Then
						xWS.range("G" & zeile).Value = kulturFlaeche
					End If
					kulturFlaeche = 0
					kultur = S.Hauptkultur
				End If
				zeile += 1
				xWS.range("A" & zeile).Value = S.SchlagNr
				xWS.range("B" & zeile).Value = S.Name
				xWS.range("E" & zeile).Value = S.Flaeche
				xWS.range("F" & zeile).Value = S.Hauptkultur.Name
				kulturFlaeche += S.Flaeche
			Next
			' The last group's total goes on the row after its last field; with no fields, G5 gets
			' 0.
			zeile += 1
			xWS.range("G" & zeile).Value = kulturFlaeche
		End Sub

	End Class

	Class Aussaat
		Inherits ViewModelMaster
		Public Sub New(ByVal xWS)

			Dim schlagquelle As IEnumerable(Of Datenmodel.GrundDaten.Schlaege.Schlag) = From S As Datenmodel.GrundDaten.Schlaege.Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
																			 Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Anzeigen

			' Collects each Bestellung booking once, however many shown fields refer to it.
			Dim Sammelbuchungen As New List(Of Sammelbuchung)
			For Each S As Datenmodel.GrundDaten.Schlaege.Schlag In schlagquelle
				For Each b As BuchungsZuordnung In S.BuchungsZuordnungen.Values
					If b.Anzeigen AndAlso b.Sammelbuchung.Bereich = BuchungsBereich.Bestellung Then
						If Not Sammelbuchungen.Contains(b.Sammelbuchung) Then Sammelbuchungen.Add(b.Sammelbuchung)
					End If
				Next
			Next
			Dim Sammelbuchungview As New ListCollectionView(Sammelbuchungen)
			Sammelbuchungview.SortDescriptions.Add(New SortDescription("FirstDate", ListSortDirection.Ascending))
			xWS.range("B2").Value = "Aussaat-Übersicht"
			Dim Zeile = 5
			xWS.range("B" & Zeile).Value = "Nr."
			xWS.range("D" & Zeile).Value = "Schlag"
			xWS.range("E" & Zeile).Value = "Fläche"
			xWS.range("G" & Zeile).Value = "Datum"
			xWS.range("H" & Zeile).Value = "Sorte"
			xWS.range("J" & Zeile).Value = "Kultur"
			xWS.range("L" & Zeile).Value = "Vorkultur"
			' The counter is raised again before each field row, so row 6 stays empty and data
			' starts in row 7.
			Zeile += 1
			For Each SB As Sammelbuchung In Sammelbuchungview
				Dim hauptkulturFläche As Double
				Dim row As Integer
				For Each bz As BuchungsZuordnung In SB.Zuordnungen
					' A booking can also link fields of other farms, years or hidden fields, so
					' these are skipped here.
					If Not (bz.Anzeigen AndAlso bz.Schlag.Anzeigen AndAlso bz.Schlag.Erntejahr = DModell.AktuellesJahr AndAlso bz.Schlag.Betrieb Is DModell.AktuellerBetrieb) Then Continue For
					' The first seed detail shares the field's row; each further one moves down a
					' row.
					row = 0
					Zeile += 1
					xWS.range("B" & Zeile).Value = bz.Schlag.SchlagNr
					If bz.Schlag.NutzNummer > 1 Then xWS.range("C" & Zeile).Value = bz.Schlag.NutzNummer
					xWS.range("D" & Zeile).Value = bz.Schlag.Name
					xWS.range("E" & Zeile).Value = bz.Schlag.Flaeche
					xWS.range("G" & Zeile).Value = bz.Datum.Date
					' With a Satz, its crop and area are used; otherwise the field's main crop and
					' full area, and F stays empty.
					If bz.Satz IsNot Nothing Then
						xWS.range("J" & Zeile).Value = bz.Satz.Kultur.Name
						xWS.range("F" & Zeile).Value = bz.Satz.Flaeche
						hauptkulturFläche = bz.Satz.Flaeche
					Else
						xWS.range("J" & Zeile).Value = bz.Schlag.Hauptkultur.Name
						hauptkulturFläche = bz.Schlag.Flaeche
					End If
					xWS.range("L" & Zeile).Value = bz.Schlag.Vorkultur.Name
					For Each d As BuchungsDetailElementMaster In SB.Details
						If TypeOf d Is BeDetail Then
							Dim de As BeDetail = d
							If row > 0 Then Zeile += 1
							xWS.range("H" & Zeile).Value = de.Mittel.Name
							Dim mt As String = ""
							' A set total amount is shown with its unit, otherwise the per-hectare
							' rate with "/ha".
							If de.GesamtMenge IsNot Nothing Then
								mt = de.GesamtMenge & " " & de.Mittel.DosierEH.Name
							Else
								mt = de.Menge & " " & de.Mittel.DosierEH.Name & "/ha"
							End If
							' F is overwritten only with a smaller used area, e.g. a 5 ha Satz
							' with 3 ha used shows 3.
							If bz.Einsatzflaeche < hauptkulturFläche Then xWS.range("F" & Zeile).Value = bz.Einsatzflaeche
							xWS.range("I" & Zeile).Value = mt
							row += 1
						End If
					Next
				Next
			Next


		End Sub
	End Class
End Namespace
