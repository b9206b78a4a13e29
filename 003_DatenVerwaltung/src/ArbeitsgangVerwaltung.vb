' Manages work operations through a modal window. Show places the control from GetControl in a
' container dialog owned by the main window. GetControl binds that control to this instance and
' applies the filter to a view over the operation collection. Whenever the operations list raises
' MapObjectChanged, the filter is assigned again so the view is rebuilt. OnEdit edits either a new
' object or a clone of the stored one in its own dialog, and saves only when that dialog is
' confirmed.
Imports System.Windows.Controls
Imports System.Windows.Data
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten
Imports Datenmodel

Public Class ArbeitsgangVerwaltung
  Inherits DatenViewMaster

  Public Overrides Sub Show()
    MyBase.Show()
    Dim W As New fwpContainerWindow
    W.Owner = DModell.MainWindow
    W.ChildContainer.Children.Add(GetControl())
    W.ShowDialog()
  End Sub

  Public Overrides Function GetControl() As UserControl
    Dim UC As New ucArbeitsgangverwaltung
    UC.DataContext = Me
    FiltereArbeit()
    Return UC
  End Function


  Public Property ArbeitsgangView As New ListCollectionView(DModell.Grunddaten.Arbeitsgaenge.TaetigkeitsListe.DataCollection)

  Private WithEvents AGListe As Arbeitsgaenge = DModell.Grunddaten.Arbeitsgaenge
  Private Sub AGListe_MapObjectChanged(ID As Guid) Handles AGListe.MapObjectChanged
    FiltereArbeit()
  End Sub
  Public Property AktuellerArbeitsgang As Arbeitsgaenge.Arbeitsgang
  Private Sub FiltereArbeit()
    ' Assigning Filter makes the view evaluate every item again, even when the same delegate is
    ' assigned, so this call also serves as a refresh.
    ArbeitsgangView.Filter = AddressOf ARGFilter.Filter
  End Sub

  Private ARGFilter As New ArbeitsgangFilter
  Public Property FilterModus As FilterModi = FilterModi.Aktiv
  Public Sub OnEdit(ID As Guid?, neu As Boolean)
    Dim vm As New vmArbeitsgang
    If neu Then
      vm.Daten = New Arbeitsgaenge.Arbeitsgang(DModell.Grunddaten.Arbeitsgaenge)
    Else
      AktuellerArbeitsgang = DModell.Grunddaten.Arbeitsgaenge.GetElement(ID)
      ' An ID with no matching element ends the edit silently, without opening the dialog.
      If AktuellerArbeitsgang Is Nothing Then Exit Sub
      ' The dialog works on a clone, so cancelling leaves the stored operation untouched.
      vm.Daten = AktuellerArbeitsgang.Clone
      ' If both references are set, KulturKategorie wins. If neither is set, the mode keeps its
      ' default.
      If vm.Daten.KulturKategorie IsNot Nothing Then
        vm.AktuellerModus = ArbeitsgangTyp.Gruppe
      ElseIf vm.Daten.Kulturgruppe IsNot Nothing Then
        vm.AktuellerModus = ArbeitsgangTyp.Kultur
      End If
    End If
    vm.Daten.ViewModell = vm
    Dim W As New fwpArbeitsgang
    W.DataContext = vm
    ' ShowDialog returns a nullable Boolean, so both False and Nothing skip saving.
    If W.ShowDialog Then
      ' Only the reference that fits the chosen mode is kept, and Bereich is set to match: KB for
      ' group, EZ for culture, and AZ with both references cleared.
      If vm.AktuellerModus = ArbeitsgangTyp.Gruppe Then
        vm.Daten.Kulturgruppe = Nothing
        vm.Daten.Bereich = "KB"
      ElseIf vm.AktuellerModus = ArbeitsgangTyp.Kultur Then
        vm.Daten.KulturKategorie = Nothing
        vm.Daten.Bereich = "EZ"
      Else
        vm.Daten.Kulturgruppe = Nothing
        vm.Daten.KulturKategorie = Nothing
        vm.Daten.Bereich = "AZ"
      End If
      vm.Daten.Speichern()
    End If
  End Sub
  ''' <summary>
  ''' Hides standard and deleted operations. Items that are not an Arbeitsgang are also excluded.
  ''' </summary>
  Private Class ArbeitsgangFilter
    Public Function Filter(item As Object) As Boolean
      Dim A As Arbeitsgaenge.Arbeitsgang = TryCast(item, Arbeitsgaenge.Arbeitsgang)
      If A IsNot Nothing Then
        Return Not A.Standard AndAlso A.Anzeigen
      End If
      Return False
    End Function
  End Class

End Class
