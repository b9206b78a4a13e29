' Holds the state of a filter panel for fields (Schlag) and passes each effective change to the
' owning ISchlagFilter through OnFilterChanged, so the owner evaluates its display again. Most
' setters store the value and then call OnFilterAnwenden, which only delegates to the parent. Some
' setters also raise property notifications for bound controls. Choosing a Kultur rebuilds the
' detail list and the Sorte list from the fields of the current farm and year. ResetFilter writes
' most backing fields directly and names the notifications itself, so it causes fewer parent
' callbacks than setting each property would.
Imports System.ComponentModel.Design
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Documents
Imports Datenmodel
Imports Datenmodel.Betriebsmittel

Public Class SchlagFilterWerte
	Inherits ViewModelMaster
	''' <summary>
	''' Farms currently selected. The constructor fills it with every listed farm, and
	''' BetriebswahlGeaendert keeps it in step with the checkboxes in BetriebsListe.
	''' </summary>
	Public Property AktuelleBetriebe As New ObjectModel.ObservableCollection(Of GrundDaten.Betriebe.Betrieb)

	Public Property BetriebsListe As New ObjectModel.ObservableCollection(Of VmBetriebsWahl)

	Private Parent As ISchlagFilter
	''' <summary>
	''' Adds or removes the farm according to its new Gewaehlt flag, then asks the parent to filter
	''' again.
	''' </summary>
	Private Sub BetriebswahlGeaendert(value As VmBetriebsWahl)
		If value.Gewaehlt Then
			AktuelleBetriebe.Add(value.Betrieb)
		Else
			AktuelleBetriebe.Remove(value.Betrieb)
		End If
		Parent.OnFilterChanged()
	End Sub
	Public Event ZeitraumGeändert(Datum As Date?)
	Public XSchläge As Boolean
	Public OhneAnbau As Boolean
	Private _FilterAktiv As Boolean
	Private _istMapsAktiv As Object
	''' <summary>
	''' ZeigeBetriebe depends on this flag, so its change is announced before the parent filters
	''' again.
	''' </summary>
	Public Sub IstMapsAktiv(value As Boolean)
		_istMapsAktiv = value
		OnPropertyChanged("ZeigeBetriebe")
		Parent.OnFilterChanged
	End Sub
	Public ReadOnly Property ZeigeBetriebe As Boolean
		Get
			' Farm selection is shown only when all three hold: multi-farm configuration, parent
			' in map mode, and maps active.
			Return DModell.ProgrammConfig.Mutibetrieb AndAlso Parent.AktuellerModus = SchlagAnzeige.Karte AndAlso _istMapsAktiv
		End Get
	End Property
	Public Property FilterAktiv As Boolean
		Get
			Return _FilterAktiv
		End Get
		Set(value As Boolean)
			_FilterAktiv = value
			' Turning the filter off clears every criterion before the parent is told, so
			' OnFilterAktivChanged sees the reset state.
			If value = False Then ResetFilter()
			OnPropertyChanged("FilterAktiv")
			Parent.OnFilterAktivChanged()
		End Set
	End Property

	Public Property KulturGruppenListe As New ObjectModel.ObservableCollection(Of Stammdaten.KulturKategorien.KulturKategorie)
	Public Property KulturListe As New ObjectModel.ObservableCollection(Of GrundDaten.Kulturen.Kultur)
	Public Property Sorte As Sorten.Sorte

	Private _AktAnsaatjahr As Integer
	Public Property AktuellesAnsaatjahr As Integer
		Get
			Return _AktAnsaatjahr
		End Get
		Set(value As Integer)
			_AktAnsaatjahr = value
			Parent.OnFilterChanged()
		End Set
	End Property
	Private _AnsaatFilter As Boolean
	Public ReadOnly Property HatAnsaatjahr As Boolean
		Get
			' True only with two or more seed years; with zero or one there is nothing to choose.
			If AnsaatjahrListe.Count > 1 Then
				Return True
			Else
				Return False
			End If
		End Get
	End Property
	Public Property AnsaatFilter As Boolean
		Get
			Return _AnsaatFilter
		End Get
		Set(value As Boolean)
			_AnsaatFilter = value
			Parent.OnFilterChanged()

		End Set
	End Property
	Public Sub OnFilterAnwenden()
		Parent.OnFilterChanged()
	End Sub
	''' <summary>
	''' ModusKeine and KulturDetailItem are still set through their setters, and each of them calls
	''' the parent. The other fields bypass their setters, and the OnPropertyChanged calls below
	''' refresh the bindings.
	''' </summary>
	Public Sub ResetFilter()
		ModusKeine = True
		_Fläche = Nothing
		_FDatum = Nothing
		_Anzahl = Nothing
		_AnzahlFiltern = False
		KulturDetailItem = Nothing
		_AnzahlVergleichsModus = VergleichsModi.Gleich
		_FlächenFilterModus = VergleichsModi.Gleich
		_KulturDetailModus = KulturDetailModi.Alle
		_WSGFilterModus = WSGAnzeigeModi.Alles
		_ZModus = ZählModi.KulturBeginn
		UseFlächenFilter = False
		UseWSGfilter = False
		UseNminFilter = False
		FBereich = -1
		_AktuelleSorte = Nothing
		OnPropertyChanged("Fläche")
		OnPropertyChanged("FilterDatum")
		OnPropertyChanged("Anzahl")
		OnPropertyChanged("AnzahlFiltern")
		OnPropertyChanged("AnzahlVergleichsModus")
		OnPropertyChanged("FlächenFilterModus")
		OnPropertyChanged("KulturDetailModus")
		OnPropertyChanged("WSGFilterModus")
		OnPropertyChanged("ZählModus")
		OnPropertyChanged("UseFlächenFilter")
		OnPropertyChanged("UseWSGfilter")
		OnPropertyChanged("FilterBereich")
	End Sub
	Private _KulturFilerValue As Integer
	Public Property KulturFilerValue As Integer
		Get
			Return _KulturFilerValue
		End Get
		Set(value As Integer)
			_KulturFilerValue = value
			OnFilterAnwenden()
		End Set
	End Property
	Public Property FilterValueList As Generic.List(Of Integer)
	''' <summary>
	''' The list is kept by reference. The KulturDetailModus setter later clears this same instance.
	''' </summary>
	Public Sub OnKulturFilterVal(Werte As Generic.List(Of Integer))
		FilterValueList = Werte
		Parent.OnFilterChanged()
	End Sub

	Public Property KulturDetailListe As New ObjectModel.ObservableCollection(Of DatenElemetMaster)
	''' <summary>
	''' The view wraps KulturDetailListe, so it follows the Clear and Add calls in DetailAnlegen.
	''' </summary>
	Public Property KulturDetailView As New ListCollectionView(KulturDetailListe)

	Private _KuDet As DatenElemetMaster
	Public Property KulturDetailItem As DatenElemetMaster
		Get
			Return _KuDet
		End Get
		Set(value As DatenElemetMaster)
			' Clearing AktuelleSorte already calls OnFilterAnwenden, so choosing a detail item
			' asks the parent twice.
			AktuelleSorte = Nothing
			_KuDet = value
			OnPropertyChanged("KulturDetailItem")
			OnFilterAnwenden()

		End Set
	End Property
	Public Property ZeigeSorten As Boolean
	''' <summary>
	''' Fills the Sorte list only when the chosen Kultur's category key is "O". It collects each
	''' distinct Sorte from plantings of that Kultur. The plantings come from current-year fields of
	''' the current farm whose main crop is that Kultur or has AltId 398. With no Kultur the list
	''' stays empty and ZeigeSorten becomes False.
	''' </summary>
	Private Sub SortenListeFüllen()
		SortenListe.Clear()
		Dim GK = _Kultur
		If GK IsNot Nothing AndAlso GK.Kulturgruppe.KulturKategorie.Key = "O" Then
			' And evaluates every operand, but the Hauptkultur null check uses OrElse/AndAlso
			' inside the parentheses, so AltId is read only when a main crop exists.
			For Each Schlag In DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr = DModell.AktuellesJahr And S.Betrieb Is DModell.AktuellerBetrieb And (S.Hauptkultur Is GK OrElse (S.Hauptkultur IsNot Nothing AndAlso S.Hauptkultur.AltId = 398)) And S.SatzListe IsNot Nothing)
				For Each Satz In Schlag.SatzListe
					If Satz.Kultur Is GK Then
						If Not SortenListe.Contains(Satz.Sorte) Then
							SortenListe.Add(Satz.Sorte)
						End If
					End If
				Next
			Next
		End If
		ZeigeSorten = SortenListe.Count > 0
		OnPropertyChanged("ZeigeSorten")
	End Sub
	Public Property SortenListe As New ObjectModel.ObservableCollection(Of Sorten.Sorte)

	Private _AktuelleSorte As Sorten.Sorte
	Public Property AktuelleSorte As Sorten.Sorte
		Get
			Return _AktuelleSorte
		End Get
		Set(value As Sorten.Sorte)
			_AktuelleSorte = value
			OnFilterAnwenden()
		End Set
	End Property

	Public ReadOnly Property ZeigeKulturDetail As Boolean
		Get
			' Detail choices are visible only in Kultur mode with a detail mode other than Alle.
			Return FilterModus = FilterModusKultur.Kultur AndAlso _KulturDetailModus <> KulturDetailModi.Alle
		End Get
	End Property

	Public Property KulturDetailModusListe As New Generic.List(Of ListItem)
	Private _KulturDetailModus As KulturDetailModi = KulturDetailModi.Alle

	Public Property KulturDetailModus As KulturDetailModi
		Get
			Return _KulturDetailModus
		End Get
		Set(value As KulturDetailModi)
			_KulturDetailModus = value
			OnPropertyChanged("ZeigeKulturDetail")
			' Setting KulturFilerValue already calls the parent once, before the old list is
			' cleared and the detail list is rebuilt.
			KulturFilerValue = 0
			If FilterValueList IsNot Nothing Then FilterValueList.Clear() 'Muss gelöscht werden da alt Filter sonst Filter werte behält 

			If value = KulturDetailModi.NachVorfrucht Then
				' NachVorfrucht allows several previous crops to be picked at once. Every other
				' mode allows one item.
				SelModus = SelectionMode.Extended
			Else
				SelModus = SelectionMode.Single
			End If
			OnPropertyChanged("SelModus")
			OnPropertyChanged("KulturFilerValue")
			' Bereich takes the enum's integer value.
			KuFilter.Bereich = value
			DetailAnlegen()
		End Set
	End Property
	Public Property SelModus As SelectionMode
	''' <summary>
	''' Predicate for a collection view. It accepts a Kultur whose category key equals 0, or one
	''' whose key equals Bereich and which is the same instance as Kultur. Any non-Kultur item is
	''' rejected.
	''' </summary>
	Class KulturDetailFilter
		Public Property Bereich As Integer
		Public Property Kultur As GrundDaten.Kulturen.Kultur
		Public Function Filter(item As Object) As Boolean
			Dim K As GrundDaten.Kulturen.Kultur = TryCast(item, GrundDaten.Kulturen.Kultur)
			MsgBox("Bereic überprüfen")
			If K IsNot Nothing Then
				If K.Kulturgruppe.KulturKategorie.Key = 0 Then
					Return True
				ElseIf K.Kulturgruppe.KulturKategorie.Key = Bereich AndAlso K Is Kultur Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If

		End Function

	End Class
	Private KuFilter As New KulturDetailFilter
	Private FBereich As Bereich
	''' <summary>
	''' Does nothing while no Kultur is chosen. NachSorte groups the fields by their Sorten
	''' collection and adds each Sorte once. NachVorfrucht adds one entry per distinct Vorkultur.
	''' The fields are those of the parent's year and the current farm with this main crop.
	''' </summary>
	Private Sub DetailAnlegen()
		If Kultur IsNot Nothing Then
			KulturDetailListe.Clear()
			'Wenn nur Nach den Kulturen der Gruppe Gefiltert wird immer Nothing
			If _KulturDetailModus = KulturDetailModi.Alle Then
				' The setter also clears AktuelleSorte and filters again.
				KulturDetailItem = Nothing
			ElseIf _KulturDetailModus = KulturDetailModi.NachSorte Then
				For Each gr In (From So In DModell.Grunddaten.Schlaege.SchlagListe.Values Where So.Erntejahr = Parent.AktuellesJahr And So.Betrieb Is DModell.AktuellerBetrieb And So.Hauptkultur Is Kultur Group By So.Sorten Into Group)
					For Each Sorte As Sorten.Sorte In gr.Sorten
						If Not KulturDetailListe.Contains(Sorte) Then KulturDetailListe.Add(Sorte)
					Next


				Next
			ElseIf _KulturDetailModus = KulturDetailModi.NachVorfrucht Then
				For Each gr In (From So In DModell.Grunddaten.Schlaege.SchlagListe.Values Where So.Erntejahr = Parent.AktuellesJahr And So.Betrieb Is DModell.AktuellerBetrieb And So.Hauptkultur Is Kultur Group By So.Vorkultur Into Group)
					KulturDetailListe.Add(gr.Vorkultur)
				Next
			End If
		End If
	End Sub

	''' <summary>
	''' Copies the two display options from the shared SchlagAnzeigeOptionen whenever that object
	''' raises FilterÄnderung, then filters again.
	''' </summary>
	Private Sub _AzOpt_FilterÄnderung() Handles _AzOpt.FilterÄnderung
		XSchläge = _AzOpt.XSchläge
		OhneAnbau = _AzOpt.OhneAnbau
		OnFilterAnwenden()
	End Sub

	Public Property FilterBereich As Bereich
		Get
			Return FBereich
		End Get
		Set(value As Bereich)
			FBereich = value
			OnPropertyChanged("FilterBereich")
			OnFilterAnwenden()
		End Set
	End Property

	''' <summary>
	''' The three Modus flags behave like a radio group: exactly one is True. For example, setting
	''' ModusGruppe = True clears the other two, sets FilterModus to Gruppe (which calls the parent)
	''' and then announces all three flags.
	''' </summary>
	Private _ModusKeine As Boolean = True
	Public Property ModusKeine As Boolean
		Get
			Return _ModusKeine
		End Get
		Set(value As Boolean)
			' A False write is ignored, so the current mode stays set until another flag is set to
			' True.
			If Not value Then Exit Property
			_ModusKeine = value
			_ModusGruppe = False
			_ModusKultur = False
			FilterModus = FilterModusKultur.Keine
			ModusWechsel()
		End Set
	End Property
	Private _ModusGruppe As Boolean
	Public Property ModusGruppe As Boolean
		Get
			Return _ModusGruppe
		End Get
		Set(value As Boolean)
			If Not value Then Exit Property
			_ModusGruppe = value
			_ModusKeine = False
			_ModusKultur = False
			FilterModus = FilterModusKultur.Gruppe
			ModusWechsel()
		End Set
	End Property
	Private _ModusKultur As Boolean
	Public Property ModusKultur As Boolean
		Get
			Return _ModusKultur
		End Get
		Set(value As Boolean)
			If Not value Then Exit Property
			_ModusKeine = False
			_ModusGruppe = False
			_ModusKultur = value
			FilterModus = FilterModusKultur.Kultur
			ModusWechsel()
		End Set
	End Property
	Private Sub ModusWechsel()
		OnPropertyChanged("ModusKeine")
		OnPropertyChanged("ModusGruppe")
		OnPropertyChanged("ModusKultur")
	End Sub
	Private _FilterModus As FilterModusKultur = FilterModusKultur.Keine
	Public Property FilterModus As FilterModusKultur
		Get
			Return _FilterModus
		End Get
		Set(value As FilterModusKultur)
			_FilterModus = value
			' The parent filters before bound controls hear of the new mode.
			OnFilterAnwenden()
			OnPropertyChanged("FilterModus")


		End Set
	End Property
	Private _AnzahlVergleichsModus As VergleichsModi
	Public Property AnzahlVergleichsModus As VergleichsModi
		Get
			Return _AnzahlVergleichsModus
		End Get
		Set(value As VergleichsModi)
			_AnzahlVergleichsModus = value
			OnFilterAnwenden()
		End Set
	End Property
	Private _Gruppe As Stammdaten.KulturKategorien.KulturKategorie
	Public Property Gruppe As Stammdaten.KulturKategorien.KulturKategorie
		Get
			Return _Gruppe
		End Get
		Set(value As Stammdaten.KulturKategorien.KulturKategorie)
			_Gruppe = value
			OnFilterAnwenden()
		End Set
	End Property
	Private _Kultur As GrundDaten.Kulturen.Kultur
	Public Property Kultur As GrundDaten.Kulturen.Kultur
		Get
			Return _Kultur
		End Get
		Set(value As GrundDaten.Kulturen.Kultur)
			_Kultur = value
			KuFilter.Kultur = _Kultur
			DetailAnlegen()
			SortenListeFüllen()
			OnFilterAnwenden()
		End Set
	End Property
	Private _Fläche As String
	Public Property Fläche As String
		Get
			Return _Fläche
		End Get
		Set(value As String)
			_Fläche = value

			OnFilterAnwenden()
		End Set
	End Property
	Private _Anzahl As Integer?
	''' <summary>
	''' Text form of Anzahl for input boxes. It returns "" when no number is set. Setting "" clears
	''' the count, and "12" becomes 12. Text that CInt cannot convert raises an InvalidCastException
	''' before anything is stored.
	''' </summary>
	Public Property BuchungsZahl As String
		Get
			If _Anzahl.HasValue Then Return _Anzahl.Value Else Return ""

		End Get
		Set(value As String)
			If value = "" Then Anzahl = Nothing Else Anzahl = CInt(value)
		End Set
	End Property
	Public Property Anzahl As Integer?
		Get
			Return _Anzahl
		End Get
		Set(value As Integer?)
			_Anzahl = value
			OnFilterAnwenden()
		End Set
	End Property
	Private _AnzahlFiltern As Boolean = False
	Public Property AnzahlFiltern As Boolean
		Get
			Return _AnzahlFiltern
		End Get
		Set(value As Boolean)
			_AnzahlFiltern = value
			OnPropertyChanged("AnzahlFiltern")
			OnFilterAnwenden()
		End Set
	End Property

	Private _FDatum As Date?
	Public Property FilterDatum As Date?
		Get
			Return _FDatum
		End Get
		Set(value As Date?)
			_FDatum = value
			' The date matters only when counting from a point in time. In KulturBeginn mode it is
			' stored without filtering.
			If _ZModus = ZählModi.AbZeitpunkt Then OnFilterAnwenden()
		End Set
	End Property

	Private _ZModus As ZählModi = ZählModi.KulturBeginn
	Public Property ZählModus As ZählModi
		Get
			Return _ZModus
		End Get
		Set(value As ZählModi)
			If _ZModus <> value AndAlso value = ZählModi.KulturBeginn Then FilterDatum = Nothing
			_ZModus = value
			If _ZModus = ZählModi.KulturBeginn Then
				' The date input is hidden whenever counting starts at the crop's beginning.
				ShowZählDatum = False
			Else
				ShowZählDatum = True
			End If
			OnFilterAnwenden()
			OnPropertyChanged("ShowZählDatum")
		End Set
	End Property
	Public Property ShowZählDatum As Boolean
	Public Property UseFlächenFilter As Boolean
	Private _FlächenFilterModus As VergleichsModi = VergleichsModi.Gleich
	Public Property FlächenFilterModus As VergleichsModi
		Get
			Return _FlächenFilterModus
		End Get
		Set(value As VergleichsModi)
			_FlächenFilterModus = value
			OnFilterAnwenden()
		End Set
	End Property
	Private _UseAnsaatjahr As Boolean
	Public Property UseAnsaatjahr As Boolean
		Get
			Return _UseAnsaatjahr
		End Get
		Set(value As Boolean)
			' Stores the flag only: no notification and no refilter.
			_UseAnsaatjahr = value
		End Set
	End Property
	Public Property AnsaatjahrListe As New ObjectModel.ObservableCollection(Of Integer)

	Private _UseNminFilter As Boolean
	Public Property UseNminFilter As Boolean
		Get
			Return _UseNminFilter
		End Get
		Set(value As Boolean)
			_UseNminFilter = value
			' Turning the Nmin filter off resets its mode to Alle, which calls the parent. Turning
			' it on changes nothing until a mode is picked.
			If Not value Then NminFilterModus = NminModi.Alle
		End Set
	End Property
	Private _UseWSGfilter As Boolean
	Public Property UseWSGfilter As Boolean
		Get
			Return _UseWSGfilter
		End Get
		Set(value As Boolean)
			_UseWSGfilter = value
			' Turning the WSG filter off resets its mode to Alles, which filters again. Turning it
			' on waits for a mode.
			If Not value Then WSGFilterModus = WSGAnzeigeModi.Alles
		End Set
	End Property
	Private _WSGFilterModus As WSGAnzeigeModi = WSGAnzeigeModi.Alles
	Public Property WSGFilterModus As WSGAnzeigeModi
		Get
			Return _WSGFilterModus
		End Get
		Set(value As WSGAnzeigeModi)
			_WSGFilterModus = value
			OnFilterAnwenden()
		End Set
	End Property
	Private _NminFilterModus As NminModi = NminModi.Alle
	Public Property NminFilterModus As NminModi
		Get
			Return _NminFilterModus
		End Get
		Set(value As NminModi)
			_NminFilterModus = value
			OnFilterAnwenden
		End Set
	End Property

	''' <summary>
	''' Initialized from DModell's shared options before the constructor body runs. WithEvents
	''' connects its FilterÄnderung event to the handler above.
	''' </summary>
	Private WithEvents _AzOpt As GrundDaten.SchlagAnzeigeOptionen = DModell.Grunddaten.SchlagAnzeigeOptionen
	Private _NurAktive As Boolean

	''' <summary>
	''' Parent is stored first, because nearly every setter calls it. With multi-farm configuration,
	''' every farm that is marked Anzeigen, is not a partner and has a BetriebsTyp whose Id is not
	''' 10 starts selected. Each such farm is added to AktuelleBetriebe and has its WahlGeaendert
	''' event wired.
	''' </summary>
	Public Sub New(P As ISchlagFilter)
		Parent = P
		If DModell.ProgrammConfig.Mutibetrieb Then
			For Each Betrieb In DModell.Grunddaten.Betriebe.BetriebsListe.Values.Where(Function(B) B.Anzeigen AndAlso Not B.IstPartner AndAlso Not B.BetriebsTyp Is Nothing AndAlso Not B.BetriebsTyp.Id = 10)
				Dim V As New VmBetriebsWahl With {.Betrieb = Betrieb, .Gewaehlt = True}
				AktuelleBetriebe.Add(Betrieb)
				AddHandler V.WahlGeaendert, AddressOf BetriebswahlGeaendert
				BetriebsListe.Add(V)
			Next
		End If

	End Sub

	Public Property AZOPT As GrundDaten.SchlagAnzeigeOptionen
		Get
			Return _AzOpt
		End Get
		Set(value As GrundDaten.SchlagAnzeigeOptionen)
			' Assigning through the WithEvents field moves the FilterÄnderung handler to the new
			' object.
			_AzOpt = value
		End Set
	End Property
	Public Property NurAktive As Boolean
		Get
			' The value lives only in the shared settings. Each write saves the settings
			' immediately and then filters again.
			Return DModell.AktuelleSettings.NurAktiveSchlaege
		End Get
		Set(value As Boolean)
			DModell.AktuelleSettings.NurAktiveSchlaege = value
			DModell.AktuelleSettings.Speichern(True, True, Nothing)
			OnFilterAnwenden()

		End Set
	End Property
End Class
