' A view model for editing the detail list of the parent booking (Parent.Daten.Details), including
' its spray frame values, its agent entries and its reusable templates. It exposes filtered
' ListCollectionViews over the task list, the booking's own details, the saved Sammelbuchung
' templates, the nozzles and, when SmartSpray is on, the spray programs. One PSRahmenDetail in the
' detail list holds the frame values (speed, Menge, nozzle id) and is found or created lazily.
' Every other detail is edited on a clone in a modal dialog and swapped into the list only when
' the dialog is confirmed. The parent drives the class through its overrides (machine combination,
' culture groups, date, BBCH, area, task), which refresh filters and raise PropertyChanged.
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Arbeitsgaenge
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Maschinen
Imports Datenmodel.GrundDaten.SpruehProgramme
Imports Datenmodel.GrundDaten.SpritzDuesen
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff
Imports DatenVerwaltung
Imports Datenmodel.Buchen.Material
''' <summary>
''' State is shared through the three filter objects and the cached frame detail: the overrides
''' change the filter fields, then reassign the Filter delegates so the views re-evaluate.
''' </summary>
Public Class vmPS
    Inherits DetailMaster
    Implements ComponentModel.IDataErrorInfo

    ''' <summary>
    ''' The filter objects carry mutable state (RefKultur, Spritze) that their Filter methods read
    ''' each time a view evaluates an item.
    ''' </summary>
    Private TFilter As New TätigkeitsFilter
    Private BuchungFilter As New BuchungsFilter
    Private DüsFilter As New DüsenFilter

    ''' <summary>
    ''' Parent must be set first, because MittelView is built over Parent.Daten.Details.
    ''' SprühprogrammView stays Nothing unless SmartSpray is configured.
    ''' </summary>
    Public Sub New(p As VMBuchen)
        Parent = p
        VerfahrenView = New ListCollectionView(DModell.Grunddaten.Arbeitsgaenge.TaetigkeitsListe.DataCollection)
        VerfahrenFiltern()
        MittelView = New ListCollectionView(Parent.Daten.Details)
        MittelFilterAnwenden()
        VorlagenView = New ListCollectionView(DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.DataCollection)
        VorlagenView.SortDescriptions.Add(New ComponentModel.SortDescription("Kommentar", ComponentModel.ListSortDirection.Ascending))
        VorlagenFilterAnwenden()
        If DModell.ProgrammConfig.SmartSpray Then
            SprühprogrammView = New ListCollectionView(DModell.Grunddaten.SpruehProgramme.ProgrammListe.DataCollection)
        End If
    End Sub


    ''' <summary>
    ''' Assigning a Filter to a ListCollectionView makes it refresh, even when the delegate is the
    ''' same one. This is how a change to TFilter.RefKultur takes effect.
    ''' </summary>
    Public Sub VerfahrenFiltern()
        VerfahrenView.Filter = AddressOf TFilter.Filter
    End Sub

    Public Property MittelView As ListCollectionView


    ''' <summary>
    ''' Returns the backing field, not PSRaDaten, so it is Nothing until PSRaDaten has been read or
    ''' set.
    ''' </summary>
    Public Overrides ReadOnly Property Detail As BuchungsDetailElementMaster
        Get
            Return _PSRahmenDaten
        End Get
    End Property


    Private _PSRahmenDaten As PSRahmenDetail
    ''' <summary>
    ''' On first read, scans every detail, and the last PSRahmenDetail found wins. If there is none,
    ''' it creates one with DosierEH and PreisEH taken from getEinheit(1) and appends it to the
    ''' details, so a read can add an item to the list.
    ''' </summary>
    Public Property PSRaDaten As PSRahmenDetail
        Get
            If _PSRahmenDaten Is Nothing Then
                For Each det In Parent.Daten.Details
                    If TypeOf det Is PSRahmenDetail Then
                        _PSRahmenDaten = det
                    End If
                Next
                If _PSRahmenDaten Is Nothing Then
                    _PSRahmenDaten = New PSRahmenDetail(PSRahmenDetails.Instance(Nothing))
                    _PSRahmenDaten.Mittel.DosierEH = DModell.Stammdaten.DosierEH.getEinheit(1)
                    _PSRahmenDaten.Mittel.PreisEH = DModell.Stammdaten.PreisEH.getEinheit(1)
                    Parent.Daten.Details.Add(_PSRahmenDaten)
                End If
            End If
            Return _PSRahmenDaten
        End Get
        Set(value As PSRahmenDetail)
            _PSRahmenDaten = value
            value.ViewModell = Me
        End Set
    End Property


    ''' <summary>
    ''' Unfiltered until MaschinenKombi assigns DüsFilter for a chosen machine.
    ''' </summary>
    Public Property DüsenView As New ListCollectionView(DModell.Grunddaten.SpritzDuesen.DuesenListe.DataCollection)


    Public Property VerfahrenView As ListCollectionView


    ''' <summary>
    ''' Only the first machine in the combination whose MaschinenTyp.Id is 6 is used. If there is
    ''' none, ZeigeDüsen and the nozzle filter keep their previous values. Nozzle and task defaults
    ''' are applied only to new bookings, so an existing booking keeps its stored nozzle.
    ''' </summary>
    Public Overrides Sub MaschinenKombi(Kombi As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi)
        If Kombi Is Nothing Then Exit Sub
        If Parent.IstNeuBuchung Then
            AktuelleDüse = Nothing
        End If

        If Parent.IstNeuBuchung AndAlso Kombi.Standardtaetigkeit IsNot Nothing Then
            ' A default task equal to PS_Sonstige_ID is not copied into the booking.
            If Kombi.Standardtaetigkeit.Id <> Guid.Parse(KeyFunktionen.PS_Sonstige_ID) Then
                Parent.Taetigkeit = Kombi.Standardtaetigkeit
            End If
        End If
        For Each ME1 As Datenmodel.GrundDaten.MaschinenEinsaetze.MaschinenEinsatz In Kombi.MaschinenEinsatzListe
            ' With Maschine Nothing, the ?. comparison yields Nothing, which If treats as False,
            ' so such entries are skipped.
            If ME1.Maschine?.MaschinenTyp.Id = 6 Then
                ' Nozzles are shown only when the machine has at least one and no spray program is
                ' being shown.
                ZeigeDüsen = ME1.Maschine.DuesenListe IsNot Nothing AndAlso (ME1.Maschine.DuesenListe.Count <> 0) AndAlso Not ZeigeProgramm
                DüsFilter.Spritze = ME1.Maschine
                DüsenView.Filter = AddressOf DüsFilter.Filter
                OnPropertyChanged(NameOf(ZeigeDüsen))
                ' Iterates the view already filtered to this machine and takes the first nozzle
                ' marked Standard. PropertyChanged is raised for existing bookings too, so the UI
                ' re-reads the stored nozzle.
                For Each düse As Datenmodel.GrundDaten.SpritzDuesen.SpritzDuese In DüsenView
                    If düse.Standard Then
                        If Parent.IstNeuBuchung Then
                            AktuelleDüse = düse
                        End If
                        OnPropertyChanged(NameOf(AktuelleDüse))
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next
    End Sub

    Public Property SprühprogrammView As ListCollectionView

    Private _AktuellesSprühprogramm As SpruehProgramm
    ''' <summary>
    ''' Picking a program overwrites speed and BruehMenge. For example, a Geschwindigkeit of 7.46
    ''' becomes 7.5. Setting Nothing leaves both values unchanged.
    ''' </summary>
    Public Property AktuellesSprühprogramm As SpruehProgramm
        Get
            Return _AktuellesSprühprogramm
        End Get
        Set(value As SpruehProgramm)
            _AktuellesSprühprogramm = value
            OnPrgramm(value)
            OnPropertyChanged(NameOf(AktuellesSprühprogramm))
            If value IsNot Nothing Then
                FahrGeschwindigkeit = Math.Round(value.Geschwindigkeit, 1)
                BruehMenge = value.Wassermenge
            End If
        End Set
    End Property

    Public Overrides Property UG As Boolean
        Get
            Return MyBase.UG
        End Get
        Set(value As Boolean)
            MyBase.UG = value
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to the frame detail. Reading it can create that detail through PSRaDaten.
    ''' </summary>
    Public Property FahrGeschwindigkeit As Double
        Get
            Return PSRaDaten.Fahrgeschwindigkeit
        End Get
        Set(value As Double)
            PSRaDaten.Fahrgeschwindigkeit = value
            OnPropertyChanged(NameOf(FahrGeschwindigkeit))
        End Set
    End Property

    ''' <summary>
    ''' Pass-through to PSRaDaten.Menge, with the same lazy creation as FahrGeschwindigkeit.
    ''' </summary>
    Public Property BruehMenge As Double
        Get
            Return PSRaDaten.Menge
        End Get
        Set(value As Double)
            PSRaDaten.Menge = value
            OnPropertyChanged(NameOf(BruehMenge))
        End Set
    End Property

    ''' <summary>
    ''' The nozzle is stored only as a Guid and resolved on each read. The setter raises no
    ''' PropertyChanged, so MaschinenKombi raises it itself.
    ''' </summary>
    Public Property AktuelleDüse As SpritzDuese
        Get
            If PSRaDaten.Duesen = Guid.Empty Then Return Nothing
            Return DModell.Grunddaten.SpritzDuesen.GetElement(PSRaDaten.Duesen)
        End Get
        Set(value As SpritzDuese)
            ' Nothing stores Guid.Empty, which means no nozzle.
            If value IsNot Nothing Then
                PSRaDaten.Duesen = value.Id
            Else
                PSRaDaten.Duesen = Guid.Empty
            End If
        End Set
    End Property

    ''' <summary>
    ''' Handed to vmPSDetail when an agent is edited. ZeigeBewertung reads Parent.Datum instead.
    ''' </summary>
    Friend DatumBuchung As Date?
    Public Overrides Sub BuchungsDatum(Datum As Date?)
        DatumBuchung = Datum
        OnPropertyChanged(NameOf(ZeigeBewertung))
    End Sub

    ''' <summary>
    ''' Counts the filtered view, so the frame detail and entries hidden by BuchungsFilter are
    ''' excluded.
    ''' </summary>
    Public Property MittelAnzahl As Integer
        Get
            Return MittelView.Count
        End Get
        Set(value As Integer)
        End Set
    End Property

    ''' <summary>
    ''' PsDetail entries go to the PS dialog; every other detail type goes to the Blattdünger
    ''' dialog.
    ''' </summary>
    Public Sub OnMittelEdit()
        If AktuellesMittel Is Nothing Then Exit Sub
        If TypeOf AktuellesMittel Is PsDetail Then
            OnPSmittelEdit(False)
        Else
            OnBlattdüngerEdit(False)
        End If

    End Sub

    Public Sub OnMittelDelete()
        If AktuellesMittel Is Nothing Then Exit Sub
        If Prüfen.Rückfrage(AktuellesMittel.Mittel) Then
            ' An entry without an Id has never been stored and is simply removed. Stored entries
            ' are flagged geloescht, and the filter is reapplied so the view refreshes.
            If AktuellesMittel.Id Is Nothing Then
                Parent.Daten.Details.Remove(AktuellesMittel)
            Else
                AktuellesMittel.geloescht = True
                MittelFilterAnwenden()
            End If
            OnPropertyChanged(NameOf(MittelAnzahl))
        End If
    End Sub


    Friend Sub MittelFilterAnwenden()
        MittelView.Filter = AddressOf BuchungFilter.Filter
    End Sub
    Private MDverwaltung As vmMdDetail
    Private KultGruppen As List(Of KulturGruppen.KulturGruppe)

    ''' <summary>
    ''' An existing entry is edited as a clone, so cancelling leaves the original untouched. On OK,
    ''' the original is removed and the clone is appended, which moves it to the end of the list.
    ''' </summary>
    Public Sub OnPSmittelEdit(Neu As Boolean)
        Dim vmMitel As New vmPSDetail(KultGruppen, Parent, False, UG, DatumBuchung)
        If Neu Then
            vmMitel.Daten = New PsDetail(PSDetails.Instance(DModell))
            AktuellesMittel = Nothing
        Else
            ' Runs before IstStreifenspritzung is read on the next line, so the flag matches the
            ' booking's current task.
            TaetigkeitAnwenden(Parent.Daten.Taetigkeit)
            vmMitel.IstStreifenSpritzung = IstStreifenspritzung
            vmMitel.Daten = AktuellesMittel.Clone(Nothing)


            ' When a total amount is stored, the dialog edits that total instead of the per-area
            ' Menge, with HaBezug off and GesamtBezug on.
            If AktuellesMittel.GesamtMenge IsNot Nothing Then
                vmMitel.Aufwand = AktuellesMittel.GesamtMenge.Value
                vmMitel.HaBezug = False
                vmMitel.GesamtBezug = True
            Else
                vmMitel.Aufwand = AktuellesMittel.Menge
            End If

        End If
        TaetigkeitAnwenden(Parent.Daten.Taetigkeit)
        vmMitel.Daten.ViewModell = vmMitel
        Dim fw As New fwpPSwahl

        fw.DataContext = vmMitel
        fw.Owner = Parent.BuchenWindow
        If fw.ShowDialog() Then
            If Not Neu Then Parent.Daten.Details.Remove(AktuellesMittel)
            Dim i As Integer
            ' Chosen indications fill Ind1 to Ind5 in view order. For example, choosing only the
            ' third and fourth fills Ind1 and Ind2. A sixth chosen one matches no Case and is
            ' dropped.
            For Each VmInd As vmIndikation In vmMitel.IndikationenView
                If VmInd.Gewählt Then
                    i += 1
                    Select Case i
                        Case 1
                            vmMitel.Daten.Ind1 = VmInd.Daten
                        Case 2
                            vmMitel.Daten.Ind2 = VmInd.Daten
                        Case 3
                            vmMitel.Daten.Ind3 = VmInd.Daten
                        Case 4
                            vmMitel.Daten.Ind4 = VmInd.Daten
                        Case 5
                            vmMitel.Daten.Ind5 = VmInd.Daten
                    End Select
                End If
            Next
            ' Clears the slots after the last one filled. For example, with two selected, Ind3 to
            ' Ind5 become Nothing. With none selected, Ind1 becomes Nothing as well.
            For iRemoveInd As Integer = i + 1 To 5
                Select Case iRemoveInd
                    Case 1
                        vmMitel.Daten.Ind1 = Nothing
                    Case 2
                        vmMitel.Daten.Ind2 = Nothing
                    Case 3
                        vmMitel.Daten.Ind3 = Nothing
                    Case 4
                        vmMitel.Daten.Ind4 = Nothing
                    Case 5
                        vmMitel.Daten.Ind5 = Nothing
                End Select
            Next
            Parent.Daten.Details.Add(vmMitel.Daten)
            OnPropertyChanged(NameOf(MittelAnzahl))
        End If

    End Sub
    ''' <summary>
    ''' The vmMdDetail instance is created once and reused for later edits. As with PS agents, edits
    ''' work on a clone that replaces the original on OK. MittelAnzahl is raised even after a
    ''' cancel.
    ''' </summary>
    Public Sub OnBlattdüngerEdit(Neu As Boolean)
        If MDverwaltung Is Nothing Then
            MDverwaltung = New vmMdDetail(True) With {.Parent = Parent}
        End If
        If Neu Then
            MDverwaltung.AktuelleBuchung = New MdDetail(MDDetails.Instance(DModell))
        Else
            MDverwaltung.AktuelleBuchung = AktuellesMittel.Clone(Nothing)
        End If
        Dim fw As New fwpMDwaehlen
        fw.Owner = Parent.BuchenWindow
        fw.DataContext = MDverwaltung
        If fw.ShowDialog Then
            If Not Neu Then Parent.Daten.Details.Remove(AktuellesMittel)
            Parent.Daten.Details.Add(MDverwaltung.AktuelleBuchung)
        End If
        OnPropertyChanged(NameOf(MittelAnzahl))
    End Sub

    ''' <summary>
    ''' The first culture group drives the template filter, and the culture drives the task filter.
    ''' ZeigeZusatzInfo depends on KultGruppen, so it is re-raised here.
    ''' </summary>
    Public Overrides Sub GewählteKulturGruppen(KGruppen As List(Of KulturGruppen.KulturGruppe), Optional Kultur As Kultur = Nothing)
        KultGruppen = KGruppen
        If KultGruppen.Count > 0 Then
            VorlagenFilt.KulturGruppe = KultGruppen(0)
        Else
            VorlagenFilt.KulturGruppe = Nothing
        End If
        VorlagenFilterAnwenden()

        TFilter.RefKultur = Kultur
        VerfahrenFiltern()
        OnPropertyChanged(NameOf(ZeigeZusatzInfo))
    End Sub

    Public ReadOnly Property HatBBCH As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(Parent.EC)
        End Get
    End Property


    Public Property HatKultur As Boolean

    ''' <summary>
    ''' HatPruefwerte depends on HatBBCH, so both are raised.
    ''' </summary>
    Public Overrides Sub OnBBCHchanged()
        OnPropertyChanged(NameOf(HatBBCH))
        OnPropertyChanged(NameOf(HatPruefwerte))
    End Sub
    Public Overrides Sub OnFlaechenänderung()
        ' The area change recalculates HatKultur, which feeds HatPruefwerte.
        HatKultur = Parent.EinsatzFläche > 0
        OnPropertyChanged(NameOf(HatKultur))
        OnPropertyChanged(NameOf(HatPruefwerte))
    End Sub
    ''' <summary>
    ''' True only when there is both an area above 0 and a non-blank EC.
    ''' </summary>
    Public ReadOnly Property HatPruefwerte As Boolean
        Get
            Return HatKultur And HatBBCH
        End Get
    End Property

    Public Property AktuellesMittel As BuchungsDetailElementMaster

    Public Property OGS As Boolean

    Public Overrides Property HaBezug As Boolean

    Public Property ZeigeDüsen As Boolean

    Private _ZeigeProgramm As Boolean
    Public Property ZeigeProgramm As Boolean
        Get
            Return _ZeigeProgramm
        End Get
        Set(value As Boolean)
            _ZeigeProgramm = value
            OnPropertyChanged(NameOf(ZeigeProgramm))
        End Set
    End Property

    Public ReadOnly Property ZeigeZusatzInfo As Boolean
        Get
            ' Looks only at the first selected culture group.
            Return KultGruppen IsNot Nothing AndAlso KultGruppen.Count > 0 AndAlso KultGruppen(0).KulturKategorie.Key = "O"
        End Get
    End Property

    Public ReadOnly Property ZeigeBewertung As Boolean
        Get
            ' True only when the booking date is strictly before today. For example, yesterday
            ' gives True and today gives False.
            Return Parent.Datum.HasValue AndAlso Now.Date > Parent.Datum.Value.Date
        End Get
    End Property

    Public Function ItemCheck(columnName As String) As String
        Dim rval As String = ""
        Parent.DatenCheck()
        Return rval
    End Function

    ''' <summary>
    ''' Hides the frame detail and any detail whose Anzeigen is False.
    ''' </summary>
    Private Class BuchungsFilter
        Public Function Filter(item As Object) As Boolean
            Dim Daten = TryCast(item, BuchungsDetailElementMaster)
            Return Daten IsNot Nothing AndAlso Daten.Anzeigen AndAlso TypeOf (item) IsNot PSRahmenDetail
        End Function
    End Class

    ''' <summary>
    ''' The two listed Ids pass only for a Dauerkultur whose group category key is "O". Every other
    ''' Arbeitsgang passes when its Bereich is "S", and non-Arbeitsgang items are rejected.
    ''' </summary>
    Private Class TätigkeitsFilter
        Public RefKultur As Kultur
        Public Function Filter(item As Object) As Boolean
            Dim Daten = TryCast(item, Arbeitsgang)
            If Daten IsNot Nothing Then

                If Daten.Id = Guid.Parse("AAAAAAAA-AAAA-AAAA-0025-000000000043") OrElse Daten.Id = Guid.Parse("AAAAAAAA-AAAA-AAAA-0025-000000000049") Then

                    If RefKultur IsNot Nothing AndAlso RefKultur.Dauerkultur AndAlso RefKultur.Kulturgruppe.KulturKategorie.Key = "O" Then
                        Return True
                    Else
                        Return False
                    End If

                Else

                    Return Daten IsNot Nothing AndAlso Daten.Bereich = "S"
                End If
            Else
                Return False
            End If
        End Function
    End Class

    ''' <summary>
    ''' Keeps nozzles of the current Spritze that have Anzeigen set. Spritze must be assigned before
    ''' the filter runs, which MaschinenKombi does.
    ''' </summary>
    Private Class DüsenFilter
        Public Spritze As Maschine
        Public Function Filter(item As Object) As Boolean
            Dim Daten = TryCast(item, SpritzDuese)
            Dim Ok = Daten IsNot Nothing AndAlso Daten.Maschine.Id = Spritze.Id
            Ok = Ok AndAlso Daten.Anzeigen
            Return Ok
        End Function
    End Class
    Private IstStreifenspritzung As Boolean
    ''' <summary>
    ''' Sorten factors are rewritten only when the flag actually flips. Because the field starts
    ''' False, a first call with any other task changes nothing. For example, an OffenBoden of 0.3
    ''' gives a Faktor of 30 while the flag is on, and Daten.Faktor is used again once it is off.
    ''' </summary>
    Public Overrides Sub TaetigkeitAnwenden(value As Arbeitsgang)
        Dim StrSpr As Boolean = False
        If value.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 43, Nothing) Then StrSpr = True
        If StrSpr <> IstStreifenspritzung Then
            IstStreifenspritzung = StrSpr
            For Each sl As VMSchlag In Parent.SchlagView
                If sl.Sorten IsNot Nothing Then
                    For Each Sorte As VmBestellungSorte In sl.Sorten
                        If IstStreifenspritzung Then
                            Sorte.Faktor = Sorte.Daten.OffenBoden * 100
                        Else
                            Sorte.Faktor = (Sorte.Daten.Faktor * 100)
                        End If
                        Sorte.IstHerbizid = IstStreifenspritzung       'mit Herbizid behandeln

                    Next
                End If
            Next
        End If
    End Sub
    Private bAnzahl As Boolean
    Private bMenge As Boolean
    ''' <summary>
    ''' Each lookup stores its result for DatenOK or DatenOKVorlage and then calls
    ''' Parent.DatenCheck. bAnzahl therefore updates only when a binding asks for MittelAnzahl.
    ''' </summary>
    Default Public ReadOnly Property Item(columnName As String) As String Implements ComponentModel.IDataErrorInfo.Item
        Get
            Dim rval As String = ""
            Select Case columnName
                Case NameOf(MittelAnzahl)
                    bAnzahl = Prüfen.WertCheck(MittelAnzahl, rval, 0, True, False, Nothing, Nothing)

                Case NameOf(VorlageName)
                    DatenOKVorlage = Prüfen.WertCheck(VorlageName, rval, 3, False, False, Nothing, Nothing)
                    OnPropertyChanged(NameOf(DatenOKVorlage))

            End Select
            Parent.DatenCheck()
            Return rval
        End Get
    End Property

    Public ReadOnly Property [Error] As String Implements ComponentModel.IDataErrorInfo.Error
        Get
            Return "?"
        End Get
    End Property

    ''' <summary>
    ''' Returns the last result stored by the indexer, which is False until MittelAnzahl has been
    ''' validated.
    ''' </summary>
    Public Overrides Function DatenOK() As Boolean
        Return bAnzahl
    End Function
    Public ReadOnly Property HatVorlagen As Boolean
        Get
            Return VorlagenView.Count > 0
        End Get
    End Property

    Public Property VorlageName As String
    Public Property DatenOKVorlage As Boolean
    Public Property VorlagenView As ListCollectionView


    ''' <summary>
    ''' The dialog binds to this instance, so it picks AktuelleVorlage here. The template is applied
    ''' only on OK.
    ''' </summary>
    Public Sub OnVorlageWaehlen()
        Dim VorlageWaehlen As New fwpVorlagenwahl
        VorlageWaehlen.DataContext = Me
        If VorlageWaehlen.ShowDialog Then
            OnVorlageAnwenden()
        End If
    End Sub

    Public Sub OnVorlageAnwenden()
        ' The template's frame detail is cloned only when the booking has none; that clone gets a
        ' new Id and empty Bewertung fields. Other details are always cloned with new Ids, so
        ' applying a template twice adds its agents twice.
        For Each Bh As BuchungsDetailElementMaster In AktuelleVorlage.Details
            If TypeOf Bh Is PSRahmenDetail Then
                Dim Rahmen = CType(Bh.Clone(Nothing), PSRahmenDetail)
                Dim Vorhanden As Boolean
                For Each det In Parent.Daten.Details
                    If TypeOf det Is PSRahmenDetail Then
                        Vorhanden = True
                    End If
                Next
                If Not Vorhanden Then
                    Rahmen.Bewertung = Nothing
                    Rahmen.BewertungsDatum = Nothing
                    Rahmen.CreateNewId()
                    Parent.Daten.Details.Add(Rahmen)
                End If
                ' Always copies the template's Menge, even when the booking's own frame detail was
                ' kept.
                BruehMenge = Bh.Menge
            Else

                Dim NeuMittel = Bh.Clone(Nothing)
                NeuMittel.CreateNewId()
                Parent.Daten.Details.Add(NeuMittel)
            End If
        Next
        ' Clearing the selection also updates HatAktuelleVorlage.
        AktuelleVorlage = Nothing
        OnPropertyChanged(NameOf(MittelAnzahl))
    End Sub
    Public Sub OnVorlageDelete()
        ' The template is flagged deleted and saved, then the filter is reapplied so the view
        ' refreshes.
        If MsgBox("Vorlage löschen?", vbQuestion + vbYesNo, "ProFlura") = vbYes Then
            AktuelleVorlage.geloescht = True
            AktuelleVorlage.Speichern(True, True, Nothing)
            VorlagenFilterAnwenden()
        End If
    End Sub
    Private VorlagenFilt As New VorlagenFilter
    ''' <summary>
    ''' Raises HatVorlagen because the filtered count may change.
    ''' </summary>
    Private Sub VorlagenFilterAnwenden()
        VorlagenView.Filter = AddressOf VorlagenFilt.Filter
        OnPropertyChanged(NameOf(HatVorlagen))
    End Sub
    Private _AktuelleVorlage As Sammelbuchung
    Public Property AktuelleVorlage As Sammelbuchung
        Get
            Return _AktuelleVorlage
        End Get
        Set(value As Sammelbuchung)
            _AktuelleVorlage = value
            OnPropertyChanged(NameOf(AktuelleVorlage))
            OnPropertyChanged(NameOf(HatAktuelleVorlage))

        End Set
    End Property

    Public ReadOnly Property HatAktuelleVorlage As Boolean
        Get
            Return AktuelleVorlage IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property HatVorlage As Boolean
        Get
            Return VorlagenView.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Runs only when at least one culture group is set. The template is the whole current booking
    ''' cloned, with new Ids for itself and each detail and with its Zuordnungen cleared. It is then
    ''' bound to the first culture group and saved.
    ''' </summary>
    Public Sub OnVorlageErstellen()

        If KultGruppen.Count > 0 Then
            Dim VorlageAnlegen As New fwpVorlageAnlegen
            VorlageAnlegen.DataContext = Me
            If VorlageAnlegen.ShowDialog Then
                Dim NeuVorlage = CType(Parent.Daten.Clone(Nothing), Sammelbuchung)
                For Each Mittel In NeuVorlage.Details
                    Mittel.CreateNewId()
                Next
                NeuVorlage.CreateNewId()
                NeuVorlage.Zuordnungen.Clear()
                NeuVorlage.Anzeigen = True
                NeuVorlage.Kommentar = VorlageName
                NeuVorlage.Bereich = BuchungsBereich.VorlagePflanzenschutz
                NeuVorlage.VorlageKulturgruppe = KultGruppen(0)
                NeuVorlage.Speichern(True, True, Nothing)
            End If
            ' Reapplied after the dialog, whatever its result, so a newly saved template can
            ' appear in VorlagenView.
            VorlagenFilterAnwenden()
        End If
    End Sub
End Class
