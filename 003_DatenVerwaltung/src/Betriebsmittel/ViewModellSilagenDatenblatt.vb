' Lists every mineral fertilizer as a VMMDwahl wrapper in MDListe, shown through a name-sorted
' ListCollectionView. The view is filtered by one shared MDüngerFilter that combines selection
' state and nutrient category. Changing either mode, or a MapObjectChanged event from the model
' list, reassigns the predicate so the view re-evaluates. Editing works on a clone inside a modal
' dialog, and only a confirmed dialog saves it and swaps its wrapper into the list. Stock values
' are kept on the wrappers and carried forward from them.
Imports System.ComponentModel
Imports System.Windows.Data
Imports System.Windows.Media
Imports Datenmodel
Imports Datenmodel.Betriebsmittel.BetriebsmittelJahresStartMengen
Imports Datenmodel.Stammdaten.Einheiten.Einheit
Imports System.Windows.Media.Animation
Imports System.Runtime.CompilerServices
Imports DatenVerwaltung.Ackerbau
Imports DatenVerwaltung.Betriebsmittel.MineralDüngerVW
Imports System.Windows.Controls.Primitives
Imports Datenmodel.Ackerbau
Imports Datenmodel.Stammdaten.Einheiten
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Kalender
Imports Datenmodel.Feldinventar


Namespace Betriebsmittel
	Public Class MineralDüngerVW
		Inherits VMBetriebsmittelMaster

		''' <summary>
		''' Filtert Untervenge in ein View vom Type der  Untermenge  
		''' </summary>
		Public Class MDüngerFilter
			Public FilterModus As FilterModi
			Public InhaltModus As MDInhalte = MDInhalte.Alle

			''' <summary>
			''' Works in two stages: selection state first, then, for anything still shown, the
			''' nutrient category.
			''' </summary>
			Public Function Filter(item As Object) As Boolean
				Dim MView As VMMDwahl = TryCast(item, VMMDwahl)

				' Entries whose Id text contains twelve consecutive zeros are hidden in every
				' mode.
				If MView.Daten.Id.ToString.Contains("000000000000") Then
					Return False
				End If

				' Aktiv shows chosen entries, Ausgeblendet shows unchosen ones, and any other mode
				' shows all.
				If FilterModus = FilterModi.Aktiv Then
					Filter = MView.Gewählt
				ElseIf FilterModus = FilterModi.Ausgeblendet Then
					Filter = Not MView.Gewählt
				Else
					Filter = True
				End If

				' The result is reset to False, and only a matching category returns True.
				' Presence means a content above 0, and absence means below 1. Example: N 20, P
				' 0.5, K 0 matches both N and NP, because 0.5 counts as present and as absent.
				If Filter AndAlso Not InhaltModus = MDInhalte.Alle Then
					Filter = False

					Select Case InhaltModus
						Case MDInhalte.N
							If MView.Daten.NGehalt > 0 And
							MView.Daten.PGehalt < 1 And
							MView.Daten.KGehalt < 1 Then Return True
						Case MDInhalte.NK
							If MView.Daten.NGehalt > 0 And
							MView.Daten.PGehalt < 1 And
							MView.Daten.KGehalt > 0 Then Return True
						Case MDInhalte.NP
							If MView.Daten.NGehalt > 0 And
							MView.Daten.PGehalt > 0 And
							MView.Daten.KGehalt < 1 Then Return True
						Case MDInhalte.NPK
							If MView.Daten.NGehalt > 0 And
							MView.Daten.PGehalt > 0 And
							MView.Daten.KGehalt > 0 Then Return True
						Case MDInhalte.P
							If MView.Daten.NGehalt < 1 And
							MView.Daten.PGehalt > 0 And
							MView.Daten.KGehalt < 1 Then Return True
						Case MDInhalte.PK
							If MView.Daten.NGehalt < 1 And
							MView.Daten.PGehalt > 0 And
							MView.Daten.KGehalt > 0 Then Return True
						Case MDInhalte.K
							If MView.Daten.NGehalt < 1 And
							MView.Daten.PGehalt < 1 And
							MView.Daten.KGehalt > 0 Then Return True
						' These two categories use the record's flag and ignore the N, P and K
						' contents.
						Case MDInhalte.Organische
							Return MView.Daten.Organisch
						Case MDInhalte.Blattdünger
							Return MView.Daten.BlattDuenger
						' Any other category leaves the result False.
						Case Else
					End Select
				End If

			End Function
		End Class

		''' <summary>
		''' Fixed display colors per nutrient. Each brush getter builds a new brush on every read.
		''' </summary>
		Public Class FarbModell
			Public ReadOnly Property NFarbe As Color
				Get
					Return Colors.LightSalmon
				End Get
			End Property
			Public ReadOnly Property NBrush As SolidColorBrush
				Get
					Return New SolidColorBrush(NFarbe)
				End Get
			End Property
			Public ReadOnly Property PFarbe As Color
				Get
					Return Colors.Yellow
				End Get
			End Property
			Public ReadOnly Property PBrush As SolidColorBrush
				Get
					Return New SolidColorBrush(PFarbe)
				End Get
			End Property
			Public ReadOnly Property KFarbe As Color
				Get
					Return Colors.SkyBlue
				End Get
			End Property
			Public ReadOnly Property KBrush As SolidColorBrush
				Get
					Return New SolidColorBrush(KFarbe)
				End Get
			End Property
			Public ReadOnly Property MgFarbe As Color
				Get
					Return Colors.LightGreen
				End Get
			End Property
			Public ReadOnly Property MgBrush As SolidColorBrush
				Get
					Return New SolidColorBrush(MgFarbe)
				End Get
			End Property
		End Class

		Private MDFilter As New MDüngerFilter
		''' <summary>
		''' Held WithEvents only so MapObjectChanged can trigger refiltering.
		''' </summary>
		Private WithEvents _MDListe As MineralduengerListe = DModell.Betriebsmittel.Mineralduenger

		Private _InhaltFilter As MDInhalte

		''' <summary>
		''' InhaltFilter and MDInhalt keep separate backing fields but write the same InhaltModus,
		''' so the last one set decides the filter.
		''' </summary>
		Public Property InhaltFilter As MDInhalte
			Set(value As MDInhalte)
				_InhaltFilter = value
				MDFilter.InhaltModus = _InhaltFilter
				FiltereMD()
			End Set
			Get
				Return _InhaltFilter
			End Get
		End Property
		Private MDListe As New ObjectModel.ObservableCollection(Of VMMDwahl)

		Public Property MineraldüngerView As New ListCollectionView(MDListe)
		Private _AktuellerMD As VMMDwahl
		''' <summary>
		''' Mirrors the wrapper's record into AktuellesMittel. Nothing, or a failure while setting,
		''' clears it.
		''' </summary>
		Public Shadows Property AktuellerMD() As VMMDwahl
			Set(value As VMMDwahl)
				Try

					_AktuellerMD = value
					If Not value Is Nothing Then
						AktuellesMittel = value.Daten
					Else
						AktuellesMittel = Nothing
					End If
				Catch ex As Exception
					AktuellesMittel = Nothing
				End Try
			End Set
			Get
				Return _AktuellerMD
			End Get
		End Property

		''' <summary>
		''' Opens the edit dialog for a new or existing record.
		''' </summary>
		Public Overrides Sub OnItemEdit(Id As Guid?, Neu As Boolean)

			Dim VM As New VMMineraldünger
			'Zentrale Stelle am MDListe Clone oder neu Anlegen

			If Neu Then
				' A new record gets element 0 of each unit list as its default units.
				VM.Daten = New MineralDuenger(DModell.Betriebsmittel.Mineralduenger)
				'Defaultwerte
				VM.Daten.DosierEH = DModell.Stammdaten.DosierEH.GetElement(0)
				VM.Daten.PreisEH = DModell.Stammdaten.PreisEH.GetElement(0)
			Else

				AktuellesMittel = DModell.Betriebsmittel.Mineralduenger.GetElement(Id.Value)

				If AktuellesMittel Is Nothing Then Exit Sub
				' The dialog edits a clone, so cancelling leaves the stored record untouched.
				VM.Daten = AktuellesMittel.Clone
			End If

			VM.Daten.ViewModell = VM

			Dim fwp As New fwpMineraldünger
			fwp.DataContext = VM
			fwp.Owner = DModell.MainWindow

			' The clone is saved only when the dialog result is True.
			If fwp.ShowDialog Then

				'Der View wird die geänderten Daten nachher bereits kennen
				VM.Daten.Speichern(True)

				If Not Neu Then
					' The old wrapper is found by Id and replaced by a fresh one around the saved
					' record, so its selection and stock values are not carried over.
					MDListe.Remove(MDListe.FirstOrDefault(Function(MD) MD.Daten.Id = VM.Daten.Id))
				End If
				MDListe.Add(New VMMDwahl With {.Daten = VM.Daten})
			End If
		End Sub
		Public Sub OnMittelDelete()
			' Deletes only after the confirmation question returns True.
			If AktuellerMD Is Nothing OrElse Not Prüfen.Rückfrage(AktuellerMD.Daten, "") Then Exit Sub
			AktuellerMD.Daten.Delete()
		End Sub


		''' <summary>
		''' The wrappers are added before the filter is set. The Aktiv filter falls back to Alle
		''' when nothing is chosen.
		''' </summary>
		Sub New()
			For Each Item As MineralDuenger In DModell.Betriebsmittel.Mineralduenger.MDListe.Values
				MDListe.Add(New VMMDwahl With {.Daten = Item})
				MittelListe.Add(Item)
			Next

			EinzelLager = DModell.AktuelleSettings.MDLagerEinzelbetrieb

			Verwaltungtext = "Mineral- und Handelsdüngerverwaltung"
			FilterModus = FilterModi.Aktiv
			If MineraldüngerView.Count = 0 Then FilterModus = FilterModi.Alle
			MineraldüngerView.SortDescriptions.Add(New SortDescription("Daten.Name", ListSortDirection.Ascending))
			Try
				' The first entry in the sorted, filtered view is selected. An empty view throws,
				' and the exception is swallowed, leaving no selection.
				AktuellerMD = (From MD In MineraldüngerView)(0)
			Catch ex As Exception

			End Try
			' This runs last, so the stock values can find the wrappers they belong to.
			AusbringwerteLaden()
			BestandswerteErrechnen()
		End Sub
		Private _FModus As FilterModi
		Public Overrides Property FilterModus As FilterModi
			Get
				Return _FModus
			End Get
			Set(value As FilterModi)
				_FModus = value
				MDFilter.FilterModus = _FModus
				FiltereMD()
			End Set
		End Property
		Private _MDinhalt As MDInhalte
		Public Property MDInhalt As MDInhalte
			Set(value As MDInhalte)
				_MDinhalt = value
				MDFilter.InhaltModus = _MDinhalt
				FiltereMD()
			End Set
			Get
				Return _MDinhalt
			End Get
		End Property

		Private MDJahr As BetriebsmittelJahresStartMenge

		Private Sub _MDListe_MapObjectChanged(ID As System.Guid) Handles _MDListe.MapObjectChanged
			FiltereMD()
		End Sub
		Public Sub FiltereMD()
			' Changing the filter's fields alone does not refresh the view. Assigning a new
			' predicate makes it filter again.
			MineraldüngerView.Filter = New Predicate(Of Object)(AddressOf MDFilter.Filter)
		End Sub

		Public Overrides Sub OnBestandFortschreiben()
			ZeigeErweitertesNeu = False

			' Only wrappers with a stock above 0 are transferred, so entries cleared to Nothing
			' are skipped.
			If FrageBestandÜbertragen() Then
				For Each VMwahl In MDListe
					If VMwahl.Bestand.HasValue Then
						If VMwahl.Bestand > 0 Then
							BestandÜbertragen(VMwahl.Daten, VMwahl.Bestand.Value)
						End If
					End If
				Next
			End If
		End Sub

		Public Overrides Sub MittelBestand(Menge As Double, BM As BetriebsmittelElementMaster)
			Try
				' The wrapper is matched by reference, not by Id. If no wrapper holds BM, the
				' exception is caught and nothing is set.
				MDListe.FirstOrDefault(Function(MD) MD.Daten Is BM).Bestand = Menge
			Catch ex As Exception

			End Try
		End Sub
		Public Overrides Sub BestandswerteClear()
			If MDListe Is Nothing Then Exit Sub
			For Each VW In MDListe
				' Nothing marks the stock as unknown, which OnBestandFortschreiben skips.
				VW.Bestand = Nothing
			Next
		End Sub
	End Class
End Namespace
