Imports System.Windows.Media
Imports Datenmodel.Betriebsmittel

Namespace Betriebsmittel
	''' <summary>
	''' Wraps one MineralDuenger record for a selection list. Toggling Gewählt writes the record's
	''' Anzeigen flag and saves the record straight away, and Bestand notifies the view when it
	''' changes. Each nutrient brush is built from a colour that appears only when the matching
	''' content is above the threshold. The colour and brush getters read Daten on every access, so
	''' Daten must be assigned before any binding reads them.
	''' </summary>
	Public Class VMMDwahl
		Inherits ViewModellMaster

		Public Property Daten As MineralDuenger
		Public Property Gewählt As Boolean
			Set(value As Boolean)
				' Every toggle is saved at once. Daten must be set before this property is used.
				Daten.Anzeigen = value
				' The save runs on every write, even when the same value is written again.
				Daten.Speichern(True)
			End Set
			Get
				Return Daten.Anzeigen
			End Get
		End Property
		Private _Bestand As Double?
		Public Property Bestand As Double?
			Set(value As Double?)
				_Bestand = value

				' Only Bestand raises PropertyChanged, so changes to Jahr, Löschbar or Gewählt do
				' not refresh bound views.
				OnPropertyChanged("Bestand")
			End Set
			Get
				Return _Bestand
			End Get
		End Property
		Public Property Jahr As Integer?

		Public Property Löschbar As Boolean = False

		Private Farben As New MineralDüngerVW.FarbModell
		''' <summary>
		''' Only contents above 0.9 get a colour: 0.9 stays transparent, 1 is coloured.
		''' </summary>
		Private Schwelle As Double = 0.9
		Public ReadOnly Property NBrush As SolidColorBrush
			Get
				' Each read builds a new brush from NFarbe, and the P, K and Mg pairs below follow
				' the same pattern.
				Return New SolidColorBrush(Me.NFarbe)
			End Get
		End Property
		Public ReadOnly Property NFarbe As Color
			Get
				If Daten.NGehalt > Schwelle Then
					Return Farben.NFarbe
				End If
				Return Colors.Transparent
			End Get
		End Property
		Public ReadOnly Property PBrush As SolidColorBrush
			Get
				Return New SolidColorBrush(Me.PFarbe)
			End Get
		End Property
		Public ReadOnly Property PFarbe As Color
			Get
				If Daten.PGehalt > Schwelle Then
					Return Farben.PFarbe
				End If
				Return Colors.Transparent
			End Get
		End Property

		Public ReadOnly Property KBrush As SolidColorBrush
			Get
				Return New SolidColorBrush(Me.KFarbe)
			End Get
		End Property
		Public ReadOnly Property KFarbe As Color
			Get
				If Daten.KGehalt > Schwelle Then
					Return Farben.KFarbe
				End If
				Return Colors.Transparent
			End Get
		End Property

		Public ReadOnly Property MgBrush As SolidColorBrush
			Get
				Return New SolidColorBrush(Me.MgFarbe)
			End Get
		End Property
		Public ReadOnly Property MgFarbe As Color
			Get
				If Daten.MgGehalt > Schwelle Then
					Return Farben.MgFarbe
				End If
				Return Colors.Transparent
			End Get
		End Property

	End Class
End Namespace
