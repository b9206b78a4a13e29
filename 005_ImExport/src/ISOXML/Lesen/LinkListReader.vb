' Reads LINKLIST.XML from the folder of the parent's task data file and walks every node
' recursively. Each LNK element pairs a key (attribute A) with a GUID (attribute B). The first
' three characters of the key choose which of the parent's lookup tables receives an entry for
' workers, farms, fields or task bookings, resolved against the data model where possible. The
' work runs in the constructor, so the parent's path, data model and tables must be ready before
' it is created.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml

Namespace ISOXML.Lesen
    Public Class LinkListReader : Inherits ViewModelMaster
        Private Parent As TaskDataAnalyse

        Sub New(p As TaskDataAnalyse)
            Parent = p
            ReadLinkList()
        End Sub

        Private Sub ReadLinkList()
            Dim DateiName As String = Path.Combine(Path.GetDirectoryName(Me.Parent.TaskDataPfad), "LINKLIST.XML")
            Dim LListDoc = New XmlDocument()
            ' With no resolver, external DTDs or entities referenced by the file are not fetched
            ' during Load.
            LListDoc.XmlResolver = Nothing

            ' A missing or malformed file throws here; nothing catches it, so the exception leaves
            ' the constructor.
            LListDoc.Load(DateiName)

            ReadLLNode(LListDoc.DocumentElement)

        End Sub

        Private Sub ReadLLNode(node As XmlNode)
            ' The pattern is not anchored, so any name containing "P", optional digits, "_" and
            ' letters matches, e.g. "P_x" or "P12_ab"; such nodes are not handled themselves, but
            ' their children are still visited below.
            Dim Schluesselmuster As New Regex("P[0-9]*_[A-Z,a-z]*")
            Dim m As Match = Schluesselmuster.Match(node.Name)
            If Not m.Success Then
                If node.NodeType = XmlNodeType.Element Then
                    Select Case node.Name
                        Case "LNK" ' Link 
                            Dim Schueuessel As String = Nothing
                            Dim id As String = Nothing

                            ' If an attribute appears more than once, the last value wins; a
                            ' missing B leaves id Nothing, which fails the parse below.
                            For Each attri As XmlAttribute In node.Attributes
                                If attri.Name = "A" Then
                                    Schueuessel = attri.Value
                                ElseIf attri.Name = "B" Then
                                    id = attri.Value
                                End If
                            Next

                            If Not String.IsNullOrWhiteSpace(Schueuessel) Then
                                ' The key needs more than three characters because its first three
                                ' select the link type, e.g. "WKR1" goes to the worker table.
                                If Schueuessel.Length > 3 Then
                                    Dim sb = New With {.ID = Guid.Empty}
                                    ' TryParse writes into the anonymous type's property through
                                    ' VB's copy-back for ByRef arguments; on failure the value
                                    ' stays Guid.Empty and the link is skipped.
                                    Guid.TryParse(id, sb.ID)
                                    If sb.ID <> Guid.Empty Then
                                        Select Case Schueuessel.Substring(0, 3)
                                            Case "WKR" ' Link auf Mitarbeiter

                                                Dim Mainfo = New WKRinfo
                                                Mainfo.Key = Schueuessel
                                                If DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.ContainsKey(sb.ID) Then
                                                    Mainfo.Mitarbeiter = DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.Item(sb.ID)
                                                End If
                                                ' Assigning through Item adds or overwrites, so a
                                                ' repeated key keeps the last link; the entry is
                                                ' stored even when no employee with that GUID
                                                ' exists, leaving Mitarbeiter Nothing.
                                                Parent.MArbeiter.Item(Schueuessel) = Mainfo
                                            Case "FRM" ' Link auf Betrieb/Firmen

                                                Dim Binfo = New FRMinfo
                                                Binfo.Key = Schueuessel
                                                If DModell.Grunddaten.Betriebe.BetriebsListe.ContainsKey(sb.ID) Then
                                                    Binfo.Betrieb = DModell.Grunddaten.Betriebe.BetriebsListe.Item(sb.ID)
                                                End If
                                                Parent.Betriebe.Item(Schueuessel) = Binfo
                                            Case "PFD" ' Link auf Fanr/Schlag
                                                Dim SLGinfo = New PFDinfo
                                                SLGinfo.Key = Schueuessel
                                                ' Field links are stored with their key only; the
                                                ' GUID is not looked up.
                                                Parent.Schlaege.Item(Schueuessel) = SLGinfo
                                            Case "TSK"
                                                ' Tries the assignment with this id first; failing
                                                ' that, takes the first visible, booked assignment
                                                ' whose field id equals the GUID, and stores nothing
                                                ' if neither is found.
                                                Dim TaskBuchung = Me.Parent.DModell.Buchungen.BuchungsZuordnungen.GetElement(sb.ID)
                                                If TaskBuchung Is Nothing Then
                                                    TaskBuchung = (From z In Me.Parent.DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values _
                                                                     Where z.Anzeigen = True AndAlso z.Sammelbuchung.Anzeigen _
                                                                     AndAlso z.Schlag.Id = sb.ID AndAlso z.Sammelbuchung.Status = Datenmodel.Buchen.BuchungsStatus.Gebucht).FirstOrDefault
                                                End If
                                                If TaskBuchung IsNot Nothing Then
                                                    Me.Parent.TSKZuodrdnungMAP.Item(Schueuessel) = TaskBuchung
                                                End If
                                        End Select
                                    End If
                                End If
                            End If
                    End Select
                End If
            End If
            ' Recursion reaches every descendant, whether or not the current node was a link or
            ' matched the skip pattern.
            If node.HasChildNodes Then
                For Each child In node.ChildNodes
                    ReadLLNode(child)
                Next
            End If
        End Sub

    End Class
End Namespace
