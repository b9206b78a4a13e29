Imports System.Windows

''' <summary>
''' Storage flag and volume weight of the crop groups; a change is saved at once.
''' </summary>
Public Class ucKulturGruppeLagerung

    Public Sub New()
        InitializeComponent()
        lstGruppen.ItemsSource = Datenmodel.Daten.Instance.Grunddaten.KulturGruppen.KulturGruppenListe.DataCollection
    End Sub

    Private Sub Speichern(sender As Object, e As RoutedEventArgs)
        Dim Gruppe = TryCast(CType(sender, FrameworkElement).DataContext, Datenmodel.GrundDaten.KulturGruppen.KulturGruppe)
        If Gruppe IsNot Nothing Then Gruppe.Speichern()
    End Sub
End Class
