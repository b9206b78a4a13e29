' Builds ISO 11783 TaskData XML for a Sammelbuchung and delivers it to a terminal. A MoPad
' terminal gets the booking directly through MoPadFuehrung. A USB terminal gets TASKDATA.XML, and
' LINKLIST.XML when one exists, written into a folder the user picks. A Cloud terminal gets a
' zipped TASKDATA folder in the temp directory, which is handed on by raising SendToAgrirouter.
' AuftragToTask stores the booking and the contour flag in fields, then CreateNewTask and
' AuftragSchreiben read them in that order on the same instance. Every short element id comes from
' GetID, which also records the id and its Guid in LinkListe, and for major versions above 3 that
' list becomes the link list document.
Imports Datenmodel

Namespace ISOXML

    Public Class TaskWriter

        ''' <summary>
        ''' Booking being exported. AuftragToTask sets it, and CreateNewTask and
        ''' AddBetriebsmittelDetail read it, so it must be set before either runs.
        ''' </summary>
        Dim SBuchung As Datenmodel.Buchen.Sammelbuchung

        ''' <summary>
        ''' Raised only by the Cloud branch, with the terminal Id as text and the full path of the
        ''' zip file. The handler does whatever sending is needed.
        ''' </summary>
        Public Event SendToAgrirouter(Endpoint As String, FilePath As String)

        Property TaskDataReceiver As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ''' <summary>
        ''' Folder chosen through GetPath in the USB branch. An empty value means no files are
        ''' written.
        ''' </summary>
        Dim ZielVerzeichnis As String
        ''' <summary>
        ''' When True, the task holds only farms and field geometry. Worker, customer, AFE, product
        ''' detail, TSK elements and the link list are all left out.
        ''' </summary>
        Dim NurKonturen As Boolean

        ''' <summary>
        ''' Overridable, so a derived class can supply the target folder without showing the dialog.
        ''' </summary>
        Protected Overridable Function GetPath() As String

            Dim FBrowse As Windows.Forms.FolderBrowserDialog = New Windows.Forms.FolderBrowserDialog

            ' Any dialog result other than None returns SelectedPath. AuftragSchreiben then treats
            ' an empty path as nothing to export.
            If FBrowse.ShowDialog <> Windows.Forms.DialogResult.None Then

                Return FBrowse.SelectedPath
            Else
                Return ""

            End If

        End Function

        ''' <summary>
        ''' TaskData document rebuilt by each CreateNewTask call and saved by AuftragSchreiben.
        ''' </summary>
        Dim XmlDoc As Xml.XmlDocument
        ''' <summary>
        ''' Stays Nothing until WriteLinkList runs. Both exporters save LINKLIST.XML only when it is
        ''' set.
        ''' </summary>
        Dim XmlDocLL As Xml.XmlDocument
        ''' <summary>
        ''' Maps each short id, such as "PDT1" or "TSK1", to the Guid text it stands for. It is
        ''' replaced by every CreateNewTask call.
        ''' </summary>
        Dim LinkListe As Dictionary(Of String, String)

        ''' <summary>
        ''' A MoPad receiver skips the XML entirely and returns the direct transfer's result. Any
        ''' other receiver, including Nothing, first gets the document built and then written by
        ''' AuftragSchreiben. With Nothing, AuftragSchreiben asks the user for a terminal.
        ''' </summary>
        Public Function AuftragToTask(ByVal SammelBuchung As Buchen.Sammelbuchung, Empfaenger As GrundDaten.Terminals.Terminal, Version As String, Optional NurKontur As Boolean = False) As Boolean

            SBuchung = SammelBuchung
            NurKonturen = NurKontur


            If Empfaenger IsNot Nothing AndAlso Empfaenger.GeraeteTyp = GrundDaten.GeraeteTypen.MoPad Then

                Return SchreibeLivingLogicAuftrag(Empfaenger)

            Else

                CreateNewTask(Version)

                Return AuftragSchreiben(Empfaenger)

            End If


        End Function

        ''' <summary>
        ''' No return type is declared, so the result of MoPadDirekt comes back as Object.
        ''' AuftragToTask then converts it to its Boolean result.
        ''' </summary>
        Private Function SchreibeLivingLogicAuftrag(Empfaenger As GrundDaten.Terminals.Terminal)

            Dim MoPad_F As LiviningLogic.MoPadFuehrung = New LiviningLogic.MoPadFuehrung

            Return MoPad_F.MoPadDirekt(SBuchung, Empfaenger)

        End Function


        ''' <summary>
        ''' With no terminal, the user chooses one and the method calls itself once with that
        ''' choice; cancelling returns False. With a terminal, errors inside each branch are
        ''' reported through Print.FehlerWindow and do not change the result, which is then True.
        ''' </summary>
        Private Function AuftragSchreiben(Terminal As GrundDaten.Terminals.Terminal) As Boolean

            If Terminal Is Nothing Then

                Dim T = TerminalWaehlen()
                If T Is Nothing Then Return False

                Return AuftragSchreiben(T)

            Else

                If Terminal.GeraeteTyp = GrundDaten.GeraeteTypen.MoPad Then
                    SchreibeLivingLogicAuftrag(Terminal)
                ElseIf Terminal.GeraeteTyp = GrundDaten.GeraeteTypen.USB Then

                    Try

                        ZielVerzeichnis = GetPath()

                        If ZielVerzeichnis <> "" Then


                            ' Files go into a TASKDATA subfolder of the chosen folder.
                            Dim Vz As String = IO.Path.Combine(ZielVerzeichnis, "TASKDATA")

                            Try
                                ' The old TASKDATA folder is removed first so no files from an
                                ' earlier export remain. If the delete fails, the error is
                                ' ignored, and CreateDirectory simply reuses the existing folder.
                                If IO.Directory.Exists(Vz) Then IO.Directory.Delete(Vz, True)
                            Catch ex As Exception

                            End Try

                            IO.Directory.CreateDirectory(Vz)

                            Dim Fileneme = IO.Path.Combine({Vz + "\TASKDATA.XML"})
                            XmlDoc.Save(Fileneme)


                            If XmlDocLL IsNot Nothing Then

                                Dim FilenemeLL = IO.Path.Combine({Vz + "\LINKLIST.XML"})
                                XmlDocLL.Save(FilenemeLL)

                            End If


                            MsgBox("Auftragsdaten exportiert nach:" & vbNewLine & vbNewLine & ZielVerzeichnis)

                        End If

                    Catch ex As Exception

                        Print.FehlerWindow(ex, "ImExport -> TaskWriter -> AuftragSchreiben", 91, False, Nothing)

                    End Try

                ElseIf Terminal.GeraeteTyp = GrundDaten.GeraeteTypen.Cloud Then

                    Try

                        ' One working folder per terminal Id under the user's temp path, cleared
                        ' the same way as in the USB branch.
                        Dim Vz As String = IO.Path.Combine(IO.Path.GetTempPath, Terminal.Id.ToString)

                        Try
                            If IO.Directory.Exists(Vz) Then IO.Directory.Delete(Vz, True)
                        Catch ex As Exception

                        End Try

                        IO.Directory.CreateDirectory(Vz)

                        ' Files/TASKDATA is built so the zip made from Files contains a TASKDATA
                        ' folder at its root.
                        IO.Directory.CreateDirectory(IO.Path.Combine(Vz, "Files", "TASKDATA"))

                        Dim Fileneme = IO.Path.Combine(Vz, "Files", "TASKDATA", "TASKDATA.XML")
                        XmlDoc.Save(Fileneme)

                        If XmlDocLL IsNot Nothing Then XmlDocLL.Save(IO.Path.Combine(Vz, "Files", "TASKDATA", "LINKLIST.XML"))


                        ' The "s" format gives a sortable yyyy-MM-ddTHH:mm:ss timestamp in UTC.
                        ' Its colons are replaced below because they are not allowed in Windows
                        ' file names.
                        Dim FName = Now.ToUniversalTime.ToString("s") & "_TASKDATA.ZIP"
                        FName = FName.Replace(":", "-")

                        ' The zip is written into Vz next to Files, not inside it, so it is not
                        ' part of the folder being compressed.
                        IO.Compression.ZipFile.CreateFromDirectory(IO.Path.Combine(Vz, "Files"), IO.Path.Combine(Vz, FName))


                        RaiseEvent SendToAgrirouter(Terminal.Id.ToString, IO.Path.Combine(Vz, FName))

                    Catch ex As Exception

                        Print.FehlerWindow(ex, "ImExport -> TaskWriter -> AuftragSchreiben", 61, False, Nothing)

                    End Try

                End If


                Return True

            End If

        End Function


        ''' <summary>
        ''' Lets the user pick the terminal; Nothing when cancelled.
        ''' </summary>
        Private Function TerminalWaehlen() As GrundDaten.Terminals.Terminal
            Dim TW As TerminalWahl = New TerminalWahl
            Return TW.GeräteWahl
        End Function

        ''' <summary>
        ''' Builds the separate link list document with a fixed 4.2 header and one LGP group. Each
        ''' dictionary entry becomes one LNK under that group, with the short id in A and the Guid
        ''' text in B.
        ''' </summary>
        Public Sub WriteLinkList(WertListe As Dictionary(Of String, String))


            XmlDocLL = New Xml.XmlDocument()

            Dim xmlDeclaration = XmlDocLL.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
            Dim xmlElement = XmlDocLL.CreateElement("ISO11783LinkList")


            xmlElement.SetAttribute("VersionMajor", "4")
            xmlElement.SetAttribute("VersionMinor", "2")
            xmlElement.SetAttribute("ManagementSoftwareVersion", "1.0")
            xmlElement.SetAttribute("ManagementSoftwareManufacturer", "FENNETO")
            xmlElement.SetAttribute("DataTransferOrigin", "1")

            ' DocumentElement is still Nothing here, so InsertBefore appends the declaration as
            ' the first child. The root element appended next then follows it.
            XmlDocLL.InsertBefore(xmlDeclaration, XmlDocLL.DocumentElement)

            XmlDocLL.AppendChild(xmlElement)

            Dim ListIn = XmlDocLL.CreateElement("LGP")
            ListIn.SetAttribute("A", "LGP1")
            ListIn.SetAttribute("B", "1")
            ListIn.SetAttribute("E", "UUIDs")
            XmlDocLL.DocumentElement.AppendChild(ListIn)


            For Each itm In WertListe

                Dim Link = XmlDocLL.CreateElement("LNK")
                Link.SetAttribute("A", itm.Key)
                Link.SetAttribute("B", itm.Value)
                ListIn.AppendChild(Link)


            Next


        End Sub

        ''' <summary>
        ''' Writes the value presentations, product groups and products straight into the document
        ''' root. It returns the per-task elements (PAN allocations and TZN time logs) for
        ''' CreateNewTask to copy into every TSK. Returns Nothing in contour-only mode.
        ''' </summary>
        Private Function AddBetriebsmittelDetail(XmlDoc As Xml.XmlDocument) As List(Of Xml.XmlElement)

            If NurKonturen Then Return Nothing


            Dim TZN As List(Of Xml.XmlElement) = New List(Of Xml.XmlElement)

            ' WirkbereichsWert values whose PGP has already been written, so each group appears
            ' once.
            Dim Wirkbereiche As List(Of String) = New List(Of String)
            ' Ids of the crop group and fertiliser PGPs written so far, so each is written once.
            Dim Produktgruppen As List(Of String) = New List(Of String)


            ' Four fixed value presentations, VPN1 to VPN4. VPN1 and VPN2 scale by 0.001 with 3
            ' decimals for l and kg; VPN3 and VPN4 scale by 1 with no decimals for ml and g.
            ' Amounts below are written as GrundMenge × 1000 to fit this scaling, so 2.5 becomes
            ' 2500.
            For I = 1 To 4

                Dim V As Xml.XmlElement = XmlDoc.CreateElement("VPN")
                V.SetAttribute("A", "VPN" & I)
                V.SetAttribute("B", "0")

                Select Case I

                    Case 1

                        V.SetAttribute("C", "0.001")
                        V.SetAttribute("D", "3")
                        V.SetAttribute("E", "l")

                    Case 2

                        V.SetAttribute("C", "0.001")
                        V.SetAttribute("D", "3")
                        V.SetAttribute("E", "kg")

                    Case 3

                        V.SetAttribute("C", "1")
                        V.SetAttribute("D", "0")
                        V.SetAttribute("E", "ml")

                    Case 4

                        V.SetAttribute("C", "1")
                        V.SetAttribute("D", "0")
                        V.SetAttribute("E", "g")

                End Select

                XmlDoc.DocumentElement.AppendChild(V)

            Next


            ' PRT exists only for Pflanzenschutz. The PsMittel and PSRahmenDetail branches and, there,
            ' the MineralDuenger branch append to it without a null check, and it is added to the
            ' document only after the loop.
            Dim PRT As Xml.XmlElement = Nothing
            If SBuchung.Bereich = Buchen.BuchungsBereich.Pflanzenschutz Then PRT = XmlDoc.CreateElement("PDT")

            ' Running totals for the tank mix. MengeBasis sums the PsMittel and foliar fertiliser
            ' amounts, and MengeVerbrauch holds the amount from the PSRahmenDetail.
            Dim MengeBasis As Double
            Dim MengeVerbrauch As Double

            For Each Detail As Buchen.BuchungsDetailElementMaster In SBuchung.Details

                ' Checks run on Detail.Mittel first. A PSRahmenDetail is only reached when its
                ' Mittel matched none of the earlier tests.
                If TypeOf Detail.Mittel Is Betriebsmittel.Sorten.Sorte OrElse TypeOf Detail.Mittel Is Betriebsmittel.Zwischenfrucht Then

                    Dim Sorte As Betriebsmittel.Sorten.Sorte = TryCast(Detail.Mittel, Betriebsmittel.Sorten.Sorte)

                    ' The crop group's PGP is written once per KulturGruppe. GetID returns the
                    ' same "PGPn" for the same group Id on every call.
                    If Not Produktgruppen.Contains(GetID("PGP", Sorte.KulturGruppe.Id.Value)) Then

                        Produktgruppen.Add(GetID("PGP", Sorte.KulturGruppe.Id.Value))

                        Dim PGP As Xml.XmlElement = XmlDoc.CreateElement("PGP")
                        PGP.SetAttribute("A", GetID("PGP", Sorte.KulturGruppe.Id.Value))
                        PGP.SetAttribute("B", Sorte.KulturGruppe.Name)
                        PGP.SetAttribute("C", "2")
                        XmlDoc.DocumentElement.AppendChild(PGP)

                    End If


                    Dim PDT As Xml.XmlElement = XmlDoc.CreateElement("PDT")
                    PDT.SetAttribute("A", GetID("PDT", Sorte.Id.Value))
                    PDT.SetAttribute("B", Sorte.Name)
                    PDT.SetAttribute("C", GetID("PGP", Sorte.KulturGruppe.Id.Value))
                    PDT.SetAttribute("D", "VPN2")
                    PDT.SetAttribute("E", ToHexBin(74))
                    XmlDoc.DocumentElement.AppendChild(PDT)


                    Dim PAN As Xml.XmlElement = XmlDoc.CreateElement("PAN")
                    PAN.SetAttribute("A", GetID("PDT", Sorte.Id.Value))
                    PAN.SetAttribute("B", ToHexBin(6))
                    ' CInt rounds to the nearest integer, so a GrundMenge of 1.2345 gives 1234.5,
                    ' which becomes 1234 under banker's rounding.
                    PAN.SetAttribute("C", CInt(Detail.GrundMenge * 1000))
                    PAN.SetAttribute("D", "1")
                    PAN.SetAttribute("F", "VPN2")

                    Dim ASP As Xml.XmlElement = XmlDoc.CreateElement("ASP")
                    ASP.SetAttribute("D", "1")
                    ' The ASP start time is now, and its stop time is one second later, both
                    ' formatted as sortable local time.
                    ASP.SetAttribute("A", Now.ToLocalTime.ToString("s"))
                    ASP.SetAttribute("B", DateAdd(DateInterval.Second, 1, Now).ToLocalTime.ToString("s"))
                    PAN.AppendChild(ASP)

                    TZN.Add(PAN)


                ElseIf TypeOf Detail.Mittel Is Betriebsmittel.PsMittel Then

                    Dim PsM As Betriebsmittel.PsMittel = Detail.Mittel
                    ' Products with the same WirkbereichsWert share one PGP, whose id is "PGP"
                    ' followed by that value rather than a GetID number.
                    If Not Wirkbereiche.Contains(PsM.WirkbereichsWert) Then

                        Wirkbereiche.Add(PsM.WirkbereichsWert)

                        Dim El_Wirkbereich As Xml.XmlElement = XmlDoc.CreateElement("PGP")
                        El_Wirkbereich.SetAttribute("A", "PGP" & PsM.WirkbereichsWert)

                        Dim Bereiche As String = ""
                        ' The group name joins all Wirkbereiche names with single spaces, and Trim
                        ' removes the trailing space.
                        For Each TMP In PsM.Wirkbereiche

                            Bereiche = Bereiche & TMP.Name & " "

                        Next
                        El_Wirkbereich.SetAttribute("B", Bereiche.Trim)

                        XmlDoc.DocumentElement.AppendChild(El_Wirkbereich)

                    End If

                    Dim PDT As Xml.XmlElement = XmlDoc.CreateElement("PDT")
                    PDT.SetAttribute("A", GetID("PDT", PsM.Id.Value))
                    PDT.SetAttribute("B", PsM.Name)
                    PDT.SetAttribute("C", "PGP" & PsM.WirkbereichsWert)

                    Dim PRN As Xml.XmlElement = XmlDoc.CreateElement("PRN")
                    PRN.SetAttribute("A", GetID("PDT", PsM.Id.Value))

                    MengeBasis += Detail.GrundMenge

                    ' DosierEH.Id 1 to 4 selects VPN1 to VPN4. Any other Id leaves PRN B and PDT D
                    ' and E unset.
                    Select Case PsM.DosierEH.Id

                        Case 1

                            PRN.SetAttribute("B", CInt(Detail.GrundMenge * 1000))
                            PDT.SetAttribute("E", ToHexBin(71))
                            PDT.SetAttribute("D", "VPN1")

                        Case 2

                            PRN.SetAttribute("B", CInt(Detail.GrundMenge * 1000))
                            PDT.SetAttribute("D", "VPN2")
                            PDT.SetAttribute("E", ToHexBin(74))

                        Case 3

                            PRN.SetAttribute("B", CInt(Detail.GrundMenge * 1000))
                            PDT.SetAttribute("E", ToHexBin(71))
                            PDT.SetAttribute("D", "VPN3")

                        Case 4

                            PRN.SetAttribute("B", CInt(Detail.GrundMenge * 1000))
                            PDT.SetAttribute("E", ToHexBin(74))
                            PDT.SetAttribute("D", "VPN4")

                    End Select


                    XmlDoc.DocumentElement.AppendChild(PDT)

                    PRT.AppendChild(PRN)

                ElseIf TypeOf Detail Is Buchen.PSRahmenDetail Then

                    ' Water is written as the fixed product PDT99, and the mixture as PRT with the
                    ' fixed id PDT100. Neither goes through GetID, so neither has a link entry.
                    Dim PDT_1 As Xml.XmlElement = XmlDoc.CreateElement("PDT")
                    PDT_1.SetAttribute("A", "PDT99")
                    PDT_1.SetAttribute("B", "Wasser")
                    PDT_1.SetAttribute("D", "VPN1")
                    XmlDoc.DocumentElement.AppendChild(PDT_1)

                    ' CInt drops the fraction here, before the subtraction at the end of the
                    ' method.
                    MengeVerbrauch = CInt(Detail.GrundMenge)

                    PRT.SetAttribute("A", "PDT100")
                    PRT.SetAttribute("B", "Tankmischung")
                    PRT.SetAttribute("D", "VPN1")
                    PRT.SetAttribute("E", ToHexBin(80))
                    PRT.SetAttribute("F", "2")


                    Dim TZN_L As Xml.XmlElement = XmlDoc.CreateElement("TZN")
                    TZN_L.SetAttribute("A", "1")

                    Dim PDV As Xml.XmlElement = XmlDoc.CreateElement("PDV")
                    PDV.SetAttribute("A", "0006")
                    PDV.SetAttribute("B", CInt(Detail.GrundMenge * 1000))
                    PDV.SetAttribute("C", "PDT100")
                    PDV.SetAttribute("E", "VPN1")

                    TZN_L.AppendChild(PDV)
                    TZN.Add(TZN_L)
                ElseIf TypeOf Detail.Mittel Is Betriebsmittel.MineralDuenger Then

                    Dim MineralDuenger As Betriebsmittel.MineralDuenger = TryCast(Detail.Mittel, Betriebsmittel.MineralDuenger)

                    ' "PGP98" is added to Produktgruppen directly, so the check ensures only one
                    ' such group element.
                    If Not Produktgruppen.Contains("PGP98") Then

                        Produktgruppen.Add("PGP98")

                        Dim PGP As Xml.XmlElement = XmlDoc.CreateElement("PGP")
                        ' Fixed id shared by all mineral fertilisers, written once; it gets no link entry.
                        PGP.SetAttribute("A", "PGP98")
                        If SBuchung.Bereich = Buchen.BuchungsBereich.Pflanzenschutz Then
                            PGP.SetAttribute("B", "Blattdünger")
                        Else
                            PGP.SetAttribute("B", "Düngemittel")
                        End If
                        XmlDoc.DocumentElement.AppendChild(PGP)

                    End If

                    Dim PDT As Xml.XmlElement = XmlDoc.CreateElement("PDT")
                    PDT.SetAttribute("A", GetID("PDT", MineralDuenger.Id.Value))
                    PDT.SetAttribute("B", MineralDuenger.Name)
                    PDT.SetAttribute("C", "PGP98")


                    PDT.SetAttribute("E", ToHexBin(74))

                    ' Liquid dosing units use VPN1 (l); all others use VPN2 (kg).
                    If MineralDuenger.DosierEH.istFluessig Then
                        PDT.SetAttribute("D", "VPN1")
                    Else
                        PDT.SetAttribute("D", "VPN2")
                    End If


                    XmlDoc.DocumentElement.AppendChild(PDT)


                    ' For Pflanzenschutz, the fertiliser becomes another component of the tank
                    ' mix. Otherwise it gets its own allocation and time log, like the crop group
                    ' products above.
                    If SBuchung.Bereich = Buchen.BuchungsBereich.Pflanzenschutz Then

                        MengeBasis += Detail.GrundMenge

                        Dim PRN As Xml.XmlElement = XmlDoc.CreateElement("PRN")
                        PRN.SetAttribute("B", CInt(Detail.GrundMenge * 1000))
                        PRN.SetAttribute("A", GetID("PDT", MineralDuenger.Id.Value))

                        PRT.AppendChild(PRN)

                    Else

                        Dim PAN As Xml.XmlElement = XmlDoc.CreateElement("PAN")
                        PAN.SetAttribute("A", GetID("PDT", MineralDuenger.Id.Value))
                        PAN.SetAttribute("B", ToHexBin(6))
                        PAN.SetAttribute("C", CInt(Detail.GrundMenge * 1000))
                        PAN.SetAttribute("D", "1")
                        PAN.SetAttribute("F", "VPN2")

                        Dim ASP As Xml.XmlElement = XmlDoc.CreateElement("ASP")
                        ASP.SetAttribute("D", "1")
                        ASP.SetAttribute("A", Now.ToLocalTime.ToString("s"))
                        ASP.SetAttribute("B", DateAdd(DateInterval.Second, 1, Now).ToLocalTime.ToString("s"))
                        PAN.AppendChild(ASP)

                        TZN.Add(PAN)


                        Dim TZN_L As Xml.XmlElement = XmlDoc.CreateElement("TZN")
                        TZN_L.SetAttribute("A", "1")

                        Dim PDV As Xml.XmlElement = XmlDoc.CreateElement("PDV")
                        PDV.SetAttribute("A", "0006")
                        PDV.SetAttribute("B", CInt(Detail.GrundMenge * 1000))
                        PDV.SetAttribute("C", GetID("PDT", MineralDuenger.Id.Value))
                        PDV.SetAttribute("E", "VPN2")

                        TZN_L.AppendChild(PDV)
                        TZN.Add(TZN_L)

                    End If

                ElseIf TypeOf Detail.Mittel Is Betriebsmittel.WirtschaftsDuenger Then

                End If


            Next


            ' The mixture is finished only after all details are seen, because its G value needs
            ' both totals. For example, MengeVerbrauch 200 and MengeBasis 1.5 + 0.8 give 197.7,
            ' which CInt turns into 198.
            If SBuchung.Bereich = Buchen.BuchungsBereich.Pflanzenschutz Then

                If PRT IsNot Nothing Then

                    PRT.SetAttribute("G", CInt(Math.Round(MengeVerbrauch - MengeBasis, 3)))
                    XmlDoc.DocumentElement.AppendChild(PRT)


                    Dim PAN As Xml.XmlElement = XmlDoc.CreateElement("PAN")
                    PAN.SetAttribute("A", "PDT100")
                    PAN.SetAttribute("B", ToHexBin(1))
                    PAN.SetAttribute("C", CInt(MengeVerbrauch * 1000))
                    PAN.SetAttribute("D", "1")
                    PAN.SetAttribute("F", "VPN1")

                    Dim ASP As Xml.XmlElement = XmlDoc.CreateElement("ASP")
                    ASP.SetAttribute("D", "1")
                    ' Unlike the other ASP elements, this start time is not converted with
                    ' ToLocalTime.
                    ASP.SetAttribute("A", Now.ToString("s"))
                    ASP.SetAttribute("B", DateAdd(DateInterval.Second, 1, Now).ToLocalTime.ToString("s"))
                    PAN.AppendChild(ASP)


                    Dim TZN_L As Xml.XmlElement = XmlDoc.CreateElement("TZN")
                    TZN_L.SetAttribute("A", "1")

                    Dim PDV As Xml.XmlElement = XmlDoc.CreateElement("PDV")
                    PDV.SetAttribute("A", "0006")
                    PDV.SetAttribute("B", CInt(MengeVerbrauch * 1000))
                    PDV.SetAttribute("C", "PDT100")
                    PDV.SetAttribute("E", "VPN2")

                    TZN_L.AppendChild(PDV)
                    TZN.Add(PAN)

                End If

            End If


            Return TZN

        End Function

        ''' <summary>
        ''' Version is expected as "major.minor", so "4.3" gives 4 and 3. A value without a dot
        ''' makes Version_Teile(1) fail. Elements are appended in a fixed order: root, AFE, worker,
        ''' farms and customers, products, fields with geometry, then tasks and the link list.
        ''' </summary>
        Private Sub CreateNewTask(Version As String)


            Dim Version_Teile = Version.Split(New Char() {"."})
            Dim Version_StartNr = CInt(Version_Teile(0))
            Dim Version_EndNr = CInt(Version_Teile(1))

            XmlDoc = New Xml.XmlDocument()

            LinkListe = New Dictionary(Of String, String)


            Dim xmlDeclaration = XmlDoc.CreateXmlDeclaration("1.0", "UTF-8", Nothing)
            Dim xmlElement = XmlDoc.CreateElement("ISO11783_TaskData")


            ' The Integer values are converted to text when passed to SetAttribute.
            xmlElement.SetAttribute("VersionMajor", Version_StartNr)
            xmlElement.SetAttribute("VersionMinor", Version_EndNr)
            xmlElement.SetAttribute("ManagementSoftwareVersion", "1.1")
            xmlElement.SetAttribute("ManagementSoftwareManufacturer", "FENNETO")
            xmlElement.SetAttribute("DataTransferOrigin", "1")

            XmlDoc.InsertBefore(xmlDeclaration, XmlDoc.DocumentElement)

            XmlDoc.AppendChild(xmlElement)


            ' From major version 4, the task refers to LINKLIST.XML through an AFE element,
            ' matching the WriteLinkList call at the end.
            If Version_StartNr > 3 AndAlso Not NurKonturen Then

                Dim XEl = XmlDoc.CreateElement("AFE")
                XEl.SetAttribute("A", "LINKLIST.XML")
                XEl.SetAttribute("B", "2")
                XEl.SetAttribute("C", "")
                XEl.SetAttribute("D", "1")

                XmlDoc.DocumentElement.AppendChild(XEl)

            End If

            If Not NurKonturen Then

                Dim XEl_W = XmlDoc.CreateElement("WKR")

                ' Any failure while reading the worker leaves the WKR out, since the element is
                ' appended only after all attributes are set.
                Try

                    Dim MA As GrundDaten.Mitarbeitende.Mitarbeiter = SBuchung.Mitarbeiter
                    XEl_W.SetAttribute("A", GetID("WKR", MA.Id.Value))
                    XEl_W.SetAttribute("B", MA.Kontakt.Name)
                    If Not String.IsNullOrWhiteSpace(MA.Kontakt.Vorname) Then XEl_W.SetAttribute("C", MA.Kontakt.Vorname)

                    ' L holds the worker Guid as 32 hex characters without dashes.
                    XEl_W.SetAttribute("L", MA.Id.ToString.Replace("-", ""))

                    XmlDoc.DocumentElement.AppendChild(XEl_W)

                Catch ex As Exception

                End Try

            End If

            ' Assignments are grouped by their field's Betrieb, so each farm is written once
            ' however many of its fields are booked. When SBuchung.Anzeigen is False, the Where
            ' clause excludes every assignment and no FRM or CTR is written.
            Dim ListeBetrieb = (From Z In SBuchung.Zuordnungen Where SBuchung.Anzeigen Group By Betrieb = Z.Schlag.Betrieb Into Group)


            For Each Betrieb In ListeBetrieb


                ' A failure on one farm is reported, and the loop goes on with the next one.
                Try

                    Dim Farm = XmlDoc.CreateElement("FRM")
                    Farm.SetAttribute("A", GetID("FRM", Betrieb.Betrieb.Id.Value))
                    Farm.SetAttribute("B", Betrieb.Betrieb.Name)
                    Farm.SetAttribute("F", Betrieb.Betrieb.Kontakt.Ort)
                    XmlDoc.DocumentElement.AppendChild(Farm)


                    If Not NurKonturen Then

                        Dim Kontor = XmlDoc.CreateElement("CTR")
                        Kontor.SetAttribute("A", GetID("CTR", Betrieb.Betrieb.Id.Value))
                        Kontor.SetAttribute("B", Betrieb.Betrieb.Name)
                        Kontor.SetAttribute("G", Betrieb.Betrieb.Kontakt.Ort)
                        XmlDoc.DocumentElement.AppendChild(Kontor)

                    End If

                Catch ex As Exception

                    Print.FehlerWindow(ex, "ImExport -> TaskWriter -> CreatNewTask", 92, False, Nothing)

                End Try

            Next

            ' Products are built here, before the fields. Their GetID calls land in LinkListe
            ' before the TSK entries are added.
            Dim TimeData = AddBetriebsmittelDetail(XmlDoc)


            For Each ZO In SBuchung.Zuordnungen

                Dim PFD = XmlDoc.CreateElement("PFD")
                PFD.SetAttribute("F", GetID("FRM", ZO.Schlag.Betrieb.Id.Value))
                If Not NurKonturen Then PFD.SetAttribute("E", GetID("CTR", ZO.Schlag.Betrieb.Id.Value))
                ' Flaeche is scaled by 10000 and rounded to Long, so 2.35 becomes 23500.
                PFD.SetAttribute("D", CLng(ZO.Schlag.Flaeche * 10000))
                PFD.SetAttribute("C", ZO.Schlag.Name)

                PFD.SetAttribute("B", ZO.Schlag.Id.ToString.Replace("-", ""))
                PFD.SetAttribute("A", GetID("PFD", ZO.Schlag.Id.Value))

                XmlDoc.DocumentElement.AppendChild(PFD)

                If ZO.Schlag.GeoDaten IsNot Nothing Then

                    Dim PLM As Xml.XmlElement = XmlDoc.CreateElement("PLN")
                    PLM.SetAttribute("A", "1")
                    PFD.AppendChild(PLM)


                    Dim LSM As Xml.XmlElement = XmlDoc.CreateElement("LSG")
                    LSM.SetAttribute("A", "1")
                    PLM.AppendChild(LSM)

                    ' GData is a space-separated list of "x,y" pairs. The first value goes to D
                    ' and the second to C, and empty entries from double spaces are skipped.
                    Dim PKT = ZO.Schlag.GeoDaten.GData.Split(New Char() {" "})


                    Dim PNT_Cntr As Integer = 0
                    For Each P In PKT

                        If P.Trim <> "" Then

                            Dim Werte = P.Split(New Char() {","})

                            Dim PNT As Xml.XmlElement = XmlDoc.CreateElement("PNT")
                            PNT.SetAttribute("D", Werte(0))
                            PNT.SetAttribute("C", Werte(1))
                            PNT.SetAttribute("A", "2")
                            LSM.AppendChild(PNT)

                        End If

                    Next


                    ' For version 3.3 the boundary ring is closed by repeating the first point
                    ' when the first and last entries differ.
                    If Version = "3.3" AndAlso PKT(0).Trim <> PKT(PKT.Length - 1).Trim Then

                        Dim Werte = PKT(0).Split(New Char() {","})

                        Dim PNT As Xml.XmlElement = XmlDoc.CreateElement("PNT")
                        PNT.SetAttribute("D", Werte(0))
                        PNT.SetAttribute("C", Werte(1))
                        PNT.SetAttribute("A", "2")
                        LSM.AppendChild(PNT)

                    End If


                    ' Per-field counters for the LSG, PNT and PLN ids written in version 4 and
                    ' later. They restart at 1 for every field.
                    Dim TMP_Pnt_Cntr As Integer = 0
                    Dim TMP_Lin_Cntr As Integer = 0

                    Dim TMP_PLin_Cntr As Integer = 0

                    For Each GeoI In ZO.Schlag.GeoDaten.GeoChilds.Values

                        If GeoI.geloescht Then Continue For


                        Select Case GeoI.LinienTyp

                            Case GrundDaten.GeoDaten.GeoDetailTyp.SamplingRoute, GrundDaten.GeoDaten.GeoDetailTyp.FlagLine, GrundDaten.GeoDaten.GeoDetailTyp.Fence, GrundDaten.GeoDaten.GeoDetailTyp.ObstacleLine

                                Dim LSG As Xml.XmlElement = XmlDoc.CreateElement("LSG")
                                Dim Fx As GrundDaten.GeoDaten.GeoDetailTyp = GeoI.LinienTyp

                                ' For 3.x versions, any line type above 8 is written as 8.
                                If Version.StartsWith("3") AndAlso Fx > 8 Then Fx = 8

                                LSG.SetAttribute("A", CInt(Fx))

                                If Not String.IsNullOrWhiteSpace(GeoI.Name) Then LSG.SetAttribute("B", GeoI.Name)

                                If Not Version.StartsWith("3") Then
                                    TMP_Lin_Cntr += 1
                                    LSG.SetAttribute("F", "LSG" & TMP_Lin_Cntr.ToString)
                                End If

                                For Each P In GeoI.PolyLine

                                    Dim PNT As Xml.XmlElement = XmlDoc.CreateElement("PNT")
                                    PNT.SetAttribute("D", P.X)
                                    PNT.SetAttribute("C", P.Y)
                                    PNT.SetAttribute("A", "2")
                                    LSG.AppendChild(PNT)

                                Next

                                PFD.AppendChild(LSG)


                            Case GrundDaten.GeoDaten.GeoDetailTyp.PointOther, GrundDaten.GeoDaten.GeoDetailTyp.PointObstacle, GrundDaten.GeoDaten.GeoDetailTyp.PointFlag

                                Dim PNT As Xml.XmlElement = XmlDoc.CreateElement("PNT")

                                ' The point kind written is the enum value minus 100. For 3.x,
                                ' values above 2 are written as 2.
                                Dim Ax As Integer = CInt(GeoI.LinienTyp) - 100

                                If Version.StartsWith("3") AndAlso Ax > 2 Then
                                    Ax = 2
                                Else
                                    TMP_Pnt_Cntr += 1
                                    PNT.SetAttribute("G", "PNT" & TMP_Pnt_Cntr.ToString)
                                End If

                                PNT.SetAttribute("A", Ax)
                                PNT.SetAttribute("C", GeoI.Punkt.Y)
                                PNT.SetAttribute("D", GeoI.Punkt.X)
                                If Not String.IsNullOrWhiteSpace(GeoI.Name) Then PNT.SetAttribute("B", GeoI.Name)
                                PFD.AppendChild(PNT)


                            Case GrundDaten.GeoDaten.GeoDetailTyp.ObstacleArea, GrundDaten.GeoDaten.GeoDetailTyp.FlagArea

                                TMP_PLin_Cntr += 1

                                Dim PLINE As Xml.XmlElement = XmlDoc.CreateElement("PLN")

                                ' The polygon kind written is the enum value minus 200.
                                Dim A = CInt(GeoI.LinienTyp) - 200
                                PLINE.SetAttribute("A", A)

                                If Not String.IsNullOrWhiteSpace(GeoI.Name) Then PLINE.SetAttribute("B", GeoI.Name)
                                If Not Version.StartsWith("3") Then PLINE.SetAttribute("E", "PLN" & TMP_PLin_Cntr)
                                PFD.AppendChild(PLINE)


                                Dim LSM_L As Xml.XmlElement = XmlDoc.CreateElement("LSG")
                                LSM_L.SetAttribute("A", "1")
                                PLINE.AppendChild(LSM_L)

                                For Each P In GeoI.PolyLine

                                    Dim PNT As Xml.XmlElement = XmlDoc.CreateElement("PNT")
                                    PNT.SetAttribute("D", P.X)
                                    PNT.SetAttribute("C", P.Y)
                                    PNT.SetAttribute("A", "2")
                                    LSM_L.AppendChild(PNT)

                                Next

                                ' Version 3.3 also closes each area polygon by repeating its first
                                ' point, when the first and last X differ.
                                If Version = "3.3" AndAlso Not GeoI.Polygon(0).X = GeoI.Polygon(GeoI.Polygon.Count - 1).X Then

                                    Dim PNT As Xml.XmlElement = XmlDoc.CreateElement("PNT")
                                    PNT.SetAttribute("D", GeoI.Polygon(0).X)
                                    PNT.SetAttribute("C", GeoI.Polygon(0).Y)
                                    PNT.SetAttribute("A", "2")
                                    LSM_L.AppendChild(PNT)

                                End If


                        End Select

                    Next


                End If

            Next

            If Not NurKonturen Then

                Dim TSKInd As Integer

                ' Each assignment gets its own TSK, numbered from 1. Farm, customer and field
                ' references reuse the ids GetID already assigned.
                For Each Z In SBuchung.Zuordnungen

                    TSKInd += 1
                    Dim Schlag = Z.Schlag

                    Dim TSK = XmlDoc.CreateElement("TSK")
                    TSK.SetAttribute("G", "1")
                    TSK.SetAttribute("E", GetID("PFD", Schlag.Id.Value))
                    TSK.SetAttribute("D", GetID("FRM", Schlag.Betrieb.Id.Value))
                    TSK.SetAttribute("C", GetID("CTR", Schlag.Betrieb.Id.Value))
                    TSK.SetAttribute("B", Schlag.Name)
                    TSK.SetAttribute("A", "TSK" & TSKInd)


                    Dim DTL As Xml.XmlElement = XmlDoc.CreateElement("DLT")
                    DTL.SetAttribute("A", "DFFF")
                    DTL.SetAttribute("B", "31")
                    TSK.AppendChild(DTL)

                    If TimeData IsNot Nothing Then
                        For Each TL In TimeData
                            ' Each task gets copies of the product elements. An XmlNode can have
                            ' only one parent, so appending the same element to several TSKs would
                            ' move it into the last one.
                            TSK.AppendChild(TL.Clone)
                        Next
                    End If

                    ' Each task id maps to its assignment's Id. TSK ids do not go through GetID,
                    ' so they are added here.
                    LinkListe.Add("TSK" & TSKInd, Z.Id.ToString)

                    XmlDoc.DocumentElement.AppendChild(TSK)

                Next

                ' The link list holds every GetID entry made during this build, plus the TSK
                ' entries above.
                If Version_StartNr > 3 Then WriteLinkList(LinkListe)

            End If

        End Sub


        ''' <summary>
        ''' Section prefixes mapped to their Guid numbering. The map lives as long as the
        ''' TaskWriter, so numbers keep counting across AuftragToTask calls on the same instance.
        ''' </summary>
        Dim BereichMAP As Dictionary(Of String, KeyID) = New Dictionary(Of String, KeyID)

        ''' <summary>
        ''' Gives each Guid a short id within its section. The first Guid seen under "PDT" becomes
        ''' "PDT1" and the next "PDT2", and asking again for the first still returns "PDT1". Each
        ''' id is entered in LinkListe, so LinkListe must already exist (CreateNewTask creates it)
        ''' or this throws.
        ''' </summary>
        Public Function GetID(Section As String, Id As Guid) As String


            Dim Bereich As KeyID

            If Not BereichMAP.ContainsKey(Section) Then

                Bereich = New KeyID(Section, Id)
                BereichMAP.Add(Section, Bereich)

            Else
                Bereich = BereichMAP.Item(Section)

            End If

            If Not Bereich.WertMAP.ContainsKey(Id) Then

                ' New numbers are the section's count plus one. Entries are never removed, so a
                ' number is never given to a second Guid.
                Dim ID_TMP = New IDvalue(Id, Bereich.WertMAP.Count + 1)
                Bereich.WertMAP.Add(ID_TMP.Id, ID_TMP)

            End If

            ' The indexer overwrites instead of adding, so asking again for a known Guid does not
            ' throw.
            LinkListe(Section & BereichMAP.Item(Section).WertMAP.Item(Id).Wert) = Id.ToString

            Return Section & BereichMAP.Item(Section).WertMAP.Item(Id).Wert

        End Function

        ''' <summary>
        ''' Formats the value as upper-case hex padded to four digits, e.g. 6 → "0006" and 300 →
        ''' "012C". Values above FFFF keep only their last four hex digits.
        ''' </summary>
        Private Function ToHexBin(value As Integer) As String

            Dim Tmp As String = "000" + value.ToString("X")

            Return Right(Tmp, 4)


        End Function

        ''' <summary>
        ''' Per-section record whose WertMAP holds the number assigned to each Guid in that section.
        ''' </summary>
        Private Class KeyID

            Public Key As String
            Public Id As Guid
            Public WertMAP As Dictionary(Of Guid, IDvalue) = New Dictionary(Of Guid, IDvalue)


            Public Sub New(Key As String, Id As Guid)

                Me.Id = Id
                Me.Key = Key

            End Sub

        End Class


        ''' <summary>
        ''' Pairs a Guid with its number within one section; GetID appends Wert to the section
        ''' prefix.
        ''' </summary>
        Private Class IDvalue

            Public Property Id As Guid

            Public Property Wert As Integer

            Public Sub New(Id As Guid, value As Integer)

                Me.Id = Id
                Me.Wert = value

            End Sub


        End Class


    End Class

End Namespace
