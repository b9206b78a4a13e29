Imports System.Windows.Data
Imports Datenmodel.Buchen

''' <summary>
''' Detail of a control booking: the list of findings (KoDetail) of the collective booking, each
''' edited in fwpKontrollDetail.
''' </summary>
Public Class vmKO
    Inherits DetailMaster

    Public Sub New(p As VMBuchen)
        MyBase.New(p)
        Kontrollen = New ListCollectionView(Parent.Daten.Details)
        Kontrollen.Filter = AddressOf KontrollFilter
    End Sub

    Private Function KontrollFilter(item As Object) As Boolean
        Dim K = TryCast(item, KoDetail)
        Return K IsNot Nothing AndAlso Not K.geloescht
    End Function

    Public Property Kontrollen As ListCollectionView

    Public Property AktuelleKontrolle As KoDetail

    Public Overrides ReadOnly Property Detail As BuchungsDetailElementMaster
        Get
            Return AktuelleKontrolle
        End Get
    End Property

    ''' <summary>
    ''' The dialog edits a clone; the original is replaced only when the dialog is confirmed.
    ''' </summary>
    Public Sub OnItemEdit(Neu As Boolean)
        Dim Ko As KoDetail
        If Neu Then
            Ko = New KoDetail(KoDetails.Instance(DModell))
        ElseIf AktuelleKontrolle IsNot Nothing Then
            Ko = AktuelleKontrolle.Clone(Nothing)
        Else
            Exit Sub
        End If
        Dim fw As New fwpKontrollDetail With {.DataContext = Ko, .Owner = Parent.BuchenWindow}
        If fw.ShowDialog = True Then
            If Not Neu Then Parent.Daten.Details.Remove(AktuelleKontrolle)
            Parent.Daten.Details.Add(Ko)
            AktuelleKontrolle = Ko
        End If
    End Sub

    ''' <summary>
    ''' A saved finding is marked deleted and stays in Details; an unsaved one is removed.
    ''' </summary>
    Public Sub OnItemDelete()
        If AktuelleKontrolle Is Nothing OrElse Not Prüfen.Rückfrage(AktuelleKontrolle.Mittel) Then Exit Sub
        If AktuelleKontrolle.Id Is Nothing Then
            Parent.Daten.Details.Remove(AktuelleKontrolle)
        Else
            AktuelleKontrolle.geloescht = True
            Kontrollen.Filter = AddressOf KontrollFilter
        End If
        AktuelleKontrolle = Nothing
    End Sub
End Class
