' Keeps a keyed collection of geometries (points, lines and polygons) that are loaded from and
' saved to a database table, and links each geometry to the parent named by its ParentGeoDataID.
' Each GeoData stores its coordinates as one text of space-separated "x,y" pairs and parses it
' lazily into point lists. From those lists it caches derived values: a bounding rectangle, area
' and winding, a shrunken inner polygon, Y-sorted edge buckets and an interior point. Assigning
' GData clears every one of these caches, while ClearGData drops only the text so that it is
' rebuilt from the lists. The point-in-area test first rejects points outside the bounding
' rectangle, then counts ray crossings on the outer or inner polygon. Further helpers scale a
' polygon into a 250-unit drawing frame and measure angles.
Imports System.ComponentModel
Imports Datenmodel.Buchen
Imports Datenmodel.Datenbank
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Operation.Buffer
Imports Datenmodel.Stuff

Namespace GrundDaten
    Public Class GeoDaten
        Inherits DatenMaster
        ''' <summary>
        ''' Keyed by element Id: Init and ElementIsCreated look parents up here by ParentGeoDataID
        ''' and register children under their Id.
        ''' </summary>
        Public Property GeometrieListe As New ObservableDictionary(Of Guid, GeoData)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "GeometrieListe"
            MyType = GetType(GeoData)
            _datenArt = UUIDArt.GeoDaten
            ' The dictionary keys match GeoData property names, and the coordinate text in GData
            ' is kept as LONGTEXT, so its length is not limited the way Name and Gruppe are.
            Tabelle = New Tabelle(Me, "GeoDaten", "tblGeodaten", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("GeoID", DatenArt.UUID, UUIDArt.GeoDaten)},
                {"geloescht", New Spalte("", DatenArt.BOOL)},
                {"GeoID", New Spalte("GeoID", DatenArt.INT)},
                {"ParentGeoDataID", New Spalte("", DatenArt.UUID, UUIDArt.GeoDaten)},
                {"Name", New Spalte("", DatenArt.VARCHAR(50))},
                {"Datum", New Spalte("", DatenArt.DATETIME)},
                {"Verwenden", New Spalte("", DatenArt.BOOL)},
                {"Radius", New Spalte("", DatenArt.DOUBLE_)},
                {"LinienTyp", New Spalte("", DatenArt.INT)},
                {"Gruppe", New Spalte("", DatenArt.VARCHAR(40))},
                {"GData", New Spalte("GeoDaten", DatenArt.LONGTEXT)}
                })
        End Sub

        Public Overrides Function Init() As Boolean
            If Not MyBase.Init() Then Return False
            ' When the table carries the AccessAlt flag, a Skizzen instance is built over the same
            ' MapObject dictionary. It is given this Tabelle only after its own Init has run. The
            ' TypeOf check stops a Skizzen from creating another Skizzen in turn.
            If Tabelle.AccessAlt AndAlso Not TypeOf Me Is Skizzen Then
                Dim skizze As New Skizzen(Me.Datenmodel)
                skizze.GeometrieListe = CType(MapObject, ObservableDictionary(Of Guid, GeoData))
                skizze.Init()
                skizze.Tabelle = Tabelle
            End If
            ' Runs after the base Init, over whatever GeometrieListe holds at that point. Parent
            ' IDs that are not in the list are skipped, so orphans stay unlinked instead of
            ' throwing.
            For Each geo In GeometrieListe.Values
                If geo.ParentGeoDataID.HasValue AndAlso GeometrieListe.ContainsKey(geo.ParentGeoDataID.Value) Then
                    Dim parentGeo As GeoData = GeometrieListe(geo.ParentGeoDataID.Value)
                    ' A child already registered is left alone, so running Init again neither
                    ' duplicates nor replaces child entries.
                    If parentGeo IsNot Nothing AndAlso Not parentGeo.GeoChilds.ContainsKey(geo.Id.Value) Then parentGeo.GeoChilds(geo.Id.Value) = geo
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Runs for each element created from a DataRow and returns it unchanged. The element is
        ''' written into its parent's GeoChilds under its own Id, so a second load of the same Id
        ''' replaces the earlier object.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
            Dim geo As GeoData = CType(o2, GeoData)
            If geo.ParentGeoDataID.HasValue Then
                Dim parentGeo As GeoData = GeometrieListe(geo.ParentGeoDataID.Value)
                If parentGeo IsNot Nothing Then
                    If parentGeo.GeoChilds.ContainsKey(geo.Id.Value) Then geo.GeoChilds.Remove(geo.Id.Value)
                    parentGeo.GeoChilds(geo.Id.Value) = geo
                End If
            End If
            Return geo
        End Function

        Public Class GeoData
            Inherits Datenmodel.DatenElemetMaster

            ''' <summary>
            ''' P is the owning collection; afe resolves the parent geometry through P's MapObject.
            ''' </summary>
            Sub New(P As DatenMaster)
                parent = P
            End Sub

            ''' <summary>
            ''' One edge of a polygon in vertex order; the same instance can sit in several Y
            ''' buckets.
            ''' </summary>
            Private Class Edge
                Property P1 As Punkt
                Property P2 As Punkt
                Public Sub New(a As Punkt, b As Punkt)
                    P1 = a
                    P2 = b
                End Sub
            End Class

            ''' <summary>
            ''' The cached point lists are cleared so the clone parses its own lists from GData
            ''' instead of sharing the source's list objects.
            ''' </summary>
            Public Overrides Function Clone(Optional CloneParents As List(Of Object) = Nothing) As DatenElemetMaster
                Dim result = CType(MyBase.Clone(CloneParents), GeoData)
                result.Polygon = Nothing
                result.PolyLine = Nothing
                result.Punkt = Nothing
                Return result
            End Function

            Private _Polygon As List(Of Punkt)
            ''' <summary>
            ''' On first read, parses GData by splitting on spaces into one Punkt per "x,y" token.
            ''' For example, "8.5,47.1 8.6,47.1 8.6,47.2" gives three points. An empty GData gives
            ''' an empty list, never Nothing.
            ''' </summary>
            Public Property Polygon As List(Of Punkt)
                Get
                    If _Polygon Is Nothing Then
                        Dim l As New List(Of Punkt)
                        If Not String.IsNullOrWhiteSpace(GData) Then
                            ' Only CR+LF pairs are removed; without this, a line break would stay
                            ' attached to the neighbouring token.
                            Dim s As String = GData.Replace(vbCrLf, "")
                            Dim t() As String = s.Trim.Split(" ")
                            For Each e As String In t
                                l.Add(New Punkt(e))
                            Next
                        End If
                        _Polygon = l
                    End If
                    Return _Polygon
                End Get
                Set(ByVal value As List(Of Punkt))
                    _Polygon = value
                End Set
            End Property

            Private _GData As String
            ''' <summary>
            ''' When the text is empty, it is rebuilt from whichever cache is filled, checked in
            ''' this order: a polygon with more than two points, then a polyline with more than one,
            ''' then a point. The result is cached in _GData.
            ''' </summary>
            Public Property GData As String
                Get
                    If String.IsNullOrWhiteSpace(_GData) Then
                        If _Polygon IsNot Nothing AndAlso _Polygon.Count > 2 Then
                            Dim sb As New Text.StringBuilder
                            For Each p In Polygon
                                ' Writes X before Y. Decimal commas become dots so they cannot
                                ' clash with the comma between X and Y; for example, 8,5 and 47,1
                                ' in a German culture give "8.5,47.1 ".
                                sb.AppendFormat("{1},{0} ", p.Y.ToString.Replace(",", "."), p.X.ToString.Replace(",", "."))
                            Next
                            Dim lastP = Polygon.Last
                            Dim firstP = Polygon.First
                            ' For example, the points (1,1),(2,1),(2,2) are followed by "1,1"
                            ' again, so the text always ends on the first point.
                            If lastP.X <> firstP.X OrElse lastP.Y <> firstP.Y Then 'Schließen des Polygons
                                sb.AppendFormat("{1},{0}", firstP.Y.ToString.Replace(",", "."), firstP.X.ToString.Replace(",", "."))
                            End If
                            _GData = sb.ToString
                        ElseIf _PolyLine IsNot Nothing AndAlso _PolyLine.Count > 1 Then
                            Dim sb As New Text.StringBuilder
                            For Each p In PolyLine
                                sb.AppendFormat("{1},{0} ", p.Y.ToString.Replace(",", "."), p.X.ToString.Replace(",", "."))
                            Next
                            _GData = sb.ToString
                        ElseIf _Punkt <> Nothing Then
                            Dim sb As New Text.StringBuilder
                            sb.AppendFormat("{1},{0} ", _Punkt.Y.ToString.Replace(",", "."), _Punkt.X.ToString.Replace(",", "."))
                            _GData = sb.ToString
                        End If
                    End If
                    Return _GData
                End Get
                Set(ByVal value As String)
                    ' Every cache derived from the coordinates is dropped here, so the next read
                    ' of any of them parses or recomputes from the new text.
                    _GData = value
                    _Punkt = Nothing
                    _Polygon = Nothing
                    _PolyLine = Nothing
                    rect = Nothing
                    _Flaeche = Nothing
                    _InPunkt = Nothing
                    _InnerPolygon = Nothing
                    bucketsAussen = Nothing
                    bucketsInnen = Nothing
                End Set
            End Property

            ''' <summary>
            ''' Clears only the text: after a list has been assigned to Polygon, PolyLine or Punkt,
            ''' calling this makes the next GData read serialize that list.
            ''' </summary>
            Public Sub ClearGData()
                _GData = Nothing
            End Sub

            ''' <summary>
            ''' Für einzelne Geodöaten auch als ID verwendet
            ''' </summary>
            Public Property Name As String
            ''' <summary>
            ''' für Wetterdaten, bzw. ursprungsdatum eines Sensors, wird vom Gerät angeliefert.
            ''' </summary>
            Public Property Datum As Date?
            Public Property GeoID As Integer
            Public Property LinienTyp As GeoDetailTyp
            Public Property Gruppe As String
            Public Property Radius As Double
            Public Property Verwenden As Boolean

            ''' <summary>
            ''' Edge buckets for the outer and inner polygon, built on the first bucket test and
            ''' cleared when GData is assigned.
            ''' </summary>
            Private bucketsAussen As Dictionary(Of Integer, List(Of Edge))
            Private bucketsInnen As Dictionary(Of Integer, List(Of Edge))

            Public Property ParentGeoDataID As Guid?

            ''' <summary>
            ''' Reads the parent through the owning collection's MapObject. Setting Nothing, or a
            ''' geometry without Id, leaves ParentGeoDataID unchanged.
            ''' </summary>
            Public Property afe As GeoData
                Get
                    If ParentGeoDataID.HasValue Then
                        Return parent.MapObject(ParentGeoDataID)
                    Else
                        Return Nothing
                    End If
                End Get
                Set(ByVal value As GeoData)
                    If value?.Id IsNot Nothing Then ParentGeoDataID = value.Id
                End Set
            End Property

            Public Property GeoChilds As New ObservableDictionary(Of Guid, GeoData)
            ''' <summary>
            ''' Children whose geloescht flag is set are not counted.
            ''' </summary>
            Public ReadOnly Property ChildCount As Integer
                Get
                    Return GeoChilds.Values.Where(Function(GC) GC.geloescht = False).Count
                End Get
            End Property

            ''' <summary>
            ''' Bounding rectangle cache; PointInOuterRect refreshes it once it is older than three
            ''' seconds.
            ''' </summary>
            Private rect As Rechteck

            Private ParentIstSatz As Boolean ' Parent Geodaten, beim oberflächenberechnung reduzieren der Größe,damit Flur mit Außeninnen mengen der Randpunkte nicht alles beinhalten.
            ''' <summary>
            ''' The flag is read only when InnerPolygon is computed, and that result stays cached
            ''' until GData is assigned, so it must be set before the first read.
            ''' </summary>
            Public Sub SetSatzPolypgon()
                ParentIstSatz = True
            End Sub

            Private _InnerPolygon As List(Of Punkt)
            ''' <summary>
            ''' Shrinks the polygon in steps and accepts the first result that is large enough. It
            ''' tries distance 9 first, then 8, and so on down to 1. A result is accepted when its
            ''' area times 3 (1.5 for a Satz parent) exceeds Flaeche. For example, with Flaeche 10
            ''' and factor 3, an inner area of 3 is rejected and 3.4 is accepted; the distance-1
            ''' result is kept regardless.
            ''' </summary>
            Public ReadOnly Property InnerPolygon As List(Of Punkt)
                Get
                    If _InnerPolygon Is Nothing Then
                        Dim t As DateTime = Now
                        Dim d As Double = 9
                        Do 'Flächenberechngun um Falscheingabren zu rergulieren
                            _InnerPolygon = CreateInnerPolygon(d)
                            ' The area is taken directly, so Drehrichtung keeps the winding of the
                            ' outer polygon.
                            Dim fl As Double = Math.Round(Math.Abs(PolygonFlaeche(_InnerPolygon)), 4)
                            d -= 1
                            If Math.Abs(fl) * If(ParentIstSatz, 1.5, 3) > Flaeche OrElse d = 0 Then Exit Do
                        Loop
                    End If
                    Return _InnerPolygon
                End Get
            End Property

            ''' <summary>
            ''' Fewer than three points give an empty list. Otherwise the ring is closed and
            ''' buffered inward with NetTopologySuite, and the buffer's coordinates are returned in
            ''' order.
            ''' </summary>
            Private Function CreateInnerPolygon(distance As Double) As List(Of Punkt)
                Dim result As New List(Of Punkt)
                Dim gf = New GeometryFactory()
                Dim coordinates = New List(Of Coordinate)
                If Polygon.Count < 3 Then Return result
                For Each pk In Polygon
                    coordinates.Add(New Coordinate(pk.X, pk.Y))
                Next
                If coordinates.First.X <> coordinates.Last.X OrElse (coordinates.First.Y <> coordinates.Last.Y) Then 'Schließen des Polygons
                    coordinates.Add(New Coordinate(coordinates.First.X, coordinates.First.Y))
                End If
                Dim poly As Polygon = gf.CreatePolygon(coordinates.ToArray())
                Dim erdradius As Double = 6378.137
                ' The width is negative, so the buffer shrinks the polygon. For distance 9 it is 9
                ' / 6378.137 * -0.1, about -0.000141 in coordinate units.
                Dim pufferBreite As Double = distance / erdradius * -0.1

                Dim pufferParameter As New BufferParameters()
                pufferParameter.EndCapStyle = EndCapStyle.Flat

                Dim innenGeometrie As Geometry = BufferOp.Buffer(poly, pufferBreite, pufferParameter)
                _InnerPolygon = New List(Of Punkt)
                ' Coordinates holds every vertex of the result, including the repeated closing
                ' point; if the buffer splits into several parts, their vertices follow one
                ' another in this single list.
                For Each c In innenGeometrie.Coordinates
                    result.Add(New Punkt(c.X, c.Y))
                Next
                Return result
            End Function

            Private _Flaeche As Double
            ''' <summary>
            ''' Computed on first read; because a Double compared with Nothing means 0, an area of
            ''' exactly 0 is recomputed on every read.
            ''' </summary>
            Public ReadOnly Property Flaeche As Double
                Get
                    If _Flaeche = Nothing Then
                        _Flaeche = KalkuliereFäche(Polygon)
                    End If
                    Return _Flaeche
                End Get
            End Property

            Private Function KalkuliereFäche(pliste As List(Of Punkt)) As Double
                Dim vorzeichenFlaeche As Double = PolygonFlaeche(pliste)
                ' A negative signed area marks the polygon as clockwise and anything else as
                ' counter-clockwise. Computing the area therefore also fills Drehrichtung.
                _Drehrichtung = If(vorzeichenFlaeche < 0, PolygonZeichenrichtung.Uhrzeiger, PolygonZeichenrichtung.GegenUhrzeiger)
                Return Math.Round(Math.Abs(vorzeichenFlaeche), 4)
            End Function

            ''' <summary>
            ''' Shoelace sum over consecutive points, taken relative to the first point and divided
            ''' by 360, then multiplied by a fixed factor. The sum is not halved. Edges that touch
            ''' the reference point add 0, so the closing edge needs no separate term.
            ''' </summary>
            Public Shared Function PolygonFlaeche(pliste As List(Of Punkt)) As Double
                PolygonFlaeche = Nothing
                Dim umrechnung As Decimal = 51292777465.5247D
                Dim punkty As Punkt
                Dim punktx As Punkt
                If pliste IsNot Nothing AndAlso pliste.Count > 0 Then
                    Dim punktRef As Punkt = pliste(0)
                    For i = 0 To pliste.Count - 1
                        ' On the first pass punkty still holds the default Punkt, so the filter
                        ' below skips it and summing starts with the edge from point 0 to point 1.
                        punkty = punktx
                        punktx = pliste(i)
                        'Filterung der Falscheingaben. !?! aber auch Punkte dir mehrfach vorkommen, werden herausgefiltert
                        If punkty.X + punkty.Y = 0 OrElse punktx.X + punktx.Y = 0 Then Continue For
                        ' Worked example: the square (1,1),(2,1),(2,2),(1,2) has relative points
                        ' 0, (1/360,0), (1/360,1/360) and (0,1/360). The edges from point 1 to 2
                        ' and from point 2 to 3 each add 1/129600. That gives a positive total of
                        ' 2/129600 times the factor, which means counter-clockwise.
                        Dim p1x = If(punkty.Equals(punktRef), 0, (punkty.X - punktRef.X) / 360)
                        Dim p1y = If(punkty.Equals(punktRef), 0, (punkty.Y - punktRef.Y) / 360)
                        Dim p2x = If(punktx.Equals(punktRef), 0, (punktx.X - punktRef.X) / 360)
                        Dim p2y = If(punktx.Equals(punktRef), 0, (punktx.Y - punktRef.Y) / 360)
                        Dim dx = (p1x * p2y - p2x * p1y) * CDbl(umrechnung)
                        PolygonFlaeche += dx
                    Next
                End If
            End Function

            Private _Drehrichtung As PolygonZeichenrichtung = PolygonZeichenrichtung.Unbekannt
            ''' <summary>
            ''' Unbekannt means not yet computed; reading it runs the area calculation, which sets
            ''' the direction as a side effect.
            ''' </summary>
            Public ReadOnly Property Drehrichtung As PolygonZeichenrichtung
                Get
                    If _Drehrichtung = PolygonZeichenrichtung.Unbekannt Then KalkuliereFäche(Polygon)
                    Return _Drehrichtung
                End Get
            End Property

            Private _Punkt As Punkt
            ''' <summary>
            ''' When the cache holds the default Punkt, it is filled from the first token of GData.
            ''' </summary>
            Public Property Punkt As Punkt
                Get
                    If _Punkt = Nothing Then
                        _Punkt = Nothing
                        If Not String.IsNullOrWhiteSpace(GData) Then
                            Dim s As String = GData.Replace(vbCrLf, "")
                            Dim t() As String = s.Trim.Split(" ")

                            If t.Length > 0 Then
                                Dim pkt() As String = t(0).Trim.Split(",")
                                _Punkt = New Punkt(t(0))
                            End If
                        End If
                    End If

                    Return _Punkt
                End Get
                Set(ByVal value As Punkt)
                    _Punkt = value
                End Set
            End Property

            Private _PolyLine As List(Of Punkt)
            ''' <summary>
            ''' Parsed from GData the same way as Polygon but cached separately, so the two lists
            ''' can be changed on their own.
            ''' </summary>
            Public Property PolyLine As List(Of Punkt)
                Get
                    If _PolyLine Is Nothing Then
                        Dim l As New List(Of Punkt)
                        If Not String.IsNullOrWhiteSpace(GData) Then
                            Dim s As String = GData.Replace(vbCrLf, "")
                            Dim t() As String = s.Trim.Split(" ")
                            For Each e As String In t
                                l.Add(New Punkt(e))
                            Next
                        End If
                        _PolyLine = l

                    End If
                    Return _PolyLine
                End Get
                Set(ByVal value As List(Of Punkt))
                    _PolyLine = value
                End Set
            End Property

            ''' <summary>
            ''' Centre of the bounding box, not the centroid. The sentinels ±500 lie outside degree
            ''' ranges, so an empty polygon yields (0,0).
            ''' </summary>
            Public ReadOnly Property CenterPoint As Punkt
                Get
                    Dim xMin As Double = 500, xMax As Double = -500, yMin As Double = 500, yMax As Double = -500
                    If Polygon IsNot Nothing Then
                        For Each p In Polygon
                            If xMin > p.X Then xMin = p.X
                            If xMax < p.X Then xMax = p.X
                            If yMin > p.Y Then yMin = p.Y
                            If yMax < p.Y Then yMax = p.Y
                        Next
                        Dim xposition As Double = (xMin + xMax) / 2
                        Dim yposition As Double = (yMin + yMax) / 2
                        Return New Punkt(xposition, yposition)
                    Else
                        Return Nothing
                    End If

                End Get
            End Property

            ''' <summary>
            ''' Converts the tracking position's Xpos/YPos into a Punkt and uses the Punkt overload.
            ''' </summary>
            Public Function PointInArea(Position As TrackingPunkt, Optional innen As Boolean = False) As Boolean
                Return PointInArea(New Punkt(Position.Xpos, Position.YPos), innen)
            End Function

            ''' <summary>
            ''' The rectangle check always uses the outer polygon, also when innen selects the inner
            ''' one; the inner one lies within it.
            ''' </summary>
            Public Function PointInArea(Position As Punkt, Optional innen As Boolean = False) As Boolean
                If PointInOuterRect(Position) Then ' Wenn außerhalb vom äußerene Renzrechteck muss es nicht weiter gerechnet werden
                    Return PointInGenauemPolygonBuckets(Position, innen) 'Munkt in Polygon  aber nur das um die Punkte erice reckteck um zeit zu sparen
                End If
                Return False

            End Function

            Private Function PointInGenauemPolygon(Position As Punkt, innen As Boolean) As Boolean
                Dim result = False
                Dim listeP = If(innen, InnerPolygon, Polygon)
                Dim count As Integer = listeP.Count
                For i = 0 To count - 1
                    ' For i = 0, j becomes count - 1, so the closing edge from the last vertex to
                    ' the first is tested too.
                    Dim j As Integer = ((i + count) - 1) Mod count
                    Dim px1 As Double = listeP.Item(i).X
                    Dim py1 As Double = listeP.Item(i).Y
                    Dim px2 As Double = listeP.Item(j).X
                    Dim py2 As Double = listeP.Item(j).Y

                    ' Same even-odd rule as PointInGenauemPolygonBuckets, but it tests every edge
                    ' instead of using the buckets.
                    Dim check As Boolean = (py1 > Position.Y) <> (py2 > Position.Y) AndAlso (Position.X < (((((px2 - px1) * (Position.Y - py1)) / ((py2 - py1) + 0.0)) + px1)))
                    If check Then
                        result = Not result
                    End If
                Next
                Return result
            End Function

            ''' <summary>
            ''' Bucket sets are built from the current polygon on first use, then reused until GData
            ''' is assigned.
            ''' </summary>
            Private Function PointInGenauemPolygonBuckets(Position As Punkt, innen As Boolean) As Boolean
                Dim buckets = If(innen, bucketsInnen, bucketsAussen)
                If buckets Is Nothing Then
                    If innen Then
                        bucketsInnen = New Dictionary(Of Integer, List(Of Edge))
                        buckets = bucketsInnen
                        BuildBuckets(InnerPolygon, bucketsInnen)
                    Else
                        bucketsAussen = New Dictionary(Of Integer, List(Of Edge))
                        buckets = bucketsAussen
                        BuildBuckets(Polygon, bucketsAussen)
                    End If
                End If

                Dim key As Integer = getBucketKey(Position.Y)

                ' No bucket at this Y means no edge spans this height, so the point cannot be
                ' inside.
                If buckets.ContainsKey(key) = False Then
                    Return False
                End If

                'count intersections to calculate, if position is IN the polygon
                Dim intersections As Integer = 0
                For Each edge In buckets(key)
                    If RayIntersectsEdge(Position, edge) Then
                        intersections += 1
                    End If
                Next
                ' Even-odd rule: an odd number of crossings to the right of the point means
                ' inside.
                Return (intersections Mod 2) = 1
            End Function

            ''' <summary>
            ''' Each bucket spans 1/1024 of a Y unit, and the +256 keeps keys positive for Y down to
            ''' -256. For example, Y = 47.5 gives floor(303.5 * 1024) = 310784, and Y = 47.501 gives
            ''' 310785.
            ''' </summary>
            Private Function getBucketKey(Y As Double) As Integer
                Return Math.Floor((Y + 256) * 1024)
            End Function

            Private Sub BuildBuckets(poly As List(Of Punkt), buckets As Dictionary(Of Integer, List(Of Edge)))
                Dim anz As Integer = poly.Count
                Dim a As Integer = 0
                For i As Integer = 0 To anz - 1
                    ' sort all edges into the correct Y-Buckets
                    'All edges, which are spanning over two y-bucket-boundaries, will inserted into ALL buckets
                    Dim p1 As Punkt = poly(i)
                    ' The modulo adds the edge from the last point back to the first. If the list
                    ' already ends on its first point, that edge has zero length and never counts
                    ' as a crossing.
                    Dim p2 As Punkt = poly((i + 1) Mod anz)
                    Dim edge As New Edge(p1, p2)

                    Dim key_low As Integer = getBucketKey(Math.Min(p1.Y, p2.Y))
                    Dim key_high As Integer = getBucketKey(Math.Max(p1.Y, p2.Y))

                    ' An edge goes into every bucket between its lowest and highest Y, so any
                    ' bucket holds every edge that a horizontal line at that Y can cross. The
                    ' count in PointInGenauemPolygonBuckets is complete only because of this.
                    For key As Integer = key_low To key_high
                        If buckets.ContainsKey(key) = False Then
                            buckets(key) = New List(Of Edge)
                        End If
                        buckets(key).Add(edge)
                        a += 1
                    Next
                Next
            End Sub

            ''' <summary>
            ''' Counts as a crossing only where the edge meets the horizontal line through pt
            ''' strictly to the right of pt.
            ''' </summary>
            Private Function RayIntersectsEdge(pt As Punkt, e As Edge) As Boolean
                'check and calc for one Edge, if one Horizontal Line intersects at given Y
                Dim x1 As Double = e.P1.X
                Dim y1 As Double = e.P1.Y
                Dim x2 As Double = e.P2.X
                Dim y2 As Double = e.P2.Y

                ' The half-open comparison counts a vertex that lies exactly on the line for only
                ' one of its two edges, so crossings through vertices are not counted twice.
                If (y1 > pt.Y) = (y2 > pt.Y) Then
                    'Line does not intersect, if both Y-Values are over OR under pt.Y
                    Return False
                End If

                ' Reached only when y1 and y2 lie on opposite sides, so y2 - y1 is never zero
                ' here.
                Dim intersect_x As Double = x1 + (pt.Y - y1) * (x2 - x1) / (y2 - y1)
                Return intersect_x > pt.X
            End Function

            ''' <summary>
            ''' The Polygon setter does not reset rect, so a list swapped in there reaches the
            ''' rectangle only through the three-second refresh.
            ''' </summary>
            Private Function PointInOuterRect(Position As Punkt) As Boolean
                If rect Is Nothing Then rect = New Rechteck(Polygon)
                If Not rect.aktuell Then
                    rect.setPolygon(Polygon)
                End If
                ' The comparisons are strict, so points on the rectangle's border count as
                ' outside.
                Return Position.X < rect.xMax AndAlso Position.X > rect.xMin AndAlso Position.Y < rect.yMax AndAlso Position.Y > rect.yMin
            End Function

            ''' <summary>
            ''' Signed angle at (x, y) from the direction of point 1 to the direction of point 2, in
            ''' radians within -π to π. For example, vectors (1,0) and (0,1) give π/2, and swapping
            ''' them gives -π/2. Degree inputs are converted to radians first when inGrad is set.
            ''' </summary>
            Private Function calcAngleWithDirection(x1 As Double, y1 As Double, x2 As Double, y2 As Double, x As Double, y As Double, inGrad As Boolean) As Double
                If inGrad Then
                    x1 = x1 / 180 * Math.PI
                    y1 = y1 / 180 * Math.PI
                    x2 = x2 / 180 * Math.PI
                    y2 = y2 / 180 * Math.PI
                    x = x / 180 * Math.PI
                    y = y / 180 * Math.PI
                End If
                If x1 = x2 And y1 = y2 Then
                    Return 0
                Else


                    Dim vec1X As Double = x1 - x
                    Dim vec1Y As Double = y1 - y
                    Dim vec2X As Double = x2 - x
                    Dim vec2Y As Double = y2 - y
                    ' calcAngel only returns 0..π against the X axis; negating it for a negative Y
                    ' gives a full-circle angle.
                    Dim angel As Double = calcAngel(1000, 0, vec1X, vec1Y)
                    If vec1Y < 0 Then angel = -angel
                    Dim angelUhrzeiger As Double = calcAngel(1000, 0, vec2X, vec2Y)
                    If vec2Y < 0 Then angelUhrzeiger = -angelUhrzeiger
                    Dim dAngel = angelUhrzeiger - angel

                    ' These wrap the difference into -π..π, so the shorter turn is returned.
                    If dAngel > Math.PI Then dAngel -= 2 * Math.PI
                    If dAngel < -Math.PI Then dAngel = 2 * Math.PI + dAngel
                    Return dAngel
                End If


            End Function

            ''' <summary>
            ''' Unsigned angle between two vectors via the arc cosine of the normalised dot product.
            ''' A zero-length vector makes the division 0/0, and the result is NaN.
            ''' </summary>
            Private Function calcAngel(vec1X As Double, vec1Y As Double, vec2X As Double, vec2Y As Double) As Double
                Dim skalarProdukt As Double = vec1X * vec2X + vec1Y * vec2Y
                Dim laengenProdukt As Double = Math.Sqrt(vec1X * vec1X + vec1Y * vec1Y) * Math.Sqrt(vec2X * vec2X + vec2Y * vec2Y)
                Dim cosinus As Double = skalarProdukt / laengenProdukt
                Dim angel As Double = Math.Acos(cosinus)
                Return angel
            End Function


            ''' <summary>
            ''' Auto-fits the polygon into the 250-unit frame and stores that frame in Faktor, Left,
            ''' Bottom and RefY.
            ''' </summary>
            Public ReadOnly Property ToolTipPolygon As List(Of Punkt)
                Get
                    Return GetFaktorPolygon(0, Nothing, Nothing, Nothing)
                End Get
            End Property
            ''' <summary>
            ''' These hold the frame of the last GetFaktorPolygon call, so other geometries can be
            ''' drawn in the same frame by passing them back in.
            ''' </summary>
            Public Property Faktor As Double
            Public Property Left As Double
            Public Property Bottom As Double
            Public Property RefY As Double
            Public Function GetFaktorPolygon(F As Double, l As Double, b As Double, refY As Double) As List(Of Punkt)
                Dim result As New List(Of Punkt)
                Dim minX As Double = 1000
                Dim minY As Double = 1000
                Dim maxY As Double = -1000
                Dim maxX As Double = -1000
                Dim PunkteRechnen As New List(Of Punkt)

                Dim refY1 As Double = refY
                For Each p In Polygon
                    Dim xw As Double = p.X
                    Dim yw As Double = p.Y
                    If refY1 = 0 Then
                        ' When refY is 0, it is taken from the first point as 1/cos(latitude).
                        ' Dividing X by it shrinks X by that cosine.
                        refY1 = 1 / Math.Cos(yw * Math.PI / 180)
                    End If
                    If xw / refY1 < minX Then minX = xw / refY1
                    If xw / refY1 > maxX Then maxX = xw / refY1
                    If yw < minY Then minY = yw
                    If yw > maxY Then maxY = yw
                    PunkteRechnen.Add(New Punkt(xw / refY1, yw))

                Next
                Left = minX
                Bottom = maxY
                Me.RefY = refY1
                If F = 0 Then
                    ' The larger side of the box is scaled to 250. For example, a width of 0.002
                    ' against a height of 0.001 gives Faktor 125000, so points span 0..250 by
                    ' 0..125.
                    If maxX - minX > maxY - minY Then
                        Faktor = maxX - minX
                    Else
                        Faktor = maxY - minY
                    End If
                    Faktor = 250 / Faktor
                Else
                    Faktor = F
                    ' With a given factor, the frame's left and top come from l and b. Left and
                    ' Bottom still receive this polygon's own extents.
                    minX = l : maxY = b
                End If

                For Each p In PunkteRechnen
                    ' Y is measured from maxY and negated, so the top edge maps to 0 and values
                    ' grow downwards.
                    result.Add(New Punkt((p.X - minX) * Faktor, (p.Y - maxY) * Faktor * -1))
                Next
                Return result
            End Function

            Private _InPunkt As Punkt?
            ''' <summary>
            ''' Computed once and cached; a polygon with fewer than three points caches the default
            ''' Punkt.
            ''' </summary>
            Public ReadOnly Property InnerPunkt As Punkt
                Get
                    If Not _InPunkt.HasValue Then
                        _InPunkt = GetInternalPoint()
                    End If
                    Return _InPunkt.Value
                End Get
            End Property

            ''' <summary>
            ''' Cuts the polygon with a horizontal line at half height and pairs the sorted
            ''' crossings into inside spans, then returns the middle of the widest span. For
            ''' example, crossings at 1, 3, 4 and 9 give spans 2 and 5, so X is 6.5. With no
            ''' crossings, the centre of the bounding box is returned.
            ''' </summary>
            Public Function GetInternalPoint() As Punkt
                ' Wähle zuerst einen Y-Wert aus, dann einen geeigneten X-Wert und dann den Punkt
                If Polygon Is Nothing OrElse Polygon.Count < 3 Then Return Nothing
                Dim xmin = Polygon.Min(Function(p) p.X)
                Dim xmax = Polygon.Max(Function(p) p.X)
                Dim ymin = Polygon.Min(Function(p) p.Y)
                Dim ymax = Polygon.Max(Function(p) p.Y)
                Dim y As Double = (ymin + ymax) / 2
                Dim listAktuell As New List(Of Single)
                For i As Integer = 0 To Polygon.Count - 1
                    Dim p1 As Punkt = Polygon(i)
                    Dim p2 As Punkt = Polygon((i + 1) Mod Polygon.Count)
                    ' This is the same half-open rule as in RayIntersectsEdge, so a vertex on the
                    ' line is counted once.
                    If (p1.Y > y AndAlso p2.Y <= y) OrElse (p2.Y > y AndAlso p1.Y <= y) Then
                        Dim x As Double = (p1.X + ((y - p1.Y) * (p2.X - p1.X)) / (p2.Y - p1.Y))
                        ' Stored as Single, so X keeps only about seven significant digits.
                        listAktuell.Add(CSng(x))
                    End If
                Next
                listAktuell.Sort()

                Dim madeIt As Punkt = New Punkt((xmin + xmax) / 2, (ymin + ymax) / 2)
                Dim fivPTAvail As Single = -1

                For i As Integer = 0 To listAktuell.Count - 2 Step 2
                    Dim from As Single = listAktuell(i)
                    Dim till As Single = listAktuell(i + 1)
                    Dim width As Single = till - from
                    If (width > fivPTAvail) Then
                        fivPTAvail = width
                        madeIt = New Punkt(from + width / 2, y)
                    End If
                Next

                Return madeIt
            End Function

        End Class

        ''' <summary>
        ''' Bounding box of a point list with a creation time; the sentinels ±500 leave an empty
        ''' list with a box that contains no point.
        ''' </summary>
        Private Class Rechteck
            Public xMin As Double = 500, xMax As Double = -500, yMin As Double = 500, yMax As Double = -500
            Public time As DateTime = Now
            Public Sub New(Polygon As List(Of Punkt))
                setPolygon(Polygon)
            End Sub
            Public Sub setPolygon(Polygon As List(Of Punkt))
                time = Now
                xMin = 500 : xMax = -500 : yMin = 500 : yMax = -500
                For Each p In Polygon
                    If xMin > p.X Then xMin = p.X
                    If xMax < p.X Then xMax = p.X
                    If yMin > p.Y Then yMin = p.Y
                    If yMax < p.Y Then yMax = p.Y
                Next
            End Sub
            ''' <summary>
            ''' True for three seconds after the last setPolygon; after that, PointInOuterRect
            ''' recomputes the box.
            ''' </summary>
            Public ReadOnly Property aktuell As Boolean
                Get
                    Return (Now - time).TotalMilliseconds < 3000
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Stored as an integer in the LinienTyp column. Line types start at 0, point types at 101
        ''' (PointFlag 101 through TrackingZiel 112) and area types at 206, so changing the explicit
        ''' values changes the meaning of stored rows.
        ''' </summary>
        <TypeConverter(GetType(EnumDescriptionTypeConverter))>
        Public Enum GeoDetailTyp
            Polygon '0.00001NN Keine Bearbeitungsdetail, PolygonObst, Hindernis, aber bearbeitbar
            PolygonExterior 'Aufgenommen Feldaussenrand
            PolygonInterior 'Aufgenommen Feldgrenze
            TramLine 'Fahrspur
            SamplingRoute 'Bodenprobenfahrt
            GuidancePattern 'Linie Muster, Fahrgassen
            Drainage 'Polygon
            <Description("Zaun")>
            Fence 'Umzäunung als Linie
            <Description("Linienförmiges Objekt")>
            FlagLine
            <Description("Linienfömrige Gefahr")>
            ObstacleLine

            ' Punkte
            <Description("Hinweis Punkt")>
            PointFlag = 101
            PointOther
            <Description("Feldeinfahrtpunkt")>
            PointFieldEntryPoint
            PointStorge
            <Description("Gefahrenpunkt")>
            PointObstacle
            GuidanceReferenceA
            GuidanceReferenceB
            GuidanceReferenceCenter
            GuidancePoint 'Bearbeitungspunkt
            PartfieldReferencPoint
            Homebase
            TrackingZiel
            ' Flächen
            <Description("Flächige Gefahr")>
            ObstacleArea = 206 'Hindernis Gebiet
            <Description("Flächiger Hinweis")>
            FlagArea
        End Enum

        ''' <summary>
        ''' Unbekannt is the default, and Drehrichtung treats it as not yet calculated.
        ''' </summary>
        Public Enum PolygonZeichenrichtung
            Unbekannt
            Uhrzeiger
            GegenUhrzeiger
            ''' <summary>
            ''' Same value as Uhrzeiger, so both names compare equal.
            ''' </summary>
            Uhrzeigersinn = Uhrzeiger
        End Enum

    End Class
End Namespace
