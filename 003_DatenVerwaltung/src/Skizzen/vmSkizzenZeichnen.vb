' Provides the view model for a sketch-drawing screen that lists the current business's fields and
' stored sketches and shows them on an embedded map. Ticking an entry in either list raises its
' Wahl event, which WahlVerarbeiten turns into adding or removing that geometry on the map. While
' Aufzeichenen is set, map clicks are gathered in PositionListe and Points and drawn as an
' outline. OnSave turns the gathered points into a new stored geometry and appends it to the
' sketch list, and OnClear resets the drawing. IDataErrorInfo validates the sketch name.
Namespace Skizzen
Public Class vmSkizzenZeichnen : Inherits Datenmodel.DatenViewMaster : Implements System.ComponentModel.IDataErrorInfo

#Region "Grunddaten"
    Public Overrides Function GetControl() As System.Windows.Controls.UserControl
        Dim Control As New ucSkizzeZeichnen
        ' The control binds to this view model, and the shared map instance is placed into its
        ' content panel before the map is centred.
        Control.DataContext = Me

        'Kartenansicht
        Control.panContent.Children.Add(MapViewer)
        MapView.CenterMap(True)
        Return Control
    End Function
#End Region
#Region "Schlaglist"

    ''' <summary>
    ''' Plain List, so its view does not see later additions; it is filled only in the constructor.
    ''' </summary>
    Public Property SchlagListe As New Collections.Generic.List(Of SchlagSK)
    ''' <summary>
    ''' The initializer runs after SchlagListe's, so the view wraps that same list instance;
    ''' assigning a new list to SchlagListe would leave the view on the old one.
    ''' </summary>
    Public Property SchlagView As New System.Windows.Data.ListCollectionView(SchlagListe)
#End Region
#Region "SkizzenList"

    ''' <summary>
    ''' ObservableCollection, so sketches added in OnSave or removed in OnSkizzeDelete show up in
    ''' SkizzenView at once.
    ''' </summary>
    Public Property SkizzenListe As New ObjectModel.ObservableCollection(Of GezeichentSK)
    Public Property SkizzenView As New System.Windows.Data.ListCollectionView(SkizzenListe)
#End Region
#Region "Kartenansicht"
    Private WithEvents MapView As New MapViewer.ucMapForm
    Public ReadOnly Property MapViewer As MapViewer.ucMapForm
        Get
            Return MapView
        End Get
    End Property

#End Region

    Public Sub New()

        'Schläge ermitteln
        For Each Schl In DModell.Grunddaten.Schlaege.SchlagListe.Values
            ' Takes only fields that are shown, belong to the current harvest year and business,
            ' and have geometry, since a field without geometry could not be drawn when selected.
            If Schl.Anzeigen AndAlso Schl.Erntejahr = DModell.AktuellesJahr AndAlso Schl.Betrieb Is DModell.AktuellerBetrieb AndAlso Schl.GeoDaten IsNot Nothing Then
                Dim Neu As New SchlagSK() With {.Schlag = Schl}
                AddHandler Neu.Wahl, AddressOf WahlVerarbeiten
                SchlagListe.Add(Neu)
            End If
        Next

        'Geometrien 
        For Each GeoData In DModell.Grunddaten.GeoDaten.GeometrieListe.Values
            If GeoData.Anzeigen Then

                Dim Neu As New GezeichentSK() With {.GData = GeoData}
                AddHandler Neu.Wahl, AddressOf WahlVerarbeiten
                SkizzenListe.Add(Neu)

            End If
        Next

        ' Filter and sort are set only after both lists are filled, and each sort setter rebuilds
        ' its view's sort description.
        Dim Filter As New SKizzenFilter
        SkizzenView.Filter = AddressOf Filter.Filter

        SortiermodusSchlag = Sortiermodus.Nummer
        SortiermodusSkizze = Sortiermodus.Name


    End Sub

    Public Property SortiermodusSchlag As Sortiermodus
        Get
            Return _SortiermodusSchlag
        End Get
        Set(value As Sortiermodus)

            _SortiermodusSchlag = value
            SchlagView.SortDescriptions.Clear()
            Dim Feld As String
            ' For example, Sortiermodus.Flaeche sorts the field list by "Schlag.Flaeche"
            ' ascending; any mode other than Flaeche or Nummer falls back to the name.
            Select Case _SortiermodusSchlag
                Case Sortiermodus.Flaeche
                    Feld = "Schlag.Flaeche"
                Case Sortiermodus.Nummer
                    Feld = "Schlag.SchlagNr"
                Case Else
                    Feld = "Schlag.Name"
            End Select
            Me.SchlagView.SortDescriptions.Add(New System.ComponentModel.SortDescription(Feld, System.ComponentModel.ListSortDirection.Ascending))


            OnPropertyChanged("SortiermodusSchlag")
        End Set
    End Property
    Dim _SortiermodusSchlag As Sortiermodus

    Public Property SortiermodusSkizze As Sortiermodus
        Get
            Return _SortiermodusSkizze
        End Get
        Set(value As Sortiermodus)

            _SortiermodusSkizze = value
            SkizzenView.SortDescriptions.Clear()
            ' The mode whose underlying value is 0 sorts by name, and any other mode by area.
            Dim Feld As String = If(_SortiermodusSkizze = 0, "GData.Name", "GData.Flaeche")
            Me.SkizzenView.SortDescriptions.Add(New System.ComponentModel.SortDescription(Feld, System.ComponentModel.ListSortDirection.Ascending))
            OnPropertyChanged("SortiermodusSkizze")
        End Set
    End Property
    Dim _SortiermodusSkizze As Sortiermodus

#Region "Zeichenfunktion"

    Public Property Aufzeichenen As Boolean

    ''' <summary>
    ''' Shared handler for both wrapper types: selecting draws the geometry in the given colour, and
    ''' deselecting removes it from the map.
    ''' </summary>
    Private Sub WahlVerarbeiten(Gewählt As Boolean, Geo As Datenmodel.GrundDaten.GeoDaten.GeoData, Farbe As System.Windows.Media.Color)
        If Gewählt Then
            MapView.AddSkizze(Geo, Farbe, False, True)
        Else
            MapView.RemoveSkizze(Geo)
        End If
    End Sub

    Class SchlagSK
        Public Event Wahl(Gewählt As Boolean, Geo As Datenmodel.GrundDaten.GeoDaten.GeoData, Farbe As System.Windows.Media.Color)

        Private _Gewählt As Boolean
        Public Property Gewählt As Boolean
            Get
                Return _Gewählt
            End Get
            Set(value As Boolean)
                _Gewählt = value
                ' The event fires on every assignment, even if the value is unchanged, and uses
                ' the field's geometry and main crop colour, so Schlag must be set first.
                RaiseEvent Wahl(value, Schlag.GeoDaten, Schlag.Hauptkultur.Farbe)
            End Set
        End Property
        Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag

    End Class

    Class GezeichentSK
        Public Event Wahl(Gewählt As Boolean, Geo As Datenmodel.GrundDaten.GeoDaten.GeoData, Farbe As System.Windows.Media.Color)

        Private _Gewählt As Boolean
        Public Property Gewählt As Boolean
            Get
                Return _Gewählt
            End Get
            Set(value As Boolean)
                _Gewählt = value
                ' Drawn sketches always use magenta, which keeps them apart from fields that are
                ' drawn in crop colours.
                RaiseEvent Wahl(value, GData, System.Windows.Media.Colors.Magenta)
            End Set
        End Property
        Public Property GData As Datenmodel.GrundDaten.GeoDaten.GeoData

    End Class

    Private Class SKizzenFilter
        Public Function Filter(item As Object) As Boolean
            Dim mySK = TryCast(item, GezeichentSK)

            If mySK Is Nothing Then
                Return False
            End If
            ' Hides non-wrapper items and sketches without a date; OnSave stamps new sketches with
            ' Now so they pass this filter.
            Return mySK.GData.Anzeigen AndAlso mySK.GData.Datum.HasValue
        End Function


    End Class

#End Region

    ''' <summary>
    ''' Returns the text typed into the name dialog, or an empty string when the dialog is not
    ''' confirmed.
    ''' </summary>
    Public Shared Function GetSkizzenName() As String
        Dim fw As New fwpSkizzenname With {.Owner = Datenmodel.Daten.Instance(0).MainWindow}
        If fw.ShowDialog = True Then
            Return fw.txName.Text
        Else
            Return ""
        End If
    End Function

    Public Sub OnSave()

        ' The dialog shares this view model as DataContext, and SkizzenName is read from it after
        ' the dialog is confirmed.
        Dim fw As New fwpSkizzenname With {.DataContext = Me, .Owner = DModell.MainWindow}

        If fw.ShowDialog = True Then
            'Z.B. in Datenbank Speichern
            If PositionListe.Count = 0 Then Return

            Dim GeoData As New Datenmodel.GrundDaten.GeoDaten.GeoData(DModell.Grunddaten.GeoDaten)
            GeoData.Name = SkizzenName
            GeoData.Datum = Now
            Dim Str As New Text.StringBuilder

            For Each SK In PositionListe
                ' Each point is written as "Lng,Lat " with commas swapped for periods, so a point
                ' at Lat 51,5 and Lng 7,2 under a German locale becomes "7.2,51.5 ".
                Str.AppendFormat("{1},{0} ", SK.Lat.ToString.Replace(",", "."), SK.Lng.ToString.Replace(",", "."))
            Next

            ' Repeating the first point closes the ring. A save with no clicked points returns
            ' above, so PositionListe(0) exists here.
            Str.AppendFormat("{1},{0}", PositionListe(0).Lat.ToString.Replace(",", "."), PositionListe(0).Lng.ToString.Replace(",", "."))
            GeoData.GData = Str.ToString
            GeoData.Speichern(True, True, Nothing)
            Dim neu As New GezeichentSK() With {.GData = GeoData}

            AddHandler neu.Wahl, AddressOf WahlVerarbeiten
            SkizzenListe.Add(neu)
            ' Clearing after the sketch is added empties the map drawing and the point lists,
            ' ready for the next sketch.
            OnClear()
            SkizzenName = ""

        ElseIf MsgBox("Punkte löschen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "ProFlura") = MsgBoxResult.Yes Then

            OnClear()

        End If

    End Sub

    Public Sub OnClear()
        ' Points and PositionListe are filled in parallel by the click handler, so both are
        ' emptied together.
        Points.Clear()
        PositionListe.Clear()
        MapView.ClearRouten(True)
        MapView.OnSkizzenClear()

    End Sub
    Public Sub OnSkizzeDelete(Id As System.Guid)
        ' The sketch is marked as deleted and saved rather than removed from storage.
        If Prüfen.Rückfrage(Nothing, "") Then
            Dim Skiz As Datenmodel.DatenElemetMaster = DModell.Grunddaten.GeoDaten.GetElement(Id)
            Skiz.geloescht = True
            Skiz.Speichern(True, True, Nothing)
            For Each gSK In SkizzenListe
                If gSK.GData.Id = Skiz.Id Then
                    SkizzenListe.Remove(gSK)
                    ' Leaving the loop right after Remove avoids continuing an enumeration of a
                    ' collection that has just changed, which would throw.
                    Exit For
                End If
            Next
        End If
    End Sub

    Public Sub OnPositionSuchen(Ort As String)
        Dim Pos As String = Nothing
        Try


            Dim I = Ort
            ' The place text is URI-escaped before it goes into the geocoding query.
            Dim Url = String.Format("https://maps.googleapis.com/maps/api/geocode/xml?address={0}&sensor=false&key=YOUR_API_KEY", System.Uri.EscapeDataString(I))

            Dim request = CType(System.Net.HttpWebRequest.Create(Url), System.Net.HttpWebRequest)
            request.UserAgent = "Mozilla/5.0 (Windows NT 6.1; WOW64; rv:55.0) Gecko/20100101 Firefox/55.0"
            request.Accept = "text/html,application/xhtml+xml,application/xml;q=0.9,*/*;q=0.8"
            request.AutomaticDecompression = System.Net.DecompressionMethods.GZip Or System.Net.DecompressionMethods.Deflate
            request.Headers.Add("Upgrade-Insecure-Requests", "1")

            Using response = CType(request.GetResponse(), System.Net.HttpWebResponse)
                Using stream = response.GetResponseStream()
                    Dim xml = System.Xml.Linq.XDocument.Load(stream)

                    Dim result = xml.Element("GeocodeResponse").Element("result")
                    If Not result Is Nothing Then

                        Dim loc = result.Element("geometry").Element("location")
                        If Not loc Is Nothing Then
                            Dim lat = loc.Element("lat")
                            Dim lon = loc.Element("lng")
                            ' Builds "lat, lng" from the first result's location, which is the
                            ' form passed to CenterMap.
                            Pos = lat.Value & ", " & lon.Value
                        Else
                            loc = result.Element("geomerty").Element("standort")
                            Dim lat = loc.Element("lat")
                            Dim lon = loc.Element("lng")
                            Pos = lat.Value & ", " & lon.Value

                        End If

                    End If
                End Using
            End Using
            If Not String.IsNullOrEmpty(Pos) Then
                MapView.CenterMap(Pos)
            End If
        Catch ex As Exception

        End Try
    End Sub


    Public Property SkizzenName As String

    Public Property SkizzenNameOK As Boolean
    Public Property PositionListe As New ObjectModel.ObservableCollection(Of ClickPos)
    Private Points As New System.Windows.Media.PointCollection

    Default ReadOnly Property Item(columnName As String) As String Implements System.ComponentModel.IDataErrorInfo.Item
        Get
            Dim Fehler As String = ""
            Select Case columnName
                Case "SkizzenName"
                    ' Runs the shared value check on the name, stores the outcome in SkizzenNameOK
                    ' and announces it; an empty Fehler string means the name is valid.
                    SkizzenNameOK = Prüfen.WertCheck(SkizzenName, Fehler, 3, False, False, Nothing, 0, False)
                    OnPropertyChanged("SkizzenNameOK")

            End Select
            ' Columns other than SkizzenName always report no error.
            Return Fehler
        End Get
    End Property

    ReadOnly Property [Error] As String Implements System.ComponentModel.IDataErrorInfo.Error
        Get
            Return ""
        End Get
    End Property

    Private Sub MapView_PoistionClick(X As Double, Y As Double) Handles MapView.PoistionClick
        If Aufzeichenen Then
            PositionListe.Add(New ClickPos With {.Lat = X, .Lng = Y})
            ' The map point is stored as (Lng, Lat), the reverse of the ClickPos order.
            Points.Add(New System.Windows.Point(Y, X))

            ' The outline is drawn only from the second click on, since a single point gives no
            ' line.
            If Points.Count > 1 Then


                MapView.DrawSkizze(Points)

            End If
        End If
    End Sub

End Class

''' <summary>
''' Holds one clicked map position for the sketch being drawn; ToString shows both coordinates.
''' </summary>
Public Class ClickPos
    Property Lat As Double
    Property Lng As Double
    Property Id As Object
    Public Overrides Function ToString() As String
        Return String.Format("Lat:{0}, Lng:{1}", Lat, Lng)
    End Function
End Class


End Namespace
