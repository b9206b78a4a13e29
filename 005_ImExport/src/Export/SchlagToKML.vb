' Builds a KML document from a list of field assignments and lets the user save it. KMLData calls
' KMLText, which writes two shared polygon styles, then one icon style per entry, then one folder
' per field that has geometry, each holding a label point and a polygon. KMLText returns Nothing
' when no field had geometry, and KMLData then shows a message instead of the save dialog. Errors
' from either method go to the shared error window.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Namespace Export
Public Class SchlagToKML
    Public Sub KMLData(Liste As List(Of Datenmodel.Buchen.BuchungsZuordnung))
        Try
            Dim kml = KMLText(Liste)
            ' Nothing means no entry had GeoDaten, which includes an empty list.
            If kml Is Nothing Then
                MsgBox("Es wurden keine Schläge bzw. keine Schläge mit Geometriedaten gewählt!", MsgBoxStyle.Information, "DorreTec")
            Else

                Dim d As New SaveFileDialog()
                d.Filter = "*.kml|*.kml"
                If d.ShowDialog() = DialogResult.OK Then
                    ' WriteAllText writes UTF-8 without a byte order mark, which matches the
                    ' encoding declared in the XML header.
                    File.WriteAllText(d.FileName, kml)
                End If
            End If
        Catch ex As Exception
            Datenmodel.Print.FehlerWindow(ex, "ImExport -> SchlagToKML -> KMLdata", 83, False, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The KML document of the fields that have a geometry; Nothing when none has one.
    ''' </summary>
    Friend Function KMLText(Liste As List(Of Datenmodel.Buchen.BuchungsZuordnung)) As String
            Dim builder = New StringBuilder()
            Dim lBuche As Boolean
            Dim akt As Integer

            ' Two shared styles with colors in KML's aabbggrr order; every polygon written below
            ' uses transRedPoly.
            builder.Append("<?xml version=""1.0"" encoding=""UTF-8""?><kml xmlns=""http://www.opengis.net/kml/2.2""><Document>    <name>DorreTec Schlagliste</name>" & vbTab & "<open>1</open>" & vbTab & "<description></description>" & vbTab & "<Style id=""transRedPoly"">" &
                "<LineStyle>" & vbTab & vbTab & vbTab & "<width>3</width>" & vbTab & vbTab & vbTab & "<color>7d0000ff</color>" & vbTab & vbTab & "</LineStyle>" & vbTab & vbTab & "<PolyStyle>" & vbTab & vbTab & vbTab & "<color>7d0000ff</color>" & vbTab & vbTab & "</PolyStyle>" & vbTab & "</Style>  <Style id=""transGelbPoly"">" &
                "<LineStyle>" & vbTab & vbTab & vbTab & "<width>3</width>" & vbTab & vbTab & vbTab & "<color>7d00ffff</color>" & vbTab & vbTab & "</LineStyle>" & vbTab & vbTab & "<PolyStyle>" & vbTab & vbTab & vbTab & "<color>7d00ffff</color>" & vbTab & vbTab & "</PolyStyle>" & vbTab & "</Style>")

            ' Icon style ids must use the same numbering as hID below, so that each point's
            ' styleUrl finds its icon: list position when lBuche is True, otherwise SchlagNr.
            If lBuche = True Then
                For i As Int16 = 0 To Liste.Count
                    builder.AppendFormat("<Style id=""iconNr{0}""> <IconStyle> <Icon> <href>http://imgservice.example/image.ashx?{0}</href> </Icon> </IconStyle> </Style>", i + 1)
                Next
            Else
                For Each bz In Liste
                    builder.AppendFormat("<Style id=""iconNr{0}""> <IconStyle> <Icon> <href>http://imgservice.example/image.ashx?{0}</href> </Icon> </IconStyle> </Style>", bz.Schlag.SchlagNr)
                Next
            End If


            builder.Append("<Folder><name>Schläge</name>" & vbTab & vbTab & "<description>Liste der Schläge</description>")

            For Each bz In Liste
                If bz.Schlag.GeoDaten IsNot Nothing Then
                    ' Counts the fields actually written; only this count decides whether a
                    ' document is returned.
                    akt = akt + 1
                    Dim adress As String = bz.Schlag.Betrieb.Name
                    ' The farm name goes unescaped into the polygon name and description, so
                    ' ampersands are swapped to keep the XML well formed.
                    adress = adress.Replace("&", "+")
                    Dim flaechename = bz.Schlag.SchlagNr & " (" & System.Security.SecurityElement.Escape(bz.Schlag.Name) & "), " & bz.Schlag.Flaeche
                    Dim hID As Integer

                    If lBuche = True Then
                        hID = bz.Reihung
                    Else
                        hID = bz.Schlag.SchlagNr
                    End If

                    builder.Append("<Folder>")
                    ' GData holds space-separated coordinate tuples; the first one places the
                    ' label point, e.g. "10.1,50.2,0" from "10.1,50.2,0 10.2,50.3,0".
                    Dim p1teil = bz.Schlag.GeoDaten.GData.Split(CChar(" "))
                    builder.AppendFormat("<Placemark><name>{3}</name><description><![CDATA[<div>{2}</div>]]></description><styleUrl>#iconNr{0}</styleUrl><Point><coordinates>{1}</coordinates></Point></Placemark>", hID, p1teil(0), adress, System.Security.SecurityElement.Escape(bz.Schlag.Name))

                    Dim styleurl = "#transRedPoly"

                    ' The polygon uses the whole GData string as its outer ring, and its
                    ' description reads like "12 (Feld), 3.5 ha".
                    builder.AppendFormat("<Placemark><name>{0}</name><description>{1} ha</description><styleUrl>{3}</styleUrl><Polygon><extrude>0</extrude><altitudeMode>clampToGround</altitudeMode><outerBoundaryIs><LinearRing><coordinates>{2} </coordinates></LinearRing></outerBoundaryIs></Polygon></Placemark>", adress, flaechename, bz.Schlag.GeoDaten.GData, styleurl)
                    builder.Append("</Folder>")
                End If
            Next
            builder.Append("</Folder></Document></kml>")

            If akt = 0 Then Return Nothing
            Return builder.ToString()
    End Function
End Class
End Namespace
