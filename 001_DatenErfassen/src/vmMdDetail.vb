Imports System.ComponentModel
Imports System.Windows.Data
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen

''' <summary>
''' Picker for one mineral-fertiliser entry (MdDetail) in fwpMDwaehlen, used by seeding, plant
''' protection (foliar fertiliser) and irrigation bookings. The caller sets Parent and
''' AktuelleBuchung and adds AktuelleBuchung to the booking when the dialog is confirmed.
''' </summary>
Public Class vmMdDetail
    Inherits ViewModelMaster

    ''' <summary>
    ''' Offers products with a dosing unit whose foliar flag matches the picker; hidden products
    ''' only when they are the stored one.
    ''' </summary>
    Private Class DüngerFilter
        Public Blattduenger As Boolean
        Public RefMD As MineralDuenger
        Public Function Filter(item As Object) As Boolean
            Dim d = TryCast(item, MineralDuenger)
            If d Is Nothing OrElse d.DosierEH Is Nothing Then Return False
            If RefMD IsNot Nothing AndAlso d.Id = RefMD.Id Then Return True
            Return d.Anzeigen AndAlso d.BlattDuenger = Blattduenger
        End Function
    End Class
    Private ReadOnly MDFilter As New DüngerFilter

    ''' <param name="Blattduenger">True offers foliar fertilisers, False the others.</param>
    Public Sub New(Blattduenger As Boolean)
        MDFilter.Blattduenger = Blattduenger
        MDüngerView = New ListCollectionView(DModell.Betriebsmittel.Mineralduenger.MDListe.DataCollection)
        MDüngerView.SortDescriptions.Add(New SortDescription("Name", ListSortDirection.Ascending))
        MDüngerView.Filter = AddressOf MDFilter.Filter
    End Sub

    Public Property Parent As VMBuchen

    Public Property MDüngerView As ListCollectionView

    Private _AktuelleBuchung As MdDetail
    Public Property AktuelleBuchung As MdDetail
        Get
            Return _AktuelleBuchung
        End Get
        Set(value As MdDetail)
            _AktuelleBuchung = value
            MDFilter.RefMD = TryCast(value?.Mittel, MineralDuenger)
            MDüngerView.Filter = AddressOf MDFilter.Filter
            OnPropertyChanged("AktuelleBuchung")
            OnPropertyChanged("AktuellerDünger")
            OnPropertyChanged("Menge")
            OnPropertyChanged("Preis")
        End Set
    End Property

    ''' <summary>
    ''' On new bookings the catalogue price (base price times price-unit factor) is taken over.
    ''' </summary>
    Public Property AktuellerDünger As MineralDuenger
        Get
            Return TryCast(AktuelleBuchung?.Mittel, MineralDuenger)
        End Get
        Set(value As MineralDuenger)
            AktuelleBuchung.Mittel = value
            If Parent IsNot Nothing AndAlso Parent.IstNeuBuchung AndAlso value?.GrundPreis IsNot Nothing Then
                AktuelleBuchung.Preis = value.GrundPreis * value.PreisEH.Faktor
                OnPropertyChanged("Preis")
            End If
            OnPropertyChanged("AktuellerDünger")
        End Set
    End Property

    ''' <summary>
    ''' Amount per hectare in the product's dosing unit.
    ''' </summary>
    Public Property Menge As Double
        Get
            Return AktuelleBuchung.Menge
        End Get
        Set(value As Double)
            AktuelleBuchung.Menge = value
            AktuelleBuchung.GesamtMenge = Nothing
            OnPropertyChanged("Menge")
        End Set
    End Property

    Public Property Preis As Double?
        Get
            Return AktuelleBuchung.Preis
        End Get
        Set(value As Double?)
            AktuelleBuchung.Preis = value
            OnPropertyChanged("Preis")
        End Set
    End Property
End Class
