' Builds one device record (DVCinfo) from an XML device description and registers it in the owning
' TaskDataAnalyse. StartRead is the entry point: it runs the recursive Read over the node tree,
' then links each DPD to the DVP whose id it references, calls OnErkennen on the record and raises
' DVCeingelesen. Read keeps the current device and the current DET in fields across its recursive
' calls. So each DET, DPT, DPD and DVP attaches to the DVC read before it, and each DOR to the
' last DET, in document order.
Imports ImExport.ISOXML.Element
Namespace ISOXML.Lesen
    Public Class DVCreader
        Inherits ViewModelMaster
        Public Event DVCeingelesen(value As DVCinfo)




        ''' <summary>
        ''' Owner whose Maschinen, DVCErgebnis and DET2DVC tables are filled while reading.
        ''' </summary>
        Dim Parent As TaskDataAnalyse
        ''' <summary>
        ''' Current device and current DET, kept between recursive Read calls so that child nodes
        ''' attach to the elements read before them.
        ''' </summary>
        Dim xDVC As DVCinfo
        Dim xDET As Element.DET

        Sub New(p As TaskDataAnalyse)
            Parent = p
        End Sub
        ''' <summary>
        ''' The result comes only from the top-level Read call. It is the A attribute when the given
        ''' node is itself a DVC element, otherwise an empty string.
        ''' </summary>
        Friend Function StartRead(node As Xml.XmlNode) As String
            StartRead = Read(node)
            ' A DPD whose DVPobjektId has no entry in DVPs keeps its DVP unset.
            For Each f In xDVC.DPDs
                If xDVC.DVPs.ContainsKey(f.DVPobjektId) Then
                    f.DVP = xDVC.DVPs(f.DVPobjektId)
                End If
            Next
            xDVC.OnErkennen()
            RaiseEvent DVCeingelesen(xDVC)
        End Function
        Friend Function Read(node As Xml.XmlNode) As String

            Dim vb As String = ""
            Dim art As Xml.XmlAttribute

            ' The pattern is not anchored, so it matches anywhere in the node name; for example
            ' "P12_Extra" matches. Such nodes are not handled as elements, but their children are
            ' still visited by the recursion below.
            Dim atrib As New System.Text.RegularExpressions.Regex("P[0-9]*_[A-Z,a-z]*")
            Dim xd As System.Text.RegularExpressions.Match = atrib.Match(node.Name)
            If Not xd.Success Then
                If node.NodeType = Xml.XmlNodeType.Element Then
                    Select Case node.Name
                        Case "DVC"
                            xDVC = New DVCinfo(Parent)
                            For Each art In node.Attributes
                                Select Case art.Name
                                    Case "A"
                                        vb = art.Value
                                        xDVC.Key = vb
                                        ' The first time a key appears, the new record is stored.
                                        ' When a key repeats, for example a second DVC with
                                        ' A="DVC-1", xDVC switches to the stored record, so the
                                        ' later attributes and children merge into it and the
                                        ' fresh object is dropped.
                                        If Parent.Maschinen.ContainsKey(vb) = False Then
                                            Parent.Maschinen(vb) = xDVC
                                        Else
                                            xDVC = Parent.Maschinen(vb)
                                        End If

                                        ' Each DVC read sets its DVCErgebnis entry to False, even
                                        ' if the entry was set before.
                                        Parent.DVCErgebnis(vb) = False
                                    Case "B"
                                        xDVC.Name = art.Value
                                    Case "D"
                                        xDVC.ClientNAME = art.Value
                                    Case "E"
                                        xDVC.SerialNumber = art.Value
                                    Case "F"
                                        xDVC.StrukturLabel = art.Value
                                    Case "G"
                                        xDVC.LocalizationLabel = art.Value
                                End Select
                            Next
                        Case "DET"
                            xDET = New Element.DET
                            xDET.Parent = xDVC
                            For Each art In node.Attributes
                                Select Case art.Name
                                    Case "A"
                                        xDET.Id = art.Value
                                    Case "B"
                                        xDET.ElementObjectId = CInt(art.Value)
                                    Case "C"
                                        xDET.ElementTyp = CInt(art.Value)
                                    Case "D"
                                        xDET.Name = art.Value
                                    Case "E"
                                        xDET.ElementNumber = CInt(art.Value)
                                    Case "F"
                                        ' CShort accepts only -32768 to 32767; a larger value
                                        ' throws OverflowException, as do the other numeric
                                        ' conversions on bad text.
                                        xDET.ParentObjectId = CShort(art.Value)
                                End Select
                            Next
                            ' A repeated DET id replaces the earlier DET, and DET2DVC maps that id
                            ' back to its device.
                            xDVC.DETs(xDET.Id) = xDET
                            Parent.DET2DVC(xDET.Id) = xDVC
                        Case "DOR"
                            For Each art In node.Attributes
                                ' Each attribute of a DOR is converted to an integer and added to
                                ' the current DET, whatever the attribute's name.
                                xDET.DORlist.Add(CInt(art.Value))

                            Next
                        Case "DPT"
                            Dim dpt As New Element.DPT
                            dpt.Parent = xDVC


                            For Each art In node.Attributes
                                Select Case art.Name
                                    Case "A"
                                        ' CUShort limits the object id to 0 to 65535.
                                        dpt.ObjectId = CUShort(art.Value)
                                    Case "B"
                                        dpt.DDI = art.Value
                                    Case "C"
                                        dpt.Value = CLng(art.Value)
                                    Case "D"
                                        dpt.Name = art.Value
                                    Case "E"
                                        dpt.DVPobjektId = art.Value

                                End Select
                            Next
                            xDVC.DPTs.Add(dpt)

                        Case "DPD"
                            Dim dpd As New Element.DPD
                            dpd.Parent = xDVC
                            For Each art In node.Attributes
                                Select Case art.Name
                                    Case "A"
                                        dpd.Id = CInt(art.Value)

                                    Case "B"
                                        ' The DPD's DDI is stored in upper case, while a DPT's DDI
                                        ' is kept as read.
                                        dpd.DDI = art.Value.ToUpper
                                    Case "D"
                                        dpd.TriggerMethodes = CInt(art.Value)
                                    Case "E"
                                        dpd.Name = art.Value
                                    Case "F"
                                        dpd.DVPobjektId = CInt(art.Value)

                                End Select
                            Next
                            xDVC.DPDs.Add(dpd)

                        Case "DVP"
                            Dim dvp As New Element.DVP
                            dvp.Parent = xDVC


                            For Each art In node.Attributes
                                Select Case art.Name
                                    Case "A"
                                        dvp.Id = CInt(art.Value)
                                    Case "B"
                                        ' Offset is converted with the current culture, while
                                        ' Scale below is read with the invariant culture.
                                        dvp.Offset = CDbl(art.Value)
                                    Case "C"
                                        ' Reading with the invariant culture lets "0.5" be read
                                        ' as 0.5 whatever the current culture.
                                        dvp.Scale = Double.Parse(art.Value, System.Globalization.CultureInfo.InvariantCulture)
                                    Case "D"
                                        ' CByte limits Digits to 0 to 255.
                                        dvp.Digits = CByte(art.Value)
                                    Case "E"
                                        dvp.UnitName = art.Value
                                End Select
                            Next
                            ' Keyed by id, so a repeated DVP id replaces the earlier one.
                            ' StartRead resolves the DPD references against this table.
                            xDVC.DVPs(dvp.Id) = dvp

                    End Select
                End If
            End If
            ' Children are visited after their own node, so a DVC is set before its DETs and a DET
            ' before its DORs.
            If node.HasChildNodes Then
                For Each itm As Xml.XmlNode In node.ChildNodes
                    Read(itm)
                Next
            End If
            ' Results of the recursive calls are discarded, so only this node's own DVC key is
            ' returned.
            Return vb
        End Function
    End Class
End Namespace
