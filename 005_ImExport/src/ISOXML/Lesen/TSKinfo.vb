' Reads one task's ISOXML data and turns it into times, device totals, product amounts, machine
' combinations, per-field booking values and map drawings. OnErkennen runs DatenAufbereiten, which
' totals the TIM times, adds per-device value maxima into DVCTotalMAP, registers devices from DANs
' and builds ProduktListe from PDVs. It then runs MaschinenAuswerten and BinSummenAuswerten, and
' runs SpurAuswerten plus ValuesErrechnen only when the binary totals produced no field. These
' steps share SchlagMAP, Buchungswerte, _HatNichtzugeorendte and Parent.DetailsAusBinData. The
' display properties redraw tracks and unassigned segments on Parent.MapViewer from Fahrspur and
' AktivAufUnbekannterFlaeche.
Imports System.Collections.ObjectModel
Imports System.Windows.Media
Imports ImExport.ISOXML.Element
Imports ImExport.ISOXML.Lesen.DetailValue
Imports ImExport.ISOXML.Lesen.TLGinfo
Imports Datenmodel
Imports Datenmodel.GrundDaten.MaschinenKombinationen
Imports Datenmodel.Stammdaten
Imports Datenmodel.Buchen
Imports Datenmodel.GrundDaten.Schlaege

Namespace ISOXML.Lesen

    Public Class TSKinfo : Inherits InfoMaster
        Public Event NeuMaschinenKombination()
        ''' <summary>
        ''' Parent must be set, because nearly every step reads lookups from it (Maschinen, PDTs,
        ''' PGPs, VPNs, DET2DVC, TaskListe) or draws on its MapViewer.
        ''' </summary>
        Sub New(p As TaskDataAnalyse)
            Parent = p
        End Sub

        Public Property Parent As TaskDataAnalyse

        Public Overrides Sub OnErkennen()
            DatenAufbereiten()
        End Sub
        ''' <summary>
        ''' IstErkannt is set partway through DatenAufbereiten, before the machine and field steps,
        ''' so it stays True even if one of those later steps throws.
        ''' </summary>
        Public Overrides Function Erkannt() As Boolean
            Return IstErkannt
        End Function
        Public Property CTR As String
        Public Property FRM As String
        Public Property PFD As String
        Public Property WKR As String

        Public Property Status As Integer
        Private _ShowGesamtspur As Boolean
        ''' <summary>
        ''' Setting this drops the selected unknown sequence and redraws at once: True draws the
        ''' whole track plus the fields, and False draws only the unassigned segments.
        ''' </summary>
        Public Property ShowGesamtspur As Boolean
            Get
                Return _ShowGesamtspur
            End Get
            Set(value As Boolean)
                _ShowGesamtspur = value
                _AktuelleUnbekannteSequenz = Nothing
                If _ShowGesamtspur Then
                    ShowSpur()
                Else
                    ShowNichtzugeordnete()
                End If

                OnPropertyChanged("ShowGesamtspur")
            End Set
        End Property
        Private Sub ShowSpur()
            ' Old routes are cleared only when the parent asks for it. ShowNichtzugeordnete sets
            ' that flag, so the next full view after an unassigned view starts from an empty map.
            If Parent.ClearGesamtSpur Then
                Parent.MapViewer.ClearRouten(True)
            End If

            Dim C As Integer = 0

            For Each SP In Fahrspur
                ' Navy marks Aus, yellow marks Aktiv, and red marks everything else. The fourth
                ' argument is True only for the first segment (C = 0), and the last argument is 1
                ' only for AktivNichtzugeordnet segments.
                Parent.MapViewer.DrawRouteDispatcher(SP.Fahrspur, 0, If(SP.Status = SpurStatus.Aus, Colors.Navy, If(SP.Status = SpurStatus.Aktiv, Colors.Yellow, Colors.Red)),
                                                     If(C = 0, True, False), If(SP.Status = SpurStatus.AktivNichtzugeordnet, 1, 0))
                C += 1
            Next

            Dim sl As New List(Of GrundDaten.Schlaege.Schlag)
            For Each SCHLAG In SchlagMAP.Values
                sl.Add(SCHLAG.Schlag)
            Next

            ' This sub runs only from the setter when ShowGesamtspur is True, so the last argument
            ' is False here.
            Parent.MapViewer.AddAlleSchläge(sl, False, Not ShowGesamtspur)
        End Sub
        Private Sub ShowNichtzugeordnete()
            Parent.ClearGesamtSpur = True
            Parent.MapViewer.ClearRouten(True)
            Dim C As Integer = 0
            ' Every segment of every unknown sequence is drawn with last argument 1, and only the
            ' very first segment overall gets True.
            For Each SQ In AktivAufUnbekannterFlaeche
                For Each SP In SQ.TeilFahrspur
                    Parent.MapViewer.DrawRouteDispatcher(SP.Fahrspur, 0, If(SP.Status = SpurStatus.Aus, Colors.Navy, If(SP.Status = SpurStatus.Aktiv, Colors.Yellow, Colors.Red)),
                                                     If(C = 0, True, False), 1)
                    C += 1
                Next
            Next
        End Sub
        ''' <summary>
        ''' Precondition: _AktuelleUnbekannteSequenz must be set. The property setter calls this
        ''' right after assigning it, and this redraws only that one sequence after clearing the
        ''' base layer and the routes.
        ''' </summary>
        Private Sub ShowNichtzugeortneteTeilspur()
            Parent.MapViewer.OnBasisClear()
            Parent.MapViewer.ClearRouten(True)
            Dim C As Integer = 0
            For Each SP In _AktuelleUnbekannteSequenz.TeilFahrspur
                Parent.MapViewer.DrawRouteDispatcher(SP.Fahrspur, 0, If(SP.Status = SpurStatus.Aus, Colors.Navy, If(SP.Status = SpurStatus.Aktiv, Colors.Yellow, Colors.Red)),
                                                     If(C = 0, True, False), 1)
                C += 1
            Next
        End Sub
        Private _AktuelleUnbekannteSequenz As DetailValue.UnbekdannteSequenz
        Public Property AktuelleUnbekannteSequenz As DetailValue.UnbekdannteSequenz
            Get
                Return _AktuelleUnbekannteSequenz
            End Get
            Set(value As DetailValue.UnbekdannteSequenz)
                _AktuelleUnbekannteSequenz = value
                ShowNichtzugeortneteTeilspur()
            End Set
        End Property
        Private _HatNichtzugeorendte As Boolean
        ''' <summary>
        ''' When the values do not come from binary data, the flag is set if any unknown segment has
        ''' more than 8 points, and more than one unknown sequence returns True directly. Otherwise
        ''' the flag set by BinSummenAuswerten is returned. Once set, the flag is never reset here.
        ''' </summary>
        Public ReadOnly Property HatNichtzugeordete As Boolean
            Get
                If Not Parent.DetailsAusBinData Then
                    For Each SQ In AktivAufUnbekannterFlaeche

                        For Each SP In SQ.TeilFahrspur
                            If SP.Fahrspur.Count > 8 Then _HatNichtzugeorendte = True
                        Next
                    Next
                    If AktivAufUnbekannterFlaeche.Count > 1 Then Return True
                End If
                Return _HatNichtzugeorendte
            End Get
        End Property
        Public Property TLGs As New Dictionary(Of String, TLGinfo)
        Public Property DLTs As New List(Of DLT)
        Public Property DANs As New List(Of DAN)
        Public Property TIMs As New List(Of TIM)
        Public Property PDVs As New List(Of PDV)
        ''' <summary>
        ''' Maps each field to its ISOxmlSchlag. It is filled either by BinSummenAuswerten (known
        ''' fields only) or by SpurAuswerten, and its keys also define AuftragFlaeche.
        ''' </summary>
        Public Property SchlagMAP As New Dictionary(Of GrundDaten.Schlaege.Schlag, ISOxmlSchlag)
        Public Property BinValues As New List(Of TLGinfo.BinValue)
        ''' <summary>
        ''' Sum of Schlag.Flaeche over all mapped fields. ValuesErrechnen divides its raw area by
        ''' 10000 before comparing with this sum, so a raw 25000 is compared as 2.5.
        ''' </summary>
        Public ReadOnly Property AuftragFlaeche As Double
            Get
                Return (From S In SchlagMAP.Keys Select S.Flaeche).Sum
            End Get
        End Property
        ''' <summary>
        ''' Returns TeilFlaeche once ValuesErrechnen has set it, otherwise the full order area.
        ''' Example: fields of 3 and 2 with no partial area give 5.
        ''' </summary>
        Private Function BezugFläche() As Double
            If TeilFlaeche > 0 Then Return TeilFlaeche
            Return (From S In SchlagMAP.Keys Select S.Flaeche).Sum
        End Function
        Public Property ArbeitsEnde As Date?
        Public Property ArbeitsBeginn As Date?
        ''' <summary>
        ''' Summed in DatenAufbereiten only from TIMs that have a stop time. For example, 5400
        ''' seconds gives a Dauer of 1.5.
        ''' </summary>
        Public Sekunden As Integer
        Public ReadOnly Property Dauer As Double
            Get
                Return Math.Round(Sekunden / 3600, 2)

            End Get
        End Property
        Private _MaschinenKombi As MaschinenKombi
        ''' <summary>
        ''' Both notifications are raised because HatMaschinenKombi is derived from the same backing
        ''' field.
        ''' </summary>
        Public Property MaschinenKombi As MaschinenKombi
            Get
                Return _MaschinenKombi
            End Get
            Set(value As MaschinenKombi)
                _MaschinenKombi = value

                OnPropertyChanged("MaschinenKombi")
                OnPropertyChanged("HatMaschinenKombi")
            End Set
        End Property
        Public ReadOnly Property HatMaschinenKombi As Boolean
            Get
                Return _MaschinenKombi IsNot Nothing

            End Get
        End Property
        ''' <summary>
        ''' Maps each device to its values, keyed by DDI string. Devices seen only in DANs get
        ''' Nothing as the value, and ValuesErrechnen skips those.
        ''' </summary>
        Public Property DVCTotalMAP As New Dictionary(Of DVCinfo, Dictionary(Of String, DetailValue))
        Public Property UnbekannteSchlaegeIgnorieren As Boolean

        ''' <summary>
        ''' For each device, the last value of each kind wins rather than being summed, and area is
        ''' divided by 10000. Priority order is: weight with count (two bookings, both Bestellung),
        ''' weight alone, count alone, then litres. Example: raw area 25000 gives 2.5; with
        ''' AuftragFlaeche 5 the ratio is 0.5 &lt; 0.8, so TeilFlaeche becomes 2.5; a weight of 500
        ''' then gives MengeFläche 200 and MengeRAW 200.
        ''' </summary>
        Public Sub ValuesErrechnen()
            For Each DVC In DVCTotalMAP
                Dim HatBuchung = False
                If DVC.Value IsNot Nothing Then
                    Dim Area As Double = 0
                    Dim Weight As Double = 0
                    Dim Litre As Double = 0
                    Dim Anzahl As Double = 0
                    For Each DV In DVC.Value
                        If DV.Value.DetailArt = DetailValue.DetailTyp.Fläche Then
                            Area = DV.Value.RAWvalue / 10000
                        ElseIf DV.Value.DetailArt = DetailValue.DetailTyp.Anzahl Then
                            Anzahl = DV.Value.RAWvalue
                        ElseIf DV.Value.DetailArt = DetailValue.DetailTyp.Gewicht Then
                            Weight = DV.Value.RAWvalue
                        ElseIf DV.Value.DetailArt = DetailValue.DetailTyp.Liter Then
                            Litre = DV.Value.RAWvalue
                        End If
                    Next
                    If Area > 0 Then
                        If AuftragFlaeche > 0 Then
                            Dim f = Area / AuftragFlaeche
                            ' TeilFlaeche stays on the instance, so it also becomes the reference
                            ' area for every device processed after this one.
                            If f < 0.8 Then TeilFlaeche = Area
                        End If
                        Dim BW As New BuchungsWert
                        If Weight > 0 AndAlso Anzahl > 0 Then
                            HatBuchung = True
                            BW.RohMenge = Weight
                            BW.RohFlaeche = Area
                            If BezugFläche() > 0 Then BW.MengeFläche = Weight / BezugFläche()
                            BW.MengeRAW = Weight / Area
                            BW.DosierEH = DModell.Stammdaten.DosierEH.getEinheit("kg")
                            BW.Bereich = BuchungsBereich.Bestellung
                            Dim BW2 As New BuchungsWert
                            BW2.RohMenge = Anzahl
                            BW2.RohFlaeche = Area
                            If BezugFläche() > 0 Then BW2.MengeFläche = Anzahl / BezugFläche()
                            BW2.MengeRAW = Anzahl / Area
                            BW2.DosierEH = DModell.Stammdaten.DosierEH.getEinheit("Korn")
                            BW2.Bereich = BuchungsBereich.Bestellung
                            ' Seed counts are rounded to whole units, and the count booking is
                            ' added before the weight booking.
                            BW2.MengeRAW = Math.Round(BW2.MengeRAW, 0)
                            BW2.MengeFläche = Math.Round(BW2.MengeFläche, 0)
                            Buchungswerte.Add(BW2)
                        ElseIf Weight > 0 Then
                            HatBuchung = True
                            BW.RohMenge = Weight
                            BW.RohFlaeche = Area
                            If BezugFläche() > 0 Then BW.MengeFläche = Weight / BezugFläche()
                            BW.MengeRAW = Weight / Area
                            BW.DosierEH = DModell.Stammdaten.DosierEH.getEinheit("kg")
                            BW.Bereich = DVC.Key.Arbeitsbereich
                        ElseIf Anzahl > 0 Then
                            HatBuchung = True
                            BW.RohMenge = Anzahl
                            BW.RohFlaeche = Area
                            If BezugFläche() > 0 Then BW.MengeFläche = Anzahl / BezugFläche()
                            BW.MengeRAW = Anzahl / Area
                            BW.DosierEH = DModell.Stammdaten.DosierEH.getEinheit("Korn")
                            BW.Bereich = DVC.Key.Arbeitsbereich
                        ElseIf Litre > 0 Then
                            HatBuchung = True
                            BW.RohMenge = Litre
                            BW.RohFlaeche = Area
                            If BezugFläche() > 0 Then BW.MengeFläche = Litre / BezugFläche()
                            BW.MengeRAW = Litre / Area
                            ' Litre rates above 3000 switch to m³ by dividing both rates by 1000.
                            ' For example, 4500 l becomes 4.5 m³.
                            If BW.MengeFläche > 3000 Then
                                BW.MengeFläche /= 1000
                                BW.MengeRAW /= 1000
                                BW.DosierEH = DModell.Stammdaten.DosierEH.getEinheit("m³")
                            Else
                                BW.DosierEH = DModell.Stammdaten.DosierEH.getEinheit("l")
                            End If

                            BW.Bereich = DVC.Key.Arbeitsbereich
                        End If
                        ' A device with area but no weight, count or litre value sets no
                        ' HatBuchung, so its empty BuchungsWert is discarded.
                        BW.MengeRAW = Math.Round(BW.MengeRAW, 2)
                        BW.MengeFläche = Math.Round(BW.MengeFläche, 2)
                        If HatBuchung Then Buchungswerte.Add(BW)
                    End If
                End If
            Next
        End Sub
        Public Property TeilFlaeche As Double
        Public Property Sammelbuchung As Sammelbuchung
        ''' <summary>
        ''' MengenMAP is read as field, then device, then key, then integer total. Only values above
        ''' 0 are kept, and each device with any quantity replaces the field's list in SchlagMengen,
        ''' so for a field the last such device wins. The Gewicht entry is inserted at index 0, so
        ''' when present it is the quantity the unassigned check below reads.
        ''' </summary>
        Private Sub BinSummenAuswerten()
            For Each SM In MengenMAP
                For Each DVC In SM.Value
                    Dim Oil = 0
                    Dim Liter = 0
                    Dim Anzahl = 0
                    Dim Ertrag = 0
                    Dim SamenFrucht = 0

                    For Each Wert In DVC.Value
                        If Wert.Value > 0 Then
                            Select Case Wert.Key
                                Case "0050"
                                    Liter = Wert.Value
                                Case "0051"
                                    Oil = Wert.Value
                                Case "0052"
                                    Anzahl = Wert.Value
                                Case "005A"
                                    Ertrag = Wert.Value
                                Case "0074"
                                    SamenFrucht = Wert.Value

                            End Select
                        End If
                    Next
                    ' The "0074" value is excluded from this test and is passed to
                    ' CreateBuchungsWert as its area argument.
                    If Oil + Liter + Anzahl + Ertrag > 0 Then
                        SchlagMengen(SM.Key) = New List(Of BuchungsWert)
                        If Oil > 0 Then SchlagMengen(SM.Key).Insert(0, CreateBuchungsWert(Oil, DetailValue.DetailTyp.Gewicht, SM.Key, SamenFrucht, DVC.Key))
                        If Liter > 0 Then SchlagMengen(SM.Key).Add(CreateBuchungsWert(Liter, DetailValue.DetailTyp.Liter, SM.Key, SamenFrucht, DVC.Key))
                        If Anzahl > 0 Then SchlagMengen(SM.Key).Add(CreateBuchungsWert(Anzahl, DetailValue.DetailTyp.Anzahl, SM.Key, SamenFrucht, DVC.Key))
                        If Ertrag > 0 Then SchlagMengen(SM.Key).Add(CreateBuchungsWert(Ertrag, DetailValue.DetailTyp.Ertrag, SM.Key, SamenFrucht, DVC.Key))
                        ' When a count is present, the weight or litre booking of the same device
                        ' is moved to Bestellung.
                        If Anzahl > 0 AndAlso Oil > 0 Then
                            For Each BW In SchlagMengen(SM.Key)
                                If BW.DetailTyp = DetailValue.DetailTyp.Gewicht Then BW.Bereich = BuchungsBereich.Bestellung
                            Next
                        End If
                        If Anzahl > 0 AndAlso Liter > 0 Then
                            For Each BW In SchlagMengen(SM.Key)
                                If BW.DetailTyp = DetailValue.DetailTyp.Liter Then BW.Bereich = BuchungsBereich.Bestellung
                            Next
                        End If
                    End If
                Next
            Next

            ' A field with Id Nothing collects the unknown amount. If it is the only field, more
            ' than 25 marks data as unassigned. Otherwise an unknown amount above 10 counts when
            ' it is over 2% of the known total or above 25. Example: unknown 15 against 500 gives
            ' 0.03, so the flag is set; against 1000 it gives 0.015, so it is not.
            If SchlagMengen.Count = 1 Then
                If SchlagMengen.Keys.First.Id Is Nothing Then
                    If SchlagMengen.First.Value(0).RohMenge > 25 Then _HatNichtzugeorendte = True
                End If

            Else
                Dim UnbekanteMenge As Double
                Dim GesamtMenge As Double
                For Each SM In SchlagMengen
                    If SM.Key.Id Is Nothing Then
                        UnbekanteMenge = SM.Value(0).RohMenge
                    Else
                        GesamtMenge += SM.Value(0).RohMenge
                    End If
                Next
                If UnbekanteMenge > 10 Then
                    If UnbekanteMenge / GesamtMenge > 0.02 OrElse UnbekanteMenge > 25 Then _HatNichtzugeorendte = True
                End If
            End If
            ' Only known fields with values enter SchlagMAP. Setting Parent.DetailsAusBinData
            ' makes DatenAufbereiten skip track evaluation and makes HatNichtzugeordete rely on
            ' the flag alone.
            For Each SM In SchlagMengen
                If Not SM.Key.Id Is Nothing Then
                    If SM.Value.Count > 0 Then
                        SchlagMAP(SM.Key) = New ISOxmlSchlag(SM.Key)
                        SchlagMAP(SM.Key).BuchungsWerte = SM.Value
                        Parent.DetailsAusBinData = True
                    End If
                End If
            Next

        End Sub
        ''' <summary>
        ''' Flaeche is a raw area, and 0 falls back to the field area × 10000. MengeRAW is the value
        ''' per raw/10000. For a known field, MengeFläche is the value per field area, divided again
        ''' by the worked share when that share is at most 0.85. Example: value 300 on raw 20000
        ''' over a field of 4 gives MengeRAW 150; 300/4 = 75, and 75/0.5 = 150.
        ''' </summary>
        Private Function CreateBuchungsWert(value As Integer, Typ As DetailValue.DetailTyp, Schlag As GrundDaten.Schlaege.Schlag, Flaeche As Integer, Device As DVCinfo) As BuchungsWert
            If Flaeche = 0 Then Flaeche = CInt(Math.Round(Schlag.Flaeche * 10000))
            Dim BW As New BuchungsWert
            BW.DetailTyp = Typ
            BW.RohMenge = value
            BW.RohFlaeche = Flaeche
            With BW
                .Bereich = Device.Arbeitsbereich
                If Flaeche > 0 Then .MengeRAW = value / (Flaeche / 10000)
                If Not Schlag.Id Is Nothing Then
                    .MengeFläche = value / Schlag.Flaeche
                    If Not Flaeche / 10000 / Schlag.Flaeche > 0.85 Then
                        .TeilFlaeche = Flaeche / 10000
                        Dim f = .TeilFlaeche / Schlag.Flaeche
                        .MengeFläche /= f
                    End If
                End If
                Select Case Typ
                    Case DetailTyp.Gewicht
                        .DosierEH = DModell.Stammdaten.DosierEH.getEinheit("kg")
                    Case DetailTyp.Liter
                        ' The m³ switch is tested on MengeFläche, which stays 0 for a field
                        ' without Id, so such litres always stay in l.
                        If .MengeFläche > 3000 Then
                            .DosierEH = DModell.Stammdaten.DosierEH.getEinheit("m³")
                            .MengeFläche /= 1000
                            .MengeRAW /= 1000
                        Else
                            .DosierEH = DModell.Stammdaten.DosierEH.getEinheit("l")
                        End If
                    Case DetailTyp.Anzahl
                        .DosierEH = DModell.Stammdaten.DosierEH.getEinheit("Korn")
                    Case DetailTyp.Ertrag
                        .DosierEH = DModell.Stammdaten.DosierEH.getEinheit("kg")
                End Select
            End With
            Return BW
        End Function
        ''' <summary>
        ''' Keeps the earliest start and latest stop over all TIMs. TIM1 ends up as the last TIM in
        ''' the list, and only its DLVs feed the device values.
        ''' </summary>
        Private Sub DatenAufbereiten()
            Try
                Dim TIM1 As TIM = Nothing
                For Each T In TIMs
                    TIM1 = T
                    If Not (ArbeitsBeginn IsNot Nothing AndAlso ArbeitsBeginn < T.StartAt) Then
                        ArbeitsBeginn = T.StartAt
                        ZeitenErkannt = True
                    End If
                    If T.StopAt IsNot Nothing Then
                        If Not (ArbeitsEnde IsNot Nothing AndAlso ArbeitsEnde > T.StopAt) Then
                            ArbeitsEnde = T.StopAt
                        End If
                        Sekunden += T.Duration
                    End If
                Next
                ' For each listed key, the DLVs are grouped by device (resolved through
                ' Parent.DET2DVC) and key, and the maximum per group is added through
                ' AddDetailValue.
                Dim DETs As New List(Of String)({"0074", "0050", "0051", "0106", "005A", "0094", "013C", "013D", "0052"})
                If TIM1 IsNot Nothing Then
                    For Each DET In DETs
                        Dim Werte = From D In TIM1.DLVs Where D.DDIid = DET Group By Device = Parent.DET2DVC(D.DETid), DDI = D.DDIid Into Max(D.Value)
                        For Each DV In Werte
                            AddDetailValue(DV)
                        Next
                    Next
                End If


                ' Known devices from DANs get an entry with value Nothing, so MaschinenAuswerten
                ' sees them even when they have no recorded values.
                For Each DA In DANs
                    If Parent.Maschinen.ContainsKey(DA.DVCid) Then
                        If Not DVCTotalMAP.ContainsKey(Parent.Maschinen(DA.DVCid)) Then DVCTotalMAP(Parent.Maschinen(DA.DVCid)) = Nothing
                    End If
                Next
                ' The product name is taken from PDTs, with the group name in parentheses when one
                ' is set. With a VPN, the amount is (value + Offset) × Scale rounded to Digits;
                ' for example 1500, 0, 0.001 and 2 give 1.5. A missing key gives "?".
                For Each PD In PDVs
                    Dim P As New ProduktMenge
                    P.Menge = PD.Value
                    If String.IsNullOrWhiteSpace(PD.PDTkey) = False Then
                        Dim Pr = Parent.PDTs(PD.PDTkey)
                        P.Name = Pr.Name
                        If String.IsNullOrWhiteSpace(Pr.PGPkey) = False Then
                            P.Name &= " (" & Parent.PGPs(Pr.PGPkey).Name & ")"
                        End If
                    Else
                        P.Name = "?"
                    End If
                    If String.IsNullOrWhiteSpace(PD.VPNkey) = False Then
                        Dim VPN = Parent.VPNs(PD.VPNkey)
                        P.Einheit = VPN.UnitName
                        P.Menge = Math.Round(((P.Menge + VPN.Offset) * VPN.Scale), VPN.Digits)
                    Else
                        P.Einheit = "?"
                    End If
                    ProduktListe.Add(P)
                Next

                IstErkannt = True
                ' The order matters: machine evaluation first, then binary totals, and track-based
                ' fields and values only when the binary totals filled no known field.
                MaschinenAuswerten()
                BinSummenAuswerten()
                If SchlagMAP.Count = 0 Then
                    SpurAuswerten()
                    ValuesErrechnen()
                End If
            Catch ex As Exception
                ' Any exception is shown to the user, and the remaining steps of this run are
                ' skipped.
                MsgBox(ex.ToString)
            End Try
        End Sub
        Private IstErkannt As Boolean
        ''' <summary>
        ''' Maps each field to its booking list. Index 0 is the quantity used for the unassigned
        ''' check in BinSummenAuswerten.
        ''' </summary>
        Friend SchlagMengen As New Dictionary(Of GrundDaten.Schlaege.Schlag, List(Of BuchungsWert))
        Public ZeitenErkannt As Boolean
        Public Property MaKombis As New List(Of MaschinenKombi)
        Public MaKombiAnzahl As Integer
        ''' <summary>
        ''' Narrows the combinations device by device: each usable device keeps only the
        ''' combinations that contain its machine (matched by reference), and KombiListe becomes
        ''' that result, so after the loop MaKombis holds the combinations shared by all usable
        ''' devices. With none, or with a single device, the solo ISO combination of the first
        ''' non-ignored device is used. With exactly one, that one is taken. With several, none is
        ''' chosen and MaKombiAnzahl reports the count.
        ''' </summary>
        Public Sub MaschinenAuswerten()
            Dim KombiListe As List(Of MaschinenKombi) = DModell.Grunddaten.MaschinenKombinationen.MaschinenKombiListe.Values.ToList
            For Each Dev In DVCTotalMAP.Keys
                If Dev.ISOmaschine?.Maschine Is Nothing Then Continue For
                If Dev.ISOmaschine.Ignorieren OrElse Dev.ISOmaschine.Maschine.Anzeigen = False Then Continue For
                MaKombis.Clear()
                If KombiListe IsNot Nothing Then
                    For Each MKombi In KombiListe
                        For Each MEinsatz In MKombi.MaschinenEinsatzListe
                            ' A combination that lists the same machine twice is added twice,
                            ' which raises MaKombis.Count.
                            If MEinsatz.Maschine Is Dev.Maschine Then MaKombis.Add(MKombi)

                        Next
                    Next
                End If
                KombiListe = MaKombis.ToList
            Next
            If MaKombis.Count = 0 OrElse DVCTotalMAP.Count = 1 Then
                For Each Dev In DVCTotalMAP.Keys.Where(Function(D) D.ISOmaschine IsNot Nothing AndAlso D.ISOmaschine.Ignorieren = False).ToList
                    ' Only the first non-ignored device is checked, because Exit For ends the loop
                    ' whether or not a combination was found.
                    Dim MISO = DModell.Grunddaten.MaschinenISOsolo.IsoSoloMaschinenListe.Values.Where(Function(MISO1) MISO1.ISOMaschine Is Dev.ISOmaschine).FirstOrDefault
                    _MaschinenKombi = MISO?.MaschinenKombiation
                    If _MaschinenKombi IsNot Nothing Then
                        OnPropertyChanged("MaschinenKombi")
                        OnPropertyChanged("HatMaschinenKombi")
                    End If
                    Exit For
                Next
            ElseIf MaKombis.Count = 1 Then
                _MaschinenKombi = MaKombis(0)
                OnPropertyChanged("MaschinenKombi")
                OnPropertyChanged("HatMaschinenKombi")
            Else
            End If
            MaKombiAnzahl = MaKombis.Count

        End Sub
        ''' <summary>
        ''' A set is ignored unless MaKombiWahlOffen is True. The choice is copied to Sammelbuchung,
        ''' which must not be Nothing, and to every task in Parent.TaskListe that shares the same
        ''' Sammelbuchung object.
        ''' </summary>
        Public Property AktuelleMaschinenKombi As MaschinenKombi
            Get
                Return _MaschinenKombi
            End Get
            Set(value As MaschinenKombi)
                If MaKombiWahlOffen = False Then Exit Property
                MaschinenKombi = value
                Sammelbuchung.MaschinenKombi = value
                For Each T In Parent.TaskListe
                    If T.Sammelbuchung Is Sammelbuchung Then
                        T.MaschinenKombi = value
                    End If
                Next
            End Set
        End Property
        Public Property MaKombiWahlOffen As Boolean
        Public Property MengenMAP As New Dictionary(Of GrundDaten.Schlaege.Schlag, Dictionary(Of DVCinfo, Dictionary(Of String, Integer)))

        ''' <summary>
        ''' Walks the status points in order. The last matched field is tried first; otherwise every
        ''' tracking field is searched, and the first hit creates its ISOxmlSchlag with the point
        ''' time as start. Points that have AusZeitpunkt push the field's end time forward to the
        ''' latest such point.
        ''' </summary>
        Private Sub SpurAuswerten()
            Dim AlterPunkt As TLGinfo.TeilSpur
            Dim letzterSchlag As GrundDaten.Schlaege.Schlag = Nothing
            AlterPunkt = Nothing
            Dim letztenSchlagUnb As DetailValue.UnbekdannteSequenz = Nothing
            Dim Schlag As ISOxmlSchlag = Nothing

            For Each EinPunkt In StatusEinPunkte
                Dim Found = False


                If letzterSchlag IsNot Nothing AndAlso letzterSchlag.GeoDaten.PointInArea(EinPunkt.Punkt, False) Then
                    Found = True
                    If EinPunkt.AusZeitpunkt IsNot Nothing Then
                        If Schlag.Endzeitpunkt Is Nothing OrElse Schlag.Endzeitpunkt < EinPunkt.Zeitpunkt Then Schlag.Endzeitpunkt = EinPunkt.Zeitpunkt
                    End If
                Else
                    For Each Schlag1 In DModell.Grunddaten.Schlaege.TrackingSchlaege
                        If Schlag1.GeoDaten.PointInArea(EinPunkt.Punkt, False) Then
                            letzterSchlag = Schlag1

                            If SchlagMAP.ContainsKey(Schlag1) = False Then
                                Schlag = New ISOxmlSchlag(Schlag1)
                                Schlag.BeginnZeitpunkt = EinPunkt.Zeitpunkt
                                SchlagMAP.Add(Schlag1, Schlag)
                            Else
                                Schlag = SchlagMAP(Schlag1)
                            End If
                            If EinPunkt.AusZeitpunkt IsNot Nothing Then
                                If Schlag.Endzeitpunkt Is Nothing OrElse (Schlag.Endzeitpunkt IsNot Nothing AndAlso Schlag.Endzeitpunkt < EinPunkt.Zeitpunkt) Then Schlag.Endzeitpunkt = EinPunkt.Zeitpunkt
                            End If

                            Found = True
                            Exit For
                        End If
                    Next
                End If
                If Not Found Then
                    ' An unmatched point is tied to the track segment with the same timestamp, and
                    ' that segment is marked AktivNichtzugeordnet.
                    Dim einzelpospur = Fahrspur.FirstOrDefault(Function(InSpur) InSpur.Zeitpunkt = EinPunkt.Zeitpunkt)
                    If einzelpospur IsNot Nothing Then
                        einzelpospur.Status = SpurStatus.AktivNichtzugeordnet
                        ' If the previous unmatched segment is two counters back, the segment in
                        ' between decides what happens. Under 30 seconds, both segments join the
                        ' current sequence; for example, counters 10 and 12 with 11 at 12:00:00
                        ' and 12 at 12:00:20. Otherwise the current sequence ends and a new one
                        ' starts. If AlterPunkt is Nothing, the comparison is not True, so a new
                        ' sequence starts.
                        If AlterPunkt?.Counter = einzelpospur.Counter - 2 Then
                            Dim Aktpospur As TLGinfo.TeilSpur = Fahrspur.FirstOrDefault(Function(InSpur) InSpur.Counter = einzelpospur.Counter - 1)
                            If Aktpospur IsNot Nothing Then


                                If DateDiff(DateInterval.Second, Aktpospur.Zeitpunkt, einzelpospur.Zeitpunkt) < 30 Then
                                    letztenSchlagUnb.TeilFahrspur.Add(Aktpospur.Clone)
                                    letztenSchlagUnb.TeilFahrspur.Add(einzelpospur.Clone)
                                Else
                                    If letztenSchlagUnb IsNot Nothing Then letztenSchlagUnb.Ende = Aktpospur.Zeitpunkt
                                    letztenSchlagUnb = New DetailValue.UnbekdannteSequenz With {.Beginn = EinPunkt.Zeitpunkt}
                                    AktivAufUnbekannterFlaeche.Add(letztenSchlagUnb)
                                    letztenSchlagUnb.TeilFahrspur.Add(einzelpospur.Clone)
                                End If
                            End If
                        Else
                            letztenSchlagUnb = New DetailValue.UnbekdannteSequenz With {.Beginn = EinPunkt.Zeitpunkt}
                            AktivAufUnbekannterFlaeche.Add(letztenSchlagUnb)
                            letztenSchlagUnb.TeilFahrspur.Add(einzelpospur.Clone)
                        End If
                    End If
                    ' Becomes Nothing when no segment matched the timestamp, so the next unmatched
                    ' point starts a new sequence.
                    AlterPunkt = einzelpospur
                Else
                    ' A matched point after unmatched ones closes the current sequence at the time
                    ' of the segment following the last unmatched one.
                    If letztenSchlagUnb IsNot Nothing AndAlso AlterPunkt IsNot Nothing Then
                        Dim nsp = Fahrspur.FirstOrDefault(Function(InSpur) InSpur.Counter = AlterPunkt.Counter + 1)
                        If nsp IsNot Nothing Then letztenSchlagUnb.Ende = nsp.Zeitpunkt
                    End If
                End If
            Next
            ' The last open sequence is closed the same way after the walk.
            If AlterPunkt IsNot Nothing AndAlso letztenSchlagUnb IsNot Nothing Then
                Dim nachpospur = Fahrspur.FirstOrDefault(Function(InSpur) InSpur.Counter = AlterPunkt.Counter + 1)
                If nachpospur IsNot Nothing Then letztenSchlagUnb.Ende = nachpospur.Zeitpunkt
            End If

        End Sub
        Friend Sub OnNeueMaschinenKombi()
            RaiseEvent NeuMaschinenKombination()
        End Sub
        Public Sub OnTSKpartDelete()
            Parent.OnDeleteTSK()
        End Sub
        ''' <summary>
        ''' Removes the field with this Id from the map and removes its first assignment from
        ''' Sammelbuchung. The map is then rebuilt into a new dictionary, so bound views receive a
        ''' new object. Booking values are recomputed only when they do not come from binary data.
        ''' Each booking value's Faktor is MengeFläche / Parent.DMenge; for example 150 / 300 gives
        ''' 0.5. The assignment keeps the last value's factor.
        ''' </summary>
        Public Sub OnSchlagDelete(Id As Guid)
            Dim DS As Datenmodel.GrundDaten.Schlaege.Schlag = Nothing

            For Each Schlag In SchlagMAP.Keys
                If Schlag.Id = Id Then
                    DS = Schlag
                    Exit For
                End If
            Next
            If DS Is Nothing Then Exit Sub

            SchlagMAP.Remove(DS)
            ' Exit For stops the loop right after the removal, so the collection is not iterated
            ' further once it has changed.
            For Each Z In Sammelbuchung.Zuordnungen
                If Z.Schlag Is DS Then
                    Sammelbuchung.Zuordnungen.Remove(Z)
                    Exit For
                End If
            Next
            Dim NewSchlagMap As New Dictionary(Of GrundDaten.Schlaege.Schlag, ISOxmlSchlag)
            For Each K In SchlagMAP
                NewSchlagMap.Add(K.Key, K.Value)
            Next
            SchlagMAP = NewSchlagMap
            OnPropertyChanged("SchlagMAP")
            OnPropertyChanged("Keys")
            OnPropertyChanged("AuftragFlaeche")
            Buchungswerte.Clear()
            If Not Parent.DetailsAusBinData Then ValuesErrechnen()
            For Each D In SchlagMAP.Keys
                For Each Z In Sammelbuchung.Zuordnungen
                    If Z.Schlag Is D Then
                        For Each W In Buchungswerte
                            W.Faktor = W.MengeFläche / Parent.DMenge
                            Z.Faktor = W.Faktor
                        Next
                    End If
                Next
            Next

        End Sub
        Public Property StatusEinPunkte As New List(Of TLGinfo.StatusWechselPunkt)
        Public Property Fahrspur As New List(Of TLGinfo.TeilSpur)
        Public Property AktivAufUnbekannterFlaeche As New List(Of DetailValue.UnbekdannteSequenz)

        ''' <summary>
        ''' D is read late-bound, so it needs Device, DDI and Max members, as the grouped query in
        ''' DatenAufbereiten provides. The per-device dictionary and the per-DDI DetailValue are
        ''' created on first use, and Max is added, so repeated calls accumulate.
        ''' </summary>
        Public Sub AddDetailValue(D As Object)
            Dim DM = If(DVCTotalMAP.ContainsKey(D.Device), DVCTotalMAP(D.Device), CreateNewDetailValue)
            DVCTotalMAP(D.Device) = DM
            Dim DV = If(DM.ContainsKey(D.DDI), DM(D.DDI), New DetailValue(D.DDI, D.Device))
            DM(D.DDI) = DV
            DV.RAWvalue += D.Max
        End Sub
        Public Function CreateNewDetailValue() As Dictionary(Of String, DetailValue)
            Return New Dictionary(Of String, DetailValue)
        End Function

        Public Property ProduktListe As New List(Of ProduktMenge)
        Public Class ProduktMenge
            Public Property Name As String
            Public Property Menge As Double
            Public Property Einheit As String
        End Class
        Public Property Buchungswerte As New ObservableCollection(Of BuchungsWert)

        ''' <summary>
        ''' Holds one booked quantity. RohMenge and RohFlaeche are the raw amount and area, MengeRAW
        ''' is the rate per worked area, and MengeFläche is the rate per reference or field area.
        ''' Only Faktor (default 1) raises a change notification.
        ''' </summary>
        Public Class BuchungsWert : Inherits ViewModelMaster
            Public Property DosierEH As Einheiten.Einheit
            Private _MengeRAW As Double
            Public Property MengeRAW As Double
                Get
                    Return _MengeRAW
                End Get
                Set(value As Double)
                    _MengeRAW = value
                End Set
            End Property
            Public Property MengeFläche As Double
            Private _Faktor As Double = 1
            Public Property Faktor As Double
                Get
                    Return _Faktor
                End Get
                Set(value As Double)
                    _Faktor = value
                    OnPropertyChanged("Faktor")
                End Set
            End Property
            Public Property RohMenge As Double
            Public Property RohFlaeche As Double
            Public Property Bereich As BuchungsBereich
            Public Property TeilFlaeche As Double

            Public Property DetailTyp As DetailValue.DetailTyp
        End Class

    End Class

End Namespace
