' Lists, for the current year and farm, each field number shared by several non-deleted field
' records, and lets the user pick the active use in a modal window. GetControl builds the groups
' and returns the view bound to this object, Show hosts it in a dialog, and Speichern saves only
' entries whose Aktiv flag changed before calling Close, which closes the window and reloads the
' data.
Imports Datenmodel
Imports Datenmodel.GrundDaten

Public Class AktiverSchlag
	Inherits DatenViewMaster
	Private fLeer As fwpContainerWindow
	Public Overrides Function GetControl() As System.Windows.Controls.UserControl
		Dim Ergebnis As ucAktiveNutzung
		Dim Auswertung = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
							Where S.Erntejahr = DModell.AktuellesJahr AndAlso S.geloescht = False AndAlso S.Betrieb Is DModell.AktuellerBetrieb
							Group By S.SchlagNr
							Into Nutz = Group, Anz = Count()
		' Starts at 0 and is raised before each group, so groups are numbered 1, 2, 3 and named
		' G1, G2, G3.
		Dim GruppenNr As Integer	'Wert noch nicht belegt
		For Each Eintrag In Auswertung
			If Eintrag.Anz > 1 Then
				GruppenNr += 1
				Dim bAktiveNutzung = False
				Dim Gruppe As New SchlagGruppe
				Gruppe.Gruppe = GruppenNr
				For Each Bewirtschaftung In Eintrag.Nutz
					' The record with NutzNummer 0 gives the group its name and number; if a group
					' has none, these stay at their defaults.
					If Bewirtschaftung.NutzNummer = 0 Then
						Gruppe.Name = Bewirtschaftung.Name
						Gruppe.SchlagNr = Bewirtschaftung.SchlagNr
					End If
					Dim SchlagDaten As New SchlagDaten(Me) With {.Schlag = Bewirtschaftung.Clone(Nothing), .GruppenName = "G" & GruppenNr}
					With SchlagDaten
						' Keeps at most one active entry per group: three active records become
						' one active and two inactive. Setting Schlag.Aktiv directly skips the
						' Aktiv setter, so the dialog is not marked as changed.
						If .Schlag.Aktiv = True Then
							If bAktiveNutzung = True Then
								.Schlag.Aktiv = False
							Else
								bAktiveNutzung = True
							End If
						End If
					End With
					Gruppe.Schläge.Add(SchlagDaten)
				Next
				GruppenListe.Add(Gruppe)
			End If
		Next
		GruppenView.SortDescriptions.Add(New System.ComponentModel.SortDescription(NameOf(SchlagGruppe.SchlagNr), System.ComponentModel.ListSortDirection.Ascending))
		Ergebnis = New ucAktiveNutzung
		Ergebnis.DataContext = Me
		Return Ergebnis
	End Function
	Public Overrides Sub Show()
		MyBase.Show()
		fLeer = New fwpContainerWindow
		fLeer.Owner = DModell.MainWindow
		fLeer.Content = GetControl()
		fLeer.Title = "Aktive Nutzung"
		' Cleared after the base Show, so only user edits through SchlagDaten.Aktiv set it again.
		SpeichernAbfragen = False
		fLeer.ShowDialog()
	End Sub
	Public Overrides Sub Speichern()
		For Each Gruppe In GruppenListe
			For Each SDaten In Gruppe.Schläge
				' Compares with the model record of the same Id and saves only entries whose flag
				' differs.
				If DModell.Grunddaten.Schlaege.GetSchlag(SDaten.Schlag.Id).Aktiv = SDaten.Schlag.Aktiv Then Continue For
				SDaten.Schlag.Speichern()
			Next
		Next
		MyBase.Speichern("Aktive Schläge")
		Close()
	End Sub

	Public Sub Close()
		If Not fLeer Is Nothing Then
			fLeer.Close()
			fLeer = Nothing
		End If
		ReloadData()
	End Sub
	Public Class SchlagGruppe
		Public Property SchlagNr As Integer
		Public Property Name As String
		Public Property Schläge As New ObjectModel.ObservableCollection(Of SchlagDaten)
		Public Property Gruppe As Integer
		Public Property SchlagView As New System.Windows.Data.ListCollectionView(Schläge)
		Public Sub New()
			SchlagView.SortDescriptions.Add(New System.ComponentModel.SortDescription(NameOf(SchlagDaten.Nummer), System.ComponentModel.ListSortDirection.Ascending))
		End Sub
	End Class

	Public Class SchlagDaten
		Inherits ViewModellMaster
		Private Parent As AktiverSchlag
		Public Sub New(P As AktiverSchlag)
			Parent = P
		End Sub
		Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
		Public Property GruppenName As String
		Public Property Aktiv As Boolean
			Get
				Return Schlag.Aktiv
			End Get
			Set(value As Boolean)
				Parent.SpeichernAbfragen = True
				Schlag.Aktiv = value
				OnPropertyChanged(NameOf(Aktiv))
			End Set
		End Property
		Public ReadOnly Property Nummer As Integer
			Get
				' NutzNummer 0 is shown as 1, so it sorts among the first entries of its group.
				Return If(Schlag.NutzNummer = 0, 1, Schlag.NutzNummer)
			End Get
		End Property
	End Class

	Public Property GruppenListe As New List(Of SchlagGruppe)
	Public Property GruppenView As New System.Windows.Data.ListCollectionView(GruppenListe)
End Class
