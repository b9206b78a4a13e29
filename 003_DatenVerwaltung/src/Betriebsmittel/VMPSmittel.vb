Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports Datenmodel.GrundDaten
Imports Datenmodel.Stammdaten.GefahrenKlassen

Namespace Betriebsmittel
    ''' <summary>
    ''' Edit model of one plant-protection product (fwpPSMittel) with its active substances
    ''' (ucPSWirkstoffe) and hazard symbols.
    ''' </summary>
    Public Class VMPSmittel
        Inherits ViewModellMaster

        Public Sub New(Parent As PSMittelVW)
            Me.Parent = Parent
            WirkstoffView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))
        End Sub

        Public ReadOnly Property Parent As PSMittelVW
        Public Property Daten As Datenmodel.Betriebsmittel.PsMittel
        Public Property WirkGruppenvalue As Integer

        ''' <summary>The product's hazard symbols; changes are written to the product.</summary>
        Public WithEvents GefahrenSymbole As New ObservableCollection(Of GefahrenKlasse)

        Private Sub GefahrenSymbole_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles GefahrenSymbole.CollectionChanged
            Daten.GefahrenSymbole.Clear()
            Daten.GefahrenSymbole.AddRange(GefahrenSymbole)
        End Sub

        Public Property WirkstoffView As New ListCollectionView(DModell.Grunddaten.PSWirkstoffe.WirkstoffListe.DataCollection)
        Public Property AktuellerWirkstoff As PSWirkstoffe.PSwirkstoff
        Public Property WirkstoffMenge As Double
        Public Property WirkstoffEinheit As String = "g/l"
        Public Property AktuellerGehalt As PSWirkstoffGehalte.PSWirkstoffGehalt
        Public Property NeuerWirkstoffName As String

        ''' <summary>
        ''' Fills the product's list with the stored active-substance contents of the product.
        ''' </summary>
        Public Sub WirkstoffListeLaden()
            Daten.WirkstoffListe.Clear()
            If DModell.Grunddaten.PSWirkstoffGehalte Is Nothing OrElse Daten.Id Is Nothing Then Exit Sub
            For Each G In DModell.Grunddaten.PSWirkstoffGehalte.GehaltsListe.Values.Where(Function(x) Not x.geloescht AndAlso x.PSMittel IsNot Nothing AndAlso x.PSMittel.Id = Daten.Id)
                Daten.WirkstoffListe.Add(G)
            Next
        End Sub

        ''' <summary>Adds the chosen active substance with the entered amount.</summary>
        Public Sub OnAddWirkstoff()
            If AktuellerWirkstoff Is Nothing Then Exit Sub
            Dim G As New PSWirkstoffGehalte.PSWirkstoffGehalt(DModell.Grunddaten.PSWirkstoffGehalte) With {
                .PSMittel = Daten, .Wirkstoff = AktuellerWirkstoff, .Menge = WirkstoffMenge, .Einheit = WirkstoffEinheit}
            G.CreateNewId()
            Daten.WirkstoffListe.Add(G)
        End Sub

        ''' <summary>Removes the chosen content; a stored one is marked deleted.</summary>
        Public Sub OnRemoveWirkstoff()
            If AktuellerGehalt Is Nothing Then Exit Sub
            Daten.WirkstoffListe.Remove(AktuellerGehalt)
            If Not AktuellerGehalt.Insert Then
                AktuellerGehalt.geloescht = True
                AktuellerGehalt.Speichern()
            End If
            AktuellerGehalt = Nothing
        End Sub

        ''' <summary>Creates an active substance that is not in the list yet and selects it.</summary>
        Public Sub OnWirkstoffErzeugen()
            Dim Fehler As String = ""
            If Not Prüfen.WertCheck(NeuerWirkstoffName, Fehler, PrüfTyp.Name) Then
                MsgBox(Fehler, MsgBoxStyle.Information, "ProFlura")
                Exit Sub
            End If
            Dim W As New PSWirkstoffe.PSwirkstoff(DModell.Grunddaten.PSWirkstoffe) With {.Name = NeuerWirkstoffName}
            W.CreateNewId()
            W.Speichern()
            AktuellerWirkstoff = W
            NeuerWirkstoffName = ""
            OnPropertyChanged(NameOf(AktuellerWirkstoff))
            OnPropertyChanged(NameOf(NeuerWirkstoffName))
        End Sub
    End Class
End Namespace
