' Splits one field's plan year into up to three usage columns and works out the fertilizer and
' grazing nutrients applied to it. Fill Schlaege, DungDetails and Parent first, then call
' Bewerten. Bewerten places the field records into Nutzung1–3 by harvest year and sort order, and
' it sizes the star widths Breite1–3 from each record's first date. It then groups DungDetails per
' record into date-sorted views Liste1–3. Finally it adds N, P and K per booking to DInfo, split
' into planned, realised and grazing.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.SharedTypes
Imports Datenmodel.Stammdaten

Namespace Planung
Public Class VmJahresSchlag
	Inherits ViewModellMaster
	''' <summary>
	''' Pairs one field record with the entries booked on it while Bewerten groups them.
	''' </summary>
	Private Class SchlagKulturDung
		Public Property Dungliste As New List(Of VmDungDetailJahr)
		Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
	End Class
	Public Property Schlaege As New ObservableCollection(Of Schlaege.Schlag)
	Public Parent As PlanungOrganischJahr
	''' <summary>
	''' Sorted by NutzNummer, then Erntejahr, so index 0 is the earliest usage.
	''' </summary>
	Public Property SchlagView As New ListCollectionView(Schlaege)
	Public ReadOnly Property RefSchlag As Schlaege.Schlag
		Get
			Return If(SchlagView.Count = 0, Nothing, SchlagView(0))
		End Get
	End Property
	Public Property Nutzung1 As Schlaege.Schlag
	Public Property Nutzung2 As Schlaege.Schlag
	Public Property Nutzung3 As Schlaege.Schlag
	Public Property Breite1 As New GridLength(2, GridUnitType.Star)
	Public Property Breite2 As New GridLength(0)
	Public Property Breite3 As New GridLength(0)
	Public Property DungDetails As New ObservableCollection(Of VmDungDetailJahr)
	Public Property Liste1 As ListCollectionView
	Public Property Liste2 As ListCollectionView
	Public Property Liste3 As ListCollectionView
	Public Sub New()
		SchlagView.SortDescriptions.Add(New ComponentModel.SortDescription("NutzNummer", ComponentModel.ListSortDirection.Ascending))
		SchlagView.SortDescriptions.Add(New ComponentModel.SortDescription("Erntejahr", ComponentModel.ListSortDirection.Ascending))
	End Sub

	''' <summary>
	''' Every DungDetails entry's Schlag must be in Schlaege, or the dictionary lookup further down
	''' throws.
	''' </summary>
	Public Sub Bewerten()
		Dim Auswertung As New Dictionary(Of Schlaege.Schlag, SchlagKulturDung)
		For Each sch In Schlaege
			If Not Auswertung.ContainsKey(sch) Then
				Auswertung.Add(sch, New SchlagKulturDung() With {.Schlag = sch})
			End If
		Next
		Dim dat1, dat2, dat3, dat4 As Integer
		' Single field: if it belongs to another year and its first date is day 91, columns become
		' 91* and 274*. In the current year, Breite1 keeps 2* and the other widths stay 0.
		If Auswertung.Count = 1 Then
			If Not Schlaege(0).Erntejahr = DModell.AktuellesJahr Then
				Nutzung3 = Schlaege(0)
				dat1 = Schlaege(0).GetErstesDatum.Value.DayOfYear
				Breite1 = New GridLength(dat1, GridUnitType.Star)
				Breite3 = New GridLength(365 - dat1, GridUnitType.Star)
			Else
				Nutzung1 = Schlaege(0)
			End If

		ElseIf Auswertung.Count = 2 Then
			Nutzung1 = SchlagView(0)
			dat1 = CType(SchlagView(1), Schlaege.Schlag).GetErstesDatum().Value.DayOfYear
			Breite1 = New GridLength(dat1, GridUnitType.Star)
			If SchlagView(1).Erntejahr = DModell.AktuellesJahr Then
				Nutzung2 = SchlagView(1)
				Breite2 = New GridLength(365 - dat1, GridUnitType.Star)
			Else
				Nutzung3 = SchlagView(1)
				Breite3 = New GridLength(365 - dat1, GridUnitType.Star)
			End If
		Else
			Nutzung1 = SchlagView(0)
			If SchlagView(1).Erntejahr < SchlagView(2).Erntejahr Then
				Nutzung2 = SchlagView(1)
				dat1 = CType(SchlagView(1), Schlaege.Schlag).GetErstesDatum().Value.DayOfYear
				Nutzung3 = SchlagView(2)
				dat2 = CType(SchlagView(2), Schlaege.Schlag).GetErstesDatum().Value.DayOfYear
			Else
				Nutzung2 = SchlagView(2)
				dat1 = CType(SchlagView(2), Schlaege.Schlag).GetErstesDatum().Value.DayOfYear
				Nutzung3 = SchlagView(1)
				dat2 = CType(SchlagView(1), Schlaege.Schlag).GetErstesDatum().Value.DayOfYear
			End If
			Breite1 = New GridLength(dat1, GridUnitType.Star)
			Breite2 = New GridLength(dat2 - dat1, GridUnitType.Star)
			Breite3 = New GridLength(365 - dat2, GridUnitType.Star)
		End If
		'zuorden
		For Each dg In DungDetails
			dg.Farbe = dg.Schlag.Hauptkultur.Hintergrund
			Auswertung(dg.Schlag).Dungliste.Add(dg)
		Next
		' A group whose record is none of Nutzung1–3 gets no list.
		For Each sk In Auswertung.Values
			If Nutzung1 Is sk.Schlag Then
				Liste1 = New ListCollectionView(sk.Dungliste)
				Liste1.SortDescriptions.Add(New ComponentModel.SortDescription("Zuordnung.Datum", ComponentModel.ListSortDirection.Ascending))
			ElseIf Nutzung2 Is sk.Schlag Then
				Liste2 = New ListCollectionView(sk.Dungliste)
				Liste2.SortDescriptions.Add(New ComponentModel.SortDescription("Zuordnung.Datum", ComponentModel.ListSortDirection.Ascending))
			ElseIf Nutzung3 Is sk.Schlag Then
				Liste3 = New ListCollectionView(sk.Dungliste)
				Liste3.SortDescriptions.Add(New ComponentModel.SortDescription("Zuordnung.Datum", ComponentModel.ListSortDirection.Ascending))
			End If
		Next
		For Each dd In DungDetails
			If TypeOf dd.Mittel Is Datenmodel.Betriebsmittel.WirtschaftsDuenger Then
				Dim wd As Datenmodel.Betriebsmittel.WirtschaftsDuenger = CType(dd.Mittel, Datenmodel.Betriebsmittel.WirtschaftsDuenger)
				If dd.Zuordnung.Sammelbuchung.Status = BuchungsStatus.Planung Then
					' Amounts are scaled by treated area over field area, e.g. 20 × 4 × 2 ha / 4
					' ha adds 40.
					DInfo.PlanN += dd.Menge * wd.NGehalt * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
					DInfo.PlanP += dd.Menge * wd.PGehalt * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
					DInfo.PlanK += dd.Menge * wd.KGehalt * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
				Else
					DInfo.RealN += dd.Menge * wd.NGehalt * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
					DInfo.RealP += dd.Menge * wd.PGehalt * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
					DInfo.RealK += dd.Menge * wd.KGehalt * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
				End If
			ElseIf TypeOf dd.Mittel Is Datenmodel.Betriebsmittel.MineralDuenger Then
				Dim md As Datenmodel.Betriebsmittel.MineralDuenger = CType(dd.Mittel, Datenmodel.Betriebsmittel.MineralDuenger)
				If dd.Zuordnung.Sammelbuchung.Status = BuchungsStatus.Planung Then
					' Mineral content is divided by 100, as a percentage, e.g. 300 × 27 / 100 = 81
					' before area scaling.
					DInfo.PlanN += dd.Menge * md.NGehalt / 100 * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
					DInfo.PlanP += dd.Menge * md.PGehalt / 100 * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
					DInfo.PlanK += dd.Menge * md.KGehalt / 100 * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
				Else
					DInfo.RealN += dd.Menge * md.NGehalt / 100 * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
					DInfo.RealP += dd.Menge * md.PGehalt / 100 * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
					DInfo.RealK += dd.Menge * md.KGehalt / 100 * dd.Zuordnung.Einsatzflaeche / dd.Zuordnung.Schlag.Flaeche
				End If
			Else
				' Any other entry counts as grazing only when its first detail is a WeideDetail.
				' Its animal-hours (days × hours × animals) go to Parent.WDRechner keyed by
				' BwCode.
				Dim wd As WeideDetail = If(dd.Zuordnung.Sammelbuchung.Details.Count > 0, TryCast(dd.Zuordnung.Sammelbuchung.Details(0), WeideDetail), Nothing)
				If Not wd Is Nothing Then
					Dim grund As New Dictionary(Of String, Double) From {{wd.Tierart.BwCode, wd.Tage * wd.Stunden * wd.Tierzahl}}
					Dim res As WDünger = Parent.WDRechner.WeideDungRechnen(grund)
					DInfo.WeideN += res.NPflanzlich
					DInfo.WeideP += res.P
					DInfo.WeideK += res.K
				End If
			End If
		Next
	End Sub
	''' <summary>
	''' Bewerten adds into these totals without clearing them, so they include every call made on
	''' this instance.
	''' </summary>
	Public Property DInfo As New DungJahr.DungInfo
End Class
End Namespace
