' Sammelbuchung models a booking made of detail lines (Details, each naming a means with quantity
' and share) and field assignments (Zuordnungen, each with area, factor, date and duration). Most
' derived values look only at assignments whose Anzeigen is set: total area, the booking date used
' by FirstDate, durations and quantities. The quantity methods multiply assignment area by
' assignment factor, a detail quantity and the detail share, and add the result into a
' caller-owned dictionary keyed by Betrieb. Speichern and GesammtbuchungLoeschen gather the
' queries of this booking, its details and its assignments and run them as one batch. Auflagen and
' the waiting-time properties read only PsDetail lines and apply only to plant protection
' bookings.
Imports Datenmodel.Betriebsmittel.PSAuflagenZuordnungen
Imports Datenmodel.Stammdaten.PSAuflagen
Namespace Buchen

    Public Class Sammelbuchung
        Inherits DatenElemetMaster


        ''' <summary>
        ''' Bereich is not assigned here and keeps the default value of its enum until set.
        ''' </summary>
        Public Sub New(P As DatenMaster)
            parent = P
        End Sub

        Public Sub New(P As DatenMaster, BucheBereich As BuchungsBereich)
            parent = P
            Me.Bereich = BucheBereich
        End Sub

        Public Property Name As String
        ''' <summary>
        ''' Falls back to the activity name when Name is Nothing or empty; yields Nothing if
        ''' Taetigkeit is also Nothing.
        ''' </summary>
        Public ReadOnly Property AuftragName As String
            Get
                If String.IsNullOrEmpty(Name) Then Return Taetigkeit?.Name
                Return Name
            End Get
        End Property
        Public Property Details As New ObjectModel.ObservableCollection(Of BuchungsDetailElementMaster)
        Public Property Zuordnungen As New ObjectModel.ObservableCollection(Of BuchungsZuordnung)

        ''' <summary>
        ''' Hidden assignments do not count; returns the same sum as Gesamtfaeche.
        ''' </summary>
        Public ReadOnly Property BuchungsFlaeche As Double
            Get
                Return Zuordnungen.Where(Function(Z) Z.Anzeigen).Sum(Function(Z) Z.Einsatzflaeche)
            End Get
        End Property

        Public Property TeilschlagSpezifisch As Boolean
        Public Property Taetigkeit As GrundDaten.Arbeitsgaenge.Arbeitsgang
        Public Property Bereich As BuchungsBereich

        Public Property EC As String
        Public Property KostenLU As Nullable(Of Double)
        Public Property Zweck As Integer
        Public Property KostenZuordnung As Integer
        Public Property BuchungsHerkunft As Buchungsherkuenfte
        Public Property HelferStunden As Nullable(Of Double)
        Public Property HelferLohn As Nullable(Of Double)
        Public Property GesamtDauer As Nullable(Of Double)
        Public Property Status As BuchungsStatus
        Public Property IsoXmlBuchungsInfo As IsoXmlBuchungsInfos.IsoXmlBuchungsInfo
        Public Property VerbundBuchungen As New ObjectModel.ObservableCollection(Of VerbundBuchungen.VerbundBuchung)


        Public Property Mitarbeiter As Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter
        Public Property MaschinenKombi As Datenmodel.GrundDaten.MaschinenKombinationen.MaschinenKombi

        ''' <summary>
        ''' A Buchungsherkunft value of 11 or more counts as coming from Autodok; Dauer splits on
        ''' the same threshold.
        ''' </summary>
        Public ReadOnly Property AusAutodok As Boolean
            Get
                Return CInt(BuchungsHerkunft) > 10
            End Get
        End Property
        Public ReadOnly Property BreichBekannt As Boolean
            Get
                Return Bereich <> BuchungsBereich.Unbekannt
            End Get
        End Property

        ''' <summary>
        ''' True only for status values 3 to 9.
        ''' </summary>
        Public ReadOnly Property StatusAutoDok As Boolean
            Get
                Return CInt(Status) > 2 AndAlso CInt(Status) < 10
            End Get
        End Property


        Public Property VorlageKulturgruppe As GrundDaten.KulturGruppen.KulturGruppe

        ''' <summary>
        ''' FirstDate has no backing field, so changing assignment dates raises no notification for
        ''' it; call this afterwards so bindings read it again.
        ''' </summary>
        Public Sub OnRefreshFirstDate()

            Me.OnPropertyChanged("FirstDate")

        End Sub

        ''' <summary>
        ''' Returns the latest date, not the earliest: the maximum over displayed assignments, or
        ''' over all assignments when none is displayed. With no assignments, Nothing becomes
        ''' Date.MinValue (year 1). Example: displayed dates on the 3rd and 5th and a hidden one on
        ''' the 9th give the 5th.
        ''' </summary>
        Public ReadOnly Property FirstDate As Date 'Notify
            Get
                If Me.Zuordnungen.Count = 0 Then Return Nothing
                If Me.Zuordnungen.Where(Function(BuZo) BuZo.Anzeigen).Count > 0 Then
                    Return Me.Zuordnungen.Where(Function(BuZo) BuZo.Anzeigen).Max(Function(BuZo) BuZo.Datum)
                Else
                    Return Me.Zuordnungen.Max(Function(BuZo) BuZo.Datum)

                End If

            End Get
        End Property

        ''' <summary>
        ''' Marks every assignment, every detail and the booking itself as deleted. Each
        ''' Speichern(False) call only returns its queries, and one Datenmodel.Query call runs the
        ''' whole batch, children first.
        ''' </summary>
        Public Sub GesammtbuchungLoeschen()
            Dim query As New List(Of Datenbank.Query)
            For Each zuord In Me.Zuordnungen
                zuord.geloescht = True
                query.AddRange(zuord.Speichern(False))
            Next
            For Each Det In Me.Details
                Det.geloescht = True
                query.AddRange(Det.Speichern(False))
            Next
            Me.geloescht = True
            query.AddRange(Me.Speichern(False))
            Datenmodel.Query(query)
        End Sub

        ''' <summary>
        ''' Any exception in either branch is caught, and the getter then ends without a Return,
        ''' which yields Nothing.
        ''' </summary>
        Public ReadOnly Property Dauer As Double? 'Notify
            Get
                Try
                    ' Bookings with Buchungsherkunft up to 10 report the longest displayed
                    ' assignment, since the assignments run in parallel.
                    If CInt(Me.BuchungsHerkunft) < 11 Then
                        If Me.Zuordnungen.Count = 0 Then Return Nothing
                        Return Me.Zuordnungen.Where(Function(BuZo) BuZo.Anzeigen).Max(Function(BuZo) BuZo.Dauer)
                    Else
                        ' Bookings from Autodok add up the durations of all assignments, hidden
                        ' ones included. Example: 1.5 and 2 give 3.5.
                        Dim maxD As Double
                        For Each zuo In Me.Zuordnungen
                            maxD = maxD + zuo.Dauer
                        Next
                        Return If(maxD = 0, 0, maxD)
                    End If

                Catch ex As Exception

                End Try

            End Get
        End Property

        ''' <summary>
        ''' Checks every detail, displayed or not.
        ''' </summary>
        Public ReadOnly Property HatNminDatei As Boolean
            Get
                For Each Det In Me.Details
                    If TypeOf Det Is NminDetail AndAlso CType(Det, NminDetail).HatDatei Then Return True
                Next
                Return False
            End Get
        End Property


        ''' <summary>
        ''' Counts the booking only if FirstDate falls in Jahr, and uses only the first displayed
        ''' detail for BM. Each displayed assignment adds Einsatzflaeche × Faktor × GrundMenge /
        ''' DosierEH.Faktor × Anteil. Example: 2 × 1 × 300 / 1000 × 1 = 0.6.
        ''' </summary>
        Public Sub BetriebsmittelMengeJahr(ByRef MengenMap As Dictionary(Of GrundDaten.Betriebe.Betrieb, Double), BM As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster, Betriebe As Boolean, RefBetrieb As GrundDaten.Betriebe.Betrieb, Jahr As Integer)
            If Me.FirstDate.Year = Jahr Then
                Dim Det = Me.Details.FirstOrDefault(Function(Det2) Det2.Mittel Is BM AndAlso Det2.Anzeigen = True)
                If Not Det Is Nothing AndAlso Det.Anzeigen Then
                    For Each Zuord In Me.Zuordnungen
                        If Zuord.Anzeigen AndAlso Zuord.Sammelbuchung.Anzeigen Then
                            ' With Betriebe the amount goes to the Betrieb of the assignment's
                            ' field, and a missing key starts at 0. Otherwise everything goes to
                            ' RefBetrieb, which must already be a key or the += throws.
                            If Betriebe Then
                                If Not MengenMap.ContainsKey(Zuord.Schlag.Betrieb) Then MengenMap.Item(Zuord.Schlag.Betrieb) = 0
                                MengenMap.Item(Zuord.Schlag.Betrieb) += (Zuord.Einsatzflaeche * Zuord.Faktor * Det.GrundMenge / Det.Mittel.DosierEH.Faktor * Det.Anteil)
                            Else
                                MengenMap.Item(RefBetrieb) += (Zuord.Einsatzflaeche * Zuord.Faktor * Det.GrundMenge / Det.Mittel.DosierEH.Faktor * Det.Anteil)
                            End If

                        End If
                    Next
                End If
            End If
        End Sub


        ''' <summary>
        ''' Assignments whose booking is an order or a plan are left out. RefBetrieb must already be
        ''' a key when Betriebe is False. Given Zuordnungen, only those assignments count.
        ''' </summary>
        Public Sub BetriebsmittelMenge(MengenMap As Dictionary(Of GrundDaten.Betriebe.Betrieb, Double), BM As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster, Betriebe As Boolean, RefBetrieb As GrundDaten.Betriebe.Betrieb, Optional Zuordnungen As IEnumerable(Of BuchungsZuordnung) = Nothing)
            ' Unlike the year variant, this uses Det.Menge directly with no unit division.
            ' Example: 2 ha × factor 0.5 × Menge 3 × Anteil 1 adds 3.
            Dim Det = Me.Details.FirstOrDefault(Function(Det2) Det2.Mittel Is BM AndAlso Det2.Anzeigen)
            If Not Det Is Nothing Then
                ' A passed sequence replaces this booking's own assignments entirely.
                For Each Zuord In If(Zuordnungen, Me.Zuordnungen)
                    ' The status and display checks read each assignment's own Sammelbuchung,
                    ' which can be a different booking when a foreign sequence is passed.
                    If Zuord.Sammelbuchung.Anzeigen AndAlso Zuord.Sammelbuchung.Status <> BuchungsStatus.Auftrag AndAlso Zuord.Sammelbuchung.Status <> BuchungsStatus.Planung AndAlso Zuord.Anzeigen Then
                        If Betriebe Then
                            If Not MengenMap.ContainsKey(Zuord.Schlag.Betrieb) Then MengenMap.Add(Zuord.Schlag.Betrieb, 0)
                            MengenMap.Item(Zuord.Schlag.Betrieb) += (Zuord.Einsatzflaeche * Zuord.Faktor * Det.Menge * Det.Anteil)
                        Else
                            MengenMap.Item(RefBetrieb) += (Zuord.Einsatzflaeche * Zuord.Faktor * Det.Menge * Det.Anteil)
                        End If

                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Unlike BetriebsmittelMenge, every displayed detail for BM contributes, so two matching
        ''' lines double the amount.
        ''' </summary>
        Public Sub BetriebsmittelMengeDetailiert(MengenMap As Dictionary(Of GrundDaten.Betriebe.Betrieb, MengenInfo), BM As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster, Betriebe As Boolean, RefBetrieb As GrundDaten.Betriebe.Betrieb)
            Dim Dets = Me.Details.Where(Function(Det2) Det2.Mittel Is BM AndAlso Det2.Anzeigen)
            If Not Dets Is Nothing AndAlso Dets.Count > 0 Then
                For Each Zuord In Me.Zuordnungen
                    If Zuord.Sammelbuchung.Anzeigen AndAlso Zuord.Sammelbuchung.Status <> BuchungsStatus.Auftrag AndAlso Zuord.Sammelbuchung.Status <> BuchungsStatus.Planung AndAlso Zuord.Anzeigen Then
                        For Each Det In Dets
                            ' Deleted details are skipped even when they are still displayed.
                            If Det.geloescht = False Then

                                If Betriebe Then
                                    ' MengenInfo.Menge accumulates the Det.Menge-based total. Each
                                    ' MengenDetail records the GrundMenge-based amount divided by
                                    ' BM.DosierEH.Faktor, together with that unit's name, so the
                                    ' two figures can differ in scale.
                                    If Not MengenMap.ContainsKey(Zuord.Schlag.Betrieb) Then MengenMap.Add(Zuord.Schlag.Betrieb, New MengenInfo)
                                    MengenMap.Item(Zuord.Schlag.Betrieb).Menge += (Zuord.Einsatzflaeche * Zuord.Faktor * Det.Menge * Det.Anteil)
                                    MengenMap.Item(Zuord.Schlag.Betrieb).DetailListe.Add(New MengenInfo.MengenDetail(Zuord, Zuord.Einsatzflaeche * Zuord.Faktor * Det.GrundMenge * Det.Anteil / BM.DosierEH.Faktor, BM.DosierEH.Name))
                                Else
                                    ' RefBetrieb must already map to a MengenInfo; no entry is
                                    ' created on this path.
                                    MengenMap.Item(RefBetrieb).Menge += (Zuord.Einsatzflaeche * Zuord.Faktor * Det.Menge * Det.Anteil)
                                    MengenMap.Item(RefBetrieb).DetailListe.Add(New MengenInfo.MengenDetail(Zuord, Zuord.Einsatzflaeche * Zuord.Faktor * Det.GrundMenge * Det.Anteil / BM.DosierEH.Faktor, BM.DosierEH.Name))
                                End If
                            End If
                        Next
                    End If
                Next

            End If
        End Sub


        ''' <summary>
        ''' Same sum as BuchungsFlaeche.
        ''' </summary>
        Public Function Gesamtfaeche() As Double
            Return Me.Zuordnungen.Where(Function(B) B.Anzeigen).Sum(Function(B) B.Einsatzflaeche)
        End Function

        ''' <summary>
        ''' Without Jahr any year matches, and Monat filters on FirstDate's month only. The first
        ''' detail for BM is used whether displayed or not, unless it is deleted. The sum uses
        ''' GrundMenge with no unit division and no status filter, and is 0 when nothing matches.
        ''' </summary>
        Public Function BetriebsmittelMenge(BM As Datenmodel.Betriebsmittel.BetriebsmittelElementMaster, Optional Jahr As Integer? = Nothing, Optional Monat As Integer? = Nothing) As Double
            Dim menge As Double
            If Jahr Is Nothing OrElse Me.FirstDate.Year = Jahr Then
                If Not Monat Is Nothing AndAlso Me.FirstDate.Month <> Monat Then Return 0
                Dim Det = Me.Details.FirstOrDefault(Function(Det2) Det2.Mittel Is BM)
                If Not Det Is Nothing AndAlso Det.geloescht = False Then
                    For Each zuord In Me.Zuordnungen
                        If zuord.Anzeigen = True Then
                            menge += zuord.Einsatzflaeche * zuord.Faktor * Det.GrundMenge * Det.Anteil
                        End If
                    Next
                End If

            End If
            Return menge
        End Function

        ''' <summary>
        ''' Sets each detail's back-reference to this booking before MyBase.Speichern builds its
        ''' queries. The base call gets False so nothing runs there; assignment queries are appended
        ''' after it, and the whole list runs once only when ausfuehren is True. The list is always
        ''' returned, so callers can batch it.
        ''' </summary>
        Public Overrides Function Speichern(Optional ausfuehren As Boolean = True, Optional childs As Boolean = True, Optional speichernVorgaenger As List(Of Object) = Nothing) As List(Of Datenbank.Query)
            If Not Me.Details Is Nothing Then
                For Each det In Me.Details
                    det.Sammelbuchung = Me
                Next
            End If
            Dim query As List(Of Datenbank.Query) = MyBase.Speichern(False, childs, speichernVorgaenger)
            For Each zuord In Me.Zuordnungen
                query.AddRange(zuord.Speichern(False, childs, speichernVorgaenger))
            Next
            If ausfuehren Then Datenmodel.Query(query)
            Return query
        End Function

        Public ReadOnly Property WarteZeit As Nullable(Of Date)
            Get
                ' Only plant protection bookings have a waiting time.
                If Me.Bereich = BuchungsBereich.Pflanzenschutz Then
                    Dim maxWZ As Integer
                    For Each det In Me.Details
                        Dim PsDet = TryCast(det, PsDetail)
                        ' Only numeric WZ values are compared here; "F" is handled by WarteZeitF.
                        ' Example: WZ "14" and "28" give FirstDate plus 28 days.
                        If Not PsDet Is Nothing AndAlso PsDet.Anzeigen AndAlso IsNumeric(PsDet.WZ) Then
                            If CInt(PsDet.WZ) > maxWZ Then maxWZ = CInt(PsDet.WZ)
                        End If
                    Next
                    ' A largest value of 0 or less gives Nothing.
                    If maxWZ > 0 Then
                        Return DateAdd(DateInterval.Day, maxWZ, Me.FirstDate)
                    End If
                End If
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property WarteZeitF As Nullable(Of Date)
            Get
                If Me.Bereich = BuchungsBereich.Pflanzenschutz Then
                    For Each det In Me.Details
                        Dim PsDet = TryCast(det, PsDetail)
                        ' One displayed PsDetail with WZ "F" makes the waiting time end on
                        ' FirstDate itself.
                        If Not PsDet Is Nothing AndAlso PsDet.Anzeigen AndAlso PsDet.WZ = "F" Then
                            Return Me.FirstDate

                        End If
                    Next
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The dictionary is created on the first call and kept in xAuflagen. Later calls add to it
        ''' without clearing it and return the same instance. Requirements come from each displayed
        ''' PsDetail's PsMittel and from any of Ind1, Ind2 and Ind3 that is set.
        ''' </summary>
        Public Function Auflagen() As Dictionary(Of PSAuflage, AuflagenDetail)
            If Me.xAuflagen Is Nothing Then
                Me.xAuflagen = New Dictionary(Of PSAuflage, AuflagenDetail)

            End If
            For Each Det In Me.Details
                Dim PsDet = TryCast(Det, PsDetail)
                If Not PsDet Is Nothing AndAlso PsDet.Anzeigen Then
                    Dim PsM = TryCast(PsDet.Mittel, Datenmodel.Betriebsmittel.PsMittel)
                    If Not PsM Is Nothing Then
                        For Each Auf In PsM.Auflagen
                            If Not Me.xAuflagen.ContainsKey(Auf.PSAuflage) Then
                                Dim AuflD As New AuflagenDetail With {.Auflage = Auf.PSAuflage}
                                Me.xAuflagen.Add(Auf.PSAuflage, AuflD)
                            End If
                            ' A means is listed at most once per requirement, even when several
                            ' details or sources bring the same pair.
                            If Not Me.xAuflagen(Auf.PSAuflage).MittelListe.Contains(PsM) Then Me.xAuflagen(Auf.PSAuflage).MittelListe.Add(PsM)
                        Next
                        ' Requirements found through Ind1 to Ind3 are credited to the detail's
                        ' PsMittel, not to the Ind object.
                        If Not PsDet.Ind1 Is Nothing Then
                            For Each Auf In PsDet.Ind1.Auflagen
                                If Not Me.xAuflagen.ContainsKey(Auf.PSAuflage) Then
                                    Dim AuflD As New AuflagenDetail With {.Auflage = Auf.PSAuflage}
                                    Me.xAuflagen.Add(Auf.PSAuflage, AuflD)
                                End If
                                If Not Me.xAuflagen(Auf.PSAuflage).MittelListe.Contains(PsM) Then Me.xAuflagen(Auf.PSAuflage).MittelListe.Add(PsM)
                            Next
                        End If
                        If Not PsDet.Ind2 Is Nothing Then
                            For Each Auf In PsDet.Ind2.Auflagen
                                If Not Me.xAuflagen.ContainsKey(Auf.PSAuflage) Then
                                    Dim AuflD As New AuflagenDetail With {.Auflage = Auf.PSAuflage}
                                    Me.xAuflagen.Add(Auf.PSAuflage, AuflD)
                                End If
                                If Not Me.xAuflagen(Auf.PSAuflage).MittelListe.Contains(PsM) Then Me.xAuflagen(Auf.PSAuflage).MittelListe.Add(PsM)
                            Next
                        End If
                        If Not PsDet.Ind3 Is Nothing Then
                            For Each Auf In PsDet.Ind3.Auflagen
                                If Not Me.xAuflagen.ContainsKey(Auf.PSAuflage) Then
                                    Dim AuflD As New AuflagenDetail With {.Auflage = Auf.PSAuflage}
                                    Me.xAuflagen.Add(Auf.PSAuflage, AuflD)
                                End If
                                If Not Me.xAuflagen(Auf.PSAuflage).MittelListe.Contains(PsM) Then Me.xAuflagen(Auf.PSAuflage).MittelListe.Add(PsM)
                            Next
                        End If
                    End If
                End If
            Next

            Return Me.xAuflagen
        End Function

        Private xAuflagen As Dictionary(Of PSAuflage, AuflagenDetail)

        ''' <summary>
        ''' Auflagen fills only Auflage and MittelListe; Grund and Relevanz stay at their defaults
        ''' there.
        ''' </summary>
        Public Class AuflagenDetail
            Public Property Auflage As PSAuflage
            Public Property MittelListe As New List(Of Datenmodel.Betriebsmittel.PsMittel)
            Public Property Grund As String
            Public Property Relevanz As Integer
        End Class
        ''' <summary>
        ''' True only with two or more displayed assignments; one or none gives False.
        ''' </summary>
        Public ReadOnly Property IstSammelbuchung As Boolean
            Get
                Dim AnzahlAnzeigeElemente As Integer = Me.Zuordnungen.Where(Function(B) B.Anzeigen).Count
                If AnzahlAnzeigeElemente > 1 Then Return True
                Return False
            End Get
        End Property

        ''' <summary>
        ''' BetriebsmittelMengeDetailiert fills one instance per Betrieb: Menge holds the total, and
        ''' DetailListe holds one entry per assignment and detail pair.
        ''' </summary>
        Public Class MengenInfo
            Public Sub New()

            End Sub
            Public Property Menge As Double
            Public Property DetailListe As New List(Of MengenDetail)

            Public Class MengenDetail

                Public Sub New(ZuOrd As BuchungsZuordnung, DetailMenge As Double, Einheit As String)
                    Me.Zuordnung = ZuOrd
                    Me.Menge = DetailMenge
                    Me.EH = Einheit
                End Sub
                Public Property Zuordnung As BuchungsZuordnung
                Public Property Menge As Double
                Public Property EH As String
            End Class
        End Class
        Public Property Kommentar As String

        Public Property TrackingSequenz As TrackingSequenzen.TrackingSequenz

        Public ReadOnly Property HatTrackingSequenz As Boolean
            Get
                Return Not TrackingSequenz Is Nothing
            End Get
        End Property


    End Class

End Namespace
