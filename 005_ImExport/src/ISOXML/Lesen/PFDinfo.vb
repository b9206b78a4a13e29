' Identifies which tracked field an imported field boundary belongs to, and carries that field's
' line strings, points and guidance groups. OnErkennen runs on the data model's dispatcher thread
' and makes two passes over the tracked fields. The first pass looks for an exact match on the
' first three boundary points. The second tests whether the boundary's centroid lies inside a
' field. FindCentroid derives that centroid with the two area helpers, and Erkannt reports whether
' either pass set Schlag.
Namespace ISOXML.Lesen
Public Class PFDinfo
    Inherits InfoMaster
    Public Property Feldid As String
    Public Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag
    Public Property SchlagKontur As List(Of Datenmodel.Punkt)
    Public Property Flaeche As Integer
    Public Property Betrieb As String
    Public Property LSGs As New List(Of LSG)
    Public Property PNTS As New List(Of PNT)
    Public Property GGPs As New List(Of GGP)
    ''' <summary>
    ''' Both passes go through the list in order, so the first tracked field that qualifies wins,
    ''' and an exact point match always takes precedence over a centroid hit. A boundary with three
    ''' or fewer points, or one that matches nothing, leaves Schlag as it was.
    ''' </summary>
    Public Overrides Sub OnErkennen()
        ' The tracked field list is read on the DModell dispatcher thread; Invoke blocks the
        ' caller until matching there has finished. Without a dispatcher it matches right here.
        If DModell.Dispatcher?.CheckAccess = False Then
            DModell.Dispatcher.Invoke(System.Windows.Threading.DispatcherPriority.Send, New Action(AddressOf OnErkennen))
        Else
            If SchlagKontur IsNot Nothing AndAlso SchlagKontur.Count > 2 Then
                Dim tList = Datenmodel.Daten.Instance.Grunddaten.Schlaege.TrackingSchlaege
                For Each Item In tList
                    If Item.GeoDaten IsNot Nothing Then
                        If Item.GeoDaten.Polygon(0) = SchlagKontur(0) AndAlso
                        Item.GeoDaten.Polygon(1) = SchlagKontur(1) AndAlso
                        Item.GeoDaten.Polygon(2) = SchlagKontur(2) Then
                            Schlag = Item
                            Exit Sub
                        End If
                    End If
                Next
                ' This pass is reached only when no tracked field matched the first three points.
                ' FindCentroid may append the first point to SchlagKontur to close the ring.
                Dim zentrale = FindCentroid(SchlagKontur)
                For Each Item In tList
                    If Item.GeoDaten IsNot Nothing AndAlso Item.GeoDaten.PointInArea(zentrale) Then
                        Schlag = Item
                        Exit Sub
                    End If
                Next
            End If
        End If
    End Sub
    Public Overrides Function Erkannt() As Boolean
        Return Schlag IsNot Nothing
    End Function
    ''' <summary>
    ''' Uses the shoelace centroid formula: each edge adds (x_i + x_i+1) times its cross product,
    ''' and both sums are divided by six times the area. For the unit square
    ''' (0,0),(1,0),(1,1),(0,1), the sums come to 3 and 3 and the area to 1, giving (0.5, 0.5); the
    ''' signed area is -1, so no flip happens.
    ''' </summary>
    Private Function FindCentroid(PColl As List(Of Datenmodel.Punkt)) As Datenmodel.Punkt
        ' Closes the ring in place when the last point differs from the first, so the caller's
        ' list, here SchlagKontur, grows by one point.
        If Not (PColl(PColl.Count - 1).X = PColl(0).X And PColl(PColl.Count - 1).Y = PColl(0).Y) Then
            PColl.Add(PColl(0))
        End If
        Dim res As Datenmodel.Punkt
        Dim centroidX As Single = 0
        Dim centroidY As Single = 0
        Dim tempValue As Single
        For i As Integer = 0 To PColl.Count - 2
            tempValue = (PColl(i).X * PColl(i + 1).Y) - (PColl(i + 1).X * PColl(i).Y)
            centroidX += (PColl(i).X + PColl(i + 1).X) * tempValue
            centroidY += (PColl(i).Y + PColl(i + 1).Y) * tempValue
        Next

        Dim area As Single = PolygonArea(PColl)

        centroidX = centroidX / (6 * area)
        centroidY = centroidY / (6 * area)

        ' The area is unsigned, so one winding direction yields a negated centroid. The signed
        ' area identifies that case, and both coordinates are flipped back.
        If (SignedPolygonArea(PColl) > 0) Then
            centroidX = -centroidX
            centroidY = -centroidY
        End If
        res = New Datenmodel.Punkt(centroidX, centroidY)
        Return res
    End Function
    Private Function PolygonArea(PColl As List(Of Datenmodel.Punkt)) As Single
        Return Math.Abs(SignedPolygonArea(PColl))
    End Function
    ''' <summary>
    ''' Takes a trapezoid sum over consecutive points of the closed ring. Its sign is opposite to
    ''' the shoelace convention, so a counter-clockwise ring gives a negative value (-1 for the unit
    ''' square above).
    ''' </summary>
    Private Function SignedPolygonArea(PColl As List(Of Datenmodel.Punkt)) As Single
        Dim area As Single = 0
        For i As Integer = 0 To PColl.Count - 2
            area += (PColl(i + 1).X - PColl(i).X) * (PColl(i + 1).Y + PColl(i).Y) / 2
        Next
        Return area
    End Function


    Public Class LSG
        Public Property Name As String
        ' Held as Object so the class loads where WPF is missing; made on first use.
        Private _Points As Object
        ''' <summary>
        ''' Always returns a collection: when none is held, including after Nothing was assigned, an
        ''' empty one is created and kept.
        ''' </summary>
        Public Property Points As System.Windows.Media.PointCollection
            Get
                If _Points Is Nothing Then _Points = New System.Windows.Media.PointCollection
                Return _Points
            End Get
            Set(value As System.Windows.Media.PointCollection)
                _Points = value
            End Set
        End Property
        Public Property LinienTyp As Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp
    End Class
    Public Class PNT
        Public Property Name As String
        ''' <summary>
        ''' A System.Drawing.Point, so the coordinates are whole numbers.
        ''' </summary>
        Public Property Punkt As System.Drawing.Point
        Public Property PunktTyp As Datenmodel.GrundDaten.GeoDaten.GeoDetailTyp
    End Class
    Public Class GGP
        Public Property Key As String
        Public Property Name As String
        ''' <summary>
        ''' Guidance lines of this group, each with its own point list; the list starts empty, never
        ''' Nothing.
        ''' </summary>
        Public Property GuidLines As New List(Of GPN)
    End Class
    Public Class GPN
        Public Property Key As String
        Public Property Name As String
        Public Property Typ As Integer
        Public D As Integer
        Public E As Integer
        Public F As Integer
        Public G As Double
        Public H As UInteger
        Public I As Integer
        Public J As Double
        Public K As Double
        Public L
        Public M
        Public N As Integer
        Public O As Integer
        Public Property PunktListe As New List(Of PNT)
    End Class
End Class
End Namespace
