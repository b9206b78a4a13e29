' Gathers the current farm's active, displayed Satzanbau fields for the current year whose main
' crop has category key "G" and is not a Dauerkultur. For each field it sums the area of the
' displayed, active sets and shows the free area in a modal window bound to this view model.
' ShowOverview fills the observable list, and its ListCollectionView sorts the entries by field
' number. The window sets AktuellerSchlag, and OnNeuerAnbau passes that field to NeuerAnbau
' subscribers.
Imports Datenmodel
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.Saetze
Imports System.ComponentModel
Imports System.Windows.Data

Namespace Anbauplan
  Public Class VmLeerflaechen
    Inherits ViewModellMaster

    Public Delegate Sub NeuerAnbauEventHandler(schlag As Schlag)

    Public Event NeuerAnbau As NeuerAnbauEventHandler

    Public Sub New()
      ' The view wraps this same collection, so items added later in ShowOverview appear without
      ' rebinding.
      LeerFlaechenListe = New ObjectModel.ObservableCollection(Of LeerFlaeche)
      FlaechenView = New ListCollectionView(LeerFlaechenListe)
    End Sub

    Public Property LeerFlaechenListe As ObjectModel.ObservableCollection(Of LeerFlaeche)

    Public Property FlaechenView As ListCollectionView

    Public Sub ShowOverview()

      ' The SatzListe null check must stay here, because the Aggregate below enumerates that list.
      Dim GemueseSchlaege = From S In DModell.Grunddaten.Schlaege.SchlagListe.Values
                 Where S.Betrieb Is DModell.AktuellerBetrieb AndAlso S.Aktiv AndAlso
                       S.Erntejahr = DModell.AktuellesJahr AndAlso
                       S.Anzeigen AndAlso
                       S.Satzanbau AndAlso
                       S.SatzListe IsNot Nothing AndAlso
                       S.Hauptkultur.Kulturgruppe.KulturKategorie.Key = "G" AndAlso
                       S.Hauptkultur.Dauerkultur = False


      For Each Schlag In GemueseSchlaege
        ' Summing an empty filtered set yields 0, so a field with no matching sets counts as fully
        ' free.
        Dim Groesse = Aggregate S In Schlag.SatzListe
                          Where S.Anzeigen AndAlso S.Aktiv
                          Into Sum(S.Flaeche)

        Dim lFlaeche As New LeerFlaeche(Schlag, Groesse)

        LeerFlaechenListe.Add(lFlaeche)

      Next

      FlaechenView.SortDescriptions.Add(New SortDescription("Schlag.SchlagNr", System.ComponentModel.ListSortDirection.Ascending))

      Dim win As New fwpLeerFlaechen With {
        .Owner = DModell.MainWindow,
        .DataContext = Me
      }

      ' ShowDialog blocks until the window closes.
      win.ShowDialog()

    End Sub

    Public Property AktuellerSchlag As LeerFlaeche

    Public Sub OnNeuerAnbau()

      ' With no selection, no event is raised.
      If AktuellerSchlag IsNot Nothing Then
        RaiseEvent NeuerAnbau(AktuellerSchlag.Schlag)
      End If


    End Sub

    Public Class LeerFlaeche

      Public Sub New(schlag As Schlag, belegt As Double)

        Me.Schlag = schlag
        Me.Belegt = belegt

        ' Rounding to two places and then clamping at zero keeps overbooked fields from showing
        ' negative free area.
        Frei = System.Math.Round(schlag.Flaeche - belegt, 2)

        If Frei < 0 Then Frei = 0

        ' For Flaeche 2.0 and belegt 0.5, Frei is 1.5 and FreiProzent is 0.25; with nothing
        ' planted, Frei equals Flaeche and the value is 0.
        FreiProzent = If(Frei < schlag.Flaeche, 1 - Frei / schlag.Flaeche, 0)

      End Sub

      Public Property Belegt As Double

      Public Property Schlag As Schlag

      Public Property Frei As Double

      Public Property FreiProzent As Double

      Public ReadOnly Property HatFrei As Boolean
        Get
          Return Frei > 0
        End Get
      End Property

    End Class
  End Class
End Namespace
