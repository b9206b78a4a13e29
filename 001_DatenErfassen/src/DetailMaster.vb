Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten

''' <summary>
''' Base of the detail view models of the booking dialog, one per booking area (vmBE, vmPS, vmMD,
''' vmWD, vmWA, vmER, vmKO, vmMM, vmNmin, vmSonstige). VMBuchen holds the current one in Detail and
''' forwards area, crop, machine, date and activity changes to it; the detail reports back through
''' Parent.
''' </summary>
Public MustInherit Class DetailMaster
    Inherits ViewModelMaster

    ''' <summary>
    ''' Asks the host to open the master-data management of an area; VMBuchen passes it on.
    ''' </summary>
    Public Event DatenVerwalten(Bereich As BuchungsBereich)
    ''' <summary>
    ''' A spray programme was chosen in the detail; VMBuchen hands it to the chosen varieties.
    ''' </summary>
    Public Event Programm(value As Object)

    Public Sub New()
    End Sub

    Public Sub New(p As VMBuchen)
        Parent = p
    End Sub

    Public Property Parent As VMBuchen

    ''' <summary>
    ''' The set that VMBuchen.FlächeRechnen found first among the chosen varieties.
    ''' </summary>
    Public Property AktuellerSatz As Saetze.Satz

    ''' <summary>
    ''' Crop of the last chosen planting, set by VMSchlag.
    ''' </summary>
    Public Property Satzkultur As Kulturen.Kultur

    ''' <summary>
    ''' The detail record the booking stores for this area.
    ''' </summary>
    Public MustOverride ReadOnly Property Detail As BuchungsDetailElementMaster

    Public Overridable Function DatenOK() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' True: amounts are entered per hectare; False: as a total for the worked area.
    ''' </summary>
    Public Overridable Property HaBezug As Boolean
        Get
            Return _HaBezug
        End Get
        Set(value As Boolean)
            _HaBezug = value
        End Set
    End Property
    Private _HaBezug As Boolean = True

    ''' <summary>
    ''' Under glass: set by VMBuchen when a chosen field or variety is under glass.
    ''' </summary>
    Public Overridable Property UG As Boolean

    Public Overridable Sub BuchungsDatum(Datum As Date?)
    End Sub

    Public Overridable Sub GewählteKulturGruppen(KGruppen As List(Of KulturGruppen.KulturGruppe), Optional Kultur As Kulturen.Kultur = Nothing)
    End Sub

    Public Overridable Sub MaschinenKombi(Kombi As MaschinenKombinationen.MaschinenKombi)
    End Sub

    Public Overridable Sub OnFlaechenänderung()
    End Sub

    Public Overridable Sub OnMittelFilterRefresh()
    End Sub

    Public Overridable Sub OnBBCHchanged()
    End Sub

    Public Overridable Sub TaetigkeitAnwenden(value As Arbeitsgaenge.Arbeitsgang)
    End Sub

    Public Sub OnDatenVerwalten(Bereich As BuchungsBereich)
        RaiseEvent DatenVerwalten(Bereich)
    End Sub

    Protected Sub OnPrgramm(value As Object)
        RaiseEvent Programm(value)
    End Sub
End Class
