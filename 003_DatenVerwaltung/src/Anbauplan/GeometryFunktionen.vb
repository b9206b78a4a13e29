Imports Datenmodel
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.Operation.Polygonize

Namespace Anbauplan
    ''' <summary>
    ''' Plane geometry on map coordinates.
    ''' </summary>
    Public Module GeometryFunktionen
        ''' <summary>
        ''' True when (x, y) lies inside the polygon (even-odd rule, ray cast towards +x). The polygon
        ''' is closed implicitly between its last and first point.
        ''' </summary>
        Public Function PointInPolygon(Polygon As IList(Of System.Drawing.PointF), x As Double, y As Double) As Boolean
            Dim Innen As Boolean = False
            Dim j As Integer = Polygon.Count - 1
            For i As Integer = 0 To Polygon.Count - 1
                Dim Pi = Polygon(i), Pj = Polygon(j)
                If (Pi.Y > y) <> (Pj.Y > y) AndAlso x < (Pj.X - Pi.X) * (y - Pi.Y) / (Pj.Y - Pi.Y) + Pi.X Then
                    Innen = Not Innen
                End If
                j = i
            Next
            Return Innen
        End Function

        ''' <summary>
        ''' The two parts of the outline cut by the line, or Nothing when the line does not cut it
        ''' into exactly two parts. Coordinates are X = longitude, Y = latitude.
        ''' </summary>
        Public Function PolygonTeilen(Kontur As List(Of Punkt), Linie As List(Of Punkt)) As List(Of List(Of Punkt))
            If Kontur Is Nothing OrElse Kontur.Count < 3 OrElse Linie Is Nothing OrElse Linie.Count < 2 Then Return Nothing
            Dim gf As New GeometryFactory()
            Dim Ring = Kontur.Select(Function(P) New Coordinate(P.X, P.Y)).ToList
            If Not Ring(0).Equals2D(Ring(Ring.Count - 1)) Then Ring.Add(Ring(0).Copy)
            Dim Flaeche = gf.CreatePolygon(Ring.ToArray)
            Dim Schnitt = gf.CreateLineString(Linie.Select(Function(P) New Coordinate(P.X, P.Y)).ToArray)
            Dim pz As New Polygonizer()
            pz.Add(Flaeche.Boundary.Union(Schnitt))
            Dim Teile = pz.GetPolygons().Cast(Of NetTopologySuite.Geometries.Geometry).Where(Function(G) Flaeche.Contains(G.InteriorPoint)).ToList
            If Teile.Count <> 2 Then Return Nothing
            Return Teile.Select(Function(G) CType(G, NetTopologySuite.Geometries.Polygon).ExteriorRing.Coordinates.Select(Function(C) New Punkt(C.X, C.Y)).ToList).ToList
        End Function
    End Module
End Namespace
