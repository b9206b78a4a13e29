Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports Datenmodel.GrundDaten

Namespace Anbauplan
    ''' <summary>
    ''' One row of the bulk entry: a field and whether the entry applies to it.
    ''' </summary>
    Public Class VMSammelSchlag
        Inherits ViewModellMaster
        Public Event AuswahlWechsel()
        Public Property Schlag As Schlaege.Schlag
        Private _Gewählt As Boolean
        Public Property Gewählt As Boolean
            Get
                Return _Gewählt
            End Get
            Set(value As Boolean)
                _Gewählt = value
                OnPropertyChanged(NameOf(Gewählt))
                RaiseEvent AuswahlWechsel()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Bulk entry of crop, yield and straw harvest for several fields of the crop plan
    ''' (fwpSammelEingabe); also used to choose the fields of a second use.
    ''' </summary>
    Public Class VMSammelErfassung
        Inherits ViewModellMaster

        Public Sub New(Parent As AnbauVW)
            Me.Parent = Parent
            SchlagView = New ListCollectionView(SchlagListe)
            SchlagView.SortDescriptions.Add(New ComponentModel.SortDescription("Schlag.SchlagNr", ComponentModel.ListSortDirection.Ascending))
        End Sub

        Public ReadOnly Property Parent As AnbauVW
        ''' <summary>True for the crop of the first use: the pre-crop filter then looks at the
        ''' previous crop, otherwise at the main crop of the field.</summary>
        Public Property IstErstkultur As Boolean
        Public Property KopfText As String = "Selektieren Sie die Schläge, die mit der gewählten Kultur bestellt werden."
        Public Property VorFilterText As String = "Vorfrucht"
        Public Property ShowOhneAnbau As Boolean = True

        Private _NurOhneAnbau As Boolean = True
        ''' <summary>Shows only fields that have no crop yet.</summary>
        Public Property NurOhneAnbau As Boolean
            Get
                Return _NurOhneAnbau
            End Get
            Set(value As Boolean)
                _NurOhneAnbau = value
                SchlägeFiltern()
            End Set
        End Property

        Public Property SchlagListe As New ObservableCollection(Of VMSammelSchlag)
        Public Property SchlagView As ListCollectionView
        Public Property KulturListe As ListCollectionView
        Public Property VorfruchtListe As New ObservableCollection(Of Kulturen.Kultur)

        Private _Kultur As Kulturen.Kultur
        ''' <summary>The crop to enter; its standard yield is proposed.</summary>
        Public Property Kultur As Kulturen.Kultur
            Get
                Return _Kultur
            End Get
            Set(value As Kulturen.Kultur)
                _Kultur = value
                If value IsNot Nothing Then Ertrag = value.Ertrag
                OnPropertyChanged(NameOf(Kultur))
                OnPropertyChanged(NameOf(Ertrag))
            End Set
        End Property

        Public Property Ertrag As Double
        Public Property GemueseSatz As Boolean
        Public Property StrohErnten As Boolean

        Private _VorFrucht As Kulturen.Kultur
        ''' <summary>Limits the list to fields with this crop before; "[Alle]" (empty Id) shows all.</summary>
        Public Property VorFrucht As Kulturen.Kultur
            Get
                Return _VorFrucht
            End Get
            Set(value As Kulturen.Kultur)
                _VorFrucht = value
                SchlägeFiltern()
                OnPropertyChanged(NameOf(VorFrucht))
            End Set
        End Property

        Public Property AnzahlGewählt As Integer
        Public Property FlächeGewählt As Double

        Public Sub SchlägeFiltern()
            If SchlagView Is Nothing Then Exit Sub
            SchlagView.Filter = AddressOf Filter
        End Sub

        Private Function Filter(item As Object) As Boolean
            Dim SM = TryCast(item, VMSammelSchlag)
            If SM Is Nothing Then Return False
            If NurOhneAnbau AndAlso SM.Schlag.Hauptkultur IsNot Nothing AndAlso SM.Schlag.Hauptkultur.Id <> Guid.Empty Then Return False
            If VorFrucht IsNot Nothing AndAlso VorFrucht.Id <> Guid.Empty Then
                Dim Vergleich = If(IstErstkultur, SM.Schlag.Vorkultur, SM.Schlag.Hauptkultur)
                If Vergleich Is Nothing OrElse Vergleich.Id <> VorFrucht.Id Then Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Recounts the chosen fields and shows them on the plan's map.
        ''' </summary>
        Public Sub OnAuswahländerung()
            Dim Gewählt = SchlagListe.Where(Function(S) S.Gewählt).Select(Function(S) S.Schlag).ToList
            AnzahlGewählt = Gewählt.Count
            FlächeGewählt = Gewählt.Sum(Function(S) S.Flaeche)
            OnPropertyChanged(NameOf(AnzahlGewählt))
            OnPropertyChanged(NameOf(FlächeGewählt))
            Parent.SammelEingabeSchläge(Gewählt)
        End Sub

        ''' <summary>Sorts the pre-crops by name; the "[Alle]" entry stays first.</summary>
        Public Sub OnSortiereVorfrucht()
            Dim Sortiert = VorfruchtListe.OrderBy(Function(K) If(K.Id = Guid.Empty, "", K.Name)).ToList
            VorfruchtListe.Clear()
            For Each K In Sortiert
                VorfruchtListe.Add(K)
            Next
        End Sub

        ''' <summary>Selects every field that the list shows.</summary>
        Public Sub OnAlleWählen()
            For Each SM As VMSammelSchlag In SchlagView
                SM.Gewählt = True
            Next
        End Sub
    End Class
End Namespace
