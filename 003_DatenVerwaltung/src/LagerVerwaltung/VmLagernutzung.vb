' View model for one usage of a storage cell. It offers product groups filtered by
' VmLagerAktion.ProduktFilter and sorted by name. It shows the stored volume weight scaled by 100.
' Choosing a product copies that product's volume weight into the usage.
Imports System.Windows.Data
Imports DatenVerwaltung.LagerVerwaltung
Imports Datenmodel
Imports Datenmodel.GrundDaten
Imports Datenmodel.Lagerung
Imports Datenmodel.Lagerung.LagerNutzungen
Namespace LagerVerwaltung
Public Class VmLagernutzung
  Inherits ViewModellMaster
  Public Property Zelle As Datenmodel.Lagerung.LagerZellen.LagerZelle
  Public Property Nutzung As LagerNutzung
  Public Sub New()
    Me.ProduktView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.KulturGruppen.KulturGruppenListe.DataCollection)
    Dim Filter As New VmLagerAktion.ProduktFilter
    Me.ProduktView.Filter = AddressOf Filter.Filter
    Me.ProduktView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
  End Sub
  Public Property ProduktView As ListCollectionView
  Public Property Volumengewicht As Double
    Get
      ' The stored value is scaled by 100 for display: a stored 0.75 shows as 75, and entering 75
      ' stores 0.75.
      Return Me.Nutzung.VolumenGewicht * 100
    End Get
    Set(value As Double)
      Me.Nutzung.VolumenGewicht = value / 100
    End Set
  End Property
  Public Property Produkt As KulturGruppen.KulturGruppe
    Get
      ' Looked up by ProduktId on every read, so the getter follows the usage's current value.
      Return DModell.Grunddaten.KulturGruppen.GetElement(Me.Nutzung.ProduktId)
    End Get
    Set(value As KulturGruppen.KulturGruppe)
      Me.Nutzung.ProduktId = value.Id
      ' ShowVolGewicht is a plain auto-property, so its change is announced manually below. The
      ' field shows only for products with a weight above zero.
      Me.ShowVolGewicht = value.VolumenGewicht > 0
      Me.Nutzung.VolumenGewicht = value.VolumenGewicht
      Me.OnPropertyChanged(NameOf(Me.ShowVolGewicht))
      Me.OnPropertyChanged(NameOf(Me.Volumengewicht))
    End Set
  End Property
  Public Property ShowVolGewicht As Boolean

End Class
End Namespace
