' Fills an Excel worksheet, passed late-bound as Object, with a planting overview of the current
' farm for the current year. The constructor writes the contact header. It then walks the farm's
' fields of crop category "G" in ascending SchlagNr order, writing one row per field, or one row
' per Satz when the field has a SatzListe. ErnteBeginn and SortenListe both search the booking
' assignments for the same field and Satz: the first finds a harvest date, the second lists
' ordered items for column E.
Imports System.ComponentModel
Imports System.Windows.Data

Namespace ExportExcel
Friend Class GemueseSatz : Inherits ViewModelMaster

	''' <summary>
	''' One ordered item for a row; jeHa starts True and is cleared only when the count comes from
	''' GesamtMenge.
	''' </summary>
	Private Class SortenDaten

		Public Property Name As String
		Public Property Anzahl As Integer
		Public Property jeHa As Boolean = True
		Public Property Fläche As Double

	End Class

	Public Sub New(xWS As Object)

		xWS.range("B2").Value = DModell.AktuellerBetrieb.Kontakt.Vorname & " " & DModell.AktuellerBetrieb.Kontakt.Name
		xWS.range("B3").Value = DModell.AktuellerBetrieb.Kontakt.Strasse
		xWS.range("B4").Value = DModell.AktuellerBetrieb.Kontakt.PLZ & " " & DModell.AktuellerBetrieb.Kontakt.Ort

		' Only the first displayed number whose assigned number has Id 1 is written; B5 stays
		' empty when none matches.
		Dim xBetriebsNummer = DModell.AktuellerBetrieb.Betriebsnummern.Values.Where(Function(N) N.Anzeigen AndAlso N.ZugeordneteNummer.Id = 1).FirstOrDefault
		If xBetriebsNummer IsNot Nothing Then xWS.range("B5").Value = xBetriebsNummer.Nummer

		xWS.range("D4").Value = "Saison " & DModell.AktuellesJahr

		Dim xListe = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G")

		Dim xSchlagListe = New ListCollectionView(xListe.ToList)
		xSchlagListe.SortDescriptions.Add(New SortDescription("SchlagNr", ListSortDirection.Ascending))

		' xZ holds the last written row and is raised before each new row, so data starts at row
		' 8.
		Dim xZ = 7
		For Each xSchlag As Datenmodel.GrundDaten.Schlaege.Schlag In xSchlagListe

			If xSchlag.SatzListe Is Nothing Then
				xZ = xZ + 1
				xWS.range("A" & xZ).Value = xSchlag.SchlagNr
				xWS.range("B" & xZ).Value = xSchlag.Name
				xWS.range("C" & xZ).Value = xSchlag.Flaeche

				xWS.range("D" & xZ).Value = xSchlag.Hauptkultur.Name
				xWS.range("J" & xZ).Value = ErnteBeginn(xSchlag, Nothing)

				' The first item shares the field's row; each later item advances xZ and fills
				' only column E, e.g. three items fill E8 to E10 and the next field starts at row
				' 11.
				Dim xHasSorte As Boolean = False
				For Each xSorte In SortenListe(xSchlag, Nothing)
					If xHasSorte Then
						xZ = xZ + 1
					End If
					xWS.range("E" & xZ).Value = xSorte.Name
					xHasSorte = True
				Next

			Else

				For Each xSatz In xSchlag.SatzListe

					xZ = xZ + 1

					xWS.range("A" & xZ).Value = xSchlag.SchlagNr
					xWS.range("B" & xZ).Value = xSchlag.Name
					xWS.range("C" & xZ).Value = xSchlag.Flaeche
					xWS.range("D" & xZ).Value = xSatz.Kultur.Name
					xWS.range("G" & xZ).Value = xSatz.Name

					xWs.range("H" & xZ).Value = xSatz.Flaeche
					xWS.range("I" & xZ).Value = xSatz.KW

					xWS.range("J" & xZ).Value = ErnteBeginn(xSchlag, xSatz)

					Dim xHasSorte As Boolean = False
					For Each xSorte In SortenListe(xSchlag, xSatz)
						If xHasSorte Then
							xZ = xZ + 1
						End If
						xWS.range("E" & xZ).Value = xSorte.Name
						' A zero count leaves column F blank.
						If xSorte.Anzahl > 0 Then
							xWS.range("F" & xZ).Value = xSorte.Anzahl
						End If
						xHasSorte = True
					Next

				Next

			End If

		Next

	End Sub

	Private Function ErnteBeginn(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz) As Date?
		' Matches Schlag and Satz by reference, so a Nothing Satz finds only assignments without a
		' Satz; returns the date part of the first match, or Nothing.
		Dim xZuordnung = DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values.Where(Function(E) E.Anzeigen AndAlso E.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Ernte AndAlso
																						  E.Schlag Is Schlag AndAlso E.Satz Is Satz).FirstOrDefault
		If xZuordnung Is Nothing Then
			Return Nothing
		Else
			Return xZuordnung.Datum.Date
		End If
	End Function

	Private Function SortenListe(Schlag As Datenmodel.GrundDaten.Schlaege.Schlag, Satz As Datenmodel.GrundDaten.Saetze.Satz) As List(Of SortenDaten)
		Dim xListe = New List(Of SortenDaten)
		' Sorting by Datum lists items in booking order.
		Dim xZuordnungsListe = DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values.Where(Function(E) E.Anzeigen AndAlso E.Sammelbuchung.Bereich = Datenmodel.Buchen.BuchungsBereich.Bestellung AndAlso
																												E.Schlag Is Schlag AndAlso E.Satz Is Satz).OrderBy(Function(E) E.Datum).ToList

		For Each xZuordnung In xZuordnungsListe

			For Each xDetail In xZuordnung.Sammelbuchung.Details
				Dim xBeDetail = TryCast(xDetail, Datenmodel.Buchen.BeDetail)
				If xBeDetail IsNot Nothing Then
					' Details that are not BeDetail, and intermediate-crop items, are skipped.
					If Not xBeDetail.IstZwischenfrucht Then
						Dim xSorte As New SortenDaten

						' Counts are taken only for dosing unit type 7; otherwise Anzahl stays 0
						' and nothing is written to F.
						If (xZuordnung.Satz IsNot Nothing AndAlso xZuordnung.Satz.Kultur.DosierEH.EHTyp = 7) OrElse xZuordnung.Schlag.Hauptkultur.DosierEH.EHTyp = 7 Then
							If xBeDetail.GesamtMenge IsNot Nothing Then
								xSorte.Anzahl = CInt(xBeDetail.GesamtMenge)
								xSorte.jeHa = False
							Else
								xSorte.Anzahl = CInt(xBeDetail.GrundMenge)
							End If

						End If

						xSorte.Name = xBeDetail.Mittel.Name
						xListe.Add(xSorte)
					End If
				End If
			Next
		Next

		Return xListe

	End Function
End Class

End Namespace
