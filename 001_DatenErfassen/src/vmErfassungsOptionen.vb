' Backs the dialog for editing capture templates (ErfassungsVorlage), one for each pairing of a
' culture category or culture group with a usage area. GetControl fills the selectable lists and
' works on clones of the stored templates, never on the stored templates themselves. Once both a
' KulturModell and an ErfassungsBereich are chosen, VorlageEintragen picks or creates the matching
' clone as AktuelleVorlage, and the bound option properties write through to it. Changing those
' options also updates the employee and machine-combination filters. Each template that is touched
' is queued in ChangeList, and Speichern turns that queue into database queries and closes the
' window opened by Show.
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.MaschinenKombinationen
Imports Datenmodel.GrundDaten.Mitarbeitende
Imports Datenmodel.Stammdaten
Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Windows.Data
Imports MapViewer



Public Class vmErfassungsOptionen
    Inherits DatenViewMaster

	''' <summary>
	''' Resolved once when the object is built, and stamped onto every template that
	''' VorlageEintragen has to create from scratch.
	''' </summary>
	Public Property Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb = CType(DModell.Grunddaten.Betriebe.GetElement(Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.Betrieb, 1, Nothing).Value), Datenmodel.GrundDaten.Betriebe.Betrieb)
	Private fLeer As fwpLeerContainer
	Private IstGespeichert As Boolean = False
	Private _KulturModell As KulturObjekt
	Private _ErfassungsBereich As ErfassungsObjekt
	Private _AktuelleVorlage As Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage

	Public Sub New()
	End Sub

	''' <summary>
	''' Builds the lists the control binds to. It adds one ErfassungsObjekt for each usage area with
	''' a positive Id, and a KulturObjekt for each category whose Id is in 1..7 but not 6. It then
	''' clones each stored template into OptionenListe and adds one extra KulturObjekt for each
	''' distinct culture group those templates reference.
	''' </summary>
	Public Overrides Function GetControl() As UserControl
		For Each EBerich As StammdatenMaster.StammdatenElement In DModell.Stammdaten.Einsatzbereich.GetList
			If EBerich.Id > 0 Then
				MyEinsatzBereichListe.Add(New ErfassungsObjekt With {.ErfassungsBereich = EBerich, .Parent = Me})
			End If
		Next
		Dim GList As New List(Of Datenmodel.GrundDaten.KulturGruppen.KulturGruppe)

		For Each Kat As StammdatenMaster.StammdatenElement In DModell.Stammdaten.KulturKategorie.GetList
			Dim KO As New KulturObjekt With {.KulturKategorie = CType(Kat, Datenmodel.Stammdaten.KulturKategorien.KulturKategorie), .EinsatzbereichListe = MyEinsatzBereichListe, .AktuelleVorlage = AktuelleVorlage, .Parent = Me}
			If Kat.Id > 0 AndAlso Kat.Id < 8 AndAlso Kat.Id <> 6 Then
				KategorieListe.Add(KO)
			End If
		Next
		For Each EinstellungsOption As Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage In DModell.Grunddaten.ErfassungsVorlagen.VorlagenListe.Values
			' Edits go to this clone, so the model's own template stays unchanged until Speichern
			' writes the queries.
			OptionenListe.Add(CType(EinstellungsOption.Clone(Nothing), Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage))
			If EinstellungsOption.Kulturgruppe IsNot Nothing Then
				' GList keeps a group that appears on several templates (for example one per usage
				' area) from being listed more than once.
				If Not GList.Contains(EinstellungsOption.Kulturgruppe) Then
					GList.Add(EinstellungsOption.Kulturgruppe)
					KategorieListe.Add(New KulturObjekt With {.KGruppe = EinstellungsOption.Kulturgruppe, .EinsatzbereichListe = MyEinsatzBereichListe, .Parent = Me})
				End If
			End If
		Next
		' Category entries get their Key as SortValue, while group entries keep the default "ZZZ".
		' Groups therefore follow every category whose key compares lower, and entries are then
		' ordered by name.
		KategorieView.SortDescriptions.Add(New SortDescription("SortValue", ListSortDirection.Ascending))
		KategorieView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
		Dim MyControl As New ucErfassungOptionen
		MyControl.DataContext = Me
		Return MyControl
	End Function

	Public Sub Show()
		fLeer = New fwpLeerContainer
		fLeer.Content = GetControl()
		fLeer.ShowDialog()
	End Sub
	''' <summary>
	''' Also clears IstGespeichert, so the next session starts out unsaved.
	''' </summary>
	Public Sub Schliesen()

		If fLeer IsNot Nothing Then
			fLeer.Close()
			fLeer = Nothing
		End If
		IstGespeichert = False
	End Sub

	Public Overrides Property SpeichernAbfragen As Boolean

		Get
			If IstGespeichert = False Then
				Speichern()
			End If
			Return False
		End Get
		Set(Wert As Boolean)
			MyBase.SpeichernAbfragen = Wert
		End Set
	End Property

	''' <summary>
	''' Moves the current template to the end of ChangeList so it is saved even if it was never
	''' queued. If no template is selected, Nothing is added but skipped by the null check. The
	''' queries from every queued template go to DModell.Query as one batch, and then the window
	''' closes.
	''' </summary>
	Public Overrides Sub Speichern()
		IstGespeichert = True
		Dim QList As New List(Of Datenbank.Query)
		If ChangeList.Contains(_AktuelleVorlage) Then
			ChangeList.Remove(_AktuelleVorlage)
		End If
		ChangeList.Add(_AktuelleVorlage)

        For Each Eintrag As Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage In ChangeList
            If Eintrag IsNot Nothing Then
                QList.AddRange(Eintrag.Speichern(False, True, Nothing))
            End If
        Next
        DModell.Query(QList, False, False)
        Schliesen()
    End Sub

	Public Property KulturModell As KulturObjekt
		Get
			Return _KulturModell
		End Get
		Set(Wert As KulturObjekt)
			_KulturModell = Wert
			OnPropertyChanged("KulturModell")
			Call VorlageEintragen()
		End Set
	End Property

	''' <summary>
	''' This property and the ones that follow pass straight through to AktuelleVorlage, so they
	''' only have something to act on once VorlageEintragen has chosen a template.
	''' </summary>
	Public Property MaschinenKombi As MaschinenKombi
		Get
			Return AktuelleVorlage.MaschinenKombi
		End Get
		Set(Wert As MaschinenKombi)
			AktuelleVorlage.MaschinenKombi = Wert
		End Set
	End Property

	Public Property Mitarbeiter As Mitarbeiter
		Get
			Return AktuelleVorlage.Mitarbeiter
		End Get
		Set(Wert As Mitarbeiter)
			AktuelleVorlage.Mitarbeiter = Wert
		End Set
	End Property

	Public Property Entfaellt() As Boolean
		Get
			Return AktuelleVorlage.Entfaellt
		End Get
		Set(Wert As Boolean)
			' Besides storing the value, the three flag setters (Entfaellt, Dienstleister,
			' Handarbeiten) copy it into KombiFilter and re-run the machine filter, so the visible
			' combinations follow the option.
			AktuelleVorlage.Entfaellt = Wert
			KombiFilter.Entfällt = Wert
			OnPropertyChanged("Entfaellt")
			Call FilterMaschinenAnwenden()
		End Set
	End Property

    Public Property KombiErstellen() As Boolean
        Get
            Return AktuelleVorlage.KombiErstellen
        End Get
        Set(Wert As Boolean)
            AktuelleVorlage.KombiErstellen = Wert
            OnPropertyChanged("KombiErstellen")
            Call FilterMaschinenAnwenden()

        End Set
    End Property

    Public Property Dienstleister() As Boolean
		Get
			Return AktuelleVorlage.Dienstleister
		End Get
		Set(Wert As Boolean)
			AktuelleVorlage.Dienstleister = Wert
			KombiFilter.Dienstleister = Wert
			OnPropertyChanged("Dienstleister")
			Call FilterMaschinenAnwenden()
		End Set
	End Property

	Public Property Wassermenge As Double
		Get
			Return AktuelleVorlage.Wassermenge
		End Get
		Set(Wert As Double)
			AktuelleVorlage.Wassermenge = Wert
		End Set
	End Property

	Public Property Geschwindigkeit As Double
		Get
			Return AktuelleVorlage.Geschwindigkeit
		End Get
		Set(Wert As Double)
			AktuelleVorlage.Geschwindigkeit = Wert
		End Set
	End Property

	Public Property Handarbeiten() As Boolean
		Get
			Return AktuelleVorlage.Handarbeiten
		End Get
		Set(Wert As Boolean)
			AktuelleVorlage.Handarbeiten = Wert
			KombiFilter.Handarbeiten = Wert
			OnPropertyChanged("Handarbeiten")
			Call FilterMaschinenAnwenden()
		End Set
	End Property

	Public Property ErfassungsBereich As ErfassungsObjekt
		Get
			Return _ErfassungsBereich
		End Get
		Set(Wert As ErfassungsObjekt)
			' The order matters. The template is switched first, then the employee filter, which
			' reads this area's Id. The last machine-filter pass is the one that uses the new
			' Bereich, because VorlageEintragen refreshes the filter while the old Bereich is
			' still set.
			_ErfassungsBereich = Wert
			OnPropertyChanged("ErfassungsBereich")
			Call VorlageEintragen()
			Call FilterMaAnwenden()
			KombiFilter.Bereich = _ErfassungsBereich.ErfassungsBereich
			Call FilterMaschinenAnwenden()
		End Set
	End Property

	Public Property AktuelleVorlage As Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage
		Get
			Return _AktuelleVorlage
		End Get
		Set(Wert As Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage)
			_AktuelleVorlage = Wert

		End Set
	End Property

	Public Property NeueKGruppe As Datenmodel.GrundDaten.KulturGruppen.KulturGruppe

	Public Property KulturGruppenView As ListCollectionView

	''' <summary>
	''' For Neu, the offered groups are the distinct groups of visible cultures whose category key
	''' matches KulturModell.Key. If there are none, no dialog opens.
	''' </summary>
	Public Sub OnMenuEvent(value As ErfassungsOptionEventTyp)
		Select Case value
			Case ErfassungsOptionEventTyp.Neu
				Dim kuListe = DModell.Grunddaten.Kulturen.KulturListe.Values.Where(Function(K) K.Anzeigen AndAlso K.Kulturgruppe?.KulturKategorie IsNot Nothing AndAlso K.Kulturgruppe.KulturKategorie.Key = KulturModell.Key)
				Dim Gruppen As New List(Of Datenmodel.GrundDaten.KulturGruppen.KulturGruppe)
				For Each kult In kuListe
					If Not Gruppen.Contains(kult.Kulturgruppe) Then
						Gruppen.Add(kult.Kulturgruppe)
					End If
				Next
				KulturGruppenView = New ListCollectionView(Gruppen)

				KulturGruppenView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
				If KulturGruppenView.Count > 0 Then
					NeueKGruppe = KulturGruppenView(0)
					Dim GNeuWin = New fwpNeuEGruppe With {.DataContext = Me, .Owner = DModell.MainWindow}
					' The group is only added if the dialog is confirmed and no list entry for
					' that group exists yet.
					If GNeuWin.ShowDialog AndAlso Not KategorieListe.Any(Function(R) R.KGruppe Is NeueKGruppe) Then
						Dim VorlagenListe As List(Of Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage)
						' The templates to copy come from the stored list, not from the edited
						' clones. A category entry copies by category and a group entry copies by
						' group, so unsaved edits are not carried over.
						If KulturModell.KGruppe Is Nothing Then
							VorlagenListe = DModell.Grunddaten.ErfassungsVorlagen.VorlagenListe.Values.Where(Function(EO) EO.KulturKategorie Is KulturModell.KulturKategorie).ToList
						Else
							VorlagenListe = DModell.Grunddaten.ErfassungsVorlagen.VorlagenListe.Values.Where(Function(EO) EO.Kulturgruppe Is KulturModell.KGruppe).ToList
						End If
						For Each EO In VorlagenListe
							Dim NeueOption As Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage = CType(EO.Clone(Nothing), Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage)
							' Each copy gets a fresh id and is bound to the new group instead of a
							' category. It also goes into ChangeList, so the next Speichern
							' persists it.
							NeueOption.CreateNewId()
							NeueOption.KulturKategorie = Nothing
							NeueOption.Kulturgruppe = NeueKGruppe
							OptionenListe.Add(NeueOption)
                            ChangeList.Add(NeueOption)
						Next
						Dim KO As New KulturObjekt With {.KGruppe = NeueKGruppe, .EinsatzbereichListe = MyEinsatzBereichListe, .Parent = Me}
						KategorieListe.Add(KO)
					End If

				End If
		End Select
	End Sub

	''' <summary>
	''' Runs only once both a culture entry and an area are chosen. The outgoing template is queued
	''' first so its edits are not lost. The next one is looked up among the clones by area identity
	''' plus category (for category entries) or group identity (for group entries). If none matches,
	''' a new template is created and queued.
	''' </summary>
	Private Sub VorlageEintragen()

		If _KulturModell Is Nothing OrElse _ErfassungsBereich Is Nothing Then
			Exit Sub
		End If

		If AktuelleVorlage IsNot Nothing Then
			If ChangeList.Contains(AktuelleVorlage) Then
				ChangeList.Remove(AktuelleVorlage)
			End If
			ChangeList.Add(AktuelleVorlage)
		End If

		If _KulturModell.KGruppe Is Nothing Then
			AktuelleVorlage = OptionenListe.
			FirstOrDefault(Function(V) V.Einsatzbereich Is _ErfassungsBereich.ErfassungsBereich _
									   AndAlso V.KulturKategorie = _KulturModell.KulturKategorie)
		Else
			AktuelleVorlage = OptionenListe.
			FirstOrDefault(Function(V) V.Einsatzbereich Is _ErfassungsBereich.ErfassungsBereich _
									   AndAlso V.Kulturgruppe Is _KulturModell.KGruppe)

		End If
		If AktuelleVorlage Is Nothing Then
			AktuelleVorlage = New Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage(DModell.Grunddaten.ErfassungsVorlagen)
			AktuelleVorlage.Betrieb = Betrieb
			AktuelleVorlage.Einsatzbereich = _ErfassungsBereich.ErfassungsBereich

			If _KulturModell.KGruppe IsNot Nothing Then
				AktuelleVorlage.Kulturgruppe = _KulturModell.KGruppe
			Else
				AktuelleVorlage.KulturKategorie = _KulturModell.KulturKategorie
			End If

            ChangeList.Add(AktuelleVorlage)
            OptionenListe.Add(AktuelleVorlage)
		End If
		' Assigning each flag back to itself goes through the setters above. That pushes the new
		' template's values into KombiFilter and refreshes the machine view.
		Dienstleister = AktuelleVorlage.Dienstleister
		Entfaellt = AktuelleVorlage.Entfaellt
		Handarbeiten = AktuelleVorlage.Handarbeiten
		OnPropertyChanged("AktuelleVorlage")
		' Tells the area object to notify its bindings that depend on Parent, so they re-read the
		' parent's state.
		_ErfassungsBereich.OnPropertyChanged("Parent")
	End Sub

    Private Sub FilterMaAnwenden()

        ' For the Pflanzenschutz area, only employees with PSRecht are listed.
        MAFilter.NurPS = If(ErfassungsBereich.Id = Datenmodel.Buchen.BuchungsBereich.Pflanzenschutz, True, False)
		' Assigning the filter again makes the view re-evaluate every employee, including after
		' NurPS changes.
		MitarbeiterView.Filter = AddressOf MAFilter.Filter
		OnPropertyChanged("MaschinenKombi")
	End Sub

	Private Sub FilterMaschinenAnwenden()


        ' The delegate is the same each time, but setting Filter refreshes the view, so changes to
        ' KombiFilter's fields take effect. MaschinenAnzahl is then raised because the count may
        ' have changed.
        MKombiView.Filter = AddressOf KombiFilter.Filter
		OnPropertyChanged("MaschinenAnzahl")

	End Sub

	Private MAFilter As New MitarbeiterFilter()
	Private KombiFilter As New MaschinenKombiFilter

	''' <summary>
	''' Both views wrap the model's live collections, so filtering here changes only what this
	''' dialog shows.
	''' </summary>
	Public Property MKombiView As ListCollectionView = New ListCollectionView(DModell.Grunddaten.MaschinenKombinationen.MaschinenKombiListe.DataCollection)

	Public Property MitarbeiterView As ListCollectionView = New ListCollectionView(DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.DataCollection)
	Public ReadOnly Property MaschinenAnzahl As Integer
		Get
			Return MKombiView.Count
		End Get
	End Property
	Public Property MyEinsatzBereichListe As New List(Of ErfassungsObjekt)

	''' <summary>
	''' Wraps one usage area for binding, exposing its Name and Id.
	''' </summary>
	Public Class ErfassungsObjekt
		Inherits ViewModelMaster

		Public ReadOnly Property Name As String
			Get
				Return ErfassungsBereich.Name
			End Get
		End Property

		Public ReadOnly Property Id As Integer
			Get
				Return ErfassungsBereich.Id
			End Get
		End Property

		Public Property ErfassungsBereich As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement
		Public Property Parent As vmErfassungsOptionen
	End Class

	Public Property KategorieListe As New ObjectModel.ObservableCollection(Of KulturObjekt)

	''' <summary>
	''' Must stay declared after KategorieListe, because field initializers run in textual order and
	''' this view wraps that collection.
	''' </summary>
	Public Property KategorieView As ListCollectionView = New ListCollectionView(KategorieListe)

	''' <summary>
	''' OptionenListe holds the working clones of the templates. ChangeList holds the templates to
	''' save, with the current one moved to the end on each switch.
	''' </summary>
	Private OptionenListe As New List(Of Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage)
	Private ChangeList As New List(Of Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage)

	''' <summary>
	''' One selectable row, either a culture category (KGruppe is Nothing) or a culture group.
	''' </summary>
	Public Class KulturObjekt

		Private _KulturKategorie As Datenmodel.Stammdaten.KulturKategorien.KulturKategorie

		Public Property KulturKategorie() As Datenmodel.Stammdaten.KulturKategorien.KulturKategorie
			Get
				Return _KulturKategorie
			End Get
			Set(Value As Datenmodel.Stammdaten.KulturKategorien.KulturKategorie)
				_KulturKategorie = Value
				' A category's key becomes its sort value, which places it ahead of group rows
				' that keep "ZZZ".
				SortValue = Value.Key
			End Set
		End Property

		Public Property KGruppe As Datenmodel.GrundDaten.KulturGruppen.KulturGruppe

		Public Property EinsatzbereichListe As List(Of ErfassungsObjekt)

		''' <summary>
		''' Forwards to the parent view model, so every row shares one selected area, and setting it
		''' from any row runs the parent's setter.
		''' </summary>
		Public Property ErfassungsBereich As ErfassungsObjekt
			Get
				Return Parent.ErfassungsBereich
			End Get
			Set(Wert As ErfassungsObjekt)
				Parent.ErfassungsBereich = Wert
			End Set
		End Property

		Public Property SortValue As String = "ZZZ"
		Public Property Parent As vmErfassungsOptionen
		Public Property AktuelleVorlage As Datenmodel.GrundDaten.ErfassungsVorlagen.ErfassungsVorlage

		Public ReadOnly Property Name As String
			Get
				If KGruppe Is Nothing Then
					If KulturKategorie.Name = "Obstbau" Then
						Return "Obst- / Weinbau"
					Else
						Return KulturKategorie.Name
					End If
				Else
					Return KGruppe.Name
				End If
			End Get
		End Property

		''' <summary>
		''' A group row reports its category's key. This is what OnMenuEvent compares culture groups
		''' against.
		''' </summary>
		Public ReadOnly Property Key As String
			Get
				If KGruppe Is Nothing Then
					Return KulturKategorie.Key
				Else
					Return KGruppe.KulturKategorie.Key
				End If
			End Get
		End Property
	End Class

	Private Class MitarbeiterFilter
		Public NurPS As Boolean
		''' <summary>
		''' With NurPS set, only visible employees with PSRecht pass. Otherwise every visible
		''' employee passes, and items that are not employees are rejected.
		''' </summary>
		Public Function Filter(item As Object) As Boolean
			Dim MA = TryCast(item, Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter)
			If NurPS Then
				Return MA IsNot Nothing AndAlso MA.Anzeigen AndAlso MA.PSRecht
			End If
			Return MA IsNot Nothing AndAlso MA.Anzeigen
		End Function
	End Class
	Private Class MaschinenKombiFilter
		Public Bereich As Datenmodel.Stammdaten.StammdatenMaster.StammdatenElement
		Public Handarbeiten As Boolean
		Public Dienstleister As Boolean
		Public Entfällt As Boolean
		Public Function Filter(item As Object) As Boolean
			Dim MK = TryCast(item, Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi)
			' Flags are checked in the order Entfaellt, Dienstleister, Handarbeit, and the first
			' one set decides on its own, regardless of Anzeigen or area. For example, a
			' combination marked both Dienstleister and Handarbeit shows exactly when the
			' Dienstleister option is on.
			If MK.Entfaellt Then
				Return Entfällt
			ElseIf MK.Dienstleister Then
				Return Dienstleister
			ElseIf MK.Handarbeit Then
				Return Handarbeiten
			Else
				' Ordinary combinations need Anzeigen and must belong to the very same area object
				' as Bereich.
				Return MK IsNot Nothing AndAlso MK.Anzeigen AndAlso MK.Einsatzbereich Is Bereich
			End If
		End Function
	End Class
End Class
