' Keeps a field record's soil-sample, water-protection, parcel, sowing-set and booking state, and
' derives a cached soil value from its weighted soil-sample assignments. BUwerte computes that
' value lazily through BuWertErrechnen and keeps it in _BUwerte. Changes to the assignment
' collection, OnResetBU and ReloadBUWert clear or refresh that cache. FolgeKopie builds the next
' season's record from this one: it shifts the crop history, may map the main crop to a successor,
' and gives child records new ids pointing at the copy. The two booking notification methods reset
' cached figures and raise change notifications so that bound views reload.
Option Strict Off

Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports Datenmodel.Stuff
Imports Datenmodel.Buchen
Imports Datenmodel.Saetze
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports Datenmodel.DungBedarfswerte
Imports Datenmodel.HilfsKlassen
Imports Datenmodel.Stammdaten
Imports Datenmodel.Statics
Imports Datenmodel.Betriebsmittel

Namespace GrundDaten
Partial Public Class Schlaege
    Inherits DatenMaster

    Partial Public Class Schlag
        Inherits SchlagSatzMaster

        ''' <summary>
        ''' In the code shown, this is raised only from OnBuchungszuordnungenChanged, after PSInfo
        ''' has been cleared.
        ''' </summary>
        Public Event InfoChanged As InfoChangedEventHandler

        ''' <summary>
        ''' Gibt an ob der Schlag in einem LP Vertrag gemeldet ist (True), weder noch (False) 
        ''' </summary>
        ''' <returns></returns>
        Public Property LPVertrag As Boolean

        ''' <summary>
        ''' Gibt an ob in den ersten beiden Monaten, nach der Ernte, auf dem Schlag Gülle geustreut werden darf oder nicht
        ''' 0 = Guellverbot , 1 = Gülllverbot für 30 Tage
        ''' </summary>
        ''' <returns></returns>
        Public Property GuelleVerbot As Double

        ''' <summary>
        ''' Gibt an ob die Schlagbewirschaftung im Rahmen eines nach Satzanbau ausgeführt wird.
        ''' </summary>
        ''' <returns></returns>
        Public Property Satzanbau As Boolean

        Public Property DuenegeVerbot As Double

        ''' <summary>
        ''' Zinssatz für Förderbuchungen
        ''' </summary>
        ''' <returns></returns>
        Public Property Zinssatz As Double

        ''' <summary>
        ''' Zinsdauer in Jahren für Förderbuchungen
        ''' </summary>
        ''' <returns></returns>
        Public Property Zinsdauer As Double

        Public Property TeilschlagSkizzen As Boolean

#Region "WSG"
        ''' <summary>
        ''' Wasserschtutzgebiet Zone, 0 = keine wenn kein WSG oder kein Schaden gegenüber den Schutzgebietsaulgagen eingetreten ist.
        ''' </summary>
        ''' <returns></returns>
        Public Property WSGZone As Integer

        ''' <summary>
        ''' Wasserschutzgbiet afectedness 0 = kein WSG, 1= Schadenz im Schutzgebiet, 2 = Schadensfrei, aber Grunwassserbelastung
        ''' </summary>
        ''' <returns></returns>
        Public Property WSGArt As Integer

        ''' <summary>
        ''' Gibt an oib sich der Schlag in einem Wasserschutzgebiet befindet
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property IstWSG As Boolean
            Get
                ' A zone of 0 or below counts as outside a protection area, whatever WSGArt holds.
                Return WSGZone > 0

            End Get
        End Property

        ''' <summary>
        ''' Die Auswaschungs Klasse ist nicht schlaggenau sondern wird im Wasserschutzgebiet als ein Flurstückgebunder Wert erfasst. <br />
        ''' Es sind daher nur Gesamtbetriebliche Werte verfügbar. Für schaggebunde Berichte kann somit nicht direkt auf ihn zugegriffen werden.
        ''' </summary>
        ''' <returns></returns>
        Public Property AuswaschungsKlasse As StammdatenMasterString.StammdatenElementString

        ''' <summary>
        ''' Gibt den Zuletzt erfassten PKlasse Wert wieder. <br/>
        ''' Es handelt sich daher um keinen abgeleiten Wert aus den verfügbaren BU Sätzen 
        ''' </summary>
        ''' <returns></returns>
        Public Property PKlasse As BodenProbeFarben.BodenProbeFrabe
        ''' <summary>
        ''' Gibt den Zuletzt erfassten KKlasse Wert wieder. <br/>
        ''' Es handelt sich daher um keinen abgeleiten Wert aus den verfügbaren BU Sätzen 
        ''' </summary>
        ''' <returns></returns>

        Public Property KKlasse As BodenProbeFarben.BodenProbeFrabe
        ''' <summary>
        ''' Gibt den Zuletzt erfassten MgKlasse Wert wieder. <br/>
        ''' Es handelt sich daher um keinen abgeleiten Wert aus den verfügbaren BU Sätzen 
        ''' </summary>
        ''' <returns></returns>
        Public Property MgKlasse As BodenProbeFarben.BodenProbeFrabe
#End Region


#Region "Flurstücke"

        ''' <summary>
        ''' Used by SchlagTeilbar and FolgeKopie. In the copy, deleted assignments are dropped and
        ''' the rest are given new ids.
        ''' </summary>
        Public Property FlurstueckZuordnungen As ObservableCollection(Of SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung)
        Public Property Bodenwertzahl As Integer?
#End Region


#Region "Saätze"
        ''' <summary>
        ''' When this is non-empty, SchlagTeilbar returns False. FolgeKopie keeps it only for
        ''' permanent or retained crops and otherwise sets it to Nothing.
        ''' </summary>
        Public Property SatzListe As ObservableCollection(Of Saetze.Satz)

        Public Property BioDiversitaet As ObstBiodiversitaet.BiodivData

#End Region
        Public Overrides ReadOnly Property Löschbar As Boolean
            Get

                ' A record is deletable only when every booking assignment is deleted itself or
                ' belongs to a deleted collective booking. For example, one live assignment on a
                ' live collective booking blocks deletion.
                Return BuchungsZuordnungen.Values.Where(Function(B) B.geloescht = False AndAlso B.Sammelbuchung.geloescht = False).Count = 0
            End Get
        End Property
        Public Property PlanSorte As Sorten.Sorte

        Public Property ErnterestVKweg As Boolean
        Public Property NminSpaet As Boolean
        Public Property Ueberwintert As Boolean

        ''' <summary>
        ''' Verweis auf einen Vorschlag
        ''' </summary>
        ''' <returns></returns>
        Public Property Vorschlag As Schlag


        ''' <summary>
        ''' Verweis auf einen Folgeschlag
        ''' </summary>
        ''' <returns></returns>
        Public Property FolgeSchlag As Schlag

        Public Property AppAngelegt As Boolean

        Public ReadOnly Property SchlagTeilbar As Boolean
            Get
                ' The checks run in a fixed order. Existing sowing sets always block splitting,
                ' even when parcels are not in use.
                If SatzListe IsNot Nothing AndAlso SatzListe.Count > 0 Then
                    Return False
                ElseIf Not Datenmodel.Grunddaten.Schlaege.FlurStueckeVerwenden Then
                    ' With the parcel feature switched off globally, parcel assignments are
                    ' ignored and the field can be split.
                    Return True
                ElseIf FlurstueckZuordnungen IsNot Nothing AndAlso FlurstueckZuordnungen.Count > 0 Then
                    Return False

                Else
                    Return True
                End If
            End Get
        End Property

        ''' <summary>
        ''' Die Uuid der Sammelbuchung
        ''' </summary>
        ''' <returns></returns>
        Public Property BuchungsZuordnungen As ObservableDictionary(Of Guid, BuchungsZuordnung)
            Get
                Return _BuchungsZuOrd
            End Get
            Set(value As ObservableDictionary(Of Guid, BuchungsZuordnung))
                _BuchungsZuOrd = value
            End Set
        End Property

#Region "Bodenuntersuchung"

        ''' <summary>
        ''' The setter stores into the WithEvents field, so the CollectionChanged handler moves to
        ''' the new collection. Assigning a new collection does not clear the cached BUwerte by
        ''' itself.
        ''' </summary>
        Public Property BodenUntersuchungsZuordnungen As ObservableCollection(Of BodenuntersuchungsZuordnungen.BUZuodnung)
            Get
                Return _BodenUntersuchungsZuordnungen
            End Get
            Set(value As ObservableCollection(Of BodenuntersuchungsZuordnungen.BUZuodnung))
                _BodenUntersuchungsZuordnungen = value
            End Set
        End Property

        ''' <summary>
        ''' This reacts only to items being added, removed or replaced. Edits to an existing item's
        ''' Anzeigen, Gewichtung or Probe leave the cache alone, and OnResetBU is needed then.
        ''' </summary>
        Private Sub _BodenUntersuchungsZuordnungen_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _BodenUntersuchungsZuordnungen.CollectionChanged
            _BUwerte = Nothing
        End Sub

        ''' <summary>
        ''' Gibt es keine BO-Probe wird Nothing zurückgegeben.
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property NeuesteBUDatum As Date?
            Get
                If BodenUntersuchungsZuordnungen.Count = 0 Then Return Nothing
                ' Only assignments that are shown and have a sample count. If none qualify, the
                ' result is Nothing instead of an exception from Max on an empty sequence.
                If BodenUntersuchungsZuordnungen.Where(Function(B) B.Anzeigen = True AndAlso B.Probe IsNot Nothing).Count = 0 Then Return Nothing
                Return BodenUntersuchungsZuordnungen.Where(Function(B) B.Anzeigen = True AndAlso B.Probe IsNot Nothing).Max(Function(B) B.Probe.Datum)

            End Get
        End Property

#End Region
        Public ReadOnly Property AktuellerNmin As Datenmodel.Buchen.NminDetail
            Get
                ' Takes the newest shown booking whose collective booking is in the Nmin area.
                ' When several share the same date, the first one in dictionary order wins.
                Dim Buchung = BuchungsZuordnungen.Values.Where(Function(N) N.Sammelbuchung.Bereich = BuchungsBereich.NminWert AndAlso N.Anzeigen = True).OrderByDescending(Function(N) N.Datum).FirstOrDefault

                If Buchung IsNot Nothing Then
                    Try
                        ' Only the first detail is read. An empty Details list or a detail of
                        ' another type throws here, and the Catch turns that into Nothing.
                        Dim Nm As Datenmodel.Buchen.NminDetail = Buchung.Sammelbuchung.Details(0)
                        ' This writes the booking date into the detail object before returning it.
                        Nm.Datum = Buchung.Datum
                        Return Nm

                    Catch ex As Exception
                        Return Nothing

                    End Try

                Else
                    Return Nothing
                End If

            End Get
        End Property

        Public Function FolgeKopie(Optional Erhalten As Boolean = False) As Schlag

            ' Clone runs first, so the copy still holds the old Id. That lets it become Vornummer
            ' before CreateNewId replaces it.
            Dim F As Schlag = DirectCast(Clone(Nothing), Schlag)
            F.Vornummer = F.Id
            F.Vorschlag = Me
            F.CreateNewId()
            ' Shifts the crop history back by one season: previous-previous takes previous, and
            ' previous takes the main crop. The main crop is then either replaced below or kept.
            F.VorVorkultur = F.Vorkultur
            F.Vorkultur = F.Hauptkultur
            F._Zahlen = Nothing
            F.Kommentar = String.Empty
            F.PlanSorte = Nothing
            F.BuchungsZuordnungen.Clear()
            F.Verfrueht = Datenmodel.Stammdaten.Verfrueht.GetElement(0)
            F.NminSpaet = False
            F.ErnterestVKweg = False
            F.AutoDokAktiv = False
            F.QSNummer = 0
            F.Unterglas = False

            ' These AltIds are treated like permanent crops when deciding whether the main crop
            ' carries over into a mapped successor instead of the fallback crop.
            Dim DauerKulKeep As New List(Of Integer) From {42, 43, 45, 46, 47, 48, 281, 282, 67, 290, 291, 362}

            If Not Erhalten Then
                ' Not (A = False And B = False) is A Or B. So the crop is mapped when it is a
                ' permanent crop, when its AltId is in the keep list, or when the field was marked
                ' as overwintered. Any other crop goes to the Else branch.
                If F.Hauptkultur IsNot Nothing AndAlso (Not (F.Hauptkultur.Dauerkultur = False AndAlso DauerKulKeep.Contains(F.Hauptkultur.AltId) = False) OrElse F.Ueberwintert = True) Then
                    'Folgefrüchte erstellen
                    Dim Altid As Integer = F.Hauptkultur.AltId
                    Select Case F.Hauptkultur.AltId

                        ' These AltIds are all mapped to 67, and Erhalten is set so that the
                        ' sowing sets stay on the copy further down.
                        Case 290, 291, 362
                            Altid = 67
                            Erhalten = True
                        Case 67
                            'Bleibt erhalten, automatischer Übergang in Winterbrache wenn gesetzte Acerlandnutzungsr. Physisch erst mit dem Anbau ändern.
                            Erhalten = True
                        ' Each of these cases advances one step along a fixed chain. For example,
                        ' a crop with AltId 353 becomes 354 in the copy, and 354 becomes 110 in
                        ' the copy after that.
                        Case 353
                            Altid = 354
                        Case 354
                            Altid = 110
                        Case 110
                            Altid = 355
                        Case 302
                            'Wintergerste zu Grünroggen
                            Altid = 122

                        Case 122
                            'Grünroggen zu Herbsthafer
                            Altid = 303

                        Case 303
                            'Herbsthafer zu herbstraps
                            Altid = 304
                        Case 305
                            'sonstiges Getreide zu Grünroggen
                            Altid = 306

                        Case 306
                            Altid = 307

                        Case 307
                            Altid = 308
                        Case 371, 372
                            Altid = 370
                        ' Any AltId not listed keeps its own crop.
                        Case Else
                            Altid = F.Hauptkultur.AltId
                    End Select


                    ' The AltId is turned into a key and looked up among the crops. If no crop is
                    ' found, the main crop keeps its previous value.
                    Dim NeKultur As DatenElemetMaster = Datenmodel.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, Altid, Nothing))
                    If NeKultur IsNot Nothing Then
                        F.Hauptkultur = NeKultur
                    End If
                Else
                    ' For crops that do not carry over, yield and legume share are reset to zero
                    ' along with the crop.
                    F.Hauptkultur = Datenmodel.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 219, Nothing)) 'Brache
                    F.Ertrag = 0
                    F.Leguminosenanteil = 0
                End If
            End If
            ' These flags are cleared after the crop decision because that decision reads
            ' Ueberwintert.
            F.Ueberwintert = False
            F.StrohBergen = False

            ' The guard tests this record's SatzListe, but the loop walks the copy's list. Each
            ' set gets its old id as Vornummer, then a new id, and points at the copy.
            If F.Hauptkultur IsNot Nothing AndAlso (F.Hauptkultur.Dauerkultur = True OrElse Erhalten) AndAlso SatzListe IsNot Nothing Then

                For Each Sa In F.SatzListe
                    Sa.Vornummer = Sa.Id
                    Sa.CreateNewId()
                    Sa.Schlag = F
                Next

            Else
                F.SatzListe = Nothing
                F.Satzanbau = False
            End If


            If F.FlurstueckZuordnungen IsNot Nothing Then
                ' The loop walks backwards so that Remove does not shift the items still to be
                ' visited.
                For n = F.FlurstueckZuordnungen.Count - 1 To 0 Step -1
                    Dim Fl As SchlagFlurstueckeZuOrdnungen.SchlagFlurstueckZuordnung = F.FlurstueckZuordnungen(n)
                    If Fl.geloescht = True Then
                        F.FlurstueckZuordnungen.Remove(Fl)

                    Else
                        Fl.CreateNewId()
                        Fl.Schlag = F
                    End If

                Next
            End If
            ' Each soil-sample assignment on the copy gets a new id and is pointed at the copy, so
            ' it belongs to the new record.
            If BodenUntersuchungsZuordnungen IsNot Nothing Then
                'Die Bodenuntersuchungen kopieren
                For Each BU In F.BodenUntersuchungsZuordnungen

                    BU.CreateNewId()
                    BU.Schlag = F

                Next
            End If
            ' PSInfo is cleared and fertiliser info is refreshed after the crop and bookings have
            ' changed, so both reflect the cleared bookings.
            F.PSInfo = Nothing
            F.RefreshDungInfo()

            F.Duegebedarfsrechnugen.Clear()
            Return F
        End Function

        ''' <summary>
        ''' Call this after booking assignments are added or removed. It refreshes the fertiliser
        ''' info, drops the cached booking figures and notifies BuchungsZahlen.
        ''' </summary>
        Public Sub OnBuchungsZuordnungCollectionChanged()
            RefreshDungInfo()
            _Zahlen = Nothing
            OnPropertyChanged(NameOf(BuchungsZahlen))
        End Sub

        ''' <summary>
        ''' Call this when booking assignments change in a way that affects PSInfo. It clears the
        ''' cached value and notifies both bound properties and InfoChanged listeners.
        ''' </summary>
        Public Sub OnBuchungszuordnungenChanged()
            _PSInfo = Nothing
            OnPropertyChanged(NameOf(PSInfo))
            RaiseEvent InfoChanged()


        End Sub


#Region "Bodenuntersuchung"

        Public ReadOnly Property BUwerte As BUWert
            Get
                ' The value is computed lazily. Because BuWertErrechnen can return Nothing, a
                ' record without usable samples recomputes on every read.
                If _BUwerte Is Nothing Then _BUwerte = BuWertErrechnen()
                Return _BUwerte

            End Get
        End Property

        ''' <summary>
        ''' Unlike OnResetBU, this recomputes at once, including the side effects of BuWertErrechnen
        ''' on the stored classes.
        ''' </summary>
        Public Sub ReloadBUWert()
            _BUwerte = BuWertErrechnen()
        End Sub
        'Rechnet die Werte aus und aktualisiert sie
        Private Function BuWertErrechnen() As BUWert
            Dim aktBUWert As New BUWert
            ' With no assignments, or none shown, the stored P, K and Mg classes are cleared and
            ' notified, and the result is Nothing.
            If BodenUntersuchungsZuordnungen.Count = 0 Then
                SetBUNothing()
                Return Nothing
            End If

            If BodenUntersuchungsZuordnungen.Where(Function(B) B.Anzeigen = True).Count = 0 Then
                SetBUNothing()
                Return Nothing
            End If

            ' With exactly one shown assignment, the sample's values and classes are taken as they
            ' are, with no weighting. Stored classes are cleared first, so the output classes
            ' below always come from the sample.
            If BodenUntersuchungsZuordnungen.Where(Function(B) B.Anzeigen = True).Count = 1 Then
                SetBUNothing()
                Dim Pr As BodenProben.BUWert = BodenUntersuchungsZuordnungen.Where(Function(BuZO) BuZO.Anzeigen).First.Probe
                If Pr IsNot Nothing Then
                    aktBUWert.Datum = Pr.Datum
                    aktBUWert.PGehalt = Pr.P2O5Gehalt
                    aktBUWert.KGehalt = Pr.K2OGehalt
                    aktBUWert.MgGehalt = Pr.MgGehalt
                    aktBUWert.PKlasse = Pr.PKlasse
                    aktBUWert.KKlasse = Pr.KKlasse
                    aktBUWert.MgKlasse = Pr.MgKlasse
                    aktBUWert.phWert = Pr.pHWert
                End If
            Else

                Dim P As Double
                Dim K As Double
                Dim Mg As Double
                Dim pH As Double
                Dim Anzahl As Double

                ' Contents are averaged by weight. For example, P 10 with weight 1 and P 20 with
                ' weight 3 gives (10 + 60) / 4 = 17.5. Datum ends up as the date of the last
                ' qualifying item in collection order.
                For Each BuZO In BodenUntersuchungsZuordnungen

                    If BuZO.Anzeigen = True AndAlso BuZO.Probe IsNot Nothing Then
                        aktBUWert.Datum = BuZO.Probe.Datum
                        P += BuZO.Probe.P2O5Gehalt * BuZO.Gewichtung
                        K += BuZO.Probe.K2OGehalt * BuZO.Gewichtung
                        Mg += BuZO.Probe.MgGehalt * BuZO.Gewichtung
                        pH += BuZO.Probe.pHWert * BuZO.Gewichtung
                        Anzahl += BuZO.Gewichtung
                    End If
                Next

                ' If all qualifying weights add up to zero, or no shown item has a sample, the
                ' result is Nothing and the stored classes are left as they are.
                If Anzahl = 0 Then Return Nothing

                aktBUWert.PGehalt = P / Anzahl
                aktBUWert.KGehalt = K / Anzahl
                aktBUWert.MgGehalt = Mg / Anzahl
                aktBUWert.phWert = pH / Anzahl

                Dim Boog As StammdatenMaster.StammdatenElement
                ' The class thresholds depend on the soil-type group. Without a soil type, a
                ' default group element is used.
                If Bodenart IsNot Nothing Then
                    Boog = Bodenart.Bodenartgruppe
                Else
                    Boog = Datenmodel.Stammdaten.BodenartGruppe.GetElement(2)
                End If
                ' If no step table is loaded, the averaged classes stay Nothing, and the output
                ' classes then fall back to the stored values or Nothing.
                If Datenmodel.Grunddaten?.BUSufen IsNot Nothing Then


                    Dim StufenR = Datenmodel.Grunddaten.BUSufen.StufenListe.Values.Where(Function(B) B.BodenartGruppe = Boog)
                    Dim Klassen As BodenProbeFarben = Datenmodel.Stammdaten.PKlasse

                    ' For each nutrient, the first step whose threshold is at or above the
                    ' averaged content sets the class. The result therefore depends on the order
                    ' in which the steps are enumerated.
                    For Each st In StufenR.OrderBy(Function(B) B.BodenartGruppe.Id)
                        If aktBUWert.PGehalt <= st.PSchwelle Then
                            aktBUWert.PKlasse = Klassen.GetElement(st.Stufe)
                            Exit For
                        End If
                    Next
                    For Each st In StufenR.OrderBy(Function(B) B.BodenartGruppe.Id)
                        If aktBUWert.KGehalt <= st.KSchwelle Then
                            aktBUWert.KKlasse = Klassen.GetElement(st.Stufe)
                            Exit For
                        End If
                    Next
                    For Each st In StufenR.OrderBy(Function(B) B.BodenartGruppe.Id)
                        If aktBUWert.MgGehalt <= st.MgSchwelle Then
                            aktBUWert.MgKlasse = Klassen.GetElement(st.Stufe)
                            Exit For
                        End If
                    Next
                    ' Content above every threshold, or no step for the group, gets the element
                    ' with key "E".
                    If aktBUWert.PKlasse Is Nothing Then aktBUWert.PKlasse = Klassen.GetElement("E")
                    If aktBUWert.KKlasse Is Nothing Then aktBUWert.KKlasse = Klassen.GetElement("E")
                    If aktBUWert.MgKlasse Is Nothing Then aktBUWert.MgKlasse = Klassen.GetElement("E")

                End If
            End If

            ' A stored class with a non-blank Id overrides the computed class in the output value.
            ' The computed class is still kept in PKlasse of the result. The same rule applies to
            ' K and Mg below.
            If PKlasse IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(PKlasse.Id) Then
                aktBUWert.PKlasseAusgabe = PKlasse
            Else
                aktBUWert.PKlasseAusgabe = aktBUWert.PKlasse
            End If

            If KKlasse IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(KKlasse.Id) Then
                aktBUWert.KKlasseAusgabe = KKlasse
            Else
                aktBUWert.KKlasseAusgabe = aktBUWert.KKlasse

            End If

            If MgKlasse IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(MgKlasse.Id) Then
                aktBUWert.MgKlasseAusgabe = MgKlasse
            Else
                aktBUWert.MgKlasseAusgabe = aktBUWert.MgKlasse

            End If
            Return aktBUWert

        End Function
        ''' <summary>
        ''' This runs from BuWertErrechnen, so reading BUwerte can clear these properties and raise
        ''' change notifications.
        ''' </summary>
        Private Sub SetBUNothing()
            Me.KKlasse = Nothing
            Me.PKlasse = Nothing
            Me.MgKlasse = Nothing

            OnPropertyChanged("PKlasse")
            OnPropertyChanged("KKlasse")
            OnPropertyChanged("MgKlasse")

        End Sub

        ''' <summary>
        ''' This only drops the cache. The next read of BUwerte recomputes it.
        ''' </summary>
        Public Sub OnResetBU()
            _BUwerte = Nothing

        End Sub

#End Region

    End Class


End Class

End Namespace
