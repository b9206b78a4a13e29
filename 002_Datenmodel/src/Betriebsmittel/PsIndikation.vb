' Holds one plant-protection indication record and turns its raw database strings into display
' text. Name is pipe-separated, the timing and usage codes are space-separated, and Aufwand packs
' dose records with "$" between records and "§" between fields; these are parsed into lists or
' into the nested AufwandsInformationen and AufwandsMenge objects. Several values read the linked
' PSmittel (its approval end and use-up deadline), so PSmittel must be assigned before
' VorzeitigAbgelaufen or AufbrauchEnde is read. The parsed lists, the baby-leaf flag and the dose
' info are cached on first successful read and are not rebuilt if their source fields change
' afterwards.
Imports System.Text
Imports System.Xml.Serialization
Imports Datenmodel.Stammdaten.IndiHinweise
Imports Datenmodel.Stammdaten.PSKulturen

Namespace Betriebsmittel
    Public Class PsIndikation
        Inherits DatenElemetMaster

        ''' <summary>
        ''' Keeps the owning DatenMaster in the inherited parent field; the two collections are
        ''' created by their initialisers, and every other field stays at its default until the
        ''' loader sets it.
        ''' </summary>
        Sub New(P As DatenMaster)
            Me.parent = P
        End Sub

        Public Property Wartezeit As String '    wartzt char(20) NOT NULL, -- Wartezeit ausgeschrieben 
        Public Property Zulassungsart As Integer '    zulart tinyint(3) NOT NULL, -- Zulassungsart (0= auslaufende Zulassung 1= Zulassung)
        Public Property Name As String '    indikation varchar(255) NOT NULL DEFAULT '', -- Indikation
        Public Property EPPOcode As String '    eppocd varchar(20) NOT NULL DEFAULT '', -- EPPO Code
        Public ReadOnly Property Indikation As String
            Get
                ' A Nothing or blank Name yields an empty string rather than Nothing.
                If String.IsNullOrWhiteSpace(Name) Then Return ""
                Dim t = Name.Split("|")
                Dim c = t.Count
                Dim Res As New System.Text.StringBuilder
                Dim i As Integer = 0
                For Each S In t
                    i += 1
                    ' Comparing the running counter with the part count finds the last part, so a
                    ' line break follows every part except the last; "Äpfel | Birnen" becomes
                    ' "Äpfel", a line break, then "Birnen".
                    If c = i Then
                        Res.Append(S.Trim)
                    Else
                        Res.AppendLine(S.Trim)
                    End If
                Next
                Return Res.ToString
            End Get
        End Property
        Public ReadOnly Property Indikationen As List(Of String)
            Get
                ' The parts are returned exactly as split, without trimming, so "a | b" gives "a "
                ' and " b".
                Dim t = Name.Split("|")
                Return t.ToList
            End Get
        End Property
        Public Property Beize As Boolean '    beize tinyint(1) NOT NULL DEFAULT 0, -- Mittel wird geäzt
        Public Property AusPSMliste As Boolean '    aus_psm_lst tinyint(1) NOT NULL DEFAULT 1, -- Eintrag ist aus der Psm-Liste importiert
        Public Property Datenstand As Date? '    datenstand date NULL DEFAULT NULL, -- Stand bis zu dem dieser Eintrag aktuell ist und noch gültig
        Public Property UnterGlas As Boolean '    UnterGlas tinyint(1) NOT NULL DEFAULT 0,
        Public Property Jungpflanzen As Boolean '    Jungpflanzen tinyint(1) NOT NULL DEFAULT 0,
        Public Property Abgelaufen As Boolean ' Eintrag wird nicht mehr in der Datenbank angeboten
        Public ReadOnly Property VorzeitigAbgelaufen As Boolean
            Get
                ' True only when the record is flagged Abgelaufen and its own approval end falls
                ' before the approval end of the linked PSmittel, meaning the indication ended
                ' earlier than the product as a whole.
                If Abgelaufen AndAlso ZulassungsEnde.HasValue Then
                    Return ZulassungsEnde.Value < PSmittel.Zulassungsende
                End If
                Return False
            End Get
        End Property
        Public Property MaxAnwendung As Integer 'amx_hmp Integer DEFAULT -1, -- maximale %Anwendungkonzentation
        Public Property MaxKultur As Integer ' amx_hmg Integer DEFAULT -1, -- maximale Aufwindmenge pro Kultur
        Public Property Hoehenbezug As Boolean 'hoehbzg tinyint(1) NOT NULL DEFAULT 0, -- Höhenbezug war vorhanden und ist mit berechnet
        Public Property Laubwand As Boolean 'lv10000 tinyint(1) NOT NULL DEFAULT 0, --Berechnet nach Laubwand in m²
        Public Property Splittbar As Boolean '    splitbar tinyint(1) NOT NULL DEFAULT 0, -- delte Spritzung zu mehreren Terminen

        Public Property Zeitpunkt As String '    zptinf longtext, -- Zeitpunkt zu lesen
        Public Property ZeitpunktCODE As String '    zptinc longtext, -- Zeitpunkt code
        ''' <summary>
        ''' Cache for the split ZeitpunktCODE; Nothing means not yet parsed.
        ''' </summary>
        Private _ZeitpunktCODEs As List(Of String)
        Public ReadOnly Property ZeitpunktCODEs As List(Of String)
            Get
                If _ZeitpunktCODEs Is Nothing Then
                    _ZeitpunktCODEs = New List(Of String)
                    ' A blank code string leaves the cache as an empty list, so later reads
                    ' neither parse again nor return Nothing.
                    If Not String.IsNullOrWhiteSpace(ZeitpunktCODE) Then
                        ' Splitting on a single space means two adjacent spaces produce an empty
                        ' code entry.
                        Dim t = ZeitpunktCODE.Split(" ")
                        _ZeitpunktCODEs = t.ToList
                    End If
                End If
                Return _ZeitpunktCODEs
            End Get
        End Property
        Public ReadOnly Property ZeitpunktText As String
            Get
                Dim Res As New System.Text.StringBuilder
                Dim Check As Boolean
                Dim isBis As Boolean
                ' Each code is translated through Stammdaten.PSZeitpunkt and placed on its own
                ' line, except that a code starting with "OXX" is joined to the next code by " bis
                ' " instead of a line break. For "A OXX1 B C" the result is text(A), newline,
                ' "text(OXX1) bis text(B)", newline, text(C).
                For Each Z In ZeitpunktCODEs
                    If Check Then
                        Res.AppendLine()
                    End If
                    Res.Append(Datenmodel.Stammdaten.PSZeitpunkt(Z))
                    Check = True
                    ' isBis stops chaining: when the code directly after an "OXX" code also starts
                    ' with "OXX", it is treated as an ordinary code, so "OXX1 OXX2 B" gives
                    ' "text(OXX1) bis text(OXX2)" and B goes on a new line.
                    If Z.StartsWith("OXX") And isBis = False Then
                        Check = False
                        isBis = True
                        Res.Append(" bis ")
                    Else
                        isBis = False
                    End If
                Next
                Return Res.ToString
            End Get
        End Property
        Public ReadOnly Property AbstandText As String
            Get
                ' Only values above zero count as set. For example, AbstandVON 7, AbstandBIS 14
                ' and AbstandEH "D" give "Abstand: 7 bis 14 Tage", while VON 7 alone gives
                ' "Abstand: mindestens 7 Tage". With neither set the result is Nothing, not an
                ' empty string.
                If AbstandVON > 0 AndAlso AbstandBIS > 0 Then
                    Return $"Abstand: {AbstandVON} bis {AbstandBIS} {GetAbstandText()}"
                ElseIf AbstandVON > 0 Then
                    Return $"Abstand: mindestens {AbstandVON} {GetAbstandText()}"
                ElseIf AbstandBIS > 0 Then
                    Return $"Abstand: bis {AbstandBIS} {GetAbstandText()}"
                Else
                    Return Nothing
                End If
            End Get
        End Property
        ''' <summary>
        ''' Translates the one-letter unit code in AbstandEH. Any other code, including Nothing,
        ''' becomes "?".
        ''' </summary>
        Private Function GetAbstandText() As String
            '    abst_von int(11) DEFAULT NULL, -- Abstand von in Einheitencode
            '    abst_bis int(11) DEFAULT NULL, -- Abstand bis in Einheitencode
            '    abst_von_eh char(1) DEFAULT NULL, -- Einheitencode 
            Select Case AbstandEH
                Case "D"
                    Return "Tage"
                Case "W"
                    Return "Wochen"
                Case "O"
                    Return "Monate"
                Case "H"
                    Return "Stunden"
                Case Else
                    Return "?"
            End Select
        End Function
        Public Property NutzCODE As String
        ''' <summary>
        ''' Cache for the split NutzCODE, filled the same way as the timing codes: an empty list for
        ''' a blank source and Nothing only before the first read.
        ''' </summary>
        Private _NutzCODEs As List(Of String)
        Public ReadOnly Property NutzCODEs As List(Of String)
            Get
                If _NutzCODEs Is Nothing Then
                    _NutzCODEs = New List(Of String)
                    If Not String.IsNullOrWhiteSpace(NutzCODE) Then
                        Dim t = NutzCODE.Split(" ")
                        _NutzCODEs = t.ToList
                    End If
                End If
                Return _NutzCODEs
            End Get
        End Property
        Public ReadOnly Property NutzungText As String
            Get
                ' Splits NutzCODE again on each call instead of using the NutzCODEs cache, so the
                ' text always reflects the current NutzCODE. Each code is translated by
                ' Stammdaten.PSNutzCode and placed on its own line.
                If String.IsNullOrWhiteSpace(NutzCODE) Then Return Nothing
                Dim t = NutzCODE.Split(" ")
                Dim Res As New System.Text.StringBuilder
                Dim Check As Boolean
                For Each Z In t
                    If Check Then
                        Res.AppendLine()
                    End If
                    Res.Append(Datenmodel.Stammdaten.PSNutzCode(Z))
                    Check = True
                Next
                Return Res.ToString
            End Get
        End Property
        Public ReadOnly Property IsBabyLeaf As Boolean
            Get
                ' Evaluated once. The flag is true if "NPABS" appears among the usage codes or is
                ' the Id of the attached IndiHinweis. Assigning IndiHinweis or NutzCODE after the
                ' first read does not change the cached answer.
                If _IsBabyLeaf Is Nothing Then
                    _IsBabyLeaf = NutzCODEs.Contains("NPABS")
                    If _IsBabyLeaf = False AndAlso IndiHinweis IsNot Nothing Then _IsBabyLeaf = IndiHinweis.Id = "NPABS"
                End If
                Return _IsBabyLeaf
            End Get
        End Property
        ''' <summary>
        ''' Nullable so that a computed False can be told apart from not yet computed.
        ''' </summary>
        Private _IsBabyLeaf As Boolean?
        Public Property AbstandVON As Integer 'abst_von int(11) DEFAULT NULL, -- Abstand von in Einheitencode
        Public Property AbstandBIS As Integer '    abst_bis int(11) DEFAULT NULL, -- Abstand bis in Einheitencode
        Public Property AbstandEH As String 'abst_von_eh char(1) DEFAULT NULL, -- Einheitencode 
        Public Property ZulassungsEnde As Date? '    pszlze date DEFAULT NULL, -- Zulassung gültig bis (aus PS Mittel Import)
        Public ReadOnly Property AufbrauchEnde As Date?
            Get
                ' An indication that ended early ends at its own approval date. Otherwise the
                ' use-up deadline comes from the linked PSmittel.
                If VorzeitigAbgelaufen Then
                    Return Me.ZulassungsEnde
                End If
                Return PSmittel.Aufbrauchfrist
            End Get
        End Property
        ''' <summary>
        ''' Both are nullable, so a missing value stays Nothing instead of taking the database
        ''' defaults noted beside them.
        ''' </summary>
        Public Property Von As Integer? '    gwfr_von int(11) NOT NULL DEFAULT 7 ' Tage bei bis zur Wartezeit angeht
        Public Property Bis As Integer? '    gwfr_bis int(11) NOT NULL DEFAULT 28 ' Tage bis zur Wartezeit angeht

        Public Property PSmittel As PsMittel '    - PSMittelID
        Public Property ZulassungNr As String '    zul_nr char(40) NOT NULL DEFAULT '', -- Zulassungsnummer lt. Import
        Public Property Aufwand As String
        Private _Regelmenge As String '    regelmenge longtext, -- Regelmenge vorgeschlagen (wie Aufwand nur immer formatiert) als Text  

        Public Property Regelmenge As String
            Get
                ' When no explicit Regelmenge is stored, the text is built from the parsed
                ' Aufwand. Assigning a blank value therefore brings back that derived text.
                If String.IsNullOrWhiteSpace(_Regelmenge) Then Return AufwandText()
                Return _Regelmenge
            End Get
            Set(value As String)
                _Regelmenge = value
            End Set
        End Property
        ''' <summary>
        ''' Created on construction so callers can add entries without a null check; replacing the
        ''' collection through the setter is also possible.
        ''' </summary>
        Public Property KulturListe As New System.Collections.ObjectModel.ObservableCollection(Of KulturZuOrdnungen.KulturZuOrdnung)
        Public Property Auflagen As New System.Collections.ObjectModel.ObservableCollection(Of PSAuflagenZuordnungen.PSAuflagenZuordnung)

        Public Property AusschlussListe As List(Of PSKultur)

        Public Property IndiHinweis As Stammdaten.IndiHinweise.IndiHinweis

        ''' <summary>
        ''' Writes one line per parsed dose as quantity, unit text and water text. For MittelMenge
        ''' 1.5, MittelEH "LH", WasserVon 200, WasserBis 400 and WasserEH "LH" the line reads "1.5
        ''' l/ha in 200 bis 400 l/ha", with the number formatted in the current culture. Without
        ''' Aufwand data it returns an empty string.
        ''' </summary>
        Private Function AufwandText() As String
            If AufWandsInfo IsNot Nothing Then
                Dim res As New StringBuilder
                For Each a In AufWandsInfo.AufwandsMengen
                    res.AppendLine($"{a.MittelMenge} {a.MittelEinheit} {a.Wasseraufwand}")
                Next
                Return res.ToString
            End If
            Return ""
        End Function
        ''' <summary>
        ''' Parsed dose info; it stays Nothing while Aufwand is blank, so parsing is tried again on
        ''' each read until Aufwand has content.
        ''' </summary>
        Private _AufWandsInfo As AufwandsInformationen
        Public ReadOnly Property AufWandsInfo() As AufwandsInformationen
            Get
                If _AufWandsInfo Is Nothing AndAlso Not String.IsNullOrWhiteSpace(Aufwand) Then
                    _AufWandsInfo = New AufwandsInformationen
                    ' Each "$" record must hold at least six "§" fields in this order: agent unit
                    ' code, quantity, hint code, water-from, water-to, water unit code. CDbl reads
                    ' the quantity using the current culture's number format.
                    Dim Tmp = Aufwand.Split("$")
                    For Each T In Tmp
                        Dim feld = T.Split("§")
                        Dim AM As New AufwandsMenge
                        AM.MittelEH = feld(0)
                        AM.MittelMenge = CDbl(feld(1))
                        AM.HinweisCode = feld(2)
                        ' An "AMA" record also sets the per-application maximum together with its
                        ' unit text and unit code, and an "AMK" record sets the yearly maximum.
                        ' Both kinds are still added to AufwandsMengen like any other record.
                        If feld(2) = "AMA" Then
                            _AufWandsInfo.MaximalAnwendung = CDbl(feld(1))
                            _AufWandsInfo.MaximalEinheit = AM.GetEinheitText(feld(0))
                            _AufWandsInfo.EHCode = feld(0)
                        ElseIf feld(2) = "AMK" Then
                            _AufWandsInfo.MaximalJahr = CDbl(feld(1))
                        End If
                        ' Non-numeric water bounds, including empty fields, leave the Short
                        ' default of 0, which Wasseraufwand treats as not given.
                        If IsNumeric(feld(3)) Then AM.WasserVon = CShort(feld(3))
                        If IsNumeric(feld(4)) Then AM.WasserBis = CShort(feld(4))
                        AM.WasserEH = feld(5)
                        _AufWandsInfo.AufwandsMengen.Add(AM)
                    Next
                End If
                Return _AufWandsInfo
            End Get
        End Property
        ''' <summary>
        ''' Result of parsing Aufwand. The maximums stay Nothing unless a record with hint code
        ''' "AMA" or "AMK" was present.
        ''' </summary>
        Public Class AufwandsInformationen
            Public Property AufwandsMengen As New List(Of AufwandsMenge)
            Public Property MaximalAnwendung As Double?
            Public Property MaximalJahr As Double?
            Public Property MaximalEinheit As String
            Public Property EHCode As String
        End Class

        ''' <summary>
        ''' One dose entry from Aufwand: agent quantity and unit, an optional water range with its
        ''' unit, and a hint code.
        ''' </summary>
        Public Class AufwandsMenge
            Public Property WasserVon As Short
            Public Property WasserBis As Short
            Public Property MittelMenge As Double
            Public Property WasserEH As String
            Public Property MittelEH As String
            Public Property HinweisCode As String
            Public ReadOnly Property Wasseraufwand As String
                Get
                    ' Reading this property changes the stored WasserBis, raising it to WasserVon
                    ' when it is lower. For example, WasserVon 300 with WasserBis 0 becomes 300 on
                    ' both sides and gives "in 300 l/ha" for unit "LH".
                    If WasserBis < WasserVon Then WasserBis = WasserVon
                    ' After the adjustment above, WasserBis can only be 0 if both bounds are 0,
                    ' which means no water amount was given.
                    If WasserBis = 0 Then Return ""
                    If WasserBis = WasserVon Then Return $"in {WasserBis} {WasserEinheit}"
                    ' With only an upper bound set, a single value is shown instead of "0 bis".
                    If WasserVon = 0 Then Return $"in {WasserBis} {WasserEinheit}"
                    Return $"in {WasserVon} bis {WasserBis} {WasserEinheit}"
                End Get
            End Property
            Public ReadOnly Property WasserEinheit As String
                Get
                    ' Known water unit codes get readable text, and any other code is shown
                    ' unchanged.
                    Select Case WasserEH
                        Case "LH"
                            Return "l/ha"
                        Case "L5"
                            Return "l/ha u. m Kronenhöhe"
                        Case "LQ"
                            Return "l/m²"
                        Case "CT"
                            Return "ml/t"
                        Case "LT"
                            Return "l/t"
                        Case "LA"
                            Return "l/100m²"
                        Case Else
                            Return WasserEH
                    End Select
                End Get
            End Property
            Public ReadOnly Property DosierEinheit As Integer
                Get
                    ' The prefixes are checked in this order and the first match wins, so any code
                    ' starting with "L" returns 1 whatever follows. A code with no matching prefix
                    ' returns 0.
                    If MittelEH.StartsWith("L") Then Return 1 ' Liter
                    If MittelEH.StartsWith("C") Then Return 3
                    If MittelEH.StartsWith("K") Then Return 2
                    If MittelEH.StartsWith("G") Then Return 4
                    If MittelEH.StartsWith("AD") Then Return 6 ' Auslaufdüsen / Anz
                    If MittelEH.StartsWith("AH") Then Return 6 ' Auslaufdüsen / Anz
                    Return 0
                End Get
            End Property
            Public ReadOnly Property HatHöhenbezug As Boolean
                Get
                    ' Only these agent units are quantities per metre of crown height, so only
                    ' they need the plant height for calculation.
                    Select Case MittelEH
                        Case "G5", "K5", "L5", "C5", "M5", "C51"
                            Return True
                        Case Else
                            Return False
                    End Select
                End Get
            End Property
            Public ReadOnly Property MittelEinheit() As String
                Get
                    Return GetEinheitText(MittelEH)
                End Get
            End Property
            ''' <summary>
            ''' Public because the Aufwand parser also uses it for the maximum unit of an "AMA"
            ''' record. A code not listed comes back unchanged.
            ''' </summary>
            Public Function GetEinheitText(EH As String) As String
                Select Case EH
                    Case "LHL"
                        Return "10.000 m² Laubwandfläche"
                    Case "LH"
                        Return "l/ha"
                    Case "KH"
                        Return "kg/ha"
                    Case "GH"
                        Return "g/ha"
                    Case "CH"
                        Return "ml/ha"
                    Case "G5"
                        Return "g/ha/m Kronenh." 'Amb Acker: "g/ha/45cm Wuchsh.
                    Case "K5"
                        Return "kg/ha/m Kronenh." 'Amb Acker: "g/ha/45cm Wuchsh.
                    Case "L5"
                        Return "l/ha/m Kronenh." ' Amb Acker: l/ha/45cm Wuchsh.
                    Case "C5", "C51"
                        Return "ml/m² und je m Kronenhöhe"
                    Case "M5"
                        Return "ml/ha/m Kronenh." ' ml/ha/liter  ml/ha/l
                    Case "CTP"
                        Return "ml/1000 Pflanzen"
                    Case "CE"
                        Return "ml/EH Saatgut"
                    Case "GD"
                        Return "g/dt Pflanzgut"
                    Case "CD"
                        Return "ml/dt"
                    Case "GQ"
                        Return "g/m²"
                    Case "CQ"
                        Return "ml/m²"
                    Case "CTK"
                        Return "ml/1000 Korn"
                    Case "P9"
                        Return "g/1000 Pflanzen"
                    Case "ZL"
                        Return "Körner/Loch"
                    Case "K3"
                        Return "g pro Köderstelle"
                    Case "B3"
                        Return "g pro Bau"
                    Case "CT"
                        Return "ml/t"
                    Case "LT"
                        Return "l/t"
                    Case "KT"
                        Return "kg/t"
                    Case "GT"
                        Return "g/t"
                    Case "GA"
                        Return "g/100m²"
                    Case "LA"
                        Return "l/100m²"
                    Case "AD"
                        Return "Dispenser/ha"
                    Case Else
                        Return EH
                End Select
            End Function

            Public ReadOnly Property Hinweis() As String
                Get
                    ' Gives the label that prefixes a dose line, for growth heights, growth
                    ' stages, timings, spray numbers and temperatures. Codes not listed, such as
                    ' "AMA" and "AMK", give an empty string.
                    Select Case HinweisCode
                        Case "GR050"
                            Return "bis 50 cm:"
                        Case "GR052"
                            Return "50 bis 125 cm:"
                        Case "GR125"
                            Return "ab 125 cm:"
                        Case "BAW"
                            Return "Basisaufwand:"
                        Case "ES09"
                            Return "ES 09:"
                        Case "ES61"
                            Return "ES 61:"
                        Case "ES71"
                            Return "ES 71:"
                        Case "ES75"
                            Return "ES 75:"
                            '-----------------------------------
                        Case "ZTP1"
                            Return "Zeitpunkt 1:"
                        Case "ZTP2"
                            Return "Zeitpunkt 2:"
                        Case "ZTP3"
                            Return "Zeitpunkt 3:"
                        Case "ZTP4"
                            Return "Zeitpunkt 4:"
                            '-------------------------
                        Case "SP1"
                            Return "1. Spritzung"
                        Case "SP2"
                            Return "2. Spritzung"
                        Case "SP3"
                            Return "3. Spritzung"
                        Case "SPW"
                            Return "Weitere. Spz."
                            '-------------------------------
                        Case "TG1"
                            Return "Temp > 15°C"
                        Case "TK1"
                            Return "Temp < 15°C"
                        Case Else
                            Return ""
                    End Select
                End Get
            End Property
        End Class

    End Class
End Namespace
