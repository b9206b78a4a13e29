' Edits a single mineral fertilizer record for a dialog. The view model wraps the record in Daten
' and exposes bindable properties that write straight through to it and raise change
' notifications. Setting Daten on a standard record filters both unit views down to units that
' match its liquid flag. Validation is split: the IDataErrorInfo indexer checks the dosing and
' price units, ItemCheck checks the name and nutrient contents, and DatenOK combines the flags
' that both leave behind.
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.Einheiten

Namespace Betriebsmittel
	Public Class VMMineraldünger
		Inherits ViewModellMaster
		Implements ComponentModel.IDataErrorInfo

		Public Property Daten As MineralDuenger
			Get
				Return _Daten
			End Get
			Set(value As MineralDuenger)
				_Daten = value
				'Einheitenlisten auf den Inhalt des Düngemittel anpassen
				'Filter bei Standarddüngemittel anwenden
				If Not _Daten Is Nothing AndAlso _Daten.Standard Then
					' One filter instance serves both views. Since Fluessig is a plain Boolean,
					' NurFluessig is never Nothing here.
					Dim EHsort As New EinheitenFilter
					EHsort.NurFluessig = _Daten.Fluessig
					DosierEHView.Filter = New Predicate(Of Object)(AddressOf EHsort.Filter)
					PreisEHView.Filter = New Predicate(Of Object)(AddressOf EHsort.Filter)
				End If
			End Set
		End Property
		Private _Daten As MineralDuenger

		Public Property Flüssig As Boolean
			Set(value As Boolean)
				Daten.Fluessig = value
				OnPropertyChanged("Flüssig")
			End Set
			Get
				Return Daten.Fluessig
			End Get
		End Property
		Public Property Farben As New MineralDüngerVW.FarbModell
		''' <summary>
		''' Predicate for the unit views. Anything that is not an Einheit is hidden, and Nothing in
		''' NurFluessig shows every unit. Otherwise a unit is kept when its liquid flag equals
		''' NurFluessig.
		''' </summary>
		Private Class EinheitenFilter
			Public NurFluessig As Boolean?
			Public Function Filter(item As Object) As Boolean
				Dim EH As Einheiten.Einheit = TryCast(item, Einheiten.Einheit)
				If Not EH Is Nothing Then
					If NurFluessig Is Nothing Then
						Return True
					Else
						' Id 0 passes in any case, so with NurFluessig True a non-liquid unit with
						' Id 0 is still listed.
						If EH.Id = 0 Then
							Return True
						Else
							Return (EH.istFluessig = NurFluessig)
						End If
					End If
				Else
					Return False
				End If
			End Function
		End Class
		Public ReadOnly Property IstEigen As Boolean
			Get
				'Düngemittel werden als Standard mitgeliefert, können aber nicht geändert/gelöscht werden, nur kopiert
				Return Not Daten.Standard
			End Get
		End Property
		''' <summary>
		''' Both views are built at construction, so they already exist when Daten is assigned and
		''' its filter is set.
		''' </summary>
		Public Property DosierEHView As New ListCollectionView(DModell.Stammdaten.DosierEH.EinheitenListe(EinheitBereich.MDuenger, True))
		Public Property PreisEHView As New ListCollectionView(DModell.Stammdaten.PreisEH.EinheitenListe(EinheitBereich.MDuenger, True))

		Public Property PreisEH As Datenmodel.Stammdaten.Einheiten.Einheit
			Set(value As Datenmodel.Stammdaten.Einheiten.Einheit)
				Daten.PreisEH = value
				OnPropertyChanged("PreisEH")
				OnPropertyChanged("Preis")
			End Set
			Get
				Return Daten.PreisEH
			End Get
		End Property
		Public Property IstOrganisch As Boolean
			Set(value As Boolean)
				Daten.Organisch = value
				OnPropertyChanged("IstOrganisch")
			End Set
			Get
				Return Daten.Organisch
			End Get
		End Property
		''' <summary>
		''' The value is stored as a fraction and shown as a percentage. Entering 60 stores 0.6, and
		''' the getter returns 0.6 * 100 = 60.
		''' </summary>
		Public Property NWirksamkeit As Double
			Set(value As Double)
				Daten.NWirksamkeit = value / 100
				OnPropertyChanged("NWirksamkeit")
			End Set
			Get
				Return Daten.NWirksamkeit * 100
			End Get
		End Property

		Public Property Preis As Double?
			Get
				Return Daten.Preis
			End Get
			Set(value As Double?)
				Daten.Preis = value
			End Set
		End Property
		Public Property DosierEH As Datenmodel.Stammdaten.Einheiten.Einheit
			Set(value As Datenmodel.Stammdaten.Einheiten.Einheit)
				Daten.DosierEH = value
				' The liquid flag follows the chosen dosing unit, and Flüssig raises its own
				' notification.
				Flüssig = value.istFluessig
				OnPropertyChanged("DosierEH")
			End Set
			Get
				Return Daten.DosierEH
			End Get
		End Property
		'Feldvalidierung
		Private bName As Boolean
		''' <summary>
		''' The name check keeps its outcome in bName. Any of the nine nutrient fields triggers a
		''' recount of all nine, and KeinInhalt and DatenOK are announced on every call.
		''' </summary>
		Public Overloads Function ItemCheck(columName As String) As String

			Dim Fehler As String = ""
			Select Case columName
				Case NameOf(Daten.Name)
					bName = Prüfen.WertCheck(Daten.Name, Fehler, 3, False, False, Nothing, 0, False)
				Case NameOf(Daten.NGehalt), NameOf(Daten.PGehalt), NameOf(Daten.KGehalt), NameOf(Daten.MgGehalt), NameOf(Daten.CaGehalt), NameOf(Daten.SGehalt), NameOf(Daten.MnGehalt), NameOf(Daten.BGehalt), NameOf(Daten.ZnGehalt)
					Dim Gehalt = Daten.NGehalt + Daten.PGehalt + Daten.KGehalt _
						+ Daten.MgGehalt + Daten.CaGehalt + Daten.SGehalt + Daten.MnGehalt + Daten.BGehalt + Daten.ZnGehalt
					' Example: all nine contents 0 gives Gehalt 0, so KeinInhalt is True and
					' DatenOK turns False.
					If Gehalt = 0 Then
						KeinInhalt = True
					Else
						KeinInhalt = False
					End If
				Case NameOf(Daten.Preis)
				Case Else

			End Select
			OnPropertyChanged("KeinInhalt")
			OnPropertyChanged("DatenOK")
			Return Fehler
		End Function
		Public Property KeinInhalt As Boolean
		'Prüfung der Preis und Dosierungseinheiten. Wird in Darunterliegenden Feldern erledigt
		Public ReadOnly Property DatenOK As Boolean
			Get
				' bDoEH and bPrEH are set only by the indexer, and bName only by ItemCheck. All
				' start False, so DatenOK stays False until each check has passed once.
				Return bName And Not KeinInhalt And bDoEH And bPrEH
			End Get
		End Property


		Private bInhalt As Boolean
		Private bDoEH As Boolean
		Private bPrEH As Boolean
		'Die Überprüftene Settereigenschaften
		Default Public Overloads ReadOnly Property Item(ByVal columnName As String) As String Implements ComponentModel.IDataErrorInfo.Item

			Get
				Dim Fehler As String = ""
				' Each unit is checked with the other unit passed along, and the outcome is kept
				' for DatenOK.
				Select Case columnName
					Case NameOf(Daten.DosierEH)
						bDoEH = Prüfen.WertCheck(Daten.DosierEH, Fehler, 0, False, False, Daten.PreisEH, 0, False)
						' When the dosing unit passes but the price unit has not, the price unit's
						' notification makes its binding validate again. The next case mirrors
						' this.
						If bDoEH AndAlso Not bPrEH Then OnPropertyChanged(NameOf(PreisEH))

					Case NameOf(Daten.PreisEH)
						bPrEH = Prüfen.WertCheck(Daten.PreisEH, Fehler, 0, False, False, Daten.DosierEH, 0, False)
						If bPrEH AndAlso Not bDoEH Then OnPropertyChanged(NameOf(DosierEH))
					Case NameOf(Daten.Preis)
				End Select
				OnPropertyChanged("DatenOK")
				Return Fehler
			End Get
		End Property
		''' <summary>
		''' No object-level error is reported; messages come only per property.
		''' </summary>
		Public ReadOnly Property [Error] As String Implements ComponentModel.IDataErrorInfo.Error
			Get
				Return ""
			End Get
		End Property

	End Class


End Namespace
