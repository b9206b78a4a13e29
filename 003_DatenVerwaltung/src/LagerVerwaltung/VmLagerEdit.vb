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
''' <summary>
''' Edits one storage site and its cells. DatenOK is true only when the name check and the cell
''' check have both passed.
''' </summary>
Public Class VmLagerEdit
  Inherits ViewModellMaster
  Public Property Daten As LagerStandorte.LagerStandort
  Public Property ZellenListe As New System.Collections.ObjectModel.ObservableCollection(Of VmZelleEdit)
  ''' <summary>
  ''' The view shows only cells whose Anzeigen flag is set, once ZellenFiltern has installed the
  ''' filter.
  ''' </summary>
  Public Property ZellenView As New ListCollectionView(ZellenListe)
  Private Class ZellenFilter
    Public Function Filter(item As Object) As Boolean
      Dim Zelle = TryCast(item, VmZelleEdit)
      If Zelle IsNot Nothing Then Return Zelle.Zelle.Anzeigen
      Return False
    End Function
  End Class
  Private ZellFilter As New ZellenFilter
  Private WithEvents LagerZellenListe As LagerZellen
  Public Sub New()
    Me.LagerZellenListe = DModell.Lagerung.LagerZellen
    Me.LagerView = New System.Windows.Data.ListCollectionView(DModell.Lagerung.LagerStandorte.LagerListe.DataCollection)
  End Sub
  ''' <summary>
  ''' Assigning Filter again makes the view re-evaluate every cell, so cells whose Anzeigen changed
  ''' appear or disappear.
  ''' </summary>
  Private Sub LagerZellenListe_MapObjectChanged(ID As Guid) Handles LagerZellenListe.MapObjectChanged
    Me.ZellenFiltern()
  End Sub
  Public Property LagerView As ListCollectionView
  Public Sub ZellenFiltern()
    Me.ZellenView.Filter = AddressOf Me.ZellFilter.Filter
  End Sub

  Public Sub OnAddZelle()
    Dim LZ = New LagerZellen.LagerZelle(DModell.Lagerung.LagerZellen)
    ' A new cell starts with the storage unit at index 0 as its default.
    LZ.LagerEinheit = DModell.Stammdaten.LagerEinheit.GetElement(0)
    LZ.Lager = Me.Daten
    Me.Daten.Zellen.Add(LZ)
    Dim VZ = New VmZelleEdit With {.Zelle = LZ,
      .Parent = Me}
    ' Back-reference so the cell can reach its editing view model.
    VZ.Zelle.ViewModell = VZ
    Me.ZellenListe.Add(VZ)
  End Sub

  Private bName As Boolean

  Public Function ItemCheck(value As String) As String
    Dim prop As String = ""
    Select Case value
      Case NameOf(Daten.Name)
        ' prop receives the message that is returned to the binding.
        Me.bName = Prüfen.WertCheck(Me.Daten.Name, prop, 3)
    End Select
    Me.OnPropertyChanged(NameOf(Me.DatenOK))
    Return prop
  End Function
  Public Sub DetailCheck()
    Me.bDetails = True
    ' A site with no visible cells never counts as complete.
    If Me.ZellenView.Count = 0 Then Me.bDetails = False
    ' Only cells passing the view filter are checked, so hidden invalid cells do not block saving.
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
      Return Me.bName _
        And Me.bDetails
    End Get
  End Property
  Private bDetails As Boolean
End Class

End Namespace
