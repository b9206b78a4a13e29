Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.KulturGruppen

''' <summary>
''' Picker for a seed dressing (a PsDetail of a seeding booking) in fwpBeizeWahl: the product and
''' its dressing indications. vmBE copies the chosen indications into Daten when the dialog is
''' confirmed.
''' </summary>
Public Class vmBeize
    Inherits ViewModelMaster

    ''' <param name="Gruppe">Crop group of the seeding booking.</param>
    ''' <param name="P">The seeding detail that opens the picker.</param>
    Public Sub New(Gruppe As KulturGruppe, P As vmBE)
    End Sub

    Public Property Daten As PsDetail

    ''' <summary>
    ''' Setting a product lists the dressing indications of its reference product.
    ''' </summary>
    Private _AktuellesMittel As PsMittel
    Public Property AktuellesMittel As PsMittel
        Get
            Return _AktuellesMittel
        End Get
        Set(value As PsMittel)
            _AktuellesMittel = value
            If Daten IsNot Nothing Then Daten.Mittel = value
            Indikationsliste.Clear()
            If value IsNot Nothing Then
                Dim Ref = If(value.ReferenzMittel, value)
                For Each Ind In Ref.Indikationen
                    If Ind.Beize AndAlso Not Ind.geloescht Then Indikationsliste.Add(New vmIndikation(Nothing, Ind))
                Next
            End If
            OnPropertyChanged("AktuellesMittel")
            OnPropertyChanged("Indikationsliste")
        End Set
    End Property

    Public Property Indikationsliste As New ObjectModel.ObservableCollection(Of vmIndikation)
End Class
