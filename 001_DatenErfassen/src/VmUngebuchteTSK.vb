' Shows a window listing stored ISO-XML booking records that have status UngebuchtFehlerhaft, have
' Anzeigen set and whose file still exists on disk. The filter is reapplied whenever the shared
' booking list raises MapObjectChanged. PrüfeAnzeigen filters first and opens the window only if
' records remain. Booking passes the selected record's file path to the parent SchlagBuchungen,
' and deleting marks the record deleted and saves it after confirmation.
Imports System.Windows.Data
Imports Datenmodel.Buchen
Imports Datenmodel.Buchen.IsoXmlBuchungsInfos

Public Class VmUngebuchteTSK
    Inherits ViewModelMaster

    Private WithEvents TSKListe As IsoXmlBuchungsInfos = DModell.Buchungen.IsoXmlBuchungsInfos
    Private Parent As SchlagBuchungen

    Private fISOungebucht As fwpIsoXMLungebucht
    Private Sub TSKListe_MapObjectChanged(ID As System.Guid) Handles TSKListe.MapObjectChanged
        FiltereISOdaten()
    End Sub

    Public Sub New(p As SchlagBuchungen)
        Parent = p
    End Sub
    Public Sub ShowUngebuchte()
        ' The window is created on the first call and reused afterwards. Setting DataContext binds
        ' it to this view model.
        If fISOungebucht Is Nothing Then fISOungebucht = New fwpIsoXMLungebucht
        fISOungebucht.Owner = DModell.MainWindow
        fISOungebucht.DataContext = Me
        fISOungebucht.Owner = DModell.MainWindow
        fISOungebucht.Show()
    End Sub
    Public Property AktuelleIsoXML As IsoXmlBuchungsInfo
    Public Sub OnBuchen()
        ' AktuelleIsoXML must already be selected, because it is used here without a check.
        Parent.OnISOxmlVerarbeiten(AktuelleIsoXML.DateiPfad)
    End Sub
    Public Sub OnDelete()
        If Prüfen.Rückfrage(Nothing) Then
            AktuelleIsoXML.geloescht = True
            AktuelleIsoXML.Speichern(True, True, Nothing)
        End If

    End Sub

    Private Class IsoDataFilter
        Public Function Filter(item As Object) As Boolean

            Dim iso = TryCast(item, IsoXmlBuchungsInfo)
            If iso Is Nothing Then Return False
            If iso.Anzeigen = False Then Return False
            If iso.Status <> IsoXmlBuchungsStatus.UngebuchtFehlerhaft Then Return False
            If System.IO.File.Exists(iso.DateiPfad) = False Then Return False
            Return True

        End Function
    End Class
    Private IsoDatenFilter As New IsoDataFilter


    Private Sub FiltereISOdaten()
        ' Assigning Filter makes the view re-evaluate every record, so records whose file has
        ' vanished drop out.
        TaskView.Filter = AddressOf IsoDatenFilter.Filter
    End Sub


    Public Sub PrüfeAnzeigen()

        FiltereISOdaten()
        If TaskView.Count > 0 Then ShowUngebuchte()

    End Sub
    Public Property TaskView As New System.Windows.Data.ListCollectionView(DModell.Buchungen.IsoXmlBuchungsInfos.IsoXmlBuchungsListe.DataCollection)

End Class
