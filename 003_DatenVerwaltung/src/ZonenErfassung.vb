' Lets the user mark the fields of one business and harvest year as nitrate or phosphate zones.
' ShowErfassung builds one vmZoneSchlag per visible matching field and preselects it from the
' stored flag. It then shows the dialog and, on OK, writes back and saves only the rows marked as
' changed. Jahr must be set before the call, because it selects the fields. Betrieb is taken from
' the current business when the instance is created.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Data
Imports System.Windows.Media
Imports Datenmodel
Imports DatenVerwaltung.Anbauplan
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten

Public Class ZonenErfassung
  Inherits ViewModellMaster
  Public Jahr As Int32
  Public Betrieb As Betriebe.Betrieb = DModell.AktuellerBetrieb
  Public Sub New()
    SchlagListe = New List(Of vmZoneSchlag)
    SchlagView = New ListCollectionView(SchlagListe)
  End Sub
  Public Property ZeigeP As Boolean
  Public Property ZeigeN As Boolean
  Public Sub ShowErfassung(Modus As ZonenModus)
    For Each S In DModell.Grunddaten.Schlaege.SchlagListe.Values
      ' Betrieb is compared by reference, so only the same business object matches.
      If S.Erntejahr = Jahr AndAlso S.Betrieb Is Betrieb AndAlso S.Anzeigen Then
        Dim V As vmZoneSchlag = New vmZoneSchlag With {.Schlag = S, .Modus = Modus}
        If Modus = ZonenModus.Nitratgebiet Then
          If S.Nitratgebiet Then
            V.Gewaehlt = True
            ' The Gewaehlt setter always sets Verändert, so the flag is cleared here. This keeps
            ' the preselection from counting as a user change.
            V.Verändert = False
          End If
        Else
          If S.Phosphatgebiet Then
            V.Gewaehlt = True
            V.Verändert = False
          End If
        End If
        SchlagListe.Add(V)
      End If
    Next
    If Modus = ZonenModus.Nitratgebiet Then
      ZeigeN = True
    Else
      ZeigeP = True
    End If
    ' The sort uses a nested property path through each row's Schlag.
    SchlagView.SortDescriptions.Add(New SortDescription("Schlag.SchlagNr", ListSortDirection.Ascending))
    Dim fw As New fwpZonenerfassung
    fw.DataContext = Me
    If fw.ShowDialog Then
      For Each vm In SchlagListe
        ' Any assignment to Gewaehlt marks a row, so a row switched on and off again is still
        ' saved.
        If vm.Verändert Then
          If Modus = ZonenModus.Nitratgebiet Then
            vm.Schlag.Nitratgebiet = vm.Gewaehlt
          Else
            vm.Schlag.Phosphatgebiet = vm.Gewaehlt
          End If
          vm.Schlag.Speichern()
        End If
      Next
    End If
  End Sub
  Public Property SchlagListe As List(Of vmZoneSchlag)
  Public Property SchlagView As ListCollectionView
End Class
Public Class vmZoneSchlag
  Inherits ViewModellMaster
  Public Property Schlag As Schlaege.Schlag
  Public Property Gewaehlt As Boolean
    Set(value As Boolean)
      _Gewählt = value
      OnPropertyChanged("Gewaehlt")
      Verändert = True
    End Set
    Get
      Return _Gewählt
    End Get
  End Property
  Private _Gewählt As Boolean
  Public Verändert As Boolean
  Public Property NutzNummer As String
    Set(value As String)

    End Set
    Get
      ' A NutzNummer of zero or below yields Nothing, which shows as empty. The setter ignores its
      ' value.
      If Schlag.NutzNummer > 0 Then Return Schlag.NutzNummer Else Return Nothing
    End Get
  End Property

  Public ReadOnly Property AkzentFarbe As Color
    Get
      ' Nitrate rows are red. Every other mode is yellow.
      If Modus = ZonenModus.Nitratgebiet Then
        Return Colors.Red
      Else
        Return Colors.Yellow
      End If
    End Get

  End Property
  Public Modus As ZonenModus
End Class
