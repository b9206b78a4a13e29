Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports DatenVerwaltung.Duengebedarf

Namespace Kultur
    ''' <summary>
    ''' The portal's crop codes, offered for assigning a code to a crop (ucBWKulturen).
    ''' </summary>
    Public Class BwKulturen
        Inherits ViewModellMaster

        ''' <summary>A code was picked; IstNSV marks a code of the vegetable (NSV) list.</summary>
        Public Event KulturCode(Kultur As String, IstNSV As Boolean)

        Public Property KulturListe As New ObservableCollection(Of KulturElement)
        Public Property KulturView As New ListCollectionView(KulturListe)

        Public Sub KulturListeEintragen(Liste As IEnumerable(Of KulturElement))
            KulturListe.Clear()
            For Each K In Liste.OrderBy(Function(x) x.Name)
                KulturListe.Add(K)
            Next
        End Sub

        Public Sub OnItemEdit(Code As String)
            Dim K = KulturListe.FirstOrDefault(Function(x) x.Id = Code)
            If K IsNot Nothing Then RaiseEvent KulturCode(K.Id, K.NSVkultur)
        End Sub
    End Class
End Namespace
