' Presents the fields of the current farm for one harvest year as a day-by-day timeline, with
' filtering and sorting. JahreslisteErstellen picks the year from the fields' harvest years, and
' assigning AktuellesJahr drives the rest: Einrichten rebuilds the month and day strip, then
' SchlägeLaden wraps each matching field in a TimeLineSchlag and collects its cultures. The user
' can narrow the list by culture, and by variety when exactly one culture of category "O" is left.
' Sorting is done through SortDescriptions on TLSchlagView. Zoom and scroll changes are pushed to
' every entry's SatzListe item so the rows redraw in step with the date header.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Betriebsmittel.Sorten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Schlaege
Imports DatenVerwaltung.Betriebsdaten.BetriebeVW
Imports ImExport
Imports MapViewer

Public Class VmZeitStrahl
	Inherits ViewModelMaster
	Implements ISchlagFilter

	Dim ScoV As ScrollViewer

	''' <summary>
	''' Keeps the header's scroll viewer from the given control.
	''' </summary>
	Public Sub SetUControl(UC As ucZeitstrahl)
		ScoV = UC.scroVDatum
	End Sub

	Private WithEvents _SBuchungen As SchlagBuchungen

	Public Property SBuchungen As SchlagBuchungen
		Get
			Return _SBuchungen
		End Get
		Set(value As SchlagBuchungen)
			_SBuchungen = value
		End Set
	End Property

	''' <summary>
	''' SBuchungen must be set first because SchlägeLaden hands it to each TimeLineSchlag.
	''' Einrichten returns at once here because the year is still 0. JahreslisteErstellen then
	''' assigns AktuellesJahr, which builds the day strip and loads the fields.
	''' </summary>
	Public Sub New(SlgBuchungen As SchlagBuchungen)
		SBuchungen = SlgBuchungen
		Dim BFilter As New BetriebeFilter
		BetriebsView.Filter = AddressOf BFilter.Filter
		SFilter.Betrieb = DModell.AktuellerBetrieb
		Einrichten()
		JahreslisteErstellen()
	End Sub

#Region "Schlag Kopf"

	Public Property FilterText As String
		Get
			Return SBuchungen.FilterText
		End Get
		Set(value As String)
			SBuchungen.FilterText = value
		End Set
	End Property

	Public ReadOnly Property HatFiltertext
		Get
			Return SBuchungen.HatFiltertext
		End Get
	End Property

	Public ReadOnly Property SchlagKopf As SchlagHeader
		Get
			Return SBuchungen.SchlagKopf
		End Get
	End Property

	Public ReadOnly Property ExtendedSchlagFilter
		Get
			Return SBuchungen.ExtendedSchlagFilter
		End Get
	End Property
#End Region

#Region "Kulturband"

#Disable Warning BC42105
#Disable Warning BC42105 ' Function doesn't return a value on all code paths. Are you missing a "Return" keyword?
#Disable Warning BC42105 ' Function doesn't return a value on all code paths. Are you missing a "Return" keyword?
	Public Property AktuelleFilterKultur As FilterKultur
		Get
			Return SBuchungen.AktuelleFilterKultur
		End Get
		Set(value As FilterKultur)
			SBuchungen.AktuelleFilterKultur = value
		End Set
	End Property
#Enable Warning BC42105
#Enable Warning BC42105
#Enable Warning BC42105

	Dim _AktuelleFilterKultur As FilterKultur
	''' <summary>
	''' Only raises the change notice, so bindings re-read AktuelleFilterKultur from SBuchungen.
	''' </summary>
	Public Sub SetFilterKultur(value As FilterKultur)
		_AktuelleFilterKultur = value
		OnPropertyChanged("AktuelleFilterKultur")
	End Sub

#End Region

	Dim _ListWidth As Double
	''' <summary>
	''' Every row item gets the new width minus 25, so a list width of 400 gives rows 375 wide.
	''' </summary>
	Public Property ListWidth As Double
		Get
			Return _ListWidth
		End Get
		Set(value As Double)
			_ListWidth = value
			For Each tLi In TLSchlagListe
				For Each Sz In tLi.SatzListe
					Sz.ControlWidth = value - 25
				Next
			Next
		End Set
	End Property

	''' <summary>
	''' The width of one day at the current zoom, for example a field width of 10 at zoom 1.5 gives
	''' 15.
	''' </summary>
	Public ReadOnly Property TagBreite() As Double
		Get
			Return DayWidth * ZoomLevel
		End Get
	End Property

	Public ReadOnly Property DayWidth() As Double
		Get
			Return Datenmodel.Systemvaribalen.FeldBreite
		End Get
	End Property

	Public Property MonatsListe As New ObservableCollection(Of Monat)

	''' <summary>
	''' Builds 18 months: July to December of the previous year, then January to December of
	''' AktuellesJahr. It also points ZielDatum at today's day and month within that year.
	''' </summary>
	Public Sub Einrichten()
		If AktuellesJahr = 0 Then Return
		Try
			' The date is parsed from a "day.month.year" string. If that fails, for example on 29
			' February in a year that is not a leap year, today's date is used instead.
			ZielDatum = CDate($"{Now.Day}.{Now.Month}.{AktuellesJahr}")
		Catch ex As Exception
			ZielDatum = Now
		End Try

		MonatsListe.Clear()

		Dim aJahr As Integer = AktuellesJahr
		For J = aJahr - 1 To aJahr
			Dim mB = If(J = aJahr, 1, 7)
			For m = mB To 12
				Dim nMonat As New Monat With {.Nummer = m, .Jahr = J, .Parent = Me}
				For tT = 1 To Date.DaysInMonth(J, m)
					Dim dat As DateTime
					dat = CDate($"{tT}.{m}.{J}")
					nMonat.Tage.Add(New Monat.Tag(dat))
				Next
				MonatsListe.Add(nMonat)
			Next
		Next
		OnPropertyChanged("MonatsListe")
	End Sub

	Dim _ScrolPos As Double
	''' <summary>
	''' Only the stored offset changes here. Each row item is told to re-read it, and TagXPos is
	''' re-announced so the today line moves along with the rows.
	''' </summary>
	Public Property ScrolPos() As Double
		Get
			Return _ScrolPos
		End Get
		Set(value As Double)
			_ScrolPos = value
			OnPropertyChanged("ScrolPos")
			For Each tLi In TLSchlagListe
				For Each Sz In tLi.SatzListe
					Sz.OnScrollPosChanging()
				Next
			Next
			OnPropertyChanged("TagXPos")
		End Set
	End Property
	Dim _ScrollWidth As Double
	Public Property ScrollWidth() As Double
		Get
			' For a Double, Nothing compares equal to 0, so an unset or zero width falls back to
			' 1500.
			If _ScrollWidth = Nothing Then
				_ScrollWidth = 1500
			End If
			Return _ScrollWidth
		End Get
		Set(value As Double)
			' NaN widths are dropped. A real width re-centres the view on ZielDatum, because the
			' centring offset depends on how many days fit.
			If Double.IsNaN(value) Then Exit Property
			_ScrollWidth = value
			TagesPosition(ZielDatum.Value)
			OnPropertyChanged("ScrollWidth")
			OnPropertyChanged("TagXPos")
		End Set
	End Property

	Dim _ZielDatum As Date?
	''' <summary>
	''' While no target date is set, the current time serves as the target.
	''' </summary>
	Public Property ZielDatum As Date?
		Get
			If _ZielDatum.HasValue Then
				Return _ZielDatum
			Else
				Return Now
			End If

		End Get
		Set(value As Date?)
			_ZielDatum = value
			OnPropertyChanged("ZielDatum")
			If _ZielDatum.HasValue Then
				TagesPosition(_ZielDatum.Value)
			End If
		End Set
	End Property

	''' <summary>
	''' Gives the on-screen x position of the today line relative to the scroll offset. As a side
	''' effect, it sets ShowTagesLinie so the line is hidden when it lies left of the visible area.
	''' </summary>
	Public ReadOnly Property TagXPos As Double
		Get
			Dim Breite = ScrollWidth
			Dim TAgevonAnfang As Integer
			' In a year before AktuellesJahr, today's day number is shifted back by that year's
			' length. Example: with DayWidth 10, scroll 0 and zoom 1, 1 February of the current
			' year gives 32 + 182 = 214, then (214 + 1) × 10 = 2150.
			If Now.Year < AktuellesJahr Then
				TAgevonAnfang = Now.DayOfYear + 182 - If(Date.IsLeapYear(Now.Year), 366, 365)
			Else
				TAgevonAnfang = Now.DayOfYear + 182
			End If
			Dim TagpositionGesamt As Double = (TAgevonAnfang + 1) * DayWidth
			Dim LinienPos As Double = (TagpositionGesamt - ScrolPos) * ZoomLevel
			ShowTagesLinie = LinienPos >= 0
			OnPropertyChanged("ShowTagesLinie")
			Return LinienPos
		End Get
	End Property
	Public Property ShowTagesLinie As Boolean
	''' <summary>
	''' Scrolls so that Datum sits 70% of the way across the visible width. The day number is
	''' counted the same way as in TagXPos. If an exception occurs, ScrolPos keeps its old value.
	''' </summary>
	Private Sub TagesPosition(Datum As DateTime)
		Try
			Dim TagesDifferenz As Integer
			If Datum.Year < AktuellesJahr Then
				TagesDifferenz = Datum.DayOfYear + 182 - If(Date.IsLeapYear(Datum.Year), 366, 365)
			Else
				TagesDifferenz = Datum.DayOfYear + 182
			End If
			If ScrollWidth = Double.NaN Then Return
			If ScrollWidth <> Double.NaN Then
				' Example: ScrollWidth 1500 and DayWidth 10 give 150 days, of which 105 lie left
				' of the target. Day 214 therefore gives ScrolPos (214 − 105) × 10 = 1090.
				Dim TagIgScroll As Integer = (ScrollWidth / DayWidth) * 0.7
				ScrolPos = (TagesDifferenz - TagIgScroll) * DayWidth
			End If
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Each call creates a new timeline control bound to this instance.
	''' </summary>
	Public Function GetControl(SlgBuchungen As SchlagBuchungen) As UserControl
		Dim ZeitstrahlControl = New ucZeitstrahl
		ZeitstrahlControl.DataContext = Me
		Return ZeitstrahlControl
	End Function

	Public Sub OnFilterChanged() Implements ISchlagFilter.OnFilterChanged
	End Sub

	Public Sub OnFilterAktivChanged() Implements ISchlagFilter.OnFilterAktivChanged
	End Sub

	''' <summary>
	''' The zoom is kept in the shared settings, so it carries over to later sessions. Every change
	''' saves the settings and tells each row item and the derived zoom properties to update.
	''' </summary>
	Public Property ZoomLevel() As Double
		Get
			Return DModell.AktuelleSettings.TimeLineZoom
		End Get
		Set(value As Double)
			DModell.AktuelleSettings.TimeLineZoom = value
			DModell.AktuelleSettings.Speichern(True, True, Nothing)
			OnPropertyChanged("ZoomLevel")
			For Each tLi In TLSchlagListe
				For Each Sz In tLi.SatzListe
					Sz.OnZoomLevelChanging()
				Next
			Next
			OnPropertyChanged("DetailZoom")
			OnPropertyChanged("DetailZahlZoom")
			OnPropertyChanged("TagBreite")
		End Set
	End Property

	Public ReadOnly Property DetailZoom As Double
		Get
			' Counter-scale for detail content. A zoom of 0.5 gives 2, so that content keeps its
			' size. A zoom of 0 yields infinity.
			Return (1 / ZoomLevel)
		End Get
	End Property
	Public ReadOnly Property DetailZahlZoom As Double
		Get
			' Below zoom 0.5, numbers are scaled down by 0.8, so zoom 0.4 gives 2.0 instead of
			' 2.5.
			If ZoomLevel < 0.5 Then
				Return (0.8 / ZoomLevel)
			Else
				Return (1 / ZoomLevel)
			End If
		End Get
	End Property

#Region "Filter"
	Dim _ShowFilter As Boolean
	''' <summary>
	''' Showing the filter switches both the view filter and FilterAktiv on. Hiding it changes
	''' neither.
	''' </summary>
	Public Property ShowFilter() As Boolean
		Get
			Return _ShowFilter
		End Get
		Set(value As Boolean)
			_ShowFilter = value
			If value Then
				SchlagFilter.FilterAktiv = True
				FilterAktiv = True
			End If
		End Set
	End Property

	Dim _AktuellesJahr As Integer
	''' <summary>
	''' There is no equality check, so assigning the same year still rebuilds the day strip and
	''' reloads all fields. Einrichten runs before SFilter.Jahr changes, and the reload comes last.
	''' </summary>
	Public Property AktuellesJahr As Integer Implements ISchlagFilter.AktuellesJahr
		Get
			Return _AktuellesJahr
		End Get
		Set(value As Integer)
			_AktuellesJahr = value
			Einrichten()
			SFilter.Jahr = value
			SchlägeLaden()
		End Set
	End Property

	''' <summary>
	''' Assigning the same farm instance does nothing. Otherwise the year list is rebuilt, which
	''' picks a year that exists for the new farm and reloads the fields.
	''' </summary>
	Public Property AktuellerBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb Implements ISchlagFilter.AktuellerBetrieb
		Get
			Return DModell.AktuellerBetrieb
		End Get
		Set(value As Datenmodel.GrundDaten.Betriebe.Betrieb)
			If DModell.AktuellerBetrieb Is value Then Return

			DModell.AktuellerBetrieb = value
			SFilter.Betrieb = value
			JahreslisteErstellen()
			OnPropertyChanged("AktuellesJahr")
			OnPropertyChanged("AktuellerBetrieb")
		End Set
	End Property

	''' <summary>
	''' Always reports the list mode and ignores assignments.
	''' </summary>
	Public Property AktuellerModus As SchlagAnzeige Implements ISchlagFilter.AktuellerModus
		Get
			Return SchlagAnzeige.Liste
		End Get
		Set(value As SchlagAnzeige)

		End Set
	End Property

	Private SFilter As New SchlagWahlFilter
	Private SchlagFilter As New SchlagSatzFilter
	Dim _FilterAktiv As Boolean
	''' <summary>
	''' Switching the filter off runs ResetFilter, which clears the variety and culture
	''' restrictions.
	''' </summary>
	Public Property FilterAktiv As Boolean Implements ISchlagFilter.FilterAktiv
		Get
			Return _FilterAktiv
		End Get
		Set(value As Boolean)
			_FilterAktiv = value
			OnPropertyChanged("FilterAktiv")
			If Not value Then ResetFilter()
		End Set
	End Property

	Dim FilterReset As Boolean
	''' <summary>
	''' FilterReset stops KulturWechsel from refiltering for each culture while all cultures are
	''' shown again. One refilter follows at the end.
	''' </summary>
	Private Sub ResetFilter()
		FilterReset = True
		SchlagFilter.SortenListe?.Clear()
		SchlagFilter.FilterAktiv = False
		For Each fK In FilterKulturen
			fK.Anzeigen = True
		Next
		FilterReset = False
		OnFiltereSchläge()
	End Sub
	Public Property BetriebsView As New ListCollectionView(DModell.BetriebsCollection)
	Public Property JahresListe As New ObservableCollection(Of Integer)
	''' <summary>
	''' Fills JahresListe with the distinct harvest years of the current farm's fields, in ascending
	''' order. It then selects a year and always assigns AktuellesJahr, so the timeline is rebuilt.
	''' </summary>
	Public Sub JahreslisteErstellen()
		JahresListe.Clear()
		Dim JL = From Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values
				 Where Schlag.Betrieb Is DModell.AktuellerBetrieb
				 Group Schlag By Erntejahr = Schlag.Erntejahr Into Jahr = Group
				 Order By Erntejahr Ascending

		For Each j In JL
			JahresListe.Add(j.Erntejahr)
		Next

		' With no fields for this farm, the year and loaded fields stay as they were.
		If JahresListe.Count = 0 Then Exit Sub

		If DModell.AktuellesJahr = Nothing Then
			' The start year option decides: 0 takes the calendar year if present, 1 takes the
			' latest year, and 2 or 3 take the stored StartJahr.
			Select Case DModell.AktuelleSettings.OptionStartJahr.Id
				Case 0
					If JahresListe.Contains(Now.Year) Then
						AktuellesJahr = Now.Year
					End If
				Case 1
					AktuellesJahr = JahresListe.Max
				Case 2, 3
					AktuellesJahr = DModell.AktuelleSettings.StartJahr
			End Select
		End If
		' A year missing from the list falls back to the latest one. Example: years {2022, 2023}
		' and a current year of 2021 give 2023. Assigning the year to itself re-runs its setter.
		If Not JahresListe.Contains(AktuellesJahr) Then
			AktuellesJahr = JahresListe.Max 'letztes Jahr
		Else
			AktuellesJahr = AktuellesJahr
		End If
	End Sub


	Public Property FilterKulturen As New ObservableCollection(Of FilterKultur)
	Private SchlagView As New ListCollectionView(DModell.Grunddaten.Schlaege.SchlagListe.DataCollection)
	''' <summary>
	''' Rebuilds the rows from scratch. Only fields passing SFilter (same year, same farm, not
	''' deleted) are kept. The distinct cultures of their SatzListe items become the FilterKulturen,
	''' all of them initially shown.
	''' </summary>
	Private Sub SchlägeLaden()
		Dim KulturListe As New List(Of Kultur)
		TLSchlagListe.Clear()
		FilterKulturen.Clear()
		' Assigning the filter makes the view re-evaluate every field against the current year and
		' farm.
		SchlagView.Filter = AddressOf SFilter.Filter
		For Each Sg As Schlag In SchlagView
			Dim sc = New TimeLineSchlag(Sg, SBuchungen, Me)
			For Each vzt In sc.SatzListe
				If Not KulturListe.Contains(vzt.Satz.Kultur) Then
					KulturListe.Add(vzt.Satz.Kultur)
				End If
			Next
			TLSchlagListe.Add(sc)
		Next
		For Each Kult In KulturListe
			Dim neuKult As New FilterKultur(Kult)
			AddHandler neuKult.AusWahlWechsel, AddressOf KulturWechsel
			FilterKulturen.Add(neuKult)
		Next
		' The same list instance becomes the filter's culture list, so KulturWechsel edits it in
		' place.
		SchlagFilter.KulturListe = KulturListe
		SchlagListeSortieren()
	End Sub

	''' <summary>
	''' Adds or removes the culture in the filter's list without creating duplicates. It then
	''' rebuilds the variety choices and refilters unless a reset is in progress.
	''' </summary>
	Private Sub KulturWechsel(value As FilterKultur)

		If value.Anzeigen Then

			If Not SchlagFilter.KulturListe.Contains(value.Kultur) Then
				SchlagFilter.KulturListe.Add(value.Kultur)
			End If
		Else

			SchlagFilter.KulturListe.Remove(value.Kultur)
		End If
		ObstSortenErmittlen()
		If Not FilterReset Then
			OnFiltereSchläge()
		End If

	End Sub
	Public Property ObstSortenListe As New ObservableCollection(Of SortenWahl)
	Public Sub ObstSortenErmittlen()
		ObstSortenListe.Clear()
		Dim SorteListe As New List(Of Sorte)
		' Varieties are offered only when exactly one culture is selected and its category key is
		' "O". They come from the rows currently visible in TLSchlagView.
		If SchlagFilter.KulturListe.Count = 1 AndAlso SchlagFilter.KulturListe(0).Kulturgruppe.KulturKategorie.Key = "O" Then
			For Each ts As TimeLineSchlag In TLSchlagView
				For Each vz As VmVirtualSatz In ts.SatzListe
					If vz.Satz?.Sorte IsNot Nothing AndAlso vz.Satz.Kultur Is SchlagFilter.KulturListe(0) Then
						If Not SorteListe.Contains(vz.Satz.Sorte) Then SorteListe.Add(vz.Satz.Sorte)
					End If
				Next
			Next
			For Each S In SorteListe
				Dim nSort = New SortenWahl
				nSort.Sorte = S
				AddHandler nSort.AuswahlWechsel, AddressOf OnAuswahlWechsel
				ObstSortenListe.Add(nSort)
			Next

		Else

			' Otherwise every row with an active variety filter has it cleared and reapplied, and
			' its FilterAktiv is switched off.
			For Each tic In TLSchlagListe
				If tic.FilterAktiv Then
					tic.SortenFilter.SortenListe.Clear()
					tic.OnSortenFiltern()
					tic.FilterAktiv = False
				End If
			Next
		End If

		ZeigeObstSorten = ObstSortenListe.Count > 0
		OnPropertyChanged("ZeigeObstSorten")
	End Sub
	''' <summary>
	''' Collects the ticked varieties, filters the row list by them, and then hands the same list
	''' instance to each visible row's own variety filter. When nothing is ticked, the row filters
	''' are cleared instead.
	''' </summary>
	Public Sub OnAuswahlWechsel()
		Dim Sortl As New List(Of Sorte)
		For Each Sort In ObstSortenListe
			If Sort.Gewaehlt Then Sortl.Add(Sort.Sorte)
		Next
		SchlagFilter.SortenListe = Sortl
		OnFiltereSchläge()
		If Sortl.Count > 0 Then
			For Each ts As TimeLineSchlag In TLSchlagView
				ts.SortenFilter.SortenListe = Sortl
				ts.OnSortenFiltern()
			Next
		Else
			For Each tic In TLSchlagListe
				If tic.FilterAktiv Then
					tic.SortenFilter.SortenListe.Clear()
					tic.OnSortenFiltern()
					tic.FilterAktiv = False
				End If
			Next
		End If

	End Sub

	Public Property ZeigeObstSorten() As Boolean


	''' <summary>
	''' Reassigning Filter makes the view re-evaluate all rows even when the delegate is the same.
	''' </summary>
	Public Sub OnFiltereSchläge()
		TLSchlagView.Filter = AddressOf SchlagFilter.Filter
	End Sub
#End Region

#Region "TimeLine Schläge"
	Public Property TLSchlagListe As New ObservableCollection(Of TimeLineSchlag)
	Public Property TLSchlagView As New ListCollectionView(TLSchlagListe)

#End Region

#Region "Sortierung"

	''' <summary>
	''' The sort mode and direction start from the stored settings.
	''' </summary>
	Private _SortierModus As SchlagSortierung = DModell.AktuelleSettings.SortierModus
	Public Property SortierModus As SchlagSortierung
		Get
			Return _SortierModus
		End Get
		Set(value As SchlagSortierung)
			_SortierModus = value
			SchlagListeSortieren()
		End Set
	End Property
	''' <summary>
	''' Replaces all sort keys with up to four property paths for the chosen mode, all in one
	''' direction; empty paths are skipped. Example: Kultur mode sorts by category key, then culture
	''' name, field number and usage number. A mode not listed leaves the view unsorted.
	''' </summary>
	Private Sub SchlagListeSortieren()
		TLSchlagView.SortDescriptions.Clear()
		Dim SorMod As ListSortDirection
		If SortiereAufAb = False Then
			SorMod = ListSortDirection.Ascending
		Else
			SorMod = ListSortDirection.Descending
		End If
		Dim eSortPath As String = ""
		Dim eSortPath2 As String = ""
		Dim eSortPath3 As String = ""
		Dim eSortPath4 As String = ""

		Select Case SortierModus
			Case SchlagSortierung.Fläche
				eSortPath = "Schlag.Flaeche"

			Case SchlagSortierung.Nummer
				eSortPath = "Schlag.SchlagNr"
				eSortPath2 = "Schlag.NutzNummer"

			Case SchlagSortierung.Name
				eSortPath = "Schlag.Name"

			Case SchlagSortierung.Kultur
				eSortPath = "Schlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key"
				eSortPath2 = "Schlag.Hauptkultur.Name"
				eSortPath3 = "Schlag.SchlagNr"
				eSortPath4 = "Schlag.NutzNummer"
			Case SchlagSortierung.Aussaat
				eSortPath = "Schlag.BestellBeginn"
				eSortPath2 = "Schlag.SchlagNr"

			Case SchlagSortierung.Erntebeginn
				eSortPath = "Schlag.ErnteBeginn"
				eSortPath2 = "Schlag.SchlagNr"

			Case SchlagSortierung.Wartezeit
				eSortPath = "Schlag.PSInfo.Wartezeit"
				eSortPath2 = "Schlag.SchlagNr"

			Case SchlagSortierung.Bemerkung
				eSortPath = "Schlag.LetzteBemerkung"
				eSortPath2 = "Schlag.SchlagNr"

			Case SchlagSortierung.Bewässerung
				eSortPath = "Schlag.BewaesserungLetzmals"
				eSortPath2 = "Schlag.SchlagNr"
			Case SchlagSortierung.Letzte
				eSortPath = "Schlag.LetzteAktivitaet"
				eSortPath2 = "Schlag.SchlagNr"
		End Select

		If eSortPath <> "" Then TLSchlagView.SortDescriptions.Add(New SortDescription(eSortPath, SorMod))
		If eSortPath2 <> "" Then TLSchlagView.SortDescriptions.Add(New SortDescription(eSortPath2, SorMod))
		If eSortPath3 <> "" Then TLSchlagView.SortDescriptions.Add(New SortDescription(eSortPath3, SorMod))
		If eSortPath4 <> "" Then TLSchlagView.SortDescriptions.Add(New SortDescription(eSortPath4, SorMod))


	End Sub

	''' <summary>
	''' Re-raises every property change of SBuchungen under the same name, so the pass-through
	''' properties here refresh their bindings.
	''' </summary>
	Private Sub _SBuchungen_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _SBuchungen.PropertyChanged
		OnPropertyChanged(e.PropertyName)
	End Sub

	Private _SortiereAufAb As Boolean = DModell.AktuelleSettings.SortierungAufAb
	Public Property SortiereAufAb As Boolean
		Get
			Return _SortiereAufAb
		End Get
		Set(value As Boolean)
			_SortiereAufAb = value
			SchlagListeSortieren()
		End Set
	End Property

#End Region

	Public ReadOnly Property ZeigeSchlagMapUmschaltung As Boolean
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' One month of the day strip. Name is the month name for Nummer, and assignments to it are
	''' ignored.
	''' </summary>
	Public Class Monat
		Public Property Parent As VmZeitStrahl
		Public Property Name As String
			Get
				Return MonthName(Nummer)
			End Get
			Set(value As String)

			End Set
		End Property
		Public Property Jahr As Integer
		Public Property Nummer As Integer
		Public Property Tage As New List(Of Tag)

		Public Class Tag
			Public Sub New(Datum As Date)
				Me.Datum = Datum
			End Sub
			Public ReadOnly Property tt As Integer
				Get
					Return Datum.Day
				End Get
			End Property
			''' <summary>
			''' Returns the weekday number of Datum, with Sunday as 0.
			''' </summary>
			Public ReadOnly Property DayOfYear As Integer
				Get
					Return Datum.DayOfWeek
				End Get
			End Property
			Public Property Datum As DateTime
			Public ReadOnly Property TagBreite() As Double
				Get
					Return Datenmodel.Systemvaribalen.FeldBreite
				End Get
			End Property

			Public ReadOnly Property Sonntag As Boolean
				Get
					Return Datum.DayOfWeek = DayOfWeek.Sunday
				End Get
			End Property
		End Class
	End Class

	''' <summary>
	''' Accepts only fields that are not deleted, whose harvest year equals Jahr, and whose farm is
	''' the same instance as Betrieb.
	''' </summary>
	Private Class SchlagWahlFilter
		Public Jahr As Integer
		Public Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb
		Public Function Filter(item As Object) As Boolean
			Dim Obj = TryCast(item, Schlag)
			If Obj Is Nothing Then Return False
			If Obj.geloescht = True Then Return False
			If Obj.Erntejahr <> Jahr Then Return False
			If Obj.Betrieb IsNot Betrieb Then Return False
			Return True
		End Function
	End Class

	''' <summary>
	''' While inactive, every row passes. While active, a row passes only if its culture matches.
	''' When varieties are chosen, it must also hold at least one of them.
	''' </summary>
	Public Class SchlagSatzFilter
		Public Property SortenListe As List(Of Datenmodel.Betriebsmittel.Sorten.Sorte)
		Public KulturListe As List(Of Kultur)

		Public FilterAktiv As Boolean
		Public Function Filter(item As Object) As Boolean
			Dim Objekt As TimeLineSchlag = TryCast(item, TimeLineSchlag)
			If Objekt Is Nothing Then Return False

			If FilterAktiv Then
				Dim HatK = False
				' A main culture marked as a container is matched through the cultures of the
				' field's SatzListe. Otherwise only the main culture counts.
				If Objekt.Schlag.Hauptkultur.IstContainer AndAlso Objekt.Schlag.SatzListe IsNot Nothing Then
					For Each Sat In Objekt.Schlag.SatzListe
						If KulturListe.Contains(Sat.Kultur) Then
							HatK = True
							Exit For
						End If
					Next
				Else
					HatK = KulturListe.Contains(Objekt.Schlag.Hauptkultur)
				End If
				' Example: with the culture matched and varieties {A}, a row whose items hold only
				' variety B is rejected.
				If HatK AndAlso SortenListe IsNot Nothing AndAlso SortenListe.Count > 0 Then
					HatK = False
					For Each Sz In Objekt.SatzListe
						If SortenListe.Contains(Sz.Satz.Sorte) Then
							HatK = True
							Exit For
						End If
					Next
				End If
				Return HatK
			Else
				Return True
			End If
		End Function
	End Class

	''' <summary>
	''' One selectable variety. Every assignment to Gewaehlt raises AuswahlWechsel, even when the
	''' value does not change.
	''' </summary>
	Public Class SortenWahl
		Public Event AuswahlWechsel()
		Dim _Gewaehlt As Boolean
		Public Property Gewaehlt() As Boolean
			Get
				Return _Gewaehlt
			End Get
			Set(value As Boolean)
				_Gewaehlt = value
				RaiseEvent AuswahlWechsel()
			End Set
		End Property
		Public Property Sorte As Sorte
	End Class
End Class
