' Backs the sowing entry of a booking. It exposes the booking's seed, catch-crop, mineral
' fertilizer and plant-protection details as bindable properties and as filtered, name-sorted
' collection views, and it writes the user's choices back into Parent.Daten.Details. The seed
' detail Daten is found or created on first access, and that same access fills BestellListe with
' one VmSorteBestellung per seed detail. OnFlächeMelden and OnFlaechenänderung keep the area
' shares of those entries in step with the parent's area. Quantity input goes through
' _SaatgutAufwand and Mengerechnen, and validation flags set by the IDataErrorInfo indexer feed
' DatenOK.
Imports Datenmodel
Imports Datenmodel.Betriebsmittel.Sorten
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.Buchen
Imports System.ComponentModel
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.GrundDaten.MaschinenKombinationen
Imports WinForms = System.Windows.Forms
Imports System.Windows.Data
Imports Datenmodel.Stammdaten

''' <summary>
''' All booked values live in the detail objects. The view model only caches which details are being
''' edited (_Daten, _MDdaten, _AktuellesMittel) and the raw quantity input.
''' </summary>
Public Class vmBE
  Inherits DetailMaster
  Implements IDataErrorInfo

#Region "Filter"
  ''' <summary>
  ''' The views keep these filter instances. Changing a reference field and then reassigning the
  ''' view's Filter delegate, as DuengerFiltern and FiltereZF do, makes the view run the filter
  ''' again.
  ''' </summary>
  Dim MDFilter As New MineralDüngerFilter
  Dim ZFFilter As New ZwichenfruchtFilter
#End Region

  ''' <summary>
  ''' Parent must be set first, because MittelView wraps the parent booking's detail collection. The
  ''' seed view gets its filter before its sort description. Each list view sorts by Name, and the
  ''' work-step view keeps only Arbeitsgang items whose Bereich is "sa".
  ''' </summary>
  Public Sub New(p As VMBuchen)
    Parent = p

    SortenView = New ListCollectionView(DModell.Betriebsmittel.Saatgut.SortenListe.DataCollection)
    FiltereSorten()
    SortenView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Name", ListSortDirection.Ascending))
    ZwischenfruchtView = New ListCollectionView(DModell.Betriebsmittel.Zwischenfruechte.ZFListe.DataCollection)
    ZwischenfruchtView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Name", ListSortDirection.Ascending))
    DüngemittelView = New ListCollectionView(DModell.Betriebsmittel.Mineralduenger.MDListe.DataCollection)
    DüngemittelView.SortDescriptions.Add(New System.ComponentModel.SortDescription("Name", ListSortDirection.Ascending))
    VerfahrenView = New ListCollectionView(DModell.Grunddaten.Arbeitsgaenge.TaetigkeitsListe.DataCollection)
    Dim Filter As New VerfahrenFilter()
    VerfahrenView.Filter = AddressOf Filter.Filter

    SaatgutTypView = New ListCollectionView(DirectCast(DModell.Stammdaten.SaatgutTyp, Datenmodel.Stammdaten.StammdatenMaster).GetList)
    ' Keys 1 to 3 are the values that Beizwahl returns and accepts.
    BeizWahlListe.Add(1, "Fremdbeizung")
    BeizWahlListe.Add(2, "Ungebeizt")
    BeizWahlListe.Add(3, "Festlegen:")

    MittelView = New ListCollectionView(Parent.Daten.Details)
    Dim BMFilter As New BetriebsMittelFilter
    MittelView.Filter = AddressOf BMFilter.Filter
    DuengerFiltern()
    FiltereZF()
  End Sub

#Region "Filter"
  Private Sub DuengerFiltern()
    DüngemittelView.Filter = AddressOf MDFilter.Filter
  End Sub
  Private Sub FiltereZF()
    ZwischenfruchtView.Filter = AddressOf ZFFilter.Filter
  End Sub
#End Region

  Public Property BeizWahlListe As New Dictionary(Of Integer, String)
  ''' <summary>
  ''' The value is derived, not stored. It is 1 when the seed is marked IstFremdgebeizt, and 3 as
  ''' soon as any PsDetail is among the parent's details, in which case the getter also turns
  ''' ZeigeBeize on. Otherwise it is 2. The setter stores only the flag and ZeigeBeize, so choosing
  ''' 3 without adding a dressing reads back as 2.
  ''' </summary>
  Public Property Beizwahl As Integer
    Get
      If Daten.IstFremdgebeizt Then Return 1

      For Each bd In Parent.Daten.Details
        If TypeOf bd Is PsDetail Then
          ZeigeBeize = True
          Return 3
        End If
      Next
      Return 2
    End Get
    Set(value As Integer)
      If value = 1 Then
        Daten.IstFremdgebeizt = True
        ZeigeBeize = False
      Else
        Daten.IstFremdgebeizt = False
        If value = 3 Then
          ZeigeBeize = True
        Else
          ZeigeBeize = False
        End If
      End If
      OnPropertyChanged("ZeigeBeize")
      OnPropertyChanged("BeizAnzahl")
    End Set
  End Property

  Public Property MittelView As ListCollectionView
  Public Property SortenView As ListCollectionView
  Public Property ZwischenfruchtView As ListCollectionView
  Public Property VerfahrenView As ListCollectionView
  Public Property SaatgutTypView As ListCollectionView
  Public Property DüngemittelView As ListCollectionView

  Public Property IstNeubuchung As Boolean = True
  Public Property DüngerVerbund As Boolean
  Public ReadOnly Property IstHauptkultur As Boolean
    Get
      Return Not Daten.IstZwischenfrucht
    End Get
  End Property
  Dim _AktuellesMittel As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster = Nothing
  Public Property AktuellesMittel As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster
    Get
      ' Filled on demand from the seed details. The loop does not stop early, so with several
      ' BeDetails the last one's Mittel wins. A Nothing result is searched again on the next read.
      If _AktuellesMittel Is Nothing Then
        For Each bd In Parent.Daten.Details
          If TypeOf bd Is BeDetail Then
            _AktuellesMittel = bd.Mittel
          End If
        Next
      End If
      Return _AktuellesMittel
    End Get
    Set(value As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster)
      ' Writes through to Daten, so Daten must already be resolved. The Daten getter respects this
      ' by assigning _Daten before it calls this setter.
      _AktuellesMittel = value
      Daten.Mittel = _AktuellesMittel
      If IstZwischenfrucht Then
        ZeigeKF = False
        ZeigeBeizOptionen = False

      Else
        ' The kernel-count display is offered only when the dosage unit has type Korn. Catch crops
        ' show neither it nor the dressing options.
        ZeigeKF = _AktuellesMittel IsNot Nothing AndAlso _AktuellesMittel.DosierEH.EHTyp = Datenmodel.Stammdaten.Einheiten.Einheit.EinheitTyp.Korn
        ZeigeBeizOptionen = True
      End If

      ' Price, TKG and germination are prefilled only for new bookings, so stored values of an
      ' existing booking stay as they are. The price is the base price times the price-unit
      ' factor, e.g. 0.45 × 100 = 45. A main-crop item that is not a Sorte gets TKG 48 and
      ' germination 98.
      If Parent.IstNeuBuchung Then
        If Daten?.Mittel?.GrundPreis IsNot Nothing Then Preis = Daten?.Mittel?.GrundPreis * Daten.Mittel.PreisEH.Faktor
        If Not IstZwischenfrucht AndAlso value IsNot Nothing Then
          Dim NeuSorte As Sorte = TryCast(value, Sorte)
          If NeuSorte IsNot Nothing Then
            TKG = NeuSorte.TKG
            Keimfaehigkeit = NeuSorte.Keimfaehigkeit
          Else
            TKG = 48
            Keimfaehigkeit = 98
          End If
        End If
      End If
      ' Recomputes the stored quantity and the AussaatMenge text, because the dosage unit name
      ' shown in that text comes from the new item.
      Mengerechnen()
      OnPropertyChanged("AktuellesMittel")
      OnPropertyChanged("ZeigeKF")
      OnPropertyChanged("ZeigeBeizOptionen")
      OnPropertyChanged("Keimfaehigkeit")
      OnPropertyChanged("TKG")
      OnPropertyChanged("ZeigeOptionAbfahren")
    End Set
  End Property

  Public ReadOnly Property ZeigeOptionAbfahren As Boolean
    Get
      Dim zf As Zwischenfrucht = TryCast(AktuellesMittel, Zwischenfrucht)
      ' True only for a winter-hardy catch crop.
      Return zf IsNot Nothing AndAlso zf.Winterhart
    End Get
  End Property

  Public Property Preis() As Double?
    Get
      Return Daten.Preis
    End Get
    Set(value As Double?)
      Daten.Preis = value
      OnPropertyChanged("Preis")
    End Set
  End Property
  Public Property ZeigeKF As Boolean
  Public Property ZeigeBeize As Boolean
  Public Property ZeigeBeizOptionen As Boolean
  Public Property IstZwischenfrucht As Boolean
    Get
      Return Daten.IstZwischenfrucht
    End Get
    Set(value As Boolean)
      ' Switching to catch crop hides the dressing options and turns DüngerVerbund off. Switching
      ' back only ever sets DüngerVerbund to True here: this happens when the stored combination
      ' has a machine with type Id 7 or its Dienstleister flag is set.
      Daten.IstZwischenfrucht = value
      If value Then
        ZeigeBeizOptionen = False
        DüngerVerbund = False
      Else
        If _MaKombi IsNot Nothing Then
          For Each Einsatz In _MaKombi.MaschinenEinsatzListe
            If Einsatz.Maschine?.MaschinenTyp.Id = 7 Then DüngerVerbund = True
          Next
          If _MaKombi.Dienstleister Then
            DüngerVerbund = True
          End If
        End If
        ' Here the dressing options return only for a Sorte item, whereas the AktuellesMittel
        ' setter shows them for any main-crop item.
        If AktuellesMittel IsNot Nothing AndAlso TypeOf AktuellesMittel Is Sorte Then
          ZeigeBeizOptionen = True
        End If
      End If
      OnPropertyChanged("IstZwischenfrucht")
      OnPropertyChanged("IstHauptkultur")
      OnPropertyChanged("ZeigeBeizOptionen")
      OnPropertyChanged("AktuellesMittel")
      OnPropertyChanged("DüngerVerbund")
      OnPropertyChanged("IstGemüse")
    End Set
  End Property

  ''' <summary>
  ''' The Keimfaehigkeit and TKG setters raise no notification themselves. The indexer's cases for
  ''' these columns refresh Menge and KörnerJeM2 instead.
  ''' </summary>
  Public Property Keimfaehigkeit() As Double?
    Get
      Return Daten.Keimfaehigkeit
    End Get
    Set(value As Double?)
      Daten.Keimfaehigkeit = value
    End Set
  End Property
  Public Property TKG() As Double?
    Get
      Return Daten.TKG
    End Get
    Set(value As Double?)
      Daten.TKG = value
    End Set
  End Property

  Public Overrides ReadOnly Property Detail As BuchungsDetailElementMaster
    Get
      ' Returns the field rather than Daten, so the result is Nothing until Daten has been read
      ' once.
      Return _Daten
    End Get
  End Property
  Dim _Daten As BeDetail = Nothing
  Public ReadOnly Property Daten As BeDetail
    Get
      ' Resolved once. It scans the parent's non-deleted BeDetails, adds an order entry for each
      ' kept main-crop detail, and adopts the last kept detail as the one being edited.
      If _Daten Is Nothing Then
        ' When more than one live BeDetail exists, those whose item is named "[entfällt]" are
        ' flagged deleted instead of kept. A single such detail is kept.
        Dim SorteCount As Integer = Parent.Daten.Details.Where(Function(E) TypeOf (E) Is BeDetail AndAlso Not E.geloescht).Count
        For Each bd As BuchungsDetailElementMaster In Parent.Daten.Details
          If TypeOf bd Is BeDetail AndAlso Not bd.geloescht Then
            If SorteCount > 1 AndAlso bd.Mittel.Name = "[entfällt]" Then
              bd.geloescht = True
            Else
              _Daten = bd
              ' A booked catch crop that is hidden must stay selectable, so it becomes the
              ' filter's reference before the view filters again.
              If TypeOf (_Daten.Mittel) Is Zwischenfrucht Then
                ZFFilter.RefZwischenfrucht = _Daten.Mittel
                FiltereZF()
              End If
              'Mengeneinheit:
              If _Daten.GesamtMenge IsNot Nothing Then
                _SaatgutAufwand = _Daten.GesamtMenge
                _HaBezug = False
              Else
                _SaatgutAufwand = _Daten.Menge
                _HaBezug = True
              End If
              AktuellesMittel = _Daten.Mittel
              ' Same reference rule as for catch crops, so a hidden or other-group variety that is
              ' already booked stays in SortenView.
              If TypeOf (_Daten.Mittel) Is Sorte Then
                SorteFilter.RefSorte = _Daten.Mittel
                FiltereSorten()
              End If
              If Not _Daten.IstZwischenfrucht Then BestellListe.Add(New VmSorteBestellung(Me, bd) With {.KGruppe = AktiveKGruppe})

            End If
          End If
        Next

        If _Daten Is Nothing Then         'kann nun nicht mehr leer sein!
          ' With no live seed detail, an empty one is created, added to the booking and given an
          ' order entry, so this getter never returns Nothing.
          _Daten = New BeDetail(BEDetails.Instance(Nothing))
          Parent.Daten.Details.Add(_Daten)
          BestellListe.Add(New VmSorteBestellung(Me, _Daten) With {.KGruppe = AktiveKGruppe})
        End If
        ' The back-link lets the detail reach this view model.
        _Daten.ViewModell = Me
      End If

      Return _Daten
    End Get
  End Property
  ''' <summary>
  ''' Adds another seed detail with its order entry, then recomputes every entry's share of the
  ''' total area.
  ''' </summary>
  Public Sub OnAddSorte()
    Dim NeueSorte As New BeDetail(BEDetails.Instance(Nothing))
    Parent.Daten.Details.Add(NeueSorte)
    BestellListe.Add(New VmSorteBestellung(Me, NeueSorte) With {.KGruppe = AktiveKGruppe})
    OnFlächeMelden(True)
  End Sub

  Public Property AktuelleSortenDaten As VmSorteBestellung
  Public Sub OnDelteSorte()
    ' Deletes only after the user confirms.
    If AktuelleSortenDaten IsNot Nothing AndAlso Prüfen.Rückfrage(Nothing) Then
      DeleteSorte(AktuelleSortenDaten)
    End If
  End Sub
  ''' <summary>
  ''' Details that already have an Id are only flagged geloescht, while details without one are
  ''' removed from the collection. Every deletion in this class follows the same rule.
  ''' </summary>
  Private Sub DeleteSorte(Sorte As VmSorteBestellung)
    Dim SBD = Parent.Daten.Details.Where(Function(B) B Is Sorte.Daten).FirstOrDefault
    If SBD IsNot Nothing Then
      If SBD.Id IsNot Nothing Then
        SBD.geloescht = True
      Else
        Parent.Daten.Details.Remove(SBD)
      End If
    End If
    BestellListe.Remove(Sorte)
    ' Shares are recomputed over the remaining entries.
    OnFlächeMelden(True)
  End Sub
  Public Property BestellListe As New ObjectModel.ObservableCollection(Of VmSorteBestellung)

  Public ReadOnly Property BeizAnzahl As Integer
    Get
      ' Counts the details that pass MittelView's filter. The indexer checks this count only while
      ' ZeigeBeize is on.
      Return MittelView.Count
    End Get

  End Property

  Dim _MDdaten As MdDetail = Nothing
  Public ReadOnly Property MDdaten As MdDetail
    Get
      ' Picks the fertilizer detail on demand, and the last one found wins. A detail that already
      ' has an item marks the fertilizer as chosen and keeps that item listed in DüngemittelView
      ' even if it is hidden.
      If _MDdaten Is Nothing Then
        For Each bd As BuchungsDetailElementMaster In Parent.Daten.Details
          If TypeOf bd Is MdDetail Then
            _MDdaten = bd
            If _MDdaten.Mittel IsNot Nothing Then
              DüngerGewählt = True
              MDFilter.RefDuenger = _MDdaten.Mittel
            End If
          End If
        Next
      End If

      Return _MDdaten
    End Get
  End Property
  Public Property DüngerGewählt As Boolean
  Public Property AktuellerMD As MineralDuenger
    Get
      ' A fertilizer detail flagged deleted reads as no fertilizer.
      Return If(MDdaten Is Nothing OrElse MDdaten.geloescht, Nothing, MDdaten.Mittel)
    End Get
    Set(value As MineralDuenger)
      ' Nothing leaves the data unchanged and only raises the notifications, which is what
      ' MaschinenKombi relies on when it assigns Nothing.
      If value IsNot Nothing Then
        ' Finds an existing fertilizer detail, or creates and adds one, before the choice is
        ' stored.
        If MDdaten Is Nothing Then
          For Each bd As BuchungsDetailElementMaster In Parent.Daten.Details
            If TypeOf bd Is MdDetail Then
              _MDdaten = bd
            End If
          Next
          If _MDdaten Is Nothing Then
            _MDdaten = New MdDetail(MDDetails.Instance(Nothing))
            Parent.Daten.Details.Add(_MDdaten)
          End If
        End If

        ' Choosing an item whose Id text contains this digit run clears the fertilizer instead of
        ' storing it, using the usual flag-or-remove rule.
        If value.Id.ToString.Contains("000000000000") Then
          If _MDdaten.Id IsNot Nothing Then
            _MDdaten.geloescht = True
          Else
            Parent.Daten.Details.Remove(_MDdaten)
            _MDdaten = Nothing
          End If
          DüngerGewählt = False
        Else
          ' A booked fertilizer detail flagged deleted is taken up again for the new fertilizer.
          MDdaten.geloescht = False
          MDdaten.Mittel = value
          DüngerGewählt = True
          ' The price is prefilled only on new bookings, as the base price times the price-unit
          ' factor.
          If IstNeubuchung Then
            If value.GrundPreis IsNot Nothing Then
              MDPreis = value.GrundPreis * value.PreisEH.Faktor
            Else
              MDPreis = Nothing
            End If
          End If
        End If
      End If
      OnPropertyChanged("DüngerGewählt")
      OnPropertyChanged("AktuellerMD")
      OnPropertyChanged("MDPreis")
    End Set
  End Property

  Public Sub OnListItemEdit(Neu As Boolean)
    ' Dispatches the selected list item by type. A fertilizer detail opens the fertilizer dialog,
    ' and a granulate plant-protection detail opens the granulate dialog. Any other
    ' plant-protection detail opens the dressing dialog. Each path edits the existing item.
    Dim MDDetail As MdDetail = TryCast(AkutellesListenMittel, MdDetail)
    If MDDetail IsNot Nothing Then
      OnMDEdit(False)
    Else
      Dim BeizeDetail As PsDetail = TryCast(AkutellesListenMittel, PsDetail)
      If BeizeDetail IsNot Nothing Then
        If DirectCast(BeizeDetail.Mittel, PsMittel).Granulat Then
          OnGranulatEdit(False)
        Else
          AktuelleBeize = AkutellesListenMittel
          OnBeizeEdit(False)
        End If

      End If
    End If
  End Sub

  Public Property AkutellesListenMittel As BuchungsDetailElementMaster

  Public Sub OnMDEdit(Neu As Boolean)
    ' The dialog edits a clone, so cancelling leaves the booking untouched. On confirmation the
    ' original is removed and the edited copy is added.
    Dim VM As New vmMdDetail(False) With {.Parent = Parent}
    If Neu Then
      VM.AktuelleBuchung = New MdDetail(MDDetails.Instance(DModell))
    Else
      VM.AktuelleBuchung = AkutellesListenMittel.Clone(Nothing)
    End If
    Dim DV As New fwpMDwaehlen With {
        .DataContext = VM
        }
    If DV.ShowDialog = True Then
      If Not Neu Then Parent.Daten.Details.Remove(AkutellesListenMittel)
      Parent.Daten.Details.Add(VM.AktuelleBuchung)
    End If
  End Sub

  ''' <summary>
  ''' Holds the date from the last BuchungsDatum call, for use by the granulate dialog.
  ''' </summary>
  Private DatumBuchung As Nullable(Of Date)
  Public Overrides Sub BuchungsDatum(Datum As Date?)
    DatumBuchung = Datum
    MyBase.BuchungsDatum(Datum)
  End Sub
  Public Sub OnGranulatEdit(Neu As Boolean)
    ' Edits a new or cloned plant-protection detail in the granulate dialog. On confirmation it
    ' writes the chosen indications into Ind1 to Ind5 and replaces the original with the edited
    ' copy.
    Dim VM As New vmPSDetail(KultGruppen, Parent, True, UG, DatumBuchung)
    If Neu Then
      VM.Daten = New PsDetail(PSDetails.Instance(DModell))
    Else
      VM.Daten = AkutellesListenMittel.Clone(Nothing)
      ' A stored total quantity reopens the dialog on total basis, otherwise the per-hectare
      ' amount is used.
      If AkutellesListenMittel.GesamtMenge IsNot Nothing Then
        VM.Aufwand = AkutellesListenMittel.GesamtMenge
        VM.HaBezug = False
        VM.GesamtBezug = True
      Else
        VM.Aufwand = AkutellesListenMittel.Menge
      End If
    End If
    TaetigkeitAnwenden(Parent.Daten.Taetigkeit)
    VM.Daten.ViewModell = VM
    Dim DV As New fwpPSwahl With {
        .DataContext = VM
      }
    If DV.ShowDialog = True Then
      If Not Neu Then Parent.Daten.Details.Remove(AkutellesListenMittel)
      Dim i As Integer
      ' Selected indications fill Ind1 to Ind5 in list order. Any beyond the fifth match no case
      ' and are dropped, and the slots after the last selected one are cleared.
      For Each Ind As vmIndikation In VM.IndikationenView
        If Ind.Gewählt Then
          i += 1
          Select Case i
            Case 1
              VM.Daten.Ind1 = Ind.Daten
            Case 2
              VM.Daten.Ind2 = Ind.Daten
            Case 3
              VM.Daten.Ind3 = Ind.Daten
            Case 4
              VM.Daten.Ind4 = Ind.Daten
            Case 5
              VM.Daten.Ind5 = Ind.Daten
          End Select
        End If
      Next
      ' For example, with two selections j runs from 3 to 5 and clears Ind3 to Ind5, so
      ' indications from an earlier edit do not survive. With no selection all five slots are
      ' cleared.
      For j = i + 1 To 5
        Select Case j
          Case 1
            VM.Daten.Ind1 = Nothing
          Case 2
            VM.Daten.Ind2 = Nothing
          Case 3
            VM.Daten.Ind3 = Nothing
          Case 4
            VM.Daten.Ind4 = Nothing
          Case 5
            VM.Daten.Ind5 = Nothing
        End Select
      Next
      Parent.Daten.Details.Add(VM.Daten)
    End If
  End Sub

  Public Sub OnBeizeEdit(Neu As Boolean)
    ' Same flow as OnGranulatEdit, but for seed dressings. The clone's stored Ind1 to Ind5 are
    ' first marked as chosen in the dialog list, matched by Id. First throws if a stored
    ' indication is absent from Indikationsliste.
    Dim VM As New vmBeize(Parent.AktuelleKultur.KulturGruppe, Me)
    If Neu Then
      VM.Daten = New PsDetail(PSDetails.Instance(Nothing))
    Else
      VM.Daten = AktuelleBeize.Clone(Nothing)
      VM.AktuellesMittel = VM.Daten.Mittel
      If VM.Daten.Ind1 IsNot Nothing Then
        VM.Indikationsliste.First(Function(BM) BM.Daten.Id = VM.Daten.Ind1.Id).Gewählt = True
      End If
      If VM.Daten.Ind2 IsNot Nothing Then
        VM.Indikationsliste.First(Function(BM) BM.Daten.Id = VM.Daten.Ind2.Id).Gewählt = True
      End If
      If VM.Daten.Ind3 IsNot Nothing Then
        VM.Indikationsliste.First(Function(BM) BM.Daten.Id = VM.Daten.Ind3.Id).Gewählt = True
      End If
      If VM.Daten.Ind4 IsNot Nothing Then
        VM.Indikationsliste.First(Function(BM) BM.Daten.Id = VM.Daten.Ind4.Id).Gewählt = True
      End If
      If VM.Daten.Ind5 IsNot Nothing Then
        VM.Indikationsliste.First(Function(BM) BM.Daten.Id = VM.Daten.Ind5.Id).Gewählt = True
      End If

    End If
    Dim DV As New fwpBeizeWahl With {
        .DataContext = VM
      }
    If DV.ShowDialog = True Then
      Dim i As Integer
      For Each Ind As vmIndikation In VM.Indikationsliste
        If Ind.Gewählt Then
          i += 1
          Select Case i
            Case 1
              VM.Daten.Ind1 = Ind.Daten
            Case 2
              VM.Daten.Ind2 = Ind.Daten
            Case 3
              VM.Daten.Ind3 = Ind.Daten
            Case 4
              VM.Daten.Ind4 = Ind.Daten
            Case 5
              VM.Daten.Ind5 = Ind.Daten
          End Select
        End If
      Next
      ' Clears the slots after the last chosen indication, as in OnGranulatEdit.
      For j = i + 1 To 5
        Select Case j
          Case 1
            VM.Daten.Ind1 = Nothing
          Case 2
            VM.Daten.Ind2 = Nothing
          Case 3
            VM.Daten.Ind3 = Nothing
          Case 4
            VM.Daten.Ind4 = Nothing
          Case 5
            VM.Daten.Ind5 = Nothing
        End Select
      Next
      ' The original is replaced only after the indications are written. BeizAnzahl is announced
      ' again because MittelView counts the details.
      If Not Neu Then Parent.Daten.Details.Remove(AktuelleBeize)
      Parent.Daten.Details.Add(VM.Daten)
      OnPropertyChanged("BeizAnzahl")
    End If
  End Sub

  Public Sub OnListItemDelete()
    ' Confirmation is asked with the item's Mittel. BeizAnzahl is announced even when nothing was
    ' deleted.
    If AkutellesListenMittel IsNot Nothing Then
      If Prüfen.Rückfrage(AkutellesListenMittel.Mittel) Then
        If AkutellesListenMittel.Id IsNot Nothing Then
          AkutellesListenMittel.geloescht = True
        Else
          Parent.Daten.Details.Remove(AkutellesListenMittel)
        End If
      End If
    End If
    OnPropertyChanged("BeizAnzahl")
  End Sub

  Public Sub OnBeizeDelete()
    ' Deletes the current dressing without asking.
    If AktuelleBeize IsNot Nothing Then
      If AktuelleBeize.Id IsNot Nothing Then
        AktuelleBeize.geloescht = True
      Else
        Parent.Daten.Details.Remove(AktuelleBeize)
      End If
    End If
    OnPropertyChanged("BeizAnzahl")
  End Sub
  Public Property AktuelleBeize As PsDetail

  ''' <summary>
  ''' The last machine combination, kept so that the IstZwischenfrucht setter can derive
  ''' DüngerVerbund again.
  ''' </summary>
  Private _MaKombi As GrundDaten.MaschinenKombinationen.MaschinenKombi

  Public Overrides Sub MaschinenKombi(Kombi As GrundDaten.MaschinenKombinationen.MaschinenKombi)
    ' A Nothing combination is stored but changes nothing else. Combined fertilizing is allowed
    ' only for main crops, and only with a machine of type Id 7 or with the Dienstleister flag.
    ' Without it, any chosen fertilizer detail is dropped and the fertilizer is marked as not
    ' chosen.
    _MaKombi = Kombi
    If Kombi Is Nothing Then Exit Sub
    DüngerVerbund = False
    If Not IstZwischenfrucht Then
      For Each Einsatz In Kombi.MaschinenEinsatzListe
        If Einsatz.Maschine?.MaschinenTyp.Id = 7 Then DüngerVerbund = True
      Next
      If Kombi.Dienstleister Then DüngerVerbund = True
    End If
    OnPropertyChanged("DüngerVerbund")
    If Not DüngerVerbund Then
      If _MDdaten IsNot Nothing AndAlso _MDdaten.Mittel IsNot Nothing Then
        If _MDdaten.Id IsNot Nothing Then
          _MDdaten.geloescht = True
        Else
          Parent.Daten.Details.Remove(_MDdaten)
          _MDdaten = Nothing
        End If
      End If
      AktuellerMD = Nothing
      DüngerGewählt = False
      OnPropertyChanged("DüngerGewählt")
    End If
    ' On new bookings the combination's standard work step becomes the booking's step, unless it
    ' is the PS_Sonstige_ID step.
    If IstNeubuchung AndAlso Kombi.Standardtaetigkeit IsNot Nothing AndAlso Not (Kombi.Standardtaetigkeit.Id = Guid.Parse(Datenmodel.Stuff.KeyFunktionen.PS_Sonstige_ID)) Then
      Parent.Taetigkeit = Kombi.Standardtaetigkeit
    End If
  End Sub

#Region "Error Ckeck"
  Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
    Get
      ' No object-level error is reported; all checks are per column.
      Return Nothing
    End Get
  End Property

  Default Public ReadOnly Property Item(columnName As String) As String Implements IDataErrorInfo.Item
    Get
      ' The binding calls this for each validated property. It stores the check result in the
      ' matching flag that DatenOK reads and returns the message. Cases without a check only raise
      ' notifications so that dependent values refresh: with an XML order the kernel count drives
      ' Menge, without one Menge drives the kernel count. Every call ends with Parent.DatenCheck.
      Dim sError As String = ""
      Select Case columnName
        Case "AktuellesMittel"
          bSorte = Prüfen.ObjektCheck(AktuellesMittel, sError)
        Case "MDMenge"
          bDüMenge = Prüfen.WertCheck(MDdaten?.Menge, sError, 0, True, False, Nothing, Nothing)
        Case "MDPreis"
          If DModell.AktuelleSettings.KostenErfassen Then
            bDüPreis = Prüfen.WertCheck(MDdaten?.Preis, sError, 0, True, False, Nothing, Nothing)
          Else
            bDüPreis = True
          End If
        Case "BeizAnzahl"
          If ZeigeBeize Then
            bBeize = Prüfen.WertCheck(BeizAnzahl, sError, 0, True, False, Nothing, Nothing)
          Else
            bBeize = True
          End If

        Case "Keimfaehigkeit"
          OnPropertyChanged("Menge")
          OnPropertyChanged("KörnerJeM2")
        Case "TKG"
          OnPropertyChanged("Menge")
          OnPropertyChanged("KörnerJeM2")
        Case "Preis"
          If DModell.AktuelleSettings.KostenErfassen Then
            bPreis = Prüfen.WertCheck(Daten.Preis, sError, 0, True, False, Nothing, Nothing)
          Else
            bPreis = True
          End If
        Case "Menge"
          bMenge = Prüfen.WertCheck(Daten.Menge, sError, 0, True, False, Nothing, Nothing)
          If Not Parent.HatXmlAuftrag Then
            OnPropertyChanged("KörnerJeM2")

          End If
        Case "KörnerJeM2"
          If Parent.HatXmlAuftrag Then
            OnPropertyChanged("Menge")
          End If
      End Select
      Parent.DatenCheck()
      Return sError
    End Get
  End Property
  Friend Sub DatenPruefen()
    Parent.DatenCheck()
  End Sub
  Public Function ItemCheck(columName As String) As String
    ' A reduced form of the indexer for explicit calls. It refreshes the kernel count, checks only
    ' Preis, and also ends with Parent.DatenCheck.
    Dim sError = ""
    Select Case columName
      Case "Menge"
        OnPropertyChanged("KörnerJeM2")
      Case "TKG", "Keimfaehigkeit"
        OnPropertyChanged("KörnerJeM2")
      Case "Preis"
        If DModell.AktuelleSettings.KostenErfassen Then
          bPreis = Prüfen.WertCheck(Daten.Preis, sError, 0, True, False, Nothing, Nothing)
        Else
          bPreis = True
        End If
    End Select
    Parent.DatenCheck()
    Return sError
  End Function
#End Region


  Public Property KörnerJeM2() As Double
    Get
      ' With an XML order the stored value is returned as entered. Otherwise it is computed as
      ' Menge / TKG × Keimfaehigkeit / unit factor and rounded to one decimal, and it is 0 unless
      ' all three inputs are above 0. Example with factor 1: 120 / 48 × 98 = 245.0.
      If Parent.HatXmlAuftrag Then
        Return Daten.KoeM2
      Else

        Dim bSaatgutAufwand As Boolean = Daten.Menge > 0
        Dim bKF As Boolean = Daten.Keimfaehigkeit > 0
        Dim bTKG As Boolean = Daten.TKG > 0
        If bSaatgutAufwand AndAlso bKF AndAlso bTKG Then
          Return Math.Round(CDbl(Daten.Menge / Daten.TKG * Daten.Keimfaehigkeit / DirectCast(DModell.Stammdaten.DosierEH, Datenmodel.Stammdaten.Einheiten).getEinheit(_AktuellesMittel.DosierEH.Id).Faktor), 1)
        Else : Return 0
        End If
      End If
    End Get
    Set(value As Double)
      Daten.KoeM2 = value
    End Set
  End Property

  Public Property Menge As Double?
    Get
      ' With an XML order, a kernel count above 0 and ECGruppe 1, the per-hectare quantity is
      ' recomputed as the inverse of KörnerJeM2: 245 / 98 × 48 × factor 1 = 120.0. Missing
      ' germination or TKG fall back to 98 and 48. The getter then returns the per-hectare or the
      ' total value, depending on HaBezug.
      If Parent.HatXmlAuftrag AndAlso KörnerJeM2 > 0 Then
        If Parent.AktuelleKultur?.KulturGruppe.ECGruppe = 1 Then
          If Daten.Keimfaehigkeit IsNot Nothing AndAlso Daten.TKG IsNot Nothing Then
            Daten.Menge = KörnerJeM2 / Daten.Keimfaehigkeit * Daten.TKG * DirectCast(DModell.Stammdaten.DosierEH, Datenmodel.Stammdaten.Einheiten).getEinheit(_AktuellesMittel.DosierEH.Id).Faktor

          Else
            Daten.Menge = KörnerJeM2 / 98 * 48
            If _AktuellesMittel IsNot Nothing Then
              Daten.Menge *= DirectCast(DModell.Stammdaten.DosierEH, Datenmodel.Stammdaten.Einheiten).getEinheit(_AktuellesMittel.DosierEH.Id).Faktor
            End If
          End If
          Daten.Menge = Math.Round(Daten.Menge, 1)
        End If
      End If
      If HaBezug Then
        Return Daten.Menge
      Else
        Return Daten.GesamtMenge
      End If
    End Get
    Set(value As Double?)
      ' The input is kept raw and interpreted by Mengerechnen according to HaBezug.
      _SaatgutAufwand = value
      Mengerechnen()
    End Set
  End Property
  Public Overrides Property HaBezug As Boolean
    Set(value As Boolean)
      ' Changing the basis reinterprets the current input. For example, 300 entered per hectare
      ' and then switched to total on 2.5 ha becomes 120 per hectare with GesamtMenge 300.
      _HaBezug = value
      Mengerechnen()
    End Set
    Get
      Return _HaBezug
    End Get
  End Property
  Dim _HaBezug As Boolean
  Private Sub Mengerechnen()
    ' Stores exactly one basis. Per-hectare entry sets Menge and leaves GesamtMenge Nothing. Total
    ' entry sets GesamtMenge and derives Menge as total / area, rounded to 3 places. An area of 0
    ' counts as 1.
    Dim fServiceBreite = If(Fläche = 0, 1, Fläche)
    ' AussaatMenge shows the other basis. For example, 120 per ha on 2.5 ha reads as 300 of the
    ' unit "gesamt", and 300 total reads as 120 per ha with one decimal. "??" replaces the unit
    ' name when no item is chosen.
    If HaBezug Then
      Daten.Menge = _SaatgutAufwand
      If Daten.Mittel Is Nothing Then
        AussaatMenge = $"{_SaatgutAufwand * fServiceBreite} ?? gesamt"
      Else
        AussaatMenge = $"{_SaatgutAufwand * fServiceBreite} {Daten.Mittel.DosierEH.Name} gesamt"
      End If
      Daten.GesamtMenge = Nothing
    Else
      Daten.Menge = Math.Round(_SaatgutAufwand / fServiceBreite, 3)
      If Daten.Mittel Is Nothing Then
        AussaatMenge = $"{Daten.Menge} ??/ha"
      Else
        AussaatMenge = $"{Daten.Menge:F1} {Daten.Mittel.DosierEH.Name}/ha"
      End If
      Daten.GesamtMenge = _SaatgutAufwand
    End If
    OnPropertyChanged("AussaatMenge")
    OnPropertyChanged("KörnerJeM2")
  End Sub
  ''' <summary>
  ''' Raw quantity input, in whichever basis HaBezug selects.
  ''' </summary>
  Private _SaatgutAufwand As Double
  Public ReadOnly Property Fläche As Double
    Get
      Return Parent.EinsatzFläche
    End Get
  End Property
  Public Property AussaatMenge As String
  ''' <summary>
  ''' Validation results set by the indexer and read by DatenOK. They start False until the binding
  ''' has queried their column.
  ''' </summary>
  Private bMenge As Boolean
  Private bSorte As Boolean
  Private bDüMenge As Boolean
  Private bPreis As Boolean
  Private bDüPreis As Boolean
  Private bBeize As Boolean


  ''' <summary>
  ''' Shared with SortenView. Its crop group is set by GewählteKulturGruppen and its reference
  ''' variety by the Daten getter.
  ''' </summary>
  Public Property SorteFilter As New SortenFilter

  Private KultGruppen As List(Of KulturGruppe)

#Region "Vegetationstag"
  Private ErfassungGemüse As Boolean
  Private AktiveKGruppe As KulturGruppe
#End Region

#Region "Flächenänderung"
  ''' <summary>
  ''' Set while this class reports an area to the parent, so that OnFlaechenänderung, if reached
  ''' during that report, skips redistributing the shares.
  ''' </summary>
  Private IstParentMeldung As Boolean
#End Region
  Public Overrides Sub GewählteKulturGruppen(KGruppen As List(Of KulturGruppe), Optional Kultur As Kultur = Nothing)
    ' Only the first group is used, so KGruppen must not be empty. Gemüse entry is on when the
    ' group's category key is "G", and each order entry receives the group.
    KultGruppen = KGruppen
    SorteFilter.KulturGruppe = KGruppen(0)
    AktiveKGruppe = KGruppen(0)
    ErfassungGemüse = AktiveKGruppe.KulturKategorie.Key = "G"
    OnPropertyChanged("IstGemüse")
    FiltereSorten()
    For Each S In BestellListe
      S.OnKGruppe(KGruppen(0))
    Next
  End Sub

  Public ReadOnly Property IstGemüse As Boolean
    Get
      ' Gemüse entry applies only to main crops.
      Return ErfassungGemüse And Not IstZwischenfrucht
    End Get
  End Property

  Private Sub FiltereSorten()
    SortenView.Filter = AddressOf SorteFilter.Filter
  End Sub

  Public Overrides Sub OnFlaechenänderung()
    ' Outside its own report, this splits the parent's area onto the order entries by their share,
    ' e.g. 4 ha at 75 % gives 3 ha. While each entry is updated, ExternEintrag is set. An area of
    ' 0 leaves the entries unchanged, and the seed quantity is always recomputed.
    If Not IstParentMeldung Then
      For Each Sort In BestellListe
        If Parent.EinsatzFläche > 0 Then
          Sort.ExternEintrag = True
          Sort.Fläche = Math.Round(Parent.EinsatzFläche * Sort.Anteil / 100, 4)
          Sort.Mengerechnen(0)
          Sort.ExternEintrag = False
        End If
      Next
    End If
    Mengerechnen()
  End Sub
  Friend Sub OnFlächeMelden(AnteileZuweisen As Boolean)
    ' Recomputes each entry's percentage from the entry areas, e.g. 1.5 and 0.5 ha give 75 and 25.
    ' If all areas are 0, each entry gets an equal share, 100 / 3 for three entries. The sum is
    ' reported to the parent only when it is above 0.
    Dim AktuelleGesamtFläche As Double = 0
    Dim anz As Integer = BestellListe.Count
    Dim einFehler As Boolean
    For Each s In BestellListe
      AktuelleGesamtFläche += s.Fläche
      If s.Fläche = 0 Then einFehler = True
    Next
    Dim i As Integer = 0
    For Each s In BestellListe
      s.ExternerEintrag = True
      s.Anteil = If(AktuelleGesamtFläche > 0, Math.Round(s.Fläche / AktuelleGesamtFläche * 100, 4), 100 / anz)
      s.ExternerEintrag = False
      i += 1
    Next
    IstParentMeldung = True
    If AktuelleGesamtFläche > 0 Then Parent.OnFlächeMelden(AktuelleGesamtFläche, False)
    IstParentMeldung = False
  End Sub
  Public Overrides Function DatenOK() As Boolean
    ' Fertilizer values count only when a fertilizer is chosen. Gemüse entry requires every order
    ' entry to be valid; otherwise the quantity, variety and price flags decide.
    Dim DüngerOK As Boolean
    If DüngerGewählt Then
      DüngerOK = bDüMenge And bDüPreis
    Else : DüngerOK = True
    End If
    If IstGemüse Then
      For Each s In BestellListe
        If Not s.DatenOK Then Return False
      Next
      Return DüngerOK
    Else
      Return bMenge And bSorte And bPreis And DüngerOK
    End If
  End Function

  Public Property MDMenge() As Double
    Get
      ' Reads 0 when there is no fertilizer detail. The setters of MDMenge and MDPreis need
      ' MDdaten to exist.
      Return If(MDdaten Is Nothing, 0, MDdaten.Menge)
    End Get
    Set(value As Double)
      MDdaten.Menge = value
    End Set
  End Property

  Public Property MDPreis() As Double?
    Get
      Return If(MDdaten IsNot Nothing, MDdaten.Preis, Nothing)
    End Get
    Set(value As Double?)
      MDdaten.Preis = value
    End Set
  End Property

  Public Class VerfahrenFilter
    Public Function Filter(item As Object) As Boolean
      Dim AG As GrundDaten.Arbeitsgaenge.Arbeitsgang = TryCast(item, GrundDaten.Arbeitsgaenge.Arbeitsgang)
      Return AG IsNot Nothing AndAlso AG.Bereich = "sa"
    End Function
  End Class

  ''' <summary>
  ''' Lists visible catch crops plus the reference one, so a booked catch crop that has been hidden
  ''' stays selectable.
  ''' </summary>
  Public Class ZwichenfruchtFilter
    Public RefZwischenfrucht As Zwischenfrucht
    Public Function Filter(item As Object) As Boolean
      Dim ZF As Zwischenfrucht = TryCast(item, Zwischenfrucht)
      Return ZF IsNot Nothing AndAlso (ZF.Anzeigen OrElse RefZwischenfrucht Is ZF)
    End Function
  End Class

  ''' <summary>
  ''' Lists visible varieties of the current crop group, plus the reference variety regardless of
  ''' its group or visibility.
  ''' </summary>
  Public Class SortenFilter
    Public KulturGruppe As KulturGruppe
    Public RefSorte As Sorte
    Public Function Filter(item As Object) As Boolean
      Dim S As Sorte = TryCast(item, Sorte)
      Return (S IsNot Nothing AndAlso S.KulturGruppe Is KulturGruppe AndAlso S.Anzeigen) OrElse S Is RefSorte
    End Function
  End Class

  ''' <summary>
  ''' Same rule for mineral fertilizers, with RefDuenger set from the booked fertilizer detail in
  ''' MDdaten.
  ''' </summary>
  Public Class MineralDüngerFilter
    Public RefDuenger As MineralDuenger
    Public Function Filter(item As Object) As Boolean
      Dim MD As MineralDuenger = TryCast(item, MineralDuenger)
      Return MD IsNot Nothing AndAlso (MD.Anzeigen OrElse MD Is RefDuenger)
    End Function
  End Class

  ''' <summary>
  ''' Used by MittelView. It passes only visible plant-protection and fertilizer details, which is
  ''' what BeizAnzahl counts.
  ''' </summary>
  Public Class BetriebsMittelFilter
    Public Function Filter(item As Object) As Boolean
      Dim BD As BuchungsDetailElementMaster = TryCast(item, BuchungsDetailElementMaster)
      Return BD IsNot Nothing AndAlso BD.Anzeigen AndAlso (TypeOf BD Is PsDetail OrElse TypeOf BD Is MdDetail)
    End Function
  End Class

End Class
