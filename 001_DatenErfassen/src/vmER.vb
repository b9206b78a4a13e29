Imports System.Windows.Data
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten

''' <summary>
''' Detail of a harvest booking: the harvest rows (ErDetail) of the collective booking, each edited
''' in fwpERdetail through VmERdetail, plus the pre-harvest checks that MassnahmenBuchen copies
''' into every row on saving.
''' </summary>
Public Class vmER
    Inherits DetailMaster

    ''' <summary>
    ''' Pre-harvest checks; Nothing means not assessed.
    ''' </summary>
    Public Class ErnteVorbereitung
        Public Property Befahrbar As Boolean?
        Public Property Erntereife As Boolean?
        Public Property Faekalien As Boolean?
        Public Property Unkraeuter As Boolean?
    End Class

    Public Sub New(p As VMBuchen)
        MyBase.New(p)
        ErnteView = New ListCollectionView(Parent.Daten.Details)
        ErnteView.Filter = AddressOf ErnteFilter
        ' A stored booking brings its checks along; all rows carry the same values.
        Dim Erste = Parent.Daten.Details.OfType(Of ErDetail).FirstOrDefault
        If Erste IsNot Nothing Then
            EVorbereitung.Befahrbar = Erste.Befahrbar
            EVorbereitung.Erntereife = Erste.Erntereife
            EVorbereitung.Faekalien = Erste.Faekalien
            EVorbereitung.Unkraeuter = Erste.Unkraeuter
        End If
    End Sub

    Private Function ErnteFilter(item As Object) As Boolean
        Dim E = TryCast(item, ErDetail)
        Return E IsNot Nothing AndAlso Not E.geloescht
    End Function

    Public Property ErnteView As ListCollectionView

    Public Property AktuelleErnte As ErDetail

    Public Property EVorbereitung As New ErnteVorbereitung

    ''' <summary>
    ''' The pre-harvest check list is shown and stored only with the pre-harvest documentation
    ''' setting.
    ''' </summary>
    Public ReadOnly Property ZeigeListe As Boolean
        Get
            Return DModell.AktuelleSettings.VorernteDokumentation
        End Get
    End Property

    Public Overrides ReadOnly Property Detail As BuchungsDetailElementMaster
        Get
            Return AktuelleErnte
        End Get
    End Property

    ''' <summary>
    ''' The crop whose products are harvested, as VMBuchen reports it with the chosen crop groups.
    ''' </summary>
    Public Property RefKultur As Kulturen.Kultur

    Public Overrides Sub GewählteKulturGruppen(KGruppen As List(Of KulturGruppen.KulturGruppe), Optional Kultur As Kulturen.Kultur = Nothing)
        RefKultur = Kultur
        OnPropertyChanged("RefKultur")
    End Sub

    Public ReadOnly Property Fläche As Double
        Get
            Return Parent.EinsatzFläche
        End Get
    End Property

    ''' <summary>
    ''' Factor on the package amounts in VmERdetail.
    ''' </summary>
    Public Property Gewichtung As Double = 1

    Public ReadOnly Property IstNeubuchung As Boolean
        Get
            Return Parent.IstNeuBuchung
        End Get
    End Property

    ''' <summary>
    ''' The dialog edits a clone; the original is replaced only when the dialog is confirmed. A new
    ''' row starts with the reference crop as its product.
    ''' </summary>
    Public Sub OnItemEdit(Neu As Boolean)
        If RefKultur Is Nothing Then Exit Sub
        Dim vm As New VmERdetail(Me)
        If Neu Then
            vm.Daten = New ErDetail(ERDetails.Instance(DModell)) With {.Mittel = RefKultur}
        ElseIf AktuelleErnte IsNot Nothing Then
            vm.Daten = AktuelleErnte.Clone(Nothing)
        Else
            Exit Sub
        End If
        Dim fw As New fwpERdetail With {.DataContext = vm, .Owner = Parent.BuchenWindow}
        If fw.ShowDialog = True Then
            If Not Neu Then Parent.Daten.Details.Remove(AktuelleErnte)
            Parent.Daten.Details.Add(vm.Daten)
            AktuelleErnte = vm.Daten
        End If
    End Sub

    ''' <summary>
    ''' A saved row is marked deleted and stays in Details; an unsaved one is removed.
    ''' </summary>
    Public Sub OnItemDelete()
        If AktuelleErnte Is Nothing OrElse Not Prüfen.Rückfrage(AktuelleErnte.Mittel) Then Exit Sub
        If AktuelleErnte.Id Is Nothing Then
            Parent.Daten.Details.Remove(AktuelleErnte)
        Else
            AktuelleErnte.geloescht = True
            ErnteView.Filter = AddressOf ErnteFilter
        End If
        AktuelleErnte = Nothing
    End Sub
End Class
