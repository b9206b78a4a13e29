' View model for editing one storage location and its cells. Show limits the store list to the
' current farm's undeleted stores and opens the dialog. Choosing a store through AktuellesLager
' wraps each LagerZelle in a VmZelleEdit, re-filters the cell view and re-runs DetailCheck.
' DatenOK combines bName, set by ItemCheck, with bDetails, set by DetailCheck, and OnSpeichern
' saves only when both are true.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.Lagerung
Imports Datenmodel.Lagerung.LagerNutzungen
Imports Datenmodel.ProduktGruppen
Imports ImExport.Darstellung
Imports ProFluraPrint
Namespace LagerVerwaltung
Public Class VmLagerEdit
  Inherits ViewModellMaster
  Public Property Daten As LagerStandorte.LagerStandort
  Public Property ZellenListe As New System.Collections.ObjectModel.ObservableCollection(Of VmZelleEdit)
  ''' <summary>
  ''' Field initializers run in order, so ZellenListe already exists when the view is built over it.
  ''' </summary>
  Public Property ZellenView As New ListCollectionView(ZellenListe)
  Private Class ZellenFilter
    Public Function Filter(item As Object) As Boolean
      Dim Zelle = TryCast(item, VmZelleEdit)
      ' Only cells whose Zelle.Anzeigen is true stay visible; anything that is not a VmZelleEdit
      ' is hidden.
      If Zelle IsNot Nothing Then Return Zelle.Zelle.Anzeigen
      Return False
    End Function
  End Class
  Private ZellFilter As New ZellenFilter
  ''' <summary>
  ''' WithEvents lets a MapObjectChanged from the shared cell collection re-filter this view.
  ''' </summary>
  Private WithEvents LagerZellenListe As LagerZellen
  Public Sub New()
    Me.LagerZellenListe = DModell.Lagerung.LagerZellen
    Me.LagerView = New System.Windows.Data.ListCollectionView(DModell.Lagerung.LagerStandorte.LagerListe.DataCollection)
  End Sub
  ''' <summary>
  ''' Any change re-filters the whole view; the ID is ignored.
  ''' </summary>
  Private Sub LagerZellenListe_MapObjectChanged(ID As Guid) Handles LagerZellenListe.MapObjectChanged
    Me.ZellenFiltern()
  End Sub
  Public Property LagerView As ListCollectionView
  Public Sub ZellenFiltern()
    ' Assigning Filter makes the view re-evaluate every item, so this also serves as a refresh.
    Me.ZellenView.Filter = AddressOf Me.ZellFilter.Filter
  End Sub

  Public Sub OnAddZelle()
    Dim LZ = New LagerZellen.LagerZelle(DModell.Lagerung.LagerZellen)
    ' A new cell takes the element at index 0 of the LagerEinheit list as its default unit.
    LZ.LagerEinheit = DModell.Stammdaten.LagerEinheit.GetElement(0)
    LZ.Lager = Me.Daten
    ' The cell goes into both the store's Zellen and ZellenListe so the model and the view stay in
    ' step. Daten must already be set.
    Me.Daten.Zellen.Add(LZ)
    Dim VZ = New VmZelleEdit With {.Zelle = LZ,
      .Parent = Me}
    VZ.Zelle.ViewModell = VZ
    Me.ZellenListe.Add(VZ)
  End Sub

  Private bName As Boolean

  Public Function ItemCheck(value As String) As String
    Dim prop As String = ""
    Select Case value
      Case NameOf(Daten.Name)
        ' Only the store name is validated here. The text WertCheck leaves in prop is returned for
        ' display. Any other property name leaves bName unchanged but still raises DatenOK.
        Me.bName = Prüfen.WertCheck(Me.Daten.Name, prop, 3)
    End Select
    Me.OnPropertyChanged(NameOf(Me.DatenOK))
    Return prop
  End Function
  Public Sub DetailCheck()
    Me.bDetails = True
    ' An empty filtered view counts as incomplete. Only visible cells are checked, so a hidden
    ' invalid cell does not fail the check.
    If Me.ZellenView.Count = 0 Then Me.bDetails = False
    For Each VmZ As VmZelleEdit In Me.ZellenView
      If Not VmZ.DatenOK Then
        Me.bDetails = False
        Exit For
      End If
    Next
      Me.OnPropertyChanged(NameOf(Me.DatenOK))
  End Sub
  Public ReadOnly Property DatenOK As Boolean
    Get
      ' Both flags must be true. A name that has never been checked keeps bName False and blocks
      ' saving.
      Return Me.bName _
        And Me.bDetails
    End Get
  End Property
  Private bDetails As Boolean

  ''' <summary>
  ''' The stores of the current farm with their cells, for editing (ucLagerEdit).
  ''' </summary>
  Public Sub Show()
    ' Stores are matched to the current farm by reference.
    Me.LagerView.Filter = Function(L) CType(L, LagerStandorte.LagerStandort).Betrieb Is Me.DModell.AktuellerBetrieb AndAlso Not CType(L, LagerStandorte.LagerStandort).geloescht
    Dim W As New fwpContainerWindow With {.Title = "Lager", .Owner = Me.DModell.MainWindow}
    W.ChildContainer.Children.Add(New ucLagerEdit With {.DataContext = Me})
    W.ShowDialog()
  End Sub

  ''' <summary>
  ''' Choosing a store edits a copy of it with its cells.
  ''' </summary>
  Public Property AktuellesLager As LagerStandorte.LagerStandort
    Get
      Return Me.Daten
    End Get
    Set(value As LagerStandorte.LagerStandort)
      Me.Daten = value
      ' Old cell wrappers are discarded. Setting Nothing leaves the list empty, and DetailCheck
      ' then makes bDetails False.
      Me.ZellenListe.Clear()
      If value IsNot Nothing Then
        value.ViewModell = Me
        For Each LZ In value.Zellen
          Dim VZ = New VmZelleEdit With {.Zelle = LZ, .Parent = Me}
          LZ.ViewModell = VZ
          Me.ZellenListe.Add(VZ)
        Next
      End If
      Me.ZellenFiltern()
      Me.OnPropertyChanged(NameOf(Me.Daten))
      Me.OnPropertyChanged(NameOf(Me.AktuellesLager))
      ' Runs last, so validation sees the newly built and filtered cells.
      Me.DetailCheck()
    End Set
  End Property

  Public Sub OnNeuesLager()
    Dim L = New LagerStandorte.LagerStandort(DModell.Lagerung.LagerStandorte) With {.Betrieb = DModell.AktuellerBetrieb, .Name = "Neues Lager"}
    L.CreateNewId()
    ' Assigning through AktuellesLager rather than Daten rebuilds the cell list and raises the
    ' notifications.
    Me.AktuellesLager = L
  End Sub

  ''' <summary>Saves the store together with its cells.</summary>
  Public Sub OnSpeichern()
    If Me.Daten Is Nothing OrElse Not Me.DatenOK Then Exit Sub
    For Each LZ In Me.Daten.Zellen
      ' Cells added by OnAddZelle have no Id yet, so one is created just before saving.
      If LZ.Id Is Nothing Then LZ.CreateNewId()
    Next
    Me.Daten.Speichern(True, True)
    ' Refresh re-applies the farm filter, so the list shows the saved state.
    Me.LagerView.Refresh()
  End Sub
End Class

End Namespace
