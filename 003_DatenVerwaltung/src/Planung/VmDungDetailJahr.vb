' Wraps one fertilizer or grazing booking for a yearly field plan, giving its quantity, a colour
' and a label that falls back to grazing details.
Imports Datenmodel
Imports Datenmodel.Buchen

Namespace Planung
Public Class VmDungDetailJahr
	Inherits ViewModellMaster
	Public Property Zuordnung As BuchungsZuordnung
	Public Property Mittel As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster
	Public Property Menge As Double
	Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
	Public Property Farbe As Windows.Media.Brush
	''' <summary>
	''' Gives Nothing when no input item is set, so grazing entries show no quantity.
	''' </summary>
	Public Property Umfang As Double?
		Set(value As Double?)

		End Set
		Get
			If Mittel Is Nothing Then
				Return Nothing
			End If
			Return Menge
		End Get
	End Property
	Public ReadOnly Property Name As String
		Get
			' Without an input item, only a grazing booking whose first detail is a WeideDetail
			' gets a label (animal type, then animals, hours and days); otherwise it is empty.
			If Mittel Is Nothing Then
				If Zuordnung.Sammelbuchung.Bereich = BuchungsBereich.Weide Then
					If Zuordnung.Sammelbuchung.Details.Count > 0 Then
						Dim wd As WeideDetail = TryCast(Zuordnung.Sammelbuchung.Details(0), WeideDetail)
						If Not wd Is Nothing Then
							Dim s As String = DModell.Stammdaten.Tierart.GetElement(wd.Tierart.Id).Name & Environment.NewLine
							s &= String.Format("{0} Tiere, {1} Stunden/tägl., {2} Tage ", wd.Tierzahl, wd.Stunden, wd.Tage)
							Return s
						End If
					End If
				End If
				Return ""
			Else
				Return Mittel.Name
			End If
		End Get
	End Property
End Class
End Namespace
