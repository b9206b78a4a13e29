' Two worksheet exports draw on the same plots: those of the current year and farm that are shown,
' permanent crops in culture category "O", and that have a Satz list. The worksheet is passed as a
' late-bound Object. ObstSortiment adds up Satz area per MutantSorte and lists the totals.
' ObstSortenPS goes through the plots in SchlagNr order and collects plant protection bookings per
' Satz, optionally limited to a date range. It then writes product quantities and copper totals
' per Satz, per plot and overall. It clears the shared Sorten field for each plot before AddMittel
' fills it.
Imports Datenmodel
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.Betriebsmittel

Namespace ExportExcel

	Friend Class ObstSortiment
		Inherits ViewModelMaster

		Sub New(xWS As Object)


			Dim statstischSchläge = From S As Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
															Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso
																		S.Anzeigen AndAlso S.Hauptkultur.Dauerkultur _
																		AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso S.SatzListe IsNot Nothing Select S

			' Keyed by MutantSorte, so Sätze with the same name on different plots are merged:
			' Sätze of 0.5 ha and 0.3 ha with one name give a single row of 0.8.
			Dim Liste As Dictionary(Of String, SortenFläche) = New Dictionary(Of String, SortenFläche)

			For Each S In statstischSchläge.ToList
				For Each s1 As Satz In S.SatzListe
					Dim SorteE As SortenFläche

					If Liste.ContainsKey(s1.MutantSorte) Then
						SorteE = Liste(s1.MutantSorte)
					Else
						SorteE = New SortenFläche With {.Name = s1.MutantSorte}
						Liste.Add(SorteE.Name, SorteE)
					End If
					SorteE.Fläche += s1.Flaeche
				Next
			Next

			' z is raised before each write, so row 1 stays free and the first variety goes into
			' row 2.
			Dim z = 1
			For Each so In Liste.Values
				z += 1
				xWS.Range("B" & z) = so.Name
				xWS.Range("C" & z) = so.Fläche
			Next

		End Sub
		Public Class SortenFläche
			Public Property Fläche As Double
			Public Property Name As String
		End Class
	End Class



	Friend Class ObstSortenPS
		Inherits ViewModelMaster

		''' <summary>
		''' Maps each Satz of the plot being processed to its accumulated products, and is refilled
		''' for every plot.
		''' </summary>
		Private Sorten As Dictionary(Of Datenmodel.GrundDaten.Saetze.Satz, SortenMittel) = New Dictionary(Of Datenmodel.GrundDaten.Saetze.Satz, SortenMittel)

		Sub New(xWS As Object, Von As Date?, Bis As Date?)


			Dim statstischSchläge = From S As Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
															Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.Betrieb Is DModell.AktuellerBetrieb AndAlso
																		S.Anzeigen AndAlso S.Hauptkultur.Dauerkultur _
																		AndAlso S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "O" AndAlso S.SatzListe IsNot Nothing Select S

			Dim SchlagView As System.Windows.Data.ListCollectionView
			SchlagView = New Windows.Data.ListCollectionView(statstischSchläge.ToList)
			' Sorting goes by the property name "SchlagNr" as a string.
			SchlagView.SortDescriptions.Add(New ComponentModel.SortDescription("SchlagNr", ComponentModel.ListSortDirection.Ascending))

			xWS.range("B4").Value = "Erntejahr " & DModell.AktuellesJahr
			' Bis is read whenever Von has a value, so both are expected together.
			If Von.HasValue Then xWS.range("D4").Value = Von.Value.Date & " bis " & Bis.Value.Date

			' Because z is raised before each write, the first plot row is row 8.
			Dim z = 7
			Dim TotalsummeReinkupfer As Double
			For Each s As Datenmodel.GrundDaten.Schlaege.Schlag In SchlagView
				Dim SummeReinkupferSchlag As Double = 0
				Sorten.Clear()
				For Each s1 As Satz In s.SatzListe
					Sorten.Add(s1, New SortenMittel)
				Next

				For Each B As Datenmodel.Buchen.BuchungsZuordnung In s.BuchungsZuordnungen.Values
					' A booking counts when it and its Sammelbuchung are shown and the
					' Sammelbuchung's FirstDate lies within Von..Bis, ends included, or always
					' when Von is empty.
					If B.Anzeigen AndAlso B.Sammelbuchung.Anzeigen AndAlso (Not Von.HasValue OrElse
								(B.Sammelbuchung.FirstDate.Date >= Von.Value.Date AndAlso B.Sammelbuchung.FirstDate.Date <= Bis.Value.Date)) Then

						For Each D As Datenmodel.Buchen.BuchungsDetailElementMaster In B.Sammelbuchung.Details
							If D.Anzeigen Then
								Dim Ps As PsMittel = TryCast(D.Mittel, PsMittel)
								If Ps IsNot Nothing Then
									' A booking without a Satz is spread over every Satz of the
									' plot, each using its own area. Otherwise only the booked
									' Satz is used, with the booking's Einsatzflaeche.
									If B.Satz Is Nothing Then
										For Each S1 As Datenmodel.GrundDaten.Saetze.Satz In s.SatzListe
											AddMittel(S1, D, B.Faktor, S1.Flaeche)
										Next
									Else
										AddMittel(B.Satz, D, B.Faktor, B.Einsatzflaeche)
									End If
								End If
							End If
						Next
					End If
				Next
				z += 1
				xWS.range("A" & z).Value = s.SchlagNr
				xWS.range("B" & z).Value = s.Name

				For Each M In Sorten
					Dim SummeReinkupfer As Double = 0
					z += 1
					xWS.range("B" & z).Value = M.Key.Name
					xWS.range("D" & z).Value = (M.Key.Kultur.Name)
					xWS.range("G" & z).Value = M.Key.Flaeche
					xWS.range("H" & z).Value = "ha"
					' One row per product used on this Satz.
					For Each MM As MittelMenge In (From mi In M.Value.MittelListe.Values)
						z += 1
						xWS.range("C" & z).Value = (MM.PSMittel.Name)
						xWS.range("E" & z).Value = Math.Round(MM.Menge, 3)
						xWS.range("F" & z).Value = (MM.PSMittel.DosierEH.Name)

						If MM.PSMittel.CuGehalt > 0 Then

							' Copper content times quantity divided by 1000 gives the kg figure:
							' CuGehalt 500 with Menge 4 gives 2 kg.
							SummeReinkupfer += ((MM.PSMittel.CuGehalt * MM.Menge) / 1000)
							xWS.range("G" & z).Value = Math.Round(((MM.PSMittel.CuGehalt * MM.Menge) / 1000), 3)
							xWS.range("H" & z).Value = "kg"
						End If
					Next
					If SummeReinkupfer > 0 Then
						z += 1
						xWS.range("C" & z).Value = "Reinkupfereintrag / Sorte"
						xWS.range("E" & z).Value = String.Format("({0:0.00}) ha", M.Key.Flaeche)
						' The rate per hectare divides by the Satz area: 3 kg on 1.5 ha gives 2
						' kg/ha.
						xWS.range("F" & z).Value = Math.Round(SummeReinkupfer / M.Key.Flaeche, 3)
						xWS.range("G" & z).Value = "kg/ha"
						xWS.range("H" & z).Value = Math.Round(SummeReinkupfer, 3)
						xWS.range("I" & z).Value = "kg"
					End If
					SummeReinkupferSchlag += SummeReinkupfer
				Next
				If SummeReinkupferSchlag > 0 Then
					z += 1
					xWS.range("B" & z).Value = "Reinkupfereintrag am Schlag"
					xWS.range("E" & z).Value = String.Format("({0:0.00}) ha", s.Flaeche)
					xWS.range("F" & z).Value = Math.Round(SummeReinkupferSchlag / s.Flaeche, 3)
					xWS.range("G" & z).Value = "kg/ha"
					xWS.range("H" & z).Value = Math.Round(SummeReinkupferSchlag, 3)
					xWS.range("I" & z).Value = "kg"
				End If

				' Leaves an empty row between plots.
				z += 1
				TotalsummeReinkupfer += SummeReinkupferSchlag
			Next
			' The grand total row appears only when some copper was recorded.
			If TotalsummeReinkupfer > 0 Then
				z += 1
				xWS.range("B" & z).Value = "Reinkupfereintrag "
				xWS.range("H" & z).Value = Math.Round(TotalsummeReinkupfer, 3)
				xWS.range("I" & z).Value = "kg"
			End If
		End Sub

		''' <summary>
		''' Adds dosage times area to the product's running quantity for this Satz, creating the
		''' entry on first use. A dosage of 2 on 0.5 ha adds 1. The Satz must already be a key in
		''' Sorten.
		''' </summary>
		Private Sub AddMittel(Sorte As Satz, Det As Buchen.BuchungsDetailElementMaster, Faktor As Double, EFläche As Double)
			Dim M As MittelMenge

			If Not Sorten(Sorte).MittelListe.ContainsKey(Det.Mittel) Then
				M = New MittelMenge With {.PSMittel = Det.Mittel}
				Sorten(Sorte).MittelListe.Add(M.PSMittel, M)
			Else
				M = Sorten(Sorte).MittelListe(Det.Mittel)
			End If

			M.Menge += Det.Menge * EFläche

		End Sub

		Public Class SortenMittel
			Public Property MittelListe As Dictionary(Of PsMittel, MittelMenge) = New Dictionary(Of PsMittel, MittelMenge)
		End Class
		Public Class MittelMenge
			Public Property PSMittel As PsMittel
			Public Property Menge As Double
		End Class
	End Class
End Namespace
