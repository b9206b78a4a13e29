' Reads an ISOXML PFD element tree into one PFDinfo object and announces it through an event.
' StartRead is the entry point: Read walks the nodes recursively and builds a path string of
' ancestor names, such as "-PFD-PLN-LSG", that decides where each PNT point goes. The fields xLSG,
' xGGP and xGPN hold the most recently opened line, guidance group and guidance pattern, so that
' later child nodes can append to them. Read also registers the field in the parent's Schlaege and
' PFDErgebnis dictionaries and links it to a field already in the data model when one matches.
Imports Datenmodel
Imports Datenmodel.GrundDaten.GeoDaten

Namespace ISOXML.Lesen
    Public Class PFDreader
        Inherits ViewModelMaster
        ''' <summary>
        ''' Supplies the shared Schlaege and PFDErgebnis dictionaries and the ReadGuidLines switch.
        ''' </summary>
        Private Parent As TaskDataAnalyse
        ''' <summary>
        ''' Everything parsed goes into this single instance, so a second StartRead on the same
        ''' reader adds to the same object.
        ''' </summary>
        Private xPFDinfo As New PFDinfo
        ''' <summary>
        ''' Set when the matching element opens; children that come later in the document append to
        ''' whichever one was opened last.
        ''' </summary>
        Private xLSG As PFDinfo.LSG
        Private xGGP As PFDinfo.GGP
        Private xGPN As PFDinfo.GPN

        Public Sub New(p As TaskDataAnalyse)
            Parent = p
        End Sub

        Public Event PFDeingelesen(value As PFDinfo)
        ''' <summary>
        ''' Returns attribute A of the PFD, or an empty string when no PFD was read. The event is
        ''' raised even when Read stopped early.
        ''' </summary>
        Friend Function StartRead(node As Xml.XmlNode) As String
            Dim msg = Read(node) 'aktualisiert den übergebenen Node um Infos die sich auf die Verknüpfungen beziehen
            If Not xPFDinfo.Erkannt Then xPFDinfo.OnErkennen()
            RaiseEvent PFDeingelesen(xPFDinfo)
            Return msg
        End Function

        ''' <summary>
        ''' Pfad is the chain of ancestor element names, each prefixed with "-". A PFD root called
        ''' with an empty path gives its children the path "-PFD".
        ''' </summary>
        Private Function Read(node As Xml.XmlNode, Optional Pfad As String = "") As String
            Dim fid = ""
            Dim keineUnterknoten As Boolean = False

            ' Off the dispatcher thread, the read is rerun synchronously on that thread with the
            ' default path, and an empty id is returned. When Dispatcher is Nothing, the condition
            ' is not True, so the read continues on the current thread.
            If DModell.Dispatcher?.CheckAccess = False Then 'Zugriff auf DispatcherThread notwendig
                DModell.Dispatcher.Invoke(New Action(Of Object)(AddressOf Read), node)
                Return fid
            End If

            ' The match is not anchored, so any element whose name contains a piece like "P12_Abc"
            ' is skipped together with its whole subtree.
            Dim cp As New System.Text.RegularExpressions.Regex("P[0-9]*_[A-Z,a-z]*")
            Dim cmp = cp.Match(node.Name)
            If Not cmp.Success Then
                If node.NodeType = Xml.XmlNodeType.Element Then
                    Dim hnam = node.Name
                    Select Case node.Name
                        Case "PFD"
                            For Each att As Xml.XmlAttribute In node.Attributes
                                Select Case att.Name
                                    Case "A" 'FeldID in der Form DE*****
                                        fid = att.Value
                                        ' If a field with this id is already recognised, the read
                                        ' stops there and the stored object is left untouched.
                                        ' Otherwise the entry is replaced by this reader's PFDinfo
                                        ' and its result is reset to False.
                                        If Parent.Schlaege.ContainsKey(att.Value) Then
                                            If Parent.Schlaege(att.Value).Erkannt Then Return fid 'Der gibt es schon
                                        End If
                                        xPFDinfo.Key = att.Value
                                        Parent.Schlaege(att.Value) = xPFDinfo
                                        Parent.PFDErgebnis(fid) = False
                                    Case "B"
                                        xPFDinfo.Feldid = att.Value
                                    Case "C" 'Name
                                        xPFDinfo.Name = att.Value
                                    Case "D"
                                        xPFDinfo.Flaeche = CInt(att.Value)
                                    Case "F" 'Betrieb
                                        xPFDinfo.Betrieb = att.Value
                                End Select
                            Next
                            ' Attribute B is converted to a UUID. If it names a field already in
                            ' the data model, that field is attached and the early return skips
                            ' all children, so no contour, lines or guidance are read.
                            Dim id = Datenmodel.Stuff.KeyFunktionen.GetUUIDfrom32String(xPFDinfo.Feldid)
                            If id.HasValue Then
                                If DModell.Grunddaten.Schlaege.SchlagListe.ContainsKey(id.Value) Then
                                    xPFDinfo.Schlag = DModell.Grunddaten.Schlaege.SchlagListe(id.Value)
                                    Return fid
                                End If
                            End If

                        Case "PLN"
                            ' Each PLN starts a fresh list, so after several PLN elements the
                            ' contour holds only the points of the last one.
                            xPFDinfo.SchlagKontur = New List(Of Datenmodel.Punkt)
                        Case "LSG"
                            'Linienart
                            If Pfad = "-PFD" Then
                                xLSG = New PFDinfo.LSG
                                For Each att As Xml.XmlAttribute In node.Attributes
                                    Select Case att.Name
                                        Case "A"
                                            ' The numeric code is cast straight into GeoDetailTyp
                                            ' without a range check.
                                            xLSG.LinienTyp = CType(CInt(att.Value), GeoDetailTyp)
                                        Case "B"
                                            xLSG.Name = att.Value
                                    End Select
                                Next
                                xPFDinfo.LSGs.Add(xLSG)
                            End If
                        Case "PNT"
                            Dim x As Double
                            Dim y As Double
                            Dim aa As Integer
                            Dim pname As String = ""
                            For Each att As Xml.XmlAttribute In node.Attributes
                                Select Case att.Name
                                    Case "C"
                                        ' XML decimals use a point and are parsed with the
                                        ' invariant culture. C holds y
                                        ' and D holds x.
                                        y = Double.Parse(att.Value, System.Globalization.CultureInfo.InvariantCulture)
                                    Case "D"
                                        x = Double.Parse(att.Value, System.Globalization.CultureInfo.InvariantCulture)
                                    Case "A"
                                        aa = CInt(att.Value)
                                    Case "B"
                                        pname = att.Value
                                End Select
                            Next
                            ' A point under "-PFD-PLN-LSG" joins the contour, one under "-PFD-LSG"
                            ' joins the current line, a standalone one under "-PFD" gets its type
                            ' shifted by 100 (A=3 gives 103), and one under a guidance pattern
                            ' joins xGPN. Any other path is only logged.
                            If Pfad = "-PFD-PLN-LSG" Then
                                ' Points whose LSG has A equal to "2" are left out. A missing A
                                ' compares as an empty string, so those points are still added.
                                If node.ParentNode?.Attributes?("A")?.Value <> "2" Then xPFDinfo.SchlagKontur.Add(New Punkt(x, y))
                            ElseIf Pfad = "-PFD-LSG" Then
                                PunktZurLinie(x, y)
                            ElseIf Pfad = "-PFD" Then
                                Dim xPF As New PFDinfo.PNT
                                xPF.Name = pname
                                xPF.PunktTyp = CType(aa + 100, GeoDetailTyp)
                                ' System.Drawing.Point holds integers, so CInt rounds each
                                ' coordinate to the nearest even value on ties: 7.5 becomes 8 and
                                ' 6.5 becomes 6.
                                xPF.Punkt = New System.Drawing.Point(CInt(x), CInt(y))
                                xPFDinfo.PNTS.Add(xPF)
                            ElseIf Pfad = "-PFD-GGP-GPN-LSG" Then
                                xGPN.PunktListe.Add(New PFDinfo.PNT With {.PunktTyp = CType(aa, GeoDetailTyp), .Punkt = New System.Drawing.Point(CInt(x), CInt(y))})
                            Else
                                Datenmodel.Print.Log("PFDreader -> unbekannter Pfad " & Pfad)
                            End If
                        Case "GGP"
                            ' When guidance lines are switched off, the GGP's children, and so
                            ' every GPN, are never visited.
                            If Parent.ReadGuidLines Then
                                xGGP = New PFDinfo.GGP
                                For Each att As Xml.XmlAttribute In node.Attributes
                                    Select Case att.Name
                                        Case "A" 'Key
                                            xGGP.Key = att.Value
                                        Case "B"
                                            xGGP.Name = att.Value
                                    End Select
                                Next
                                xPFDinfo.GGPs.Add(xGGP)
                            Else
                                keineUnterknoten = True
                            End If
                        Case "GPN"
                            xGPN = New PFDinfo.GPN
                            For Each att As Xml.XmlAttribute In node.Attributes
                                Select Case att.Name
                                    Case "A"
                                        xGPN.Key = att.Value
                                    Case "B"
                                        xGPN.Name = att.Value
                                    Case "C"
                                        xGPN.Typ = CInt(att.Value)
                                    Case "D"
                                        xGPN.D = CInt(att.Value)
                                    Case "E"
                                        xGPN.E = CInt(att.Value)
                                    Case "F"
                                        xGPN.F = CInt(att.Value)
                                    Case "G"
                                        xGPN.G = Double.Parse(att.Value, System.Globalization.CultureInfo.InvariantCulture)
                                End Select
                            Next
                            ' Adds the pattern to the most recently opened GGP, which is reached
                            ' only when the GPN sits inside a GGP that was read.
                            xGGP.GuidLines.Add(xGPN)
                    End Select

                    ' The current element's name is appended to the path, so each child sees where
                    ' it sits in the tree.
                    If node.HasChildNodes And Not keineUnterknoten Then
                        For Each subnode As Xml.XmlNode In node.ChildNodes
                            Read(subnode, Pfad & "-" & hnam)
                        Next
                    End If
                End If
            End If
            Return fid
        End Function

        ' Kept out of Read, so Read runs where WPF (the line's PointCollection) is missing.
        Private Sub PunktZurLinie(x As Double, y As Double)
            ' Appends to the line opened by the most recent LSG at PFD level.
            xLSG.Points.Add(New Windows.Point(x, y))
        End Sub
    End Class
End Namespace
