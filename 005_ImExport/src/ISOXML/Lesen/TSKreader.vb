' Walks an ISOXML task element tree recursively and builds one TSKinfo from it, filling its
' process data values, time logs, device allocations, data log triggers and log file contents.
' Read dispatches on each element's tag and decides per tag whether its children are visited. It
' keeps the latest task, device, time and allocation stamp in fields so that later siblings and
' children attach to them. StartRead wraps one full pass: it reads, lets the task run OnErkennen,
' then raises TSKeingelesen with the finished task. Elements such as PDV, DLT or DLV rely on a TSK
' or TIM read earlier by the same instance.
Imports System.Xml
Namespace ISOXML.Lesen
Public Class TSKreader
    Inherits ViewModelMaster
    ''' <summary>
    ''' Raised once per StartRead, after OnErkennen has run on the completed task.
    ''' </summary>
    Public Event TSKeingelesen(value As TSKinfo)

    ''' <summary>
    ''' Owning analysis; it receives each task key's result flag and the machine combination
    ''' handler, and is handed on to every TSKinfo and TLGreader created here.
    ''' </summary>
    Private Parent As TaskDataAnalyse
    Public Sub New(p As TaskDataAnalyse)
        Parent = p
    End Sub

    ''' <summary>
    ''' Returns the key of the task read, so the node given should be a TSK element or contain one.
    ''' </summary>
    Friend Function StartRead(node As XmlNode) As String
        Dim z As String = Read(node)
        xTSK.OnErkennen()
        RaiseEvent TSKeingelesen(xTSK)
        Return z
    End Function
    ''' <summary>
    ''' Recursive worker; every level returns the key of the task currently held in xTSK, and
    ''' callers inside the recursion ignore it.
    ''' </summary>
    Friend Function Read(node As XmlNode) As String
        ' The pattern is not anchored, so any tag containing P, optional digits, an underscore and
        ' letters, such as P12_Abc, is skipped together with its whole subtree.
        Dim r As New Text.RegularExpressions.Regex("P[0-9]*_[A-Z,a-z]*")
        ' Set to True for tags whose children must not be visited; unknown tags fall into Case
        ' Else and are skipped the same way.
        Dim geparst As Boolean = False
        Dim m As Text.RegularExpressions.Match = r.Match(node.Name)
        If m.Success = False Then

            ' Non-element nodes bypass the tag dispatch but still have their children visited
            ' below.
            If node.NodeType = XmlNodeType.Element Then
                Select Case node.Name
                    Case "TSK"
                        ' A new TSK replaces any task held from an earlier element, so the event
                        ' handler is wired to each new instance.
                        xTSK = New TSKinfo(Parent)
                        AddHandler xTSK.NeuMaschinenKombination, AddressOf Parent.OnMaKombiAnlegen
                        For Each e As XmlAttribute In node.Attributes
                            'nach Attributemetfen 
                            Select Case e.Name
                                Case "A"
                                    xTSK.Key = e.Value
                                    ' The key is registered with the parent as not yet processed.
                                    Parent.TSKErgebnis(xTSK.Key) = False
                                Case "B"
                                    xTSK.Name = e.Value
                                Case "C"
                                    xTSK.CTR = e.Value
                                Case "D"
                                    xTSK.FRM = e.Value
                                Case "E"
                                    xTSK.PFD = e.Value
                                Case "F"
                                    xTSK.WKR = e.Value
                                Case "G"
                                    ' CInt throws on a non-numeric status, aborting the whole
                                    ' read.
                                    xTSK.Status = CInt(e.Value)

                            End Select
                        Next
                    ' TZN, DTP, CNN and PAN read no attributes but still have their children
                    ' visited.
                    Case "TZN"
                    Case "PDV"
                        geparst = True
                        Dim pdv As New ISOXML.Element.PDV
                        For Each e As XmlAttribute In node.Attributes
                            'nach Attributemetfen 
                            Select Case e.Name
                                Case "A"
                                    pdv.DDI = e.Value
                                Case "B"
                                    pdv.Value = CInt(e.Value)
                                Case "C"
                                    pdv.PDTkey = e.Value
                                Case "D"
                                    pdv.DETkey = e.Value
                                Case "E"
                                    pdv.VPNkey = e.Value
                            End Select
                        Next
                        xTSK.PDVs.Add(pdv)
                    Case "TIM"
                        ' Clearing the container sends following PTN points to this TIM and drops
                        ' ASPs until a DAN sets a container again.
                        ASPContainer = Nothing
                        xTIM = New ISOXML.Element.TIM
                        For Each e As XmlAttribute In node.Attributes
                            'nach Attributemetfen 
                            Select Case e.Name
                                ' GetDatum must yield a value here; a start text without a colon
                                ' and with fewer than six dash parts makes .Value throw.
                                Case "A"
                                    'beginn
                                    xTIM.StartAt = GetDatum(e.Value).Value
                                Case "B"
                                    'Ende
                                    xTIM.StopAt = GetDatum(e.Value)
                                Case "C"
                                    'dauer
                                    xTIM.Duration = e.Value
                                Case "D"
                                    xTIM.StatusValue = CInt(e.Value)
                            End Select
                        Next
                        xTSK.TIMs.Add(xTIM)
                    Case "DTP"
                    Case "WAN"
                        ' The device name from WAN only fills WKR when the TSK F attribute left it
                        ' blank; its children are never visited.
                        If String.IsNullOrWhiteSpace(xTSK.WKR) Then
                            For Each e As XmlAttribute In node.Attributes
                                'nach Attributemetfen 
                                Select Case e.Name
                                    Case "A"
                                        'bezeichnung des Wirkerhrwerkes
                                        xTSK.WKR = e.Value

                                End Select
                            Next
                        End If
                        geparst = True
                    Case "DAN"
                        xDAN = New ISOXML.Element.DAN
                        ' Following ASP elements attach to this device until the next TIM clears
                        ' the container.
                        ASPContainer = xDAN
                        For Each e As XmlAttribute In node.Attributes
                            'nach Attributemetfen 
                            Select Case e.Name
                                Case "A"
                                    xDAN.ClientNameValeu = e.Value
                                Case "B"
                                    xDAN.ClientNameMask = e.Value
                                Case "C"
                                    xDAN.DVCid = e.Value
                            End Select
                        Next
                        xTSK.DANs.Add(xDAN)
                    Case "CNN"
                    Case "PAN"
                    Case "DLT"
                        Dim dlt As New ISOXML.Element.DLT
                        For Each e As XmlAttribute In node.Attributes
                            'nach Attributemetfen 
                            Select Case e.Name
                                Case "A"
                                    dlt.DDI = e.Value
                                Case "B"
                                    ' CByte throws for values outside 0 to 255.
                                    dlt.Method = CByte(e.Value)
                                Case "C"
                                    dlt.DistanceInterval = CInt(e.Value)
                                Case "D"
                                    dlt.TimeInterval = CInt(e.Value)
                                Case "I"
                                    dlt.VPNIdRef = e.Value
                                Case "J"
                                    dlt.PGN = CInt(e.Value)
                            End Select
                        Next
                        xTSK.DLTs.Add(dlt)
                    Case "CAN"
                        geparst = True
                    Case "TLG"
                        For Each e As XmlAttribute In node.Attributes
                            'nach Attributemetfen 
                            Select Case e.Name
                                Case "A"
                                    ' A fresh reader is used per log reference; the result is
                                    ' stored under the reference name, replacing any earlier entry
                                    ' with the same name.
                                    Dim tlgr As New TLGreader(Parent, xTSK)
                                    xTSK.TLGs(e.Value) = tlgr.ReadTLG(e.Value)
                            End Select
                        Next
                    Case "GRD"
                        geparst = True
                    Case "CAT"
                        geparst = True
                    Case "GAN"
                        geparst = True
                    Case "ASP"
                        xASP = New ISOXML.Element.ASP
                        For Each e As XmlAttribute In node.Attributes
                            'nach Attributemetfen 
                            Select Case e.Name
                                Case "A"
                                    'beginn
                                    xASP.StartAt = CDate(e.Value)
                                Case "B"
                                    'Ende
                                    Dim dt As Date
                                    ' A failed parse leaves Date.MinValue in year 1, so the year
                                    ' check below drops both unparsable and pre-2001 stop times
                                    ' and leaves StopAt unset.
                                    Date.TryParse(e.Value, dt)
                                    If dt.Year > 2000 Then

                                        xASP.StopAt = dt
                                    End If
                                Case "C"
                                    'dauer
                                    xASP.Duration = e.Value
                                Case "D"
                                    ' The string is compared numerically with 4, so "4" gives True
                                    ' and a non-numeric value throws.
                                    xASP.IsEffektiv = (e.Value = 4)
                            End Select
                        Next
                        ' Without a container the ASP is still kept in xASP but stored nowhere.
                        If ASPContainer IsNot Nothing Then ASPContainer.ASPs.Add(xASP)
                    Case "PTN"
                        Dim xpos As Double
                        Dim ypos As Double
                        For Each e As XmlAttribute In node.Attributes
                            'nach Attributemetfen 
                            Select Case e.Name
                                Case "A"
                                    ' TryParse uses the current culture; an unparsable coordinate
                                    ' stays 0.
                                    Double.TryParse(e.Value, xpos)
                                Case "B"
                                    Double.TryParse(e.Value, ypos)
                            End Select
                        Next
                        ' Points go to the latest ASP while a device container is active,
                        ' otherwise to the latest TIM; with neither, the point is dropped.
                        If ASPContainer IsNot Nothing AndAlso xASP IsNot Nothing Then
                            xASP.Points.Add(New System.Windows.Point(xpos, ypos))
                        ElseIf xTIM IsNot Nothing Then
                            xTIM.Points.Add(New System.Windows.Point(xpos, ypos))
                        End If
                    Case "DLV"
                        Dim xd As New ISOXML.Element.DLV
                        For Each e As XmlAttribute In node.Attributes
                            'nach Attributemetfen 
                            Select Case e.Name
                                Case "A"
                                    xd.DDIid = e.Value
                                Case "B"
                                    xd.Value = CInt(e.Value)
                                Case "C"
                                    xd.DETid = e.Value
                            End Select
                        Next
                        ' Requires a TIM read earlier, otherwise xTIM is Nothing and this throws.
                        xTIM.DLVs.Add(xd)
                    Case Else
                        geparst = True
                End Select
            End If
            ' Children are read in document order, so a TIM or DAN sets the context for the PTN,
            ' ASP and DLV elements that follow it.
            If geparst = False Then
                If node.HasChildNodes Then
                    For Each childnode As XmlNode In node.ChildNodes
                        Read(childnode)
                    Next
                End If
            End If
        Else

        End If
        ' Throws if no TSK element has been read by this instance yet.
        Return xTSK.Key

    End Function
    ''' <summary>
    ''' Accepts either a text CDate can parse directly, recognised by a colon, or a dash-only form
    ''' with at least six parts; anything else, including empty text, yields Nothing.
    ''' </summary>
    Private Function GetDatum(dat As String) As Date?
        If String.IsNullOrWhiteSpace(dat) = False Then
            If dat.Contains(":") Then
                Return CDate(dat)
            Else
                Dim z As String() = dat.Split(CChar("-"))
                If z.Length > 5 Then

                    ' Parts a-b-c-d-e-f become a-b-cTd:e:f; parts beyond the sixth are ignored.
                    Return CDate(String.Format("{0}-{1}-{2}T{3}:{4}:{5}", z(0), z(1), z(2), z(3), z(4), z(5)))
                End If
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Task being built; shared across all recursion levels and across calls.
    ''' </summary>
    Private xTSK As TSKinfo
    Private xDAN As ISOXML.Element.DAN
    ''' <summary>
    ''' Latest ASP read; not cleared by TIM, so the container check in PTN decides whether it is
    ''' still used.
    ''' </summary>
    Private xASP As ISOXML.Element.ASP
    Private xTIM As ISOXML.Element.TIM
    ''' <summary>
    ''' Target for new ASPs: set by DAN, cleared by TIM.
    ''' </summary>
    Private ASPContainer As ISOXML.Element.IASPcontainer
End Class
End Namespace
