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
    End Module
End Namespace
