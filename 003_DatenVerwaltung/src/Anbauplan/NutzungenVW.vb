Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.GrundDaten

Namespace Anbauplan
    ''' <summary>
    ''' Starts the next crop year of a farm: every first use of the farm's latest year is copied
    ''' into the following year (Schlag.FolgeKopie). Fields that the copy leaves fallow get the
    ''' crop chosen in fwpNeuesJahrSingle, if one is chosen.
    ''' </summary>
    Public Class NutzungenVW
        Inherits ViewModellMaster

        Public Property NeuesJahr As Integer
        Public Property KulturView As New ListCollectionView(DModell.Grunddaten.Kulturen.KulturListe.DataCollection) With {
            .Filter = Function(K) CType(K, Kulturen.Kultur).Anzeigen}
        ''' <summary>Crop for the fields that become fallow; Nothing leaves them fallow.</summary>
        Public Property NeueKultur As Kulturen.Kultur

        ''' <summary>
        ''' Returns the new year, or Nothing when the farm has no fields or the dialog is cancelled.
        ''' </summary>
        Public Function OnNeuesAnbaujahr(Betrieb As Betriebe.Betrieb) As Integer?
            Dim Felder = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Betrieb Is Betrieb AndAlso S.Anzeigen AndAlso Not S.geloescht).ToList
            If Felder.Count = 0 Then
                MsgBox("Der Betrieb hat noch keine Schläge.", MsgBoxStyle.Information, "ProFlura")
                Return Nothing
            End If
            Dim LetztesJahr = Felder.Max(Function(S) S.Erntejahr)
            NeuesJahr = LetztesJahr + 1
            KulturView.SortDescriptions.Add(New ComponentModel.SortDescription("Name", ComponentModel.ListSortDirection.Ascending))

            Dim w As New fwpNeuesJahrSingle With {.DataContext = Me, .Owner = DModell.MainWindow}
            If Not w.ShowDialog Then Return Nothing

            Dim Brache = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 219, Nothing)
            Dim Querys As New List(Of Datenbank.Query)
            For Each S In Felder.Where(Function(x) x.Erntejahr = LetztesJahr AndAlso x.NutzNummer = 0)
                Dim F = S.FolgeKopie(False)
                F.Erntejahr = NeuesJahr
                If NeueKultur IsNot Nothing AndAlso F.Hauptkultur IsNot Nothing AndAlso F.Hauptkultur.Id = Brache Then
                    F.Hauptkultur = NeueKultur
                    F.Ertrag = NeueKultur.Ertrag
                End If
                Querys.AddRange(F.Speichern(False, True, Nothing))
                If F.SatzListe IsNot Nothing Then
                    For Each Sa In F.SatzListe
                        Querys.AddRange(Sa.Speichern(False, True, Nothing))
                    Next
                End If
            Next
            DModell.Query(Querys, False, False)
            Return NeuesJahr
        End Function
    End Class
End Namespace
