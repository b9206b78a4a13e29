' Holds the entries read from an ISOXML task file (fields with their booking values, devices and
' farms) and matches each one to the application's stored master data. DVCinfo and FRMinfo derive
' from InfoMaster. On each of them, OnErkennen looks up a stored record and Erkannt reports
' whether one was found. For a device, OnErkennen finds the stored ISOXML machine by ClientNAME
' and then decodes that hex string into a WorkingsetMasterName. That decoded name later feeds
' DeviceClassName, AktuelleTätigkeit, IstRelevant, Arbeitsbereich and OnNeueMaschine, while
' changes to a device's machine or ignore flag are reported to the owning TaskDataAnalyse through
' MaschinenPrüfen.
Imports System.Windows.Data
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten
Imports ImExport.ISOXML.Klassen

Namespace ISOXML.Lesen
    ''' <summary>
    ''' Links one stored field (Schlag) to the timing and booking values read for it from the task
    ''' data.
    ''' </summary>
    Public Class ISOxmlSchlag
        Property Schlag As Datenmodel.GrundDaten.Schlaege.Schlag

        Property DauerAktiv As Double
        Property DauerInaktiv As Double
        Property Endzeitpunkt As Date?
        Property BeginnZeitpunkt As Date
        ''' <summary>
        ''' Only the first entry feeds GetTeilFläche and WertEins, while GetBereich looks only at
        ''' how many entries there are.
        ''' </summary>
        Property BuchungsWerte As List(Of TSKinfo.BuchungsWert)

        Sub New(PSchlag As Datenmodel.GrundDaten.Schlaege.Schlag)
            Schlag = PSchlag
        End Sub

        ''' <summary>
        ''' Returns 0 when BuchungsWerte is Nothing or empty, so a missing value and a real zero
        ''' area look the same to callers.
        ''' </summary>
        Public Function GetTeilFläche() As Double
            If BuchungsWerte IsNot Nothing AndAlso BuchungsWerte.Count > 0 Then
                Return BuchungsWerte(0).TeilFlaeche
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Gives Nothing rather than 0 when there are no booking values, so a missing raw amount
        ''' stays distinguishable.
        ''' </summary>
        ReadOnly Property WertEins As Double?
            Get
                If BuchungsWerte IsNot Nothing AndAlso BuchungsWerte.Count > 0 Then
                    Return BuchungsWerte(0).MengeRAW
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' A single booking value gives its own Bereich, and two or more collapse to Bestellung,
        ''' e.g. three values give Bestellung. A Nothing or empty list gives Unbekannt.
        ''' </summary>
        Public Function GetBereich() As BuchungsBereich
            If BuchungsWerte IsNot Nothing AndAlso BuchungsWerte.Count > 0 Then
                If BuchungsWerte.Count = 1 Then
                    Return BuchungsWerte(0).Bereich
                End If
                Return BuchungsBereich.Bestellung
            End If
            Return BuchungsBereich.Unbekannt
        End Function
    End Class

    ''' <summary>
    ''' Describes one device from the task data; it is matched to a stored ISOXML machine through
    ''' ClientNAME and reports changes back to the TaskDataAnalyse passed to the constructor.
    ''' </summary>
    Public Class DVCinfo
        Inherits InfoMaster

        Private Parent As TaskDataAnalyse

        Property StrukturLabel As String
        Property SerialNumber As String

        ''' <summary>
        ''' OnErkennen hands this to NummerAsByte and the decoder reads eight bytes, so it has to be
        ''' 16 hex digits with the most significant byte first.
        ''' </summary>
        Property ClientNAME As String '= DVC + ISO-MasterName

        Dim _Maschine As Datenmodel.GrundDaten.Maschinen.Maschine

        ''' <summary>
        ''' The getter yields Nothing while no ISOmaschine is linked. The setter writes through to
        ''' ISOmaschine, so one has to be linked first, and it then asks the parent to recheck the
        ''' machines.
        ''' </summary>
        Property Maschine As Datenmodel.GrundDaten.Maschinen.Maschine
            Get

                Return ISOmaschine?.Maschine

            End Get
            Set(value As Datenmodel.GrundDaten.Maschinen.Maschine)
                ISOmaschine.Maschine = value

                OnPropertyChanged("Maschine")
                Parent.MaschinenPrüfen()
            End Set
        End Property

        ''' <summary>
        ''' A device with no linked ISOmaschine counts as ignored.
        ''' </summary>
        Property Ignorieren As Boolean
            Get
                If ISOmaschine Is Nothing Then Return True
                Return ISOmaschine?.Ignorieren
            End Get
            Set(value As Boolean)
                ISOmaschine.Ignorieren = value
                ' Setting True also clears Maschine through its setter, which raises its own
                ' change notice and calls MaschinenPrüfen, so the parent check runs twice in that
                ' case.
                If value = True Then
                    Maschine = Nothing
                End If
                Parent.MaschinenPrüfen()
                OnPropertyChanged("Ignorieren")

            End Set
        End Property
        Property ISOmaschine As Datenmodel.GrundDaten.MaschinenISOxml.MaschineISOxml

        ''' <summary>
        ''' Builds a view over the shared machine list on first read, showing only machines whose
        ''' Anzeigen is set, sorted ascending by Name. The view is kept for this DVCinfo until the
        ''' setter replaces it.
        ''' </summary>
        Property MaschineView As ListCollectionView
            Get
                ' Held as Object so the class loads where WPF is missing; made on first use.
                If _MaschineView Is Nothing Then
                    Dim View As New ListCollectionView(DModell.Grunddaten.Maschinen.MaschinenListe.DataCollection)
                    Dim FILTER As New MaschinenFilter
                    View.Filter = AddressOf FILTER.Filter
                    View.SortDescriptions.Add(New System.ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending))
                    _MaschineView = View
                End If
                Return _MaschineView
            End Get
            Set(value As ListCollectionView)
                _MaschineView = value
            End Set
        End Property
        Private _MaschineView As Object
        Property LocalizationLabel As String


        ''' <summary>
        ''' Element collections for this device start empty with the object; DETs and DVPs are
        ''' dictionaries so entries can be found by key.
        ''' </summary>
        Property DETs As New Dictionary(Of String, ISOXML.Element.DET)
        Property DPDs As New List(Of ISOXML.Element.DPD)
        Property DVPs As New Dictionary(Of Integer, ISOXML.Element.DVP)
        Property DPTs As New List(Of ISOXML.Element.DPT)

        Sub New(p As TaskDataAnalyse)
            Me.Parent = p
        End Sub

        ''' <summary>
        ''' Predicate for MaschineView; any item that is not a Maschine is hidden.
        ''' </summary>
        Private Class MaschinenFilter
            Public Function Filter(item As Object) As Boolean
                Dim mas = TryCast(item, Datenmodel.GrundDaten.Maschinen.Maschine)
                If mas Is Nothing Then
                    Return False
                End If
                Return mas.Anzeigen
            End Function
        End Class

        ''' <summary>
        ''' Builds a new ISOXML machine preset from the decoded device class and this entry's Name,
        ''' then hands it to the parent to create. It must run after OnErkennen, because
        ''' workingSetMasterName is only filled by ReadWorkingsetMastername.
        ''' </summary>
        Public Sub OnNeueMaschine()
            Dim neuisoxmlMaschine As New Datenmodel.SharedTypes.IsoXmlMaschine
            neuisoxmlMaschine.AbrechnungModus = DModell.Stammdaten.Abrechnungsmodus.GetElement(1)

            ' The category element follows the device class, and classes 5, 6 and 25 each get
            ' their own. Classes 0, 1 and anything above 26 also switch the billing mode to
            ' element 0, and every other class, e.g. 4 or 26, gets element 10.
            Select Case Me.workingSetMasterName.DeviceClass
                Case 5
                    neuisoxmlMaschine.Kategorie = DModell.Stammdaten.MaschinenTyp.GetElement(7)
                Case 6
                    neuisoxmlMaschine.Kategorie = DModell.Stammdaten.MaschinenTyp.GetElement(6)
                Case 25
                    neuisoxmlMaschine.Kategorie = DModell.Stammdaten.MaschinenTyp.GetElement(8)
                Case 0, 1, Is > 26
                    neuisoxmlMaschine.Kategorie = DModell.Stammdaten.MaschinenTyp.GetElement(1)
                    neuisoxmlMaschine.AbrechnungModus = DModell.Stammdaten.Abrechnungsmodus.GetElement(0)

                Case Else
                    neuisoxmlMaschine.Kategorie = DModell.Stammdaten.MaschinenTyp.GetElement(10)
            End Select
            neuisoxmlMaschine.Name = Me.Name
            Parent.OnMaschineAnlegen(neuisoxmlMaschine)
        End Sub
        ''' <summary>
        ''' Takes the first stored machine whose ClientName equals ClientNAME; if none matches,
        ''' ISOmaschine keeps its previous value. The name is decoded either way, so Arbeitsbereich
        ''' and IstRelevant are set even for unmatched devices.
        ''' </summary>
        Public Overrides Sub OnErkennen()

            For Each dbMaschine In DModell.Grunddaten.MaschinenISOxml.ISOxmlMachinenListe.Values
                If dbMaschine.ClientName = ClientNAME Then
                    Me.ISOmaschine = dbMaschine
                    Exit For
                End If
            Next
            ReadWorkingsetMastername(NummerAsByte(ClientNAME))
        End Sub

        ''' <summary>
        ''' True as soon as a stored machine is linked, whether by OnErkennen or by a caller.
        ''' </summary>
        Public Overrides Function Erkannt() As Boolean
            Return ISOmaschine IsNot Nothing

        End Function

        ''' <summary>
        ''' Looked up from the function instance field rather than the function field, e.g. a
        ''' function instance of 3 gives "Pflanzenschutz".
        ''' </summary>
        ReadOnly Property AktuelleTätigkeit As String
            Get
                Return AktuelleTätigkeitErmitteln(workingSetMasterName.FunktionInstance)
            End Get
        End Property

        ''' <summary>
        ''' ReadWorkingsetMastername sets this to True for device classes 2 to 26 except 17.
        ''' </summary>
        ReadOnly Property IstRelevant() As Boolean

            Get
                Return _IstRelevant
            End Get
        End Property
        Dim _IstRelevant As Boolean = False

        ''' <summary>
        ''' Decodes the 64-bit name from eight bytes by shifting and masking, with BitData(0) as the
        ''' least significant byte, then sets IstRelevant and Arbeitsbereich from the device class.
        ''' Example: BitData(7) = &amp;HA0 gives SelfConfigurable True, IndustryGroup 2 and device
        ''' class instance 0. BitData(6) = &amp;H0A gives DeviceClass 5, which counts as relevant
        ''' and maps to Mineraldüngung.
        ''' </summary>
        Public Function ReadWorkingsetMastername(BitData() As Byte) As WorkingsetMasterName
            workingSetMasterName = New WorkingsetMasterName

            workingSetMasterName.SelfConfigurable = ((BitData(7) And &HFF And &H80) = &H80)
            workingSetMasterName.IndustryGroup = ((BitData(7) And &HFF) >> 4) And &H7
            ' Bit 0 of byte 6 is dropped, so the class is the upper seven bits of that byte.
            workingSetMasterName.DeviceClass = ((BitData(6) And &HFF) >> 1)
            workingSetMasterName.DeviveClassInstance = BitData(7) And &HFF And &HF
            ' bit 11-26
            workingSetMasterName.ManufacturerCode = (BitData(3) And &HFF) << 3 Or (BitData(2) And &HFF) >> 5

            workingSetMasterName.Funktion = BitData(5) And &HFF
            ' bit 21-28
            workingSetMasterName.FunktionInstance = (BitData(4) And &HFF) >> 3
            workingSetMasterName.EcuInstance = BitData(4) And &HFF And &H7

            ' Takes the low five bits of byte 2 above bytes 1 and 0, 21 bits in all; the upper
            ' three bits of byte 2 went into ManufacturerCode instead.
            workingSetMasterName.SerialNo = ((BitData(2) And &HFF And &H1F) << 16) _
                                         Or (((BitData(1) And &HFF) << 8) Or (BitData(0) And &HFF))

            If (workingSetMasterName.DeviceClass > 1 AndAlso workingSetMasterName.DeviceClass < 27) AndAlso workingSetMasterName.DeviceClass <> 17 Then
                _IstRelevant = True
            End If

            ' Classes 7 and 8 both map to Ernte, and 10 and every unlisted class give Unbekannt.
            Select Case workingSetMasterName.DeviceClass

                Case 4
                    Arbeitsbereich = BuchungsBereich.Bestellung
                Case 5
                    Arbeitsbereich = BuchungsBereich.Mineraldüngung
                Case 6
                    Arbeitsbereich = BuchungsBereich.Pflanzenschutz

                Case 7, 8
                    Arbeitsbereich = BuchungsBereich.Ernte
                Case 25
                    Arbeitsbereich = BuchungsBereich.Wassergabe
                Case 10
                    Arbeitsbereich = BuchungsBereich.Unbekannt
                Case Else
                    Arbeitsbereich = BuchungsBereich.Unbekannt
            End Select

            Return workingSetMasterName
        End Function
        ''' <summary>
        ''' Read by DeviceClassName, DeviceClassNumber, AktuelleTätigkeit and OnNeueMaschine, and
        ''' Nothing until ReadWorkingsetMastername runs.
        ''' </summary>
        Private workingSetMasterName As WorkingsetMasterName

        ReadOnly Property DeviceClassName As String
            Get
                Return Me.DeviceTypKlarname(workingSetMasterName.DeviceClass)
            End Get
        End Property
        ReadOnly Property DeviceClassNumber As Integer
            Get
                Return workingSetMasterName.DeviceClass
            End Get
        End Property

        Property Arbeitsbereich As BuchungsBereich

        ''' <summary>
        ''' Values 1 to 18 have a name, and 0 or anything else gives "?".
        ''' </summary>
        Friend Function AktuelleTätigkeitErmitteln(val As Integer) As String
            Select Case val
                Case 1
                    Return "Düngung"
                Case 2
                    Return "Bestellung"
                Case 3
                    Return "Pflanzenschutz"
                Case 4
                    Return "Bodenbearbeitung"
                Case 5
                    Return "Ballen pressen"
                Case 6
                    Return "Mähen"
                Case 7
                    Return "Wickeln"
                Case 8
                    Return "Ernten"
                Case 9
                    Return "Futterernte"
                Case 10
                    Return "Transport"
                Case 11
                    Return "Schwaden"
                Case 12
                    Return "Gülle-/Mistausbringung"
                Case 13
                    Return "Selbstladender Wagen"
                Case 14
                    Return "Zetten"
                Case 15
                    Return "Messen"
                Case 16
                    Return "Bewässerung"
                Case 17
                    Return "Füttern/Mischen"
                Case 18
                    Return "Mulchen"
                Case 19 To 256
                    Return "?"

            End Select
            Return "?"
        End Function
        ''' <summary>
        ''' In the German table, classes 0, 16, 18, 24 and anything above 26 give "Sonstiges".
        ''' </summary>
        Private Function DeviceTypKlarname(ByVal DeviceClass As Integer) _
     As String

            Dim lang As String = "DE"

            If lang = "DE" Then
                Select Case DeviceClass
                    Case 1
                        Return "Traktor"
                    Case 2
                        Return "Grundbodenbearbeitung"
                    Case 3
                        Return "Sekundärbodenbearbeitung"
                    Case 4
                        Return "Pflanz-/Sämaschine"
                    Case 5
                        Return "Düngerstreuer"
                    Case 6
                        Return "Pflanzenschutzgerät"
                    Case 7
                        Return "Erntemaschine"
                    Case 8
                        Return "Roder"
                    Case 9
                        Return "Futtererntemaschine"
                    Case 10
                        Return "Bewässerung"
                    Case 11
                        Return "Transport"
                    Case 12
                        Return "Hofarbeiten"
                    Case 13
                        Return "Angetriebenes Nebenagregat"
                    Case 14
                        Return "Sonderkulturen"
                    Case 15
                        Return "Komunalarbeiten"
                    Case 17
                        Return "Sensorsystem"
                    Case 19
                        Return "Holzerntemaschine"
                    Case 20
                        Return "Rückemaschine"
                    Case 21
                        Return "Holzlader"
                    Case 22
                        Return "Holzverarbeitungsmaschinen"
                    Case 23
                        Return "Mulchgerät"
                    Case 25
                        Return "Gülletechnik"
                    Case 26
                        Return "Feeder / Mixer"
                    Case Else
                        Return "Sonstiges"
                End Select
            Else
                Dim result As String = "unknown"

                Select Case DeviceClass
                    Case 0
                        result = "Non-specific System"
                    Case 1
                        result = "Tractor"
                    Case 2
                        result = "Primary Soil Tillage"
                    Case 3
                        result = "Secundary Soil Tillage"
                    Case 4
                        result = "Planters / Seeders"
                    Case 5
                        result = "Fertilizer"
                    Case 6
                        result = "Sprayers"
                    Case 7
                        result = "Harvesters"
                    Case 8
                        result = "Root Harvesters"
                    Case 9
                        result = "Forage Harvesters"
                    Case 10
                        result = "Irrigation"
                    Case 11
                        result = "Transport / Trailers"
                    Case 12
                        result = "Farmyard Work"
                    Case 13
                        result = "Powered Auxiliary Units"
                    Case 14
                        result = "Special Crops"
                    Case 15
                        result = "Municipal Work"
                    Case 17
                        result = "Sensor System"
                    Case 18
                        result = "Reserved for Future Assignment"
                    Case 19
                        result = "Timber Harvester"
                    Case 20
                        result = "Forwarders"
                    Case 21
                        result = "Timber loaders"
                    Case 22
                        result = "Timber Processing Machines"
                    Case 23
                        result = "Mulchers"
                    Case 24
                        result = "Utility Vehicles"
                    Case 25
                        result = "Slurry Applicators"
                    Case 26
                        result = "Feeder / Mixer"
                End Select

                Return result
            End If

        End Function

        ''' <summary>
        ''' Turns a hex string into bytes in reverse pair order, so the last pair lands in
        ''' result(0). Example: "0102030405060708" has length 16, so len is 8; i = 7 reads "08" into
        ''' result(0), and i = 0 reads "01" into result(7).
        ''' </summary>
        Private Function NummerAsByte(ByVal value As String) As Byte()
            Dim len As Integer = value.Length / 2
            Dim result(len - 1) As Byte
            For i As Integer = (len - 1) To 0 Step -1
                result((len - 1) - i) = Convert.ToByte(value.Substring(i * 2, 2), 16)
            Next
            Return result
        End Function


    End Class

    ''' <summary>
    ''' Describes a farm from the task data, recognised by its Name against the stored farm list.
    ''' </summary>
    Public Class FRMinfo
        Inherits InfoMaster


        Public Sub New()
        End Sub

        Property Strasse As String
        Property Ort As String
        Property PLZ As String

        ' Stammdaten
        Property Betrieb As Datenmodel.GrundDaten.Betriebe.Betrieb

        ''' <summary>
        ''' The first stored farm with an equal Name wins; if none matches, Betrieb keeps whatever
        ''' it held before.
        ''' </summary>
        Public Overrides Sub OnErkennen()
            For Each dbBetrieb In DModell.Grunddaten.Betriebe.BetriebsListe.Values
                If dbBetrieb.Name = Me.Name Then
                    Me.Betrieb = dbBetrieb
                    Exit Sub
                End If
            Next

        End Sub

        Public Overrides Function Erkannt() As Boolean
            Return Betrieb IsNot Nothing
        End Function
    End Class

    ''' <summary>
    ''' Base for task data entries that can be matched to stored master data. A caller runs
    ''' OnErkennen first and then checks Erkannt for the result.
    ''' </summary>
    Public MustInherit Class InfoMaster
        Inherits ViewModelMaster

        Property Name As String

        Property Key As String

        Public MustOverride Sub OnErkennen()
        Public MustOverride Function Erkannt() As Boolean

    End Class

End Namespace
