' Lets the user merge several fields of one farm and harvest year into one target field, through a
' dialog with an embedded map. OnSchlagZusammenlegen is the entry point: it fills the lists, binds
' the dialog to this object and commits the result. Fields move between the existing list and the
' chosen list. Every move, and every change to Radius, re-sums the area and re-runs the contour
' check. That check joins the chosen fields' polygons pair by pair, wherever border points lie
' within Radius of each other. On a confirmed dialog, the other chosen fields' bookings, parcel
' assignments and Satz entries pass to the target field, those fields are hidden, and the target
' gets the summed area and, if one was built, the joined contour.
Imports SDModell
Imports System.Collections.ObjectModel
Imports System.Windows.Data
Imports Datenmodel
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.Saetze
Imports MapViewer
Imports Datenmodel.GrundDaten.GeoDaten
Imports Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen


Namespace Anbauplan
    ''' <summary>
    ''' View model bound as DataContext of the merge dialog; its public properties and
    ''' OnAddSchlag/OnRemoveSchlag are what the dialog works with.
    ''' </summary>
    Public Class SchlagZusammenlegen
        Inherits ViewModellMaster

        '_##################################################################
        '_ 
        '_ Die Objecte zum Soeichern der Programmeingaben- bzw. Veränderungen
        '_ 
        '_
        Public Property BestandsSchlagListe As New ObservableCollection(Of Grunddaten.Schlaege.Schlag)
        ''' <summary>
        ''' View over BestandsSchlagListe, so sorting applies to the display without reordering the
        ''' collection itself.
        ''' </summary>
        Public Property BestandsSchlagView As New ListCollectionView(BestandsSchlagListe)
        ''' <summary>
        ''' Fields chosen for merging; the one held in AktuellNeuer is the target that survives, and
        ''' the others are merged into it.
        ''' </summary>
        Public Property NeuSchlagListe As New ObservableCollection(Of Grunddaten.Schlaege.Schlag)
        Public Property AktuellerBestand As Grunddaten.Schlaege.Schlag

        Private _AktuellNeuer As Grunddaten.Schlaege.Schlag
        ''' <summary>
        ''' Setter raises DatenOK because the dialog's readiness depends on a target being set.
        ''' </summary>
        Public Property AktuellNeuer As Grunddaten.Schlaege.Schlag
            Get
                Return _AktuellNeuer
            End Get
            Set(value As Grunddaten.Schlaege.Schlag)
                _AktuellNeuer = value
                OnPropertyChanged("DatenOK")
            End Set
        End Property

        ''' <summary>
        ''' Map control that is placed into the dialog's panMap; it shows the chosen fields and the
        ''' blue merged contour.
        ''' </summary>
        Private WithEvents MapView As New ucMapForm

        ''' <summary>
        ''' Collects the fields merged away in a confirmed dialog, for the caller to read
        ''' afterwards.
        ''' </summary>
        Public EntfernteSlg As New List(Of Grunddaten.Schlaege.Schlag)

        ''' <summary>
        ''' Moves the selected existing field into the chosen list and makes it the target, then
        ''' recomputes area and contours.
        ''' </summary>
        Public Sub OnAddSchlag()
            NeuSchlagListe.Add(AktuellerBestand)
            AktuellNeuer = AktuellerBestand
            BestandsSchlagListe.Remove(AktuellerBestand)
            OnPropertyChanged("AktuellNeuer")
            FlächeErmitteln()
        End Sub

        ''' <summary>
        ''' Moves the target back to the existing list; AktuellNeuer keeps pointing at the removed
        ''' field until another is selected.
        ''' </summary>
        Public Sub OnRemoveSchlag()
            BestandsSchlagListe.Add(AktuellNeuer)
            NeuSchlagListe.Remove(AktuellNeuer)
            FlächeErmitteln()
        End Sub

        Public Function OnSchlagZusammenlegen(Betrieb As Grunddaten.Betriebe.Betrieb, Jahr As Integer, Optional Schlaege As ObservableCollection(Of Grunddaten.Schlaege.Schlag) = Nothing) As Boolean
            ' Offers only fields of this farm object (compared by reference) and year that still
            ' have Anzeigen set, so fields hidden by earlier merges are skipped.
            For Each BestandSchlag In DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Betrieb Is Betrieb And S.Erntejahr = Jahr And S.Anzeigen)
                BestandsSchlagListe.Add(BestandSchlag)
            Next

            ' Preselected fields start out chosen; area and contours are computed only in this
            ' case, otherwise on the first add.
            If Schlaege IsNot Nothing Then
                For Each NeuSchlag In Schlaege
                    NeuSchlagListe.Add(NeuSchlag)
                    BestandsSchlagListe.Remove(NeuSchlag)
                Next
                FlächeErmitteln()
            End If

            ' The first chosen field becomes the default target.
            If NeuSchlagListe.Count > 0 Then
                AktuellNeuer = NeuSchlagListe(0)
                OnPropertyChanged("AktuellNeuer")
            End If

            BestandsSchlagView.SortDescriptions.Add(New ComponentModel.SortDescription("SchlagNr", ComponentModel.ListSortDirection.Ascending))

            Dim f = New fwpZusammenlegen
            f.panMap.Children.Add(MapView)
            f.DataContext = Me

            ' Only a True dialog result commits anything; cancelling returns False and leaves all
            ' data unchanged.
            If f.ShowDialog() Then
                For Each Slg In NeuSchlagListe
                    For Each Zuordnung In Slg.BuchungsZuordnungen.DataCollection
                        ' A booking without a part area is given the full area of its source field
                        ' before it is re-pointed, so it keeps that field's size within the merged
                        ' field.
                        If Zuordnung.Teilflaeche = 0 Then Zuordnung.Teilflaeche = Slg.Flaeche
                        If Slg IsNot AktuellNeuer Then Zuordnung.Schlag = AktuellNeuer
                        Zuordnung.Speichern(True, True, Nothing)
                    Next

                    ' Parcel assignments of a merged field are folded into the target: a parcel
                    ' already present (same object) gets the area added, e.g. 1.5 plus 0.7 gives
                    ' 2.2; otherwise the assignment object itself is added.
                    If Slg IsNot AktuellNeuer AndAlso Slg.FlurstueckZuordnungen IsNot Nothing Then
                        If AktuellNeuer.FlurstueckZuordnungen Is Nothing Then AktuellNeuer.FlurstueckZuordnungen = New ObservableCollection(Of SchlagFlurstueckZuordnung)
                        For Each FlurZuordnung In Slg.FlurstueckZuordnungen
                            Dim Gefunden = False
                            For Each Vorhanden In AktuellNeuer.FlurstueckZuordnungen
                                If Vorhanden.Flurstueck Is FlurZuordnung.Flurstueck Then
                                    Gefunden = True
                                    Vorhanden.Flaeche += FlurZuordnung.Flaeche
                                End If
                            Next
                            If Not Gefunden Then AktuellNeuer.FlurstueckZuordnungen.Add(FlurZuordnung)
                        Next
                        ' Emptied so the hidden field no longer holds assignments that now belong
                        ' to the target.
                        Slg.FlurstueckZuordnungen.Clear()
                    End If

                    ' Satz entries are appended to the target without any duplicate check, then
                    ' cleared on the source.
                    If Slg IsNot AktuellNeuer AndAlso Slg.SatzListe IsNot Nothing Then
                        If AktuellNeuer.SatzListe Is Nothing Then AktuellNeuer.SatzListe = New ObservableCollection(Of Satz)
                        For Each SatzEintrag In Slg.SatzListe
                            AktuellNeuer.SatzListe.Add(SatzEintrag)
                        Next
                        Slg.SatzListe.Clear()
                    End If

                    ' Merged fields are not deleted: they are hidden and saved, so the loader
                    ' above no longer offers them.
                    If Slg IsNot AktuellNeuer Then
                        EntfernteSlg.Add(Slg)
                        Slg.Anzeigen = False
                        Slg.Speichern(True, True, Nothing)
                    End If
                Next

                ' RefKontur is Nothing when fewer than two fields are chosen or any chosen field
                ' lacks GeoDaten; then the target keeps its existing GeoDaten.
                If RefKontur IsNot Nothing Then
                    Dim Geo = New GeoData(DModell.Grunddaten.GeoDaten)
                    Geo.CreateNewId()
                    Geo.Datum = Now
                    Geo.Name = AktuellNeuer.Name
                    Geo.LinienTyp = GeoDetailTyp.PolygonExterior
                    Geo.Polygon = RefKontur
                    Geo.Speichern(True, True, Nothing)
                    AktuellNeuer.GeoDaten = Geo
                End If

                ' GesamtFläche includes the target's own area, as it sums the whole chosen list.
                AktuellNeuer.Flaeche = GesamtFläche
                AktuellNeuer.Speichern(True, True, Nothing)
                Return True
            Else
                Return False
            End If
        End Function

        Public Property GesamtFläche As Double

        ''' <summary>
        ''' Match tolerance in metres for border points (see UmkreisErmitteln); setting it
        ''' recomputes the contour at once.
        ''' </summary>
        Private _Radius As Double = 2
        Public Property Radius As Double
            Get
                Return _Radius
            End Get
            Set(value As Double)
                _Radius = value
                FlächeErmitteln()
            End Set
        End Property

        ''' <summary>
        ''' Central refresh after any change to the chosen list or to Radius: area, map, contour
        ''' check and the bound flags.
        ''' </summary>
        Private Sub FlächeErmitteln()
            GesamtFläche = NeuSchlagListe.Sum(Function(S) S.Flaeche)
            MapView.AddAlleSchläge(NeuSchlagListe.ToList, False, True)
            StartSchlagID = 0
            KonturAbgleich()
            OnPropertyChanged("GesamtFläche")
            OnPropertyChanged("DatenOK")
        End Sub

        ''' <summary>
        ''' These three flags are set by KonturAbgleich and feed DatenOK.
        ''' </summary>
        Public Property SchlägeLiegenNichtBeisammen As Boolean
        Public Property AlleSchlägeOhneKontur As Boolean
        Public Property TeilSchlägeOhneKontur As Boolean

        Private StartSchlagID As Integer

        ''' <summary>
        ''' Contour assembled by the last check, clockwise; it grows as each touching field is
        ''' joined in.
        ''' </summary>
        Public RefKontur As List(Of Punkt)

        Private Sub KonturAbgleich()
            RefKontur = Nothing
            Dim MitKontur As Integer
            Dim OhneKontur As Integer

            ' With zero or one chosen field there is nothing to join, so RefKontur stays Nothing
            ' and the map routes are cleared.
            If NeuSchlagListe.Count > 1 Then
                AlleSchlägeOhneKontur = False
                TeilSchlägeOhneKontur = False

                For Each Slg In NeuSchlagListe
                    If Slg.GeoDaten Is Nothing Then
                        OhneKontur += 1
                    Else
                        MitKontur += 1
                    End If
                Next

                ' Example: 3 chosen with 1 lacking GeoDaten gives AlleSchlägeOhneKontur False and
                ' TeilSchlägeOhneKontur True.
                AlleSchlägeOhneKontur = NeuSchlagListe.Count = OhneKontur
                If Not AlleSchlägeOhneKontur AndAlso OhneKontur > 0 Then TeilSchlägeOhneKontur = True
                OnPropertyChanged("AlleSchlägeOhneKontur")
                OnPropertyChanged("TeilSchlägeOhneKontur")
                ' Joining needs every polygon; SchlägeLiegenNichtBeisammen is then left at its
                ' previous value.
                If OhneKontur > 0 Then Exit Sub

                Dim ErsterSchlag = NeuSchlagListe(0)
                ' First pass seeds RefKontur with the first field and tries all the others against
                ' it; later passes try the leftovers against the grown contour. E.g. A touches C
                ' and C touches B: pass one joins C (B is tried before A∪C exists), pass two joins
                ' B.
                Dim RestListe = ListenAbgleich(ErsterSchlag, NeuSchlagListe.ToList, False)
                Do While RestListe.Count > 0
                    Dim Anzahl = RestListe.Count
                    RestListe = ListenAbgleich(Nothing, RestListe, False)
                    ' No field joined in a pass means none will ever join, so the loop stops
                    ' instead of repeating.
                    If Anzahl = RestListe.Count Then
                        Exit Do
                    End If
                Loop

                ' Any leftover field does not touch the joined group.
                SchlägeLiegenNichtBeisammen = RestListe.Count > 0
                OnPropertyChanged("SchlägeLiegenNichtBeisammen")
                OnPropertyChanged("DatenOK")
            Else
                MapView.ClearRouten(True)
            End If
        End Sub

        ''' <summary>
        ''' Returns the fields of SchlagListe that could not be joined into RefKontur. When
        ''' RefSchlag is given it is assumed to be SchlagListe(0), which is skipped by the loop and
        ''' removed only once something joins it.
        ''' </summary>
        Private Function ListenAbgleich(RefSchlag As Grunddaten.Schlaege.Schlag, SchlagListe As List(Of Grunddaten.Schlaege.Schlag), Optional Zeigen As Boolean = False) As List(Of Grunddaten.Schlaege.Schlag)
            Dim RestListe As New List(Of Grunddaten.Schlaege.Schlag)
            Dim Verbunden As Boolean

            For Each Slg In SchlagListe
                RestListe.Add(Slg)
            Next

            If RefSchlag IsNot Nothing Then
                Dim Kontur As New List(Of Punkt)
                ' Polygons are brought to clockwise order (inserting at the front reverses them),
                ' so both contours run the same way before they are spliced.
                If RefSchlag.GeoDaten.Drehrichtung = PolygonZeichenrichtung.Uhrzeigersinn Then
                    For Each Pk In RefSchlag.GeoDaten.Polygon
                        Kontur.Add(Pk)
                    Next
                Else
                    For Each Pk In RefSchlag.GeoDaten.Polygon
                        Kontur.Insert(0, Pk)
                    Next
                End If
                RefKontur = Kontur
            Else
                ' Without a reference the accumulated RefKontur is used, and item 0 is a normal
                ' candidate, so it must not be removed specially.
                Verbunden = True
            End If

            For i As Integer = If(RefSchlag Is Nothing, 0, 1) To SchlagListe.Count - 1
                Dim Kontur2 As New List(Of Punkt)
                If SchlagListe(i).GeoDaten.Drehrichtung = PolygonZeichenrichtung.Uhrzeigersinn Then
                    For Each Pk In SchlagListe(i).GeoDaten.Polygon
                        Kontur2.Add(Pk)
                    Next
                Else
                    For Each Pk In SchlagListe(i).GeoDaten.Polygon
                        Kontur2.Insert(0, Pk)
                    Next
                End If

                ' A non-Nothing result means the two contours share a border, and the merged
                ' polygon replaces RefKontur for the next candidates.
                Dim NeueKontur = KonturErmitteln(RefKontur, Kontur2, Zeigen)
                If NeueKontur IsNot Nothing Then
                    RefKontur = NeueKontur
                    If Not Verbunden Then RestListe.Remove(SchlagListe(0))
                    RestListe.Remove(SchlagListe(i))
                    Verbunden = True
                End If
            Next

            Return RestListe
        End Function

        ''' <summary>
        ''' Matches of the last KonturErmitteln call; one entry per Kontur1 point that lies near any
        ''' Kontur2 point.
        ''' </summary>
        Public Property PunktMatchtList As New List(Of HitPunkt)
        Private PunktMatchMap As New Dictionary(Of Integer, HitPunkt)

        ''' <summary>
        ''' Finds Kontur1 points lying within Radius of Kontur2 points, treats them as the shared
        ''' border and returns the spliced outline. It returns Nothing when fewer than two Kontur1
        ''' points match. Zeigen only adds numbered map markers.
        ''' </summary>
        Public Function KonturErmitteln(Kontur1 As List(Of Punkt), Kontur2 As List(Of Punkt), Zeigen As Boolean) As List(Of Punkt)
            PunktMatchMap.Clear()
            Dim Nr1 As Integer
            Dim Treffer As Integer
            MapView.NummernClear()

            For Each Pk1 In Kontur1
                Nr1 += 1
                If Zeigen Then MapView.AddMarker(Pk1, "G" & Nr1, False)
                Dim Nr2 As Integer = 0
                For Each Pk2 In Kontur2
                    Nr2 += 1
                    If Zeigen AndAlso Nr1 = 1 Then MapView.AddMarker(Pk2, "P" & Nr2, True)
                    ' A circle of 36 points around each Kontur2 point serves as the tolerance area
                    ' for a point-in-polygon test.
                    Dim Umkreis = UmkreisErmitteln(Pk2.X, Pk2.Y, Radius)
                    If GeometryFunktionen.PointInPolygon(Umkreis, Pk1.X, Pk1.Y) Then
                        Treffer += 1
                        Dim Kennung = "T" & Treffer
                        If Zeigen Then MapView.AddMarker(Pk2, Kennung, False)
                        ' Keyed by the 1-based Kontur1 number; the first hit Kontur2 point fixes
                        ' Punkt and RNummer, and later hits are only recorded in GefundenPunkte.
                        If Not PunktMatchMap.ContainsKey(Nr1) Then
                            PunktMatchMap(Nr1) = New HitPunkt(Pk2, Nr2, Kennung, Kontur2.Count, Nr1)
                        Else
                            PunktMatchMap(Nr1).AddNummer(Nr2)
                        End If
                    End If
                Next
            Next

            PunktMatchtList = PunktMatchMap.Values.ToList

            ' A single matched point is not a border, so at least two are needed.
            If PunktMatchtList.Count > 1 Then
                Dim Letzter = PunktMatchtList.Count - 1
                ' If the first and last matches hit the same Kontur2 coordinate, such as a ring's
                ' closing point, one of them is dropped. CInt gives -1 for True and 0 for False,
                ' so the first entry goes when the Kontur1 numbers of the first two differ by more
                ' than that, otherwise the last goes.
                If PunktMatchtList(0).Punkt.X = PunktMatchtList(Letzter).Punkt.X AndAlso PunktMatchtList(0).Punkt.Y = PunktMatchtList(Letzter).Punkt.Y Then
                    Dim Abstand = PunktMatchtList(1).Punkt1 - PunktMatchtList(0).Punkt1
                    Dim EndeGleich = PunktMatchtList(Letzter).Punkt1 = PunktMatchtList(Letzter - 1).Punkt1
                    If Abstand > CInt(EndeGleich) Then
                        PunktMatchtList.RemoveAt(0)
                    Else
                        PunktMatchtList.RemoveAt(Letzter)
                    End If
                End If

                ' When the first Kontur1 point hit several Kontur2 points, the one numerically
                ' closest to the second entry's RNummer is kept. E.g. hits 3 and 9 against 8 give
                ' distances 5 and 1, so RNummer becomes 9; on a tie the later hit wins.
                If PunktMatchtList.Count > 1 AndAlso PunktMatchtList.First.MehrAlsEinPunkt Then
                    Dim MinAbstand = 100000
                    For Each Nr In PunktMatchtList.First.GefundenPunkte
                        Dim Abw = Math.Abs(Nr - PunktMatchtList(1).RNummer)
                        If Abw < MinAbstand Then MinAbstand = Abw
                    Next
                    For Each Nr In PunktMatchtList.First.GefundenPunkte
                        If Math.Abs(Nr - PunktMatchtList(1).RNummer) = MinAbstand Then PunktMatchtList.First.RNummer = Nr
                    Next
                End If

                ' Same choice for the last entry against its predecessor, which may be the first
                ' entry just adjusted when only two remain.
                If PunktMatchtList.Count > 1 AndAlso PunktMatchtList.Last.MehrAlsEinPunkt Then
                    Dim Nachbar = PunktMatchtList.Count - 2
                    Dim MinAbstand = 100000
                    For Each Nr In PunktMatchtList.Last.GefundenPunkte
                        Dim Abw = Math.Abs(Nr - PunktMatchtList(Nachbar).RNummer)
                        If Abw < MinAbstand Then MinAbstand = Abw
                    Next
                    For Each Nr In PunktMatchtList.Last.GefundenPunkte
                        If Math.Abs(Nr - PunktMatchtList(Nachbar).RNummer) = MinAbstand Then PunktMatchtList.Last.RNummer = Nr
                    Next
                End If

                Dim MinPunkt1 = PunktMatchtList.Min(Function(P) P.Punkt1)
                Dim MaxPunkt1 = PunktMatchtList.Max(Function(P) P.Punkt1)
                Dim MinRNummer = PunktMatchtList.Min(Function(P) P.RNummer)
                Dim MaxRNummer = PunktMatchtList.Max(Function(P) P.RNummer)

                ' The shared border is cut out: Kontur1 up to its first match, then Kontur2 from
                ' after its last match round to its first match, then Kontur1 from after its last
                ' match. Point numbers are 1-based but used as 0-based indices; e.g. Kontur1
                ' matches 4..6 and Kontur2 matches 10..12 of 20 give Kontur1(0..3),
                ' Kontur2(12..19), Kontur2(0..9), Kontur1(6..). A border across Kontur2's start
                ' point gives a first RNummer below the last one, e.g. 2,1,20,19, and Kontur2(2..18).
                Dim NeueKontur As New List(Of Punkt)
                For i = 0 To MinPunkt1 - 1
                    NeueKontur.Add(Kontur1(i))
                Next

                Dim Ende2 = Kontur2.Count - 1
                If PunktMatchtList.First.RNummer < PunktMatchtList.Last.RNummer Then
                    For i = PunktMatchtList.First.RNummer To PunktMatchtList.Last.RNummer - 1
                        NeueKontur.Add(Kontur2(i))
                    Next
                Else
                    For i = MaxRNummer To Ende2
                        NeueKontur.Add(Kontur2(i))
                    Next
                    For i = 0 To MinRNummer - 1
                        NeueKontur.Add(Kontur2(i))
                    Next
                End If

                For i = MaxPunkt1 To Kontur1.Count - 1
                    NeueKontur.Add(Kontur1(i))
                Next

                ' Every intermediate merge is drawn, so with several joins the map shows each
                ' step.
                MapView.DrawRoute(NeueKontur, System.Drawing.Color.Blue, False)
                Return NeueKontur
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Ready when at least two fields are chosen, a target is set, and the fields are connected
        ''' or some lack a contour, in which case no contour is built.
        ''' </summary>
        Public ReadOnly Property DatenOK As Boolean
            Get
                Return NeuSchlagListe.Count > 1 And AktuellNeuer IsNot Nothing AndAlso (TeilSchlägeOhneKontur OrElse Not SchlägeLiegenNichtBeisammen)
            End Get
        End Property

        Private Function toRad(deegres As Double)
            Return deegres * (Math.PI / 180)
        End Function

        Private Function toDeg(radians As Double)
            Return radians * (180 / Math.PI)
        End Function

        ''' <summary>
        ''' Builds a closed ring of points at distance dist (metres) around a point using the
        ''' spherical destination formula; the first argument is handled as longitude and the second
        ''' as latitude, in degrees.
        ''' </summary>
        Private Function UmkreisErmitteln(Dlzka As Double, Sirka As Double, dist As Double) As List(Of System.Drawing.PointF)
            Dim ErdRadius = 6378.137
            ' Dividing the Earth radius in kilometres and then by 1000 gives the angle for metres:
            ' Radius 2 gives 2 / 6378137 ≈ 3.14e-7 rad.
            Dim Winkel = dist / ErdRadius / 1000
            Dim Breite As Double = toRad(Sirka)
            Dim Laenge As Double = toRad(Dlzka)
            Dim Umkreis As New List(Of System.Drawing.PointF)

            ' One point every 10 degrees gives 36 points around the centre.
            For Grad As Integer = 0 To 359 Step 10
                Dim Richtung As Double = toRad(Grad)
                Dim NeueBreite = Math.Asin(Math.Sin(Breite) * Math.Cos(Winkel) + Math.Cos(Breite) * Math.Sin(Winkel) * Math.Cos(Richtung))
                Dim NeueLaenge = Laenge + Math.Atan2(Math.Sin(Richtung) * Math.Sin(Winkel) * Math.Cos(Breite), Math.Cos(Winkel) - Math.Sin(Breite) * Math.Sin(NeueBreite))
                Umkreis.Add(New System.Drawing.PointF(CSng(toDeg(NeueLaenge)), CSng(toDeg(NeueBreite))))
            Next

            ' Repeats the first point so the ring is closed for the point-in-polygon test.
            Umkreis.Add(Umkreis(0))
            Return Umkreis
        End Function

        ''' <summary>
        ''' One matched Kontur1 point with the Kontur2 point numbers it lay near; numbers are
        ''' 1-based positions within each contour.
        ''' </summary>
        Public Class HitPunkt

            ''' <summary>
            ''' p is the Kontur2 point first hit, nr its number, z the Kontur2 point count and p1
            ''' the Kontur1 number.
            ''' </summary>
            Public Sub New(p As Punkt, nr As Integer, Kennung As String, z As Integer, p1 As Integer)
                Punkt = p
                RNummer = nr
                F = Kennung
                PZahl = z
                Punkt1 = p1
                GefundenPunkte.Add(nr)
            End Sub

            Public Sub AddNummer(Nr As Integer)
                GefundenPunkte.Add(Nr)
            End Sub

            Public Function MehrAlsEinPunkt() As Boolean
                Return GefundenPunkte.Count > 1
            End Function

            ''' <summary>
            ''' All Kontur2 numbers within Radius of this Kontur1 point; RNummer is the one chosen
            ''' for the splice.
            ''' </summary>
            Public Property GefundenPunkte As New List(Of Integer)
            Public Property Punkt As Punkt
            Public Property RNummer As Integer
            Public Property F As String
            Public Property PZahl As Integer
            Public Property Punkt1 As Integer

        End Class

    End Class
End Namespace
