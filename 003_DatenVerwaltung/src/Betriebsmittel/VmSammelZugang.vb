' Collects several supply entries under one shared date, supplier and delivery note number, then
' saves each one as its own record once the dialog is confirmed. ShowSammelerfassung sets the date
' to today, clears the supplier, filters the supplier view and opens the dialog bound to this
' object. While the dialog is open, OnAdd and OnRemove change the entry list. DatenOK combines the
' check of every entry, and EingabePrüfen raises its change notification so bindings read it
' again.
Imports Datenmodel

Namespace Betriebsmittel
Public Class VmSammelZugang
    Inherits ViewModellMaster

    Public Sub New()
        LieferantenView = New System.Windows.Data.ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
        ZugangListe = New ObjectModel.ObservableCollection(Of VmBetriebsmittelZugang)
    End Sub

    Public Property Datum As Date
    Public Property Lieferant As Datenmodel.GrundDaten.Betriebe.Betrieb

    Public Property LieferscheinNr As String

    Public Property LieferantenView As System.Windows.Data.ListCollectionView
    Public Property ZugangListe As ObjectModel.ObservableCollection(Of VmBetriebsmittelZugang)


    Public Sub ShowSammelerfassung()
        Dim Dialog As New fwpSammelZugang
        ' Now.Date drops the time of day, so every record gets midnight of today.
        Datum = Now.Date

        Dim TempFilter As New LieferantenFilter
        ' The filter is set again on each call, so the dialog only offers companies marked as
        ' suppliers.
        LieferantenView.Filter = AddressOf TempFilter.Filter
        Lieferant = Nothing
        Dialog.Owner = DModell.MainWindow
        Dialog.DataContext = Me
        ' ShowDialog returns a nullable Boolean, and Nothing counts as False here, so records are
        ' saved only when the dialog is confirmed.
        If Dialog.ShowDialog() Then
            For Each Zugang As VmBetriebsmittelZugang In ZugangListe
                Dim Eintrag As New Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge(DModell.Betriebsmittel.ZuAbGaenge)
                Eintrag.CreateNewId()
                Eintrag.Aufnehmer = DModell.AktuellerBetrieb
                Eintrag.Datum = Datum
                Eintrag.Lieferant = Lieferant
                Eintrag.LieferscheinNr = LieferscheinNr
                Eintrag.Menge = Zugang.Menge
                Eintrag.Mittel = Zugang.AktuellesMittel
                ' The price is copied only when one was entered; otherwise the record keeps its
                ' own value.
                If Zugang.Preis.HasValue Then Eintrag.Preis = Zugang.Preis
                Eintrag.Speichern(True, True, Nothing)
            Next
        End If

    End Sub

    Private Class LieferantenFilter
        Public Function Filter(ByVal item As Object) As Boolean
            Dim ThisBetrieb As Datenmodel.GrundDaten.Betriebe.Betrieb = TryCast(item, Datenmodel.GrundDaten.Betriebe.Betrieb)
            ' Items that are not companies are hidden, as are companies not flagged as suppliers.
            Return ThisBetrieb IsNot Nothing AndAlso ThisBetrieb.BetriebsmittelLieferant
        End Function
    End Class

    Public Sub OnPartner()
        Dim TempModel As New Betriebsdaten.vmPartner
        TempModel.Show()
    End Sub

    Public Sub OnAdd()

        Dim NewZugang As New VmBetriebsmittelZugang With {.Parent = Me}

        ZugangListe.Add(NewZugang)
    End Sub

    Public Sub OnRemove(ByVal value As VmBetriebsmittelZugang)
        ZugangListe.Remove(value)
        ' Removing an entry can change DatenOK, so bindings are told to read it again.
        EingabePrüfen()
    End Sub

    Public ReadOnly Property DatenOK As Boolean
        Get
            ' An empty list is never valid, and any single invalid entry makes the result False.
            Dim TempOK As Boolean = ZugangListe.Count > 0
            For Each ThisZugang As VmBetriebsmittelZugang In ZugangListe
                If Not ThisZugang.ElementOK Then TempOK = False
            Next
            Return TempOK
        End Get
    End Property

    Public Sub EingabePrüfen()
        OnPropertyChanged("DatenOK")
    End Sub


End Class
End Namespace
