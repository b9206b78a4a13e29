' View model for editing a hop planting record: it offers variety and crop lists limited to the
' hop crop group, and checks the record's fields through IDataErrorInfo. Einrichten must be called
' to attach the two filters. The indexer checks one column per call, stores a pass flag for it,
' and raises DatenOK so bound controls can react as fields are checked.
Imports Datenmodel
Imports Datenmodel.Stuff
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.GrundDaten.Kulturen
Imports System.ComponentModel
Imports System.Windows.Data
Public Class VmHopfenSatz
	Inherits ViewModellMaster
	Implements System.ComponentModel.IDataErrorInfo


	Public Property Daten As Datenmodel.GrundDaten.Saetze.Satz
	''' <summary>
	''' Each view wraps the shared data collection, so the filters set in Einrichten narrow only
	''' these views, not the lists themselves.
	''' </summary>
	Public Property SortenView As New ListCollectionView(DModell.Betriebsmittel.Saatgut.SortenListe.DataCollection)
	Public Property HopfKulturView As New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection)
	Public Sub Einrichten()
		Dim hopF As New HopfenSortenFilter
		SortenView.Filter = AddressOf hopF.Filter
		Dim kulturF As New HopfenKulturFilter
		HopfKulturView.Filter = AddressOf kulturF.Filter
	End Sub

	Public ReadOnly Property PSerweitert As Boolean
		Get
			Return DModell.AktuelleSettings.PSerweitert
		End Get
	End Property
#Region "Fehlerprüfung"
	''' <summary>
	''' All flags start False, so DatenOK stays False until the indexer has been queried for each
	''' checked column and each has passed.
	''' </summary>
	Private bSorte As Boolean
	Private bFläche As Boolean
	Private bJahr As Boolean
	Private bAbstand As Boolean
	Private bRAbstand As Boolean
	Private bErtrag As Boolean


	Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
		Get
			Dim Ergebnis As String = ""
			Select Case columnName
				Case "Sorte"
					If Not Daten.Sorte Is Nothing Then
						bSorte = True
					Else
						bSorte = False
						Ergebnis = "Sorte wählen"
					End If
				Case "Flaeche"
					' The flag takes WertCheck's return value; the message returned is whatever
					' Ergebnis holds after the call.
					bFläche = Prüfen.WertCheck(Daten.Flaeche, Ergebnis, 0, True, False, Nothing, 0, False)
				Case "Pflanzjahr"
					bJahr = Prüfen.WertCheck(Daten.Pflanzjahr, Ergebnis, 0, True, False, Nothing, 0, False)
				Case "Pflanzabstand"
					bAbstand = Prüfen.WertCheck(Daten.Pflanzabstand, Ergebnis, 0, True, False, Nothing, 0, False)
				Case "Reihenabstand"
					bRAbstand = Prüfen.WertCheck(Daten.Reihenabstand, Ergebnis, 0, True, False, Nothing, 0, False)
				Case "Ertrag"
					bErtrag = Prüfen.WertCheck(Daten.Ertrag, Ergebnis, 0, True, False, Nothing, 0, False)
			End Select
			OnPropertyChanged(NameOf(DatenOK))
			Return Ergebnis
		End Get
	End Property
	''' <summary>
	''' Runs the same per-column check as the indexer, so code can validate a field by name.
	''' </summary>
	Public Function ItemCheck(columName As String) As String
		Return Item(columName)
	End Function
	Public ReadOnly Property DatenOK As Boolean
		Get

			Return bSorte = True And bFläche = True And bJahr = True And bAbstand = True And bRAbstand = True
		End Get
	End Property

	Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
		Get
			' Always empty: errors are reported only per column, through the indexer.
			Return ""
		End Get
	End Property

#End Region

	''' <summary>Number of the hop crop group in the crop-group keys.</summary>
	Private Enum KulturGruppe
		hopfen = 70
	End Enum

	Private Class HopfenKulturFilter
		Private KGHopfen As Guid
		Public Sub New()
			KGHopfen = GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, KulturGruppe.hopfen, Nothing).Value
		End Sub
		Public Function Filter(item As Object) As Boolean
			Dim K As GrundDaten.Kulturen.Kultur = TryCast(item, GrundDaten.Kulturen.Kultur)
			' Items that are not crops, or that have no crop group, are left out of the view.
			Return If(K Is Nothing OrElse K.Kulturgruppe Is Nothing, False, K.Kulturgruppe.Id = KGHopfen)
		End Function
	End Class

	Private Class HopfenSortenFilter
		Private KGHopfen As Guid
		Public Sub New()
			KGHopfen = GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, KulturGruppe.hopfen, Nothing).Value
		End Sub
		Public Function Filter(item As Object) As Boolean
			Dim Sorte As Datenmodel.Betriebsmittel.Sorten.Sorte = TryCast(item, Datenmodel.Betriebsmittel.Sorten.Sorte)
			' Varieties without a crop group are left out; the rest are kept only if their group
			' Id matches the hop key.
			Return If(Sorte Is Nothing OrElse Sorte.KulturGruppe Is Nothing, False, Sorte.KulturGruppe?.Id = KGHopfen)
		End Function
	End Class

End Class
