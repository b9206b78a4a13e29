' Builds the editable data for one sample order of a Schlag, or of one Satz on it, for the parent
' BOLAPerstellen. The constructor stores parent, Schlag and Satz and then runs DatenAufbereiten,
' which reads them to derive sampling dates, planting and incorporation dates, fertilizer lists,
' previous crop and culture, taking Satz values whenever a Satz is given. Setters keep linked
' state in step: Eilt and EiltHeute recompute the date window, ProbenArt and Beproben update each
' other, StartVariante decides which date fields show, and a culture change resets KulturView.
' VariantenFilter, built at the end of DatenAufbereiten, filters the lazily created VariantenView.
Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.Saetze
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.Stammdaten.BolpapKulturen
Imports Datenmodel.Stuff

Namespace Valnonia
Public Class VmProbenDetail
    Inherits ViewModelMaster

    ''' <summary>
    ''' Parent, Satz and Schlag must be assigned before DatenAufbereiten runs, because it reads all
    ''' three; the ProbeErgebnis set here is overwritten there.
    ''' </summary>
    Public Sub New(p As BOLAPerstellen, Schlag As Schlag, Satz As Satz)
        ProbeErgebnis = DateAdd(DateInterval.Day, 1, Now)
        Parent = p
        Me.Satz = Satz
        Me.Schlag = Schlag
        DatenAufbereiten()
    End Sub

    Private Sub DatenAufbereiten()
        ' After 14:00 the window starts tomorrow: at 15:30 on day D, Am is D+1, Bis D+3 and
        ' Ergebnis D+5, each keeping the current time of day.
        ProbeDatumAm = If(Now.Hour > 14, DateAdd(DateInterval.Day, 1, Now), Now)
        ProbeDatumBis = DateAdd(DateInterval.Day, 2, ProbeDatumAm)
        ProbeErgebnis = DateAdd(DateInterval.Day, 2, ProbeDatumBis)
        ' Only ever switches the flag on; for other farms it keeps its default False.
        If DModell.AktuellerBetrieb.IstSymedexBetrieb Then RechnungAnSydelix = True

        If Satz Is Nothing Then
            If Schlag.BestellBeginn.HasValue Then
                ' Converting through the short date string drops the time part, leaving midnight
                ' of that day.
                Pflanzdatum = CDate(Schlag.BestellBeginn.Value.ToShortDateString)
                ' First throws if StartVariantenListe has no NachPflanzung entry; the
                ' StartVariante setter then shows the planting date and clears the alternative
                ' culture.
                StartVariante = Parent.StartVariantenListe.First(Function(V) V.Typ = ProbenInfoArt.NachPflanzung)
            End If

            ' Residue data is only taken for NutzNummer above 1; setting ErnteResteAbgefahren
            ' clears EinarbeitungsDatum, so the date has to be assigned after it.
            If Schlag.NutzNummer > 1 Then
                If Schlag.ErnterestVKweg Then
                    ErnteResteAbgefahren = True
                Else
                    ErnteResteAbgefahren = False
                    If Schlag.ErsteBodenbearbeitung.HasValue Then
                        EinarbeitungsDatum = CDate(Schlag.ErsteBodenbearbeitung.Value.ToShortDateString)
                    End If
                End If
            End If
        Else
            If Satz.BestellBeginn.HasValue Then
                Pflanzdatum = CDate(Satz.BestellBeginn.Value.ToShortDateString)
                StartVariante = Parent.StartVariantenListe.First(Function(V) V.Typ = ProbenInfoArt.NachPflanzung)
            End If

            If Schlag.NutzNummer > 1 Then
                If Satz.ErnteRestVKweg Then
                    ErnteResteAbgefahren = True
                Else
                    ErnteResteAbgefahren = False
                    If Satz.ErsteBodenbearbeitung.HasValue Then
                        EinarbeitungsDatum = CDate(Satz.ErsteBodenbearbeitung.Value.ToShortDateString)
                    End If
                End If
            End If
        End If

        Dim Buchungen As List(Of BuchungsZuordnung)
        If Satz Is Nothing Then
            ' Without a Satz every shown booking of the Schlag counts; with one, only bookings
            ' tied to that Satz or to none.
            Buchungen = Schlag.BuchungsZuordnungen.Values.Where(Function(Z) Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen).ToList
        Else
            Buchungen = Schlag.BuchungsZuordnungen.Values.Where(Function(Z) Z.Anzeigen AndAlso Z.Sammelbuchung.Anzeigen _
                                                                           AndAlso (Z.Satz Is Satz OrElse Z.Satz Is Nothing)).ToList
        End If
        For Each B In Buchungen
            For Each DE In B.Sammelbuchung.Details
                Dim Duenger = TryCast(DE, MdDetail)
                If Duenger Is Nothing Then Continue For
                Dim MinDuenger = TryCast(Duenger.Mittel, MineralDuenger)
                If MinDuenger Is Nothing Then Continue For
                ' Nitrogen amount is quantity times percent content, e.g. 300 at 27 % gives 81 and
                ' is listed, while 30 gives 8.1 and is skipped by the next line.
                Dim N = Duenger.GrundMenge * MinDuenger.NGehalt / 100.0
                If N < 10 Then Continue For
                MinDungListe.Add(New VmMinDung With {.Datum = B.Datum, .Name = MinDuenger.Name, .NGehalt = MinDuenger.NGehalt, .NWert = N})
            Next
        Next

        ' Organic fertilizer from the previous year is only gathered when NutzNummer is 0.
        If Schlag.NutzNummer = 0 Then
            Dim OrgDung = Schlag.OrganischeVorjahresduengung(CInt(Schlag.ZwischenfruchtAnbau))
            For Each D In OrgDung.DetailListe
                Dim OrgDuenger = TryCast(D.Detail.Mittel, WirtschaftsDuenger)
                If OrgDuenger Is Nothing Then Continue For
                ' Quantity is GrundMenge divided by 1000 times Anteil, and N is that times
                ' NGehalt: 20000 with Anteil 0.5 and NGehalt 4 gives Menge 10 and NWert 40; the
                ' unit follows the liquid flag.
                OrgDungListe.Add(New VmOrgDung With {
                                 .Datum = D.Datum,
                                 .Art = OrgDuenger.ReferenzTyp.Kategorie,
                                 .Menge = D.Detail.GrundMenge / 1000 * D.Anteil,
                                 .NWert = D.Detail.GrundMenge / 1000 * OrgDuenger.NGehalt * D.Anteil,
                                 .Einheit = If(OrgDuenger.DosierEH.istFluessig, "m3/ha", "t/ha")})
            Next
        End If


        ' The previous crop comes, in this order, from the Satz named by Vornummer in the previous
        ' Schlag's list, the previous Schlag's main crop or the Schlag's own Vorkultur; with
        ' NutzNummer 0 it comes from the Satz or the previous Schlag.
        If Schlag.NutzNummer > 0 AndAlso Satz?.Vornummer IsNot Nothing AndAlso Schlag.Vorschlag?.SatzListe IsNot Nothing Then
            ' If no Satz matches Vornummer, VorKultur keeps its prior value.
            Dim VSatz = (From S In Schlag.Vorschlag.SatzListe Where S.Id = Satz.Vornummer).FirstOrDefault
            If VSatz IsNot Nothing Then VorKultur = VSatz.Kultur
        ElseIf Schlag.NutzNummer > 0 Then
            If Schlag.Vorschlag IsNot Nothing Then
                With Schlag.Vorschlag
                    ' A container main crop is replaced by one of two fixed culture keys, picked
                    ' by the Kohl flag.
                    If .Hauptkultur.IstContainer Then
                        Dim Kohl = .VorKulturGemüseIstKohl
                        If Kohl Then
                            VorKultur = DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 79))
                        Else : VorKultur = DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 97))
                        End If
                    Else : VorKultur = .Hauptkultur
                    End If
                End With
            Else : VorKultur = Schlag.Vorkultur
            End If
        ElseIf Satz IsNot Nothing Then
            VorKultur = Satz.Vorkultur
        Else : If Schlag.Vorschlag IsNot Nothing Then
                VorKultur = Schlag.Vorschlag.Hauptkultur
            Else : VorKultur = Schlag.Vorkultur
            End If
        End If
        ' Whatever path was taken, a container culture never stays as previous crop and is swapped
        ' for the fixed key 97 culture.
        If VorKultur IsNot Nothing AndAlso VorKultur.IstContainer Then VorKultur = DModell.Grunddaten.Kulturen.GetElement(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 97))

        VMValnoniaAlternativKultur.Inital(Nothing)
        ' Writing the backing field skips the setter, so no change is raised and KulturView stays
        ' Nothing until ValnoniaKultur is set through the property; Hauptkultur or Satz.Kultur
        ' must not be Nothing here.
        _ValnoniaKultur = If(Satz Is Nothing, Schlag.Hauptkultur, Satz.Kultur).ValnoniaKultur
        VMValnoniaKultur.Inital(_ValnoniaKultur)
        ' The filter captures ValnoniaKultur once. Later changes to ValnoniaKultur do not re-filter
        ' VariantenView.
        VariantenAuswahl = New VariantenFilter With {.Kultur = ValnoniaKultur}
    End Sub

#Region "Properties"
    Public Property ProbeDatumAm As Date
    Public Property ProbeDatumBis As Date
    Public Property ProbeErgebnis As Date
    ''' <summary>
    ''' Setting it notifies all three dates, since either branch may change them.
    ''' </summary>
    Public Property Eilt As Boolean
        Get
            Return _Eilt
        End Get
        Set(value As Boolean)
            _Eilt = value
            ' Urgent after 10:00 moves Bis one day past Am, otherwise to Am itself; Ergebnis
            ' follows one day later, e.g. Am D at 11:00 gives Bis D+1 and Ergebnis D+2.
            If _Eilt = True Then : ProbeDatumBis = If(Now.Hour > 10, DateAdd(DateInterval.Day, 1, ProbeDatumAm), ProbeDatumAm)
                ProbeErgebnis = DateAdd(DateInterval.Day, 1, ProbeDatumBis)
            Else : ProbeDatumAm = If(Now.Hour > 14, DateAdd(DateInterval.Day, 1, Now), Now)
                ProbeDatumBis = DateAdd(DateInterval.Day, 2, ProbeDatumAm)
                ProbeErgebnis = DateAdd(DateInterval.Day, 2, ProbeDatumBis)
            End If
            OnPropertyChanged(NameOf(ProbeDatumAm))
            OnPropertyChanged(NameOf(ProbeDatumBis))
            OnPropertyChanged(NameOf(ProbeErgebnis))
            OnPropertyChanged(NameOf(Eilt))
        End Set
    End Property
    Private _Eilt As Boolean
    ''' <summary>
    ''' Same-day urgency collapses Bis and Ergebnis onto Am; switching it off reapplies the stored
    ''' Eilt value through its setter to rebuild the window.
    ''' </summary>
    Public Property EiltHeute As Boolean
        Get
            Return _EiltHeute
        End Get
        Set(value As Boolean)
            _EiltHeute = value
            If _EiltHeute Then
                ProbeDatumBis = ProbeDatumAm
                ProbeErgebnis = ProbeDatumBis
                OnPropertyChanged(NameOf(ProbeDatumBis))
                OnPropertyChanged(NameOf(ProbeErgebnis))
            Else : Eilt = _Eilt
            End If
        End Set
    End Property
    Private _EiltHeute As Boolean
    Public Property RechnungAnSydelix As Boolean
    Public Property Parent As BOLAPerstellen
    Public Property Schlag As Schlag
    Public Property Satz As Satz
    Public Property Bemerkung As String
    Public Property Bereich As String
    Public Property Nmin As Boolean
        Get
            Return _Nmin
        End Get
        Set(value As Boolean)
            _Nmin = value
            OnPropertyChanged(NameOf(Nmin))
        End Set
    End Property
    Private _Nmin As Boolean = True
    Public Property Bodenanalyse As Boolean
        Get
            Return _Bodenanalyse
        End Get
        Set(value As Boolean)
            _Bodenanalyse = value
            OnPropertyChanged(NameOf(Bodenanalyse))
        End Set
    End Property
    Private _Bodenanalyse As Boolean
    ''' <summary>
    ''' Area and name come from the Satz when one is given, else from the Schlag.
    ''' </summary>
    Public ReadOnly Property Flaeche As Double
        Get
            Return If(Satz Is Nothing, Schlag.Flaeche, Satz.Flaeche)
        End Get
    End Property
    Public ReadOnly Property Name As String
        Get
            Return If(Satz Is Nothing, Schlag.Name, Satz.Name)
        End Get
    End Property
    ''' <summary>
    ''' Any value that converts to True sets Beproben; KulturRA then adjusts the culture list for
    ''' residue or soil samples.
    ''' </summary>
    Public Property ProbenArt As ValnoniaProbenArt
        Get
            Return _ProbenArt
        End Get
        Set(value As ValnoniaProbenArt)
            _ProbenArt = value
            If value Then Beproben = True
            OnPropertyChanged(NameOf(Beproben))
            OnPropertyChanged(NameOf(ProbenArt))
            KulturRA()
        End Set
    End Property : Private _ProbenArt As ValnoniaProbenArt
    ''' <summary>
    ''' Residue samples switch the culture model to RA mode; soil samples leave it and restore the
    ''' culture of the Satz or Schlag through the setter, which rebuilds KulturView. Other sample
    ''' kinds change nothing.
    ''' </summary>
    Private Sub KulturRA()
        If ProbenArt = ValnoniaProbenArt.Rueckstandsprobe Then
            RueckstandsKulturen()
        ElseIf ProbenArt = ValnoniaProbenArt.Bodenprobe Then
            VMValnoniaKultur.RA = False
            ValnoniaKultur = If(Satz Is Nothing, Schlag.Hauptkultur, Satz.Kultur).ValnoniaKultur
        End If
    End Sub
    ' Kept out of KulturRA, so a soil sample is chosen where WPF (the culture view) is missing.
    Private Sub RueckstandsKulturen()
        VMValnoniaKultur.RA = True
        ' With an empty culture list the current culture is kept; otherwise a culture without the
        ' RA flag is replaced by the first list entry.
        If VMValnoniaKultur.KulturView.Count > 0 Then
            If Not ValnoniaKultur.RA Then ValnoniaKultur = VMValnoniaKultur.KulturView(0)
        End If
    End Sub
    Public Property VorKultur As Kultur
    Public Property Beproben As Boolean
        Get
            Return _Beproben
        End Get
        Set(value As Boolean)
            _Beproben = value
            ' Clearing the flag also resets the sample kind to Keine through the ProbenArt setter.
            If value = False Then ProbenArt = ValnoniaProbenArt.Keine
            OnPropertyChanged(NameOf(ProbenArt))
        End Set
    End Property
    Private _Beproben As Boolean
    Public Property Sorte As String
    Public Property Abgedeckt As Boolean
    Public Property Tiefe As Boolean
    Public Property NH4Probe As Boolean
    Public Property ProbenTiefe As String = "60"
    Public Property Pflanzdatum As Date?
    Public Property ShowPflanzDatum As Boolean = False
    Public Property ShowErnteDatum As Boolean = False
    Public Property EinarbeitungsDatum As Date?
    Public Property Variante As BOLAPerstellen.ProbenInfo
    ' Held as Object so the class loads where WPF is missing; made on first use with the filter of
    ' DatenAufbereiten.
    Private _VariantenView As Object
    Private VariantenAuswahl As VariantenFilter
    Public Property VariantenView As ListCollectionView
        Get
            ' Built on first read from Parent.VariantenListe, so Parent and the filter from
            ' DatenAufbereiten must exist by then; the filter keeps the culture it was given.
            If _VariantenView Is Nothing Then _VariantenView = New ListCollectionView(Parent.VariantenListe) With {.Filter = AddressOf VariantenAuswahl.Filter}
            Return _VariantenView
        End Get
        Set(value As ListCollectionView)
            _VariantenView = value
        End Set
    End Property
    Public Property DüngeEmpfehlung As Integer
        Get
            Return _DüngeEmpfehlung
        End Get
        Set(value As Integer)
            _DüngeEmpfehlung = value
            ' The default of 1 means no demand calculation; only values above 1 turn it on.
            IstBedarfsrechnung = value > 1
            OnPropertyChanged(NameOf(IstBedarfsrechnung))
        End Set
    End Property
    Private _DüngeEmpfehlung As Integer = 1
    Public Property IstBedarfsrechnung As Boolean
    ''' <summary>
    ''' The setter reads Typ at once, so Nothing is not accepted.
    ''' </summary>
    Public Property StartVariante As BOLAPerstellen.ProbenInfo
        Get
            Return _StartVariante
        End Get
        Set(value As BOLAPerstellen.ProbenInfo)
            _StartVariante = value
            ' Both date flags are reset first, so a type outside the three groups hides both and
            ' leaves ZeigeZweiteKultur unchanged.
            ShowPflanzDatum = False : ShowErnteDatum = False
            If _StartVariante.Typ = ProbenInfoArt.NachPflanzung Or _StartVariante.Typ = ProbenInfoArt.NachSaat Then
                ShowPflanzDatum = True
                ' Sampling after planting or sowing and before harvest drops any second culture
                ' and hides its selection.
                AlternativKultur.ValnoniaKultur = Nothing
                ZeigeZweiteKultur = False
            ElseIf _StartVariante.Typ = ProbenInfoArt.Abschlussmessung Or _StartVariante.Typ = ProbenInfoArt.ErnteIn25Tage Then
                ShowErnteDatum = True : AlternativKultur.ValnoniaKultur = Nothing
                ZeigeZweiteKultur = False
            ElseIf _StartVariante.Typ = ProbenInfoArt.VorPflanzung Or _StartVariante.Typ = ProbenInfoArt.VorSaat Then
                ' Sampling before planting or sowing clears Pflanzdatum and offers a second
                ' culture instead.
                Pflanzdatum = Nothing : ShowErnteDatum = False : ShowPflanzDatum = False
                ZeigeZweiteKultur = True
            End If
            OnPropertyChanged(NameOf(ShowErnteDatum))
            OnPropertyChanged(NameOf(Pflanzdatum))
            OnPropertyChanged(NameOf(ShowPflanzDatum))
            OnPropertyChanged(NameOf(ZeigeZweiteKultur))
        End Set
    End Property : Private _StartVariante As BOLAPerstellen.ProbenInfo
    Public Property ZeigeZweiteKultur As Boolean
    ''' <summary>
    ''' Initializers run in declaration order before the constructor body, so AlternativKultur
    ''' exists when its culture model is built, and VMValnoniaKultur receives this instance before
    ''' any of its fields are set.
    ''' </summary>
    Public Property AlternativKultur As AlternativeKultur = New AlternativeKultur
    Public Property VMValnoniaAlternativKultur As VmValnoniaKultur = New VmValnoniaKultur(AlternativKultur)
    Public Property VMValnoniaKultur As VmValnoniaKultur = New VmValnoniaKultur(Me)
    Public Property ValnoniaKultur As ValnoniaKultur
        Get
            Return _ValnoniaKultur
        End Get
        Set(value As ValnoniaKultur)
            ' Every set marks the culture as chosen and drops the cached view, so the next
            ' KulturView read fetches the list again.
            _ValnoniaKultur = value
            OnPropertyChanged(NameOf(ValnoniaKultur))
            ' KulturView is re-read from VMValnoniaKultur on every culture change.
            _KulturView = Nothing
            KulturGesetzt = True
            OnPropertyChanged(NameOf(KulturView))
        End Set
    End Property
    Private _ValnoniaKultur As ValnoniaKultur
    ' Held as Object so the class loads where WPF is missing; VMValnoniaKultur's list once a
    ' culture was set, Nothing before.
    Private _KulturView As Object
    Private KulturGesetzt As Boolean
    Public Property KulturView As ListCollectionView
        Get
            ' Returns Nothing until ValnoniaKultur has been set through its property at least
            ' once.
            If _KulturView Is Nothing AndAlso KulturGesetzt Then _KulturView = VMValnoniaKultur.KulturView
            Return _KulturView
        End Get
        Set(value As ListCollectionView)
            _KulturView = value
        End Set
    End Property
    Public Property IstHumos As Boolean
    Public Property ErnteResteAbgefahren As Boolean
        Get
            Return _ErnteResteAbgefahren
        End Get
        Set(value As Boolean)
            ' Any assignment, True or False, clears EinarbeitungsDatum.
            _ErnteResteAbgefahren = value
            EinarbeitungsDatum = Nothing
            OnPropertyChanged(NameOf(EinarbeitungsDatum))
        End Set
    End Property
    Private _ErnteResteAbgefahren As Boolean
    Public Property OrgDungListe As New ObservableCollection(Of VmOrgDung)
    Public Property MinDungListe As New ObservableCollection(Of VmMinDung)
    Public Property ErnterestVKult As Boolean
    Public Property ErnterestStroh As Boolean
    Public Property PKMG As Boolean
    Public Property Bor As Boolean
    Public Property Ca As Boolean
    Public Property Eisen As Boolean
    Public Property Cu As Boolean
    Public Property Mangan As Boolean
    Public Property Molybdaen As Boolean
    Public Property Natrium As Boolean
    Public Property Selen As Boolean
    Public Property Zink As Boolean
    Public Property Humus As Boolean
    Public Property Smin As Boolean
    Public Property Sges As Boolean
    Public Property Nges As Boolean
    Public Property Kalkgemessen As Boolean
    Public Property Kalkgeschaetzt As Boolean
    Public Property Salzgehalt As Boolean
    Public Property CNver As Boolean
    Public Property Bio As String = "Nein"
    Public Property ShowErnteZeit As Boolean
    Public Property Erntebeginn As Date?
    Public Property ErnteEnde As Date?
    Public Property Erntesatus As String
        Get
            Return _Erntesatus
        End Get
        Set(value As String)
            _Erntesatus = value
            ' Harvest dates are shown only when the status is exactly Erntezeitraum.
            ShowErnteZeit = _Erntesatus = "Erntezeitraum"
            OnPropertyChanged(NameOf(ShowErnteZeit))
        End Set
    End Property : Private _Erntesatus As String = ""
    Public Property QSProbenart As String = "Pflichtprobe"
    Public Property Chainfood As Boolean
    Public Property HDE As Boolean
    Public Property QS As Boolean
    Public Property QSSpektrum As Boolean = True
    Public Property Blei As Boolean
    Public Property Brix As Boolean
    Public Property Bromid As Boolean
    Public Property Cadmium As Boolean
    Public Property ChloratPerchlorat As Boolean
    Public Property Chlormequat As Boolean
    Public Property Dithianon As Boolean
    Public Property Dithicarbamate As Boolean
    Public Property Ethephon As Boolean
    Public Property Glyphosat As Boolean
    Public Property Kupfer As Boolean
    Public Property Maleinsäure As Boolean
    Public Property Nitrat As Boolean
    Public Property Phosphonsäure As Boolean
    Public Property Sonstiges As String
#End Region

    ''' <summary>
    ''' Keeps only ProbenInfo items whose Typ maps to a flag that is set on the captured culture;
    ''' with no culture, other items or any other Typ, nothing passes.
    ''' </summary>
    Public Class VariantenFilter
        Public Kultur As ValnoniaKultur

        Public Function Filter(item As Object) As Boolean
            Dim I As BOLAPerstellen.ProbenInfo = TryCast(item, BOLAPerstellen.ProbenInfo)
            If I Is Nothing OrElse Kultur Is Nothing Then Return False
            Select Case I.Typ
                Case ProbenInfoArt.Standart : Return Kultur.Standard
                Case ProbenInfoArt.Früh : Return Kultur.Früh
                Case ProbenInfoArt.Herbst : Return Kultur.Herbst
                Case ProbenInfoArt.ÜberWinter : Return Kultur.ÜberWinter
                Case ProbenInfoArt.Schnell : Return Kultur.Schnell
                Case ProbenInfoArt.Mittelschnell : Return Kultur.MittelSchnell
            End Select
            Return False
        End Function
    End Class

End Class
End Namespace
