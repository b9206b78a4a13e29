' View models for several automatic-documentation dialogs: a list of when each beacon was last
' assigned, a map editor for monitored circular points, a tracker entry, and a field with its
' later uses. In the point editor, VmPunkteVonInteresse collects the shown tracking-target points
' from the shared geo data and wraps each result of Clone in a VmEinzelPunkt. Each VmEinzelPunkt
' calls back into its parent to redraw the point and to set SpeichernAbfragen. Speichern saves
' every wrapped point, then closes the window and reloads the data.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data

Namespace AutoDoku

    Public Class VmBeaconDaten
        Inherits ViewModellMaster

        ''' <summary>
        ''' BeaconList is a plain List and raises no change notifications, so it is filled before
        ''' the dialog gets this object as its DataContext.
        ''' </summary>
        Public Sub Show()
            Einrichten()
            Dim F As New fwpBeaconZeitpunkt

            F.Owner = DModell.MainWindow
            F.DataContext = Me
            F.ShowDialog()
        End Sub
        Private Sub Einrichten()
            ' Grouping by Beacon with Max(zeitpunkt) gives one row per beacon, holding its latest
            ' assignment time.
            Dim SqlC = "SELECT Max(zeitpunkt)As Zeitpunkt, Beacon FROM beaconzuordnung group by Beacon;"
            Dim DT = DModell.Query(New Datenmodel.Datenbank.Query(SqlC, Datenmodel.Datenbank.DatenbankArt.Mysql, Nothing, False), False, False)

            ' If the query returns Nothing, the list stays empty and the dialog shows no rows.
            If DT IsNot Nothing Then
                For Each R In DT.Rows
                    Dim B1 As String = R("Beacon")
                    Dim B As New BeaconDaten With {.Beacon = B1}
                    ' Takes the first machine whose Beacon matches, or Nothing if no machine
                    ' carries this beacon.
                    B.Maschine = (From M In DModell.Grunddaten.Maschinen.MaschinenListe.Values Where M.Beacon = B1).FirstOrDefault

                    ' The stored time is read as seconds counted from 1.1.1970, so a value of
                    ' 86400 gives 2.1.1970.
                    B.ZeitPunkt = CDate("1.1.1970").AddSeconds(R("Zeitpunkt"))
                    BeaconList.Add(B)
                Next
            End If
        End Sub
        Public Class BeaconDaten

            Public Property Beacon As String
            Public Property Maschine As Datenmodel.GrundDaten.Maschinen.Maschine
            Public Property ZeitPunkt As Date
        End Class

        Public Property BeaconList As New List(Of BeaconDaten)

    End Class
    ''' <summary>
    ''' Wraps one GeoData for binding in the point list and reports every edit to the owning
    ''' VmPunkteVonInteresse.
    ''' </summary>
    Public Class VmEinzelPunkt
        Inherits ViewModellMaster

        Public Property Daten As Datenmodel.GrundDaten.GeoDaten.GeoData
        Private Parent As VmPunkteVonInteresse

        Public Sub New(Data As Datenmodel.GrundDaten.GeoDaten.GeoData, Parent As VmPunkteVonInteresse)
            Daten = Data
            Me.Parent = Parent
        End Sub
        ''' <summary>
        ''' For a positive radius, the old drawing is removed without marking the point deleted,
        ''' then drawn plain and again as active, so the edited point stays highlighted. A radius of
        ''' zero or less is stored but not redrawn; either way the parent is flagged for saving.
        ''' </summary>
        Public Property Radius As Double
            Get
                Return Daten.Radius
            End Get
            Set(value As Double)
                Daten.Radius = value
                If value > 0 Then
                    Parent.OnDelete(Daten.Id, False)
                    Parent.ZeichnePunkt(Daten)
                    Parent.ZeichnePunkt(Daten, True)
                End If
                Parent.SpeichernAbfragen = True
            End Set
        End Property
        ''' <summary>
        ''' A new name needs no redraw, so only the save flag is set.
        ''' </summary>
        Public Property Name As String
            Get
                Return Daten.Name
            End Get
            Set(value As String)
                Daten.Name = value
                Parent.SpeichernAbfragen = True
            End Set
        End Property
    End Class
    Public Class VmPunkteVonInteresse
        Inherits Datenmodel.DatenViewMaster

        Private WithEvents mapView As MapViewer.ucMapForm
        ''' <summary>
        ''' WithEvents on the shared geo data makes every MapObjectChanged re-apply the point
        ''' filter.
        ''' </summary>
        Private WithEvents GeoListe As Datenmodel.GrundDaten.GeoDaten = DModell.Grunddaten.GeoDaten
        Private fLeer As fwpContainerWindow
        Public Sub New()
            ' This first view covers the whole geometry collection; PunkteEintragen reads from it
            ' and then replaces it with a view over PunktListe.
            PunktView = New ListCollectionView(DModell.Grunddaten.GeoDaten.GeometrieListe.DataCollection)
        End Sub
        Public Overrides Function GetControl() As UserControl
            ' The map has to exist before PunkteEintragen, which draws onto it and hands it the
            ' point list.
            mapView = New MapViewer.ucMapForm
            PunkteEintragen()
            Dim uc As New ucGeoPunkte
            uc.panContent.Children.Add(mapView)
            uc.DataContext = Me
            Return uc
        End Function
        Public Overrides Sub Show()
            MyBase.Show()
            ' The container window is modal and becomes this view model's Owner, so it is the
            ' parent for anything the base class opens.
            fLeer = New fwpContainerWindow With {.Title = "Punkte", .Owner = DModell.MainWindow}
            Owner = fLeer
            fLeer.Content = GetControl()
            fLeer.ShowDialog()
        End Sub

        Public Overrides Sub Speichern()
            MyBase.Speichern()
            ' Saves the point objects held by the wrappers, which include points added by clicking
            ' on the map.
            For Each pv As VmEinzelPunkt In PunktListe
                pv.Daten.Speichern(True, True, Nothing)
            Next
            SpeichernAbfragen = False
            MyBase.Speichern("Überwachte Punkte")
            Me.Close()

        End Sub
        Public Sub Close()
            ' The save flag is cleared before the window closes, and ReloadData then refreshes the
            ' data this view model shows.
            SpeichernAbfragen = False
            If fLeer IsNot Nothing Then fLeer.Close()
            fLeer = Nothing
            ReloadData()
        End Sub
        Public Property AktuellerPunkt As VmEinzelPunkt
            Get
                Return _AktuellerPunkt
            End Get
            Set(value As VmEinzelPunkt)
                _AktuellerPunkt = value
                OnPropertyChanged("AktuellerPunkt")
                ' Selecting a point draws it as active; setting Nothing changes only the
                ' selection.
                If value IsNot Nothing Then ZeichnePunkt(value.Daten, True)
            End Set
        End Property

        ''' <summary>
        ''' When true, the next click on the map creates one new point.
        ''' </summary>
        Public Property Aufzeichenen As Boolean
            Get
                Return _Aufzeichenen
            End Get
            Set(value As Boolean)
                _Aufzeichenen = value
                OnPropertyChanged("Aufzeichenen")
            End Set
        End Property
        Private _AktuellerPunkt As VmEinzelPunkt
        Private _Aufzeichenen As Boolean
        Public Property PunktView As ListCollectionView
        Private PunktFilter As New PunktVMFilter

        Private Class PunktVMFilter
            ''' <summary>
            ''' Lets through only VmEinzelPunkt items whose Daten.Anzeigen is set; items of any
            ''' other type are rejected.
            ''' </summary>
            Public Function Filter(item As Object) As Boolean
                Dim V = TryCast(item, VmEinzelPunkt)
                If V IsNot Nothing AndAlso V.Daten.Anzeigen Then Return True
                Return False
            End Function
        End Class
        Private Sub FilterePunkte()
            ' Setting Filter on a ListCollectionView also refreshes it, so calling this again
            ' re-evaluates every item.
            PunktView.Filter = AddressOf PunktFilter.Filter
        End Sub
        ''' <summary>
        ''' An unknown Id does nothing. A known Id always has its map drawing removed; with Löschen
        ''' true the point is also marked geloescht and the view is filtered again.
        ''' </summary>
        Public Sub OnDelete(Id As Guid, Löschen As Boolean)
            Dim EP = (From p In PunktListe Where p.Daten.Id = Id).FirstOrDefault
            If EP IsNot Nothing Then
                mapView.LöscheInfoPunkt(Id)
                If Löschen Then
                    EP.Daten.geloescht = True
                    FilterePunkte()
                End If
            End If
        End Sub
        ''' <summary>
        ''' PunktListe holds the wrappers for binding, and GeoPListe holds the same point objects
        ''' for the map.
        ''' </summary>
        Private PunktListe As New ObservableCollection(Of VmEinzelPunkt)
        Private GeoPListe As New ObservableCollection(Of Datenmodel.GrundDaten.GeoDaten.GeoData)
        Public Sub PunkteEintragen()
            ' The bounds start reversed, so the first point sets both minimum and maximum. For
            ' points at X 8 and 10 and Y 50 and 52, the map centres on (9, 51).
            Dim MinX As Double = 180
            Dim MaxX As Double = -180
            Dim MinY As Double = 180
            Dim MaxY As Double = -180
            For Each p As Datenmodel.GrundDaten.GeoDaten.GeoData In PunktView
                ' Only shown points of type TrackingZiel are taken. The original point is drawn,
                ' while the result of Clone is what gets listed and saved.
                If p.Anzeigen AndAlso p.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.TrackingZiel Then
                    Dim pk = p.Clone(Nothing)
                    If p.Punkt.X < MinX Then
                        MinX = p.Punkt.X

                    End If
                    If p.Punkt.X > MaxX Then
                        MaxX = p.Punkt.X

                    End If
                    If p.Punkt.Y < MinY Then
                        MinY = p.Punkt.Y

                    End If
                    If p.Punkt.Y > MaxY Then
                        MaxY = p.Punkt.Y

                    End If
                    GeoPListe.Add(pk)
                    ZeichnePunkt(p)
                    PunktListe.Add(New VmEinzelPunkt(pk, Me))
                End If
            Next
            ' From here on, the view and its filter work on the wrappers instead of the raw geo
            ' data.
            PunktView = New ListCollectionView(PunktListe)
            mapView.Punktliste = GeoPListe
            ' If MinX is still 180, no shown circle point was found, so the map falls back to its
            ' default centring.
            If MinX <> 180 Then
                mapView.MapCenterAt((MinX + MaxX) / 2, (MinY + MaxY) / 2)
            Else
                mapView.CenterMap(True)

            End If
        End Sub

        Private Sub mapView_PoistionClick(X As Double, Y As Double) Handles mapView.PoistionClick
            If Aufzeichenen Then
                Dim PT As New Datenmodel.GrundDaten.GeoDaten.GeoData(DModell.Grunddaten.GeoDaten)
                ' Decimal commas are turned into points so the comma between the two coordinates
                ' stays the only one, for example X 8,5 and Y 50,25 give "8.5,50.25".
                PT.GData = $"{X.ToString.Replace(",", ".")},{Y.ToString.Replace(",", ".")}"
                PT.LinienTyp = Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp.TrackingZiel
                ' New points start with radius 30 and a new Id, so OnDelete and clicks on the map
                ' can find them.
                PT.Radius = 30
                PT.CreateNewId()
                ZeichnePunkt(PT)
                GeoPListe.Add(PT)
                PunktListe.Add(New VmEinzelPunkt(PT, Me))
                ' Recording is switched off after one point, so each further point needs the
                ' switch set again.
                Aufzeichenen = False
            End If
        End Sub
        Friend Sub ZeichnePunkt(pt As Datenmodel.GrundDaten.GeoDaten.GeoData, Optional Aktiv As Boolean = False)
            ' With Aktiv true the point is drawn in its highlighted form.
            mapView.ZeichneInfoPunkt(pt, Aktiv)
        End Sub
        Private Sub GeoListe_MapObjectChanged(ID As Guid) Handles GeoListe.MapObjectChanged
            FilterePunkte()
        End Sub

        Private Sub mapView_PunktAngeclick(PT As Datenmodel.GrundDaten.GeoDaten.GeoData) Handles mapView.PunktAngeclick
            ' Selects the wrapper with the clicked point's Id; if none matches, the selection
            ' becomes Nothing.
            AktuellerPunkt = (From pu In PunktListe Where pu.Daten.Id = PT.Id).FirstOrDefault
        End Sub
    End Class
    ''' <summary>
    ''' Wraps one terminal for selection lists; without a device it stands for all of them.
    ''' </summary>
    Public Class VmTracker

        Public Property Device As Datenmodel.GrundDaten.Terminals.Terminal
        Public ReadOnly Property Name As String
            Get
                If Device Is Nothing Then
                    Return "Alle"
                Else
                    Return Device.Name
                End If
            End Get
        End Property

    End Class
    ''' <summary>
    ''' Holds a field's first use, up to two later uses and its field in the following year,
    ''' together with check flags for each.
    ''' </summary>
    Public Class VmADSchlagFolge
        Inherits ViewModellMaster
        Public Property ErsterSchlag As Datenmodel.GrundDaten.Schlaege.Schlag
        Public Property ZweiteNutzung As Datenmodel.GrundDaten.Schlaege.Schlag
        Public Property DritteNutzung As Datenmodel.GrundDaten.Schlaege.Schlag
        Public Property FolgeJahrSchlag As Datenmodel.GrundDaten.Schlaege.Schlag
        ''' <summary>
        ''' Returns the latest use that is set, checking the third, then the second, then the first;
        ''' this is Nothing if all three are Nothing.
        ''' </summary>
        Public Function LastSchlag() As Datenmodel.GrundDaten.Schlaege.Schlag
            If DritteNutzung IsNot Nothing Then
                Return DritteNutzung

            ElseIf ZweiteNutzung IsNot Nothing Then
                Return ZweiteNutzung
            Else
                Return ErsterSchlag
            End If

        End Function
        ''' <summary>
        ''' A width of zero hides the column for a missing second use; otherwise it takes an equal
        ''' star share of the space.
        ''' </summary>
        Public ReadOnly Property ZColumn As GridLength
            Get
                If ZweiteNutzung Is Nothing Then
                    Return New GridLength(0)
                Else
                    Return New GridLength(1, GridUnitType.Star)

                End If
            End Get
        End Property
        ''' <summary>
        ''' Works like ZColumn for the third use.
        ''' </summary>
        Public ReadOnly Property DColumn As GridLength
            Get
                If DritteNutzung Is Nothing Then
                    Return New GridLength(0)
                Else
                    Return New GridLength(1, GridUnitType.Star)

                End If

            End Get
        End Property

        Public Property Gruppe As String
        ''' <summary>
        ''' Set by each of the five flag setters, even when the value stays the same, and never
        ''' reset in this class.
        ''' </summary>
        Public Verändert As Boolean
        Public Property EAktiv As Boolean
            Get
                Return _EAktiv
            End Get
            Set(value As Boolean)
                _EAktiv = value
                Verändert = True
                OnPropertyChanged("EAktiv")
            End Set

        End Property

        Public Property ZAktiv As Boolean
            Get
                Return _ZAktiv
            End Get
            Set(value As Boolean)
                _ZAktiv = value
                Verändert = True
                OnPropertyChanged("ZAktiv")
            End Set

        End Property
        Public Property DAktiv As Boolean
            Get
                Return _DAktiv
            End Get
            Set(value As Boolean)
                _DAktiv = value
                Verändert = True
                OnPropertyChanged("DAktiv")
            End Set

        End Property

        Public Property FAktiv As Boolean
            Get
                Return _FAktiv
            End Get
            Set(value As Boolean)
                _FAktiv = value
                Verändert = True
                OnPropertyChanged("FAktiv")
            End Set

        End Property
        Public Property KeineAktiv As Boolean
            Get
                Return _KeineAktiv
            End Get
            Set(value As Boolean)
                _KeineAktiv = value
                Verändert = True
                OnPropertyChanged("KeineAktiv")
            End Set

        End Property
        Private _EAktiv, _ZAktiv, _DAktiv, _FAktiv, _KeineAktiv As Boolean

    End Class
End Namespace
