' Builds a nutrient balance request for the current farm from a BilanzenVW, sends it to the
' fertilization portal web service, writes the returned PDFs to disk and stores the resulting N
' and P values in the farm's year record. BilanzErstellen drives the run: it stores the input in
' Bilanzwerte, lets GrundmodellErstellen reset the shared request xBilz, then fills it through
' FüllenBGA or FüllenNoraml, whose helpers each append to lists of xBilz. The helpers depend on
' that order, since they add to collections that only GrundmodellErstellen creates. Results reach
' callers through the PDFangelgt, ServerFehler and UnbehandelterFehler events and through the
' returned response. In half-year mode, movements and bookings are taken from July of the previous
' year through June of the balance year.
Imports PortalClient.DüngeportalV3
Namespace Bilanzen
''' <summary>
''' DModell is inherited and supplies the settings, the current farm, the master data and every
''' stored movement, booking and herd that the helpers read.
''' </summary>
Public Class BilanzRechner
    Inherits ViewModelMaster

    ''' <summary>
    ''' Request under construction, shared by every helper. Each run reuses this instance, but
    ''' GrundmodellErstellen replaces its config and every list the helpers fill, so entries from an
    ''' earlier run do not carry over.
    ''' </summary>
    Dim xBilz As New BilanzBerechnungWsRequest
    ''' <summary>
    ''' Values of a booking's Bereich, which VerarbeiteTagebuch casts to this type. 0 to 2 are
    ''' groupings, 101 to 107 are inputs and 201 to 210 are outputs. The type converter shows the
    ''' Description texts instead of the member names.
    ''' </summary>
    <ComponentModel.TypeConverter(GetType(Datenmodel.EnumDescriptionTypeConverter))>
    Public Enum AufAbnahmeModi As Integer
        <ComponentModel.Description("Alle")>
        Alle = 0
        <ComponentModel.Description("Zugänge")>
        Zugänge = 1
        <ComponentModel.Description("Abgänge")>
        Abgänge = 2
        <ComponentModel.Description("Zugang Saatgut")>
        ZuSaatgut = 101
        <ComponentModel.Description("Zugang Futtermittel")>
        ZuFuttermittel = 102
        <ComponentModel.Description("Zugang Tiere")>
        ZuTiere = 103
        <ComponentModel.Description("Zugang org. Dünger")>
        ZuOrgDünger = 104
        <ComponentModel.Description("Zugang Mineraldünger")>
        ZuMineralDünger = 105
        <ComponentModel.Description("Zugang Wirtschaftsdünger")>
        ZuWirtDünger = 106
        <ComponentModel.Description("Zugang Substrat Biogasanlage")>
        ZuSubstratBG = 107
        <ComponentModel.Description("Abgabe tierisches Produk")>
        AbTierischesProdukt = 201
        <ComponentModel.Description("Abgabe pfl. Prdukte")>
        AbPflanzlichesProdukt = 202
        <ComponentModel.Description("Abgage Grobfutter")>
        AbGrobFutter = 203
        <ComponentModel.Description("Abgabe Nutztier Schlachtgewicht")>
        AbNutztierSchlacht = 204
        <ComponentModel.Description("Abgabe organische Dünger")>
        AbOrgDünger = 205
        <ComponentModel.Description("Abgabe Mineraldünger")>
        AbMieralDünger = 206
        <ComponentModel.Description("Abgabe Saatgut")>
        AbSaatgut = 207
        <ComponentModel.Description("Abgabe Wirtschaftsdüner")>
        AbWirtDünger = 208
        <ComponentModel.Description("Abgabe Milch")>
        AbMilch = 209
        <ComponentModel.Description("Abgabe pfl. Prdukte OGS")>
        AbPflanzlichesProduktOGS = 210
    End Enum
    ''' <summary>
    ''' Raised once for each PDF written, with its full path and the kind of report it holds.
    ''' </summary>
    Public Event PDFangelgt(Pfad As String, InhaltTyp As PDFinhalt)
    ''' <summary>
    ''' The member name becomes the first part of the PDF file name, for example "Stoffstrom_…".
    ''' BilanzErstellen passes only Bilanz and Stoffstrom.
    ''' </summary>
    Public Enum PDFinhalt As Integer
        NBed = 0
        PKMgBed = 1
        Bilanz = 2
        Stoffstrom = 3
    End Enum
    ''' <summary>
    ''' Raised with the error details of a response, or with those of a typed SwaggerException.
    ''' </summary>
    Public Event ServerFehler(ErrInfo As ICollection(Of ErrorDetails))

    ''' <summary>
    ''' Meldung bei irend einem Programmfehler
    ''' </summary>
    Public Shadows Event UnbehandelterFehler()

    ''' <summary>
    ''' Read only when ClientPortal first builds the client, so changing it after that first access
    ''' no longer switches the endpoint.
    ''' </summary>
    Public Property IsProduktiv As Boolean = DModell.AktuelleSettings.PortalBWPrdouktiv
    Private xPoClient As Client
    ''' <summary>
    ''' Creates the web service client on first access, for either the production or the test
    ''' endpoint depending on IsProduktiv, and returns the same cached instance after that.
    ''' </summary>
    Public ReadOnly Property ClientPortal As Client
        Get
            If xPoClient Is Nothing Then
                If IsProduktiv = True Then
                    If xPoClient Is Nothing Then xPoClient = New Client("https://www.duengung-bw.de/landwirt-partner-ws")
                Else
                    If xPoClient Is Nothing Then xPoClient = New Client("https://test.duengung-bw.de/landwirt-partner-ws")
                End If
            End If
            Return xPoClient
        End Get
    End Property

    ''' <summary>
    ''' Input of the current run. BilanzErstellen sets it before any helper runs, and every helper
    ''' reads from it.
    ''' </summary>
    Private Bilanzwerte As BilanzenVW
    ''' <summary>
    ''' Folder in the user's documents where BilanzBDFschreiben stores the PDFs. It is created on
    ''' demand.
    ''' </summary>
    Private Bilanz_Path As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ProFlura", "Bilanzen")

    ''' <summary>
    ''' Biogas-only run: only farm-manure movements are added. Entries that refer to a crop or feed
    ''' type go to Biogasanlagen, and manure intakes are flagged as biogas.
    ''' </summary>
    Private Sub FüllenBGA()
        OrganischerDung(IstBiogas:=True)
    End Sub
    ''' <summary>
    ''' Full run: fills the grassland legume shares, then adds crops, herds, mineral fertilizer,
    ''' journal bookings and farm manure. Roughage use is added only for ruminant keepers. A False
    ''' result means a step rejected the data after showing a message, and BilanzErstellen then
    ''' sends nothing.
    ''' </summary>
    Private Function FüllenNoraml() As Boolean
        If Bilanzwerte.Dauergruenland.HatGruenland = True Then
            ' Each share is rounded to 4 decimals, for example 1.23456 becomes 1.2346. A share
            ' without a value keeps the default of the BilanzNLieferung created in
            ' GrundmodellErstellen.
            If Bilanzwerte.Dauergruenland.LeguLt5.HasValue Then
                xBilz.NLieferung.FlaecheLegumLt5 = Math.Round(Bilanzwerte.Dauergruenland.LeguLt5.Value, 4)
            End If
            If Bilanzwerte.Dauergruenland.Legu5to10.HasValue Then
                xBilz.NLieferung.FlaecheLegum5To10 = Math.Round(Bilanzwerte.Dauergruenland.Legu5to10.Value, 4)
            End If
            If Bilanzwerte.Dauergruenland.Legu10to20.HasValue Then
                xBilz.NLieferung.FlaecheLegum10To20 = Math.Round(Bilanzwerte.Dauergruenland.Legu10to20.Value, 4)
            End If
            If Bilanzwerte.Dauergruenland.LeguGt20.HasValue Then
                xBilz.NLieferung.FlaecheLegumGt20 = Math.Round(Bilanzwerte.Dauergruenland.LeguGt20.Value, 4)
            End If
        End If
        ' On False the remaining steps are skipped, so the request stays partly filled but is
        ' never sent.
        If AnbauEintragen() = False Then Return False
        Tierbestand()
        MDEintragen()
        If VerarbeiteTagebuch() = False Then Return False
        OrganischerDung()
        If Bilanzwerte.WiederkäuerHalter = True Then GrobfutterVerwendung()
        Return True
    End Function

    ''' <summary>
    ''' Sets the balance configuration, the multi-year values, the external water amounts and the
    ''' surcharges, and gives xBilz a fresh, empty list for every entry type the helpers fill. It
    ''' returns the same xBilz instance.
    ''' </summary>
    Private Function GrundmodellErstellen() As BilanzBerechnungWsRequest

        ' In half-year mode the name comes from AktuellesJahr.BilanzJahr and Kalenderjahr is
        ' False. Otherwise the name is the year as text, for example 2021 gives "2021".
        If Bilanzwerte.AktuellesJahr.HalbJahr = True Then
            xBilz.BilanzConfig = New BilanzConfig With {.Bilanzjahr = Bilanzwerte.AktuellesJahr.Jahr, .Naehrstoffvergleich = Bilanzwerte.ErstelleDungBilanz, .Bilanzname = Bilanzwerte.AktuellesJahr.BilanzJahr, .Kalenderjahr = False, .Stoffstrombilanz = Me.DModell.AktuelleSettings.Stoffstrombilanz}
        Else
            xBilz.BilanzConfig = New BilanzConfig With {.Bilanzjahr = Bilanzwerte.AktuellesJahr.Jahr, .Naehrstoffvergleich = Bilanzwerte.ErstelleDungBilanz, .Bilanzname = Bilanzwerte.AktuellesJahr.Jahr.ToString, .Kalenderjahr = True, .Stoffstrombilanz = Me.DModell.AktuelleSettings.Stoffstrombilanz}
        End If

        ' With a nutrient comparison, all seven previous-year values (two for N, five for P) must
        ' be set. Reading .Value on an empty one throws, and the general handler in
        ' BilanzErstellen then reports the error.
        If Bilanzwerte.ErstelleDungBilanz = True Then
            xBilz.BilanzMehrjaehrig = New BilanzMehrjaehrig With {.Nx1 = Bilanzwerte.VJahre.VJ1N.Value, .Nx2 = Bilanzwerte.VJahre.VJ2N.Value, .Px1 = Bilanzwerte.VJahre.VJ1P.Value, .Px2 = Bilanzwerte.VJahre.VJ2P.Value, .Px3 = Bilanzwerte.VJahre.VJ3P.Value, .Px4 = Bilanzwerte.VJahre.VJ4P.Value, .Px5 = Bilanzwerte.VJahre.VJ5P.Value}
        Else
            xBilz.BilanzMehrjaehrig = New BilanzMehrjaehrig
        End If

        xBilz.Biogasanlagen = New ObjectModel.ObservableCollection(Of BilanzBiogasanlage)
        xBilz.Grossvieheinheit = Bilanzwerte.StoffBasis.GVBesatz
        xBilz.BilanzConfig.StickstoffDeposition = Bilanzwerte.StoffBasis.NDeposition


        ' CInt rounds to the nearest whole number, with ties going to the even number: 12.5 gives
        ' 12 and 13.5 gives 14.
        If Bilanzwerte.WasserWerte.WasserBG <> 0 Then
            xBilz.FremdwasserBiogas = CInt(Bilanzwerte.WasserWerte.WasserBG)
        Else
            xBilz.FremdwasserBiogas = 0
        End If

        If Bilanzwerte.WasserWerte.WasserGülle <> 0 Then
            xBilz.FremdwasserTierhaltung = CInt(Bilanzwerte.WasserWerte.WasserGülle)
        Else
            xBilz.FremdwasserTierhaltung = 0
        End If


        xBilz.Futtermittelverkaufe = New ObjectModel.ObservableCollection(Of BilanzFuttermittelVerkauf)
        xBilz.Futtermittelzukaufe = New ObjectModel.ObservableCollection(Of BilanzFuttermittelZukauf)
        xBilz.GrobfutterAnteil = New BilanzGrobfutterAnteil With {.Ackerfutter = 0.0}
        xBilz.GrobfutterEingabe = New ObjectModel.ObservableCollection(Of BilanzGrobfutterEingabe)
        xBilz.Milch = New ObjectModel.ObservableCollection(Of BilanzMilch)
        xBilz.MineralduengerAbgabe = New ObjectModel.ObservableCollection(Of BilanzMineralduengerAbgabe)
        xBilz.MineralduengerAufnahme = New ObjectModel.ObservableCollection(Of BilanzMineralduengerAufnahme)
        xBilz.NLieferung = New BilanzNLieferung
        xBilz.OrgduengerAbgabe = New ObjectModel.ObservableCollection(Of BilanzOrgduengerAbgabe)
        xBilz.OrgduengerAufnahme = New ObjectModel.ObservableCollection(Of BilanzOrgduengerAufnahme)
        xBilz.Pflanzenbau = New ObjectModel.ObservableCollection(Of BilanzPflanzenbau)
        xBilz.PflanzenbauGrobfutter = New ObjectModel.ObservableCollection(Of BilanzPflanzenbauGrobfutter)
        xBilz.Saatgutverkaufe = New ObjectModel.ObservableCollection(Of BilanzSaatgut)
        xBilz.Saatgutzukaufe = New ObjectModel.ObservableCollection(Of BilanzSaatgut)
        xBilz.Sonderkulturen = New ObjectModel.ObservableCollection(Of BilanzSonderkultur)
        xBilz.Tierbestand = New ObjectModel.ObservableCollection(Of BilanzTierbestand)
        xBilz.TierischesProdukt = New ObjectModel.ObservableCollection(Of BilanzTierischesProdukt)
        xBilz.TierischesProduktMitSchlachtgewicht = New ObjectModel.ObservableCollection(Of BilanzTierischesProduktMitSchlachtgewicht)
        xBilz.Tierzukauf = New ObjectModel.ObservableCollection(Of BilanzTierzukauf)
        xBilz.VerkaufPflProdukte = New ObjectModel.ObservableCollection(Of BilanzVerkaufPflProdukte)

        xBilz.ZuschlaegeNsv = New ObjectModel.ObservableCollection(Of BilanzZuschlag)
        xBilz.ZuschlaegeSsb = New ObjectModel.ObservableCollection(Of BilanzZuschlag)

        ' The surcharge objects themselves are added to the new collections, not copies of them.
        For Each Z In Bilanzwerte.Zuschlaege.ZuschlägeSSB
            xBilz.ZuschlaegeSsb.Add(Z)
        Next

        For Each Z In Bilanzwerte.Zuschlaege.ZuschlägeNSV
            xBilz.ZuschlaegeNsv.Add(Z)
        Next

        xBilz.ZuschlaegeAnrechnung = Bilanzwerte.KompostN

        Return xBilz
    End Function
    ''' <summary>
    ''' Adds every roughage entry as a roughage use, with the code "BIOGAS" when it is flagged for
    ''' biogas and "ANDERE" otherwise. Each entry's Menge must have a value.
    ''' </summary>
    Private Sub GrobfutterVerwendung()
        For Each R In Bilanzwerte.RauFutter.RauFutterListe
            Dim RVF As String = "ANDERE"
            If R.BioGas = True Then RVF = "BIOGAS"
            xBilz.GrobfutterEingabe.Add(New BilanzGrobfutterEingabe With {.FuttermittelCode = R.RauFutter.Id, .Menge = R.Menge.Value, .NutzungGrobfutterCode = RVF})
        Next
    End Sub
    ''' <summary>
    ''' Selects the visible, non-simulated farm-manure movements in which the current farm is
    ''' receiver or supplier, within the year window. A manure whose reference type has the category
    ''' "FuMi" or "Kult" is sent as a biogas substrate in biogas mode, and as a sold plant product
    ''' otherwise. Every other manure is sent with its analysis values, as a delivery or as an
    ''' intake.
    ''' </summary>
    Private Sub OrganischerDung(Optional IstBiogas As Boolean = False)
        Dim OrgDung As List(Of Datenmodel.Betriebsmittel.ZuAbgaengeMengen.ZuAbgangMenge)
        ' For Jahr 2022 this window covers July to December 2021 and January to June 2022. Because
        ' AndAlso binds tighter than OrElse, the second part reads as (Year = 2022 AndAlso Month <
        ' 7).
        If Bilanzwerte.AktuellesJahr.HalbJahr = True Then
            OrgDung = (From Z In Me.DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values Where TypeOf Z Is Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge AndAlso Z.Anzeigen AndAlso (Z.Aufnehmer Is Me.DModell.AktuellerBetrieb OrElse Z.Lieferant Is Me.DModell.AktuellerBetrieb) AndAlso CType(Z, Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge).Simuliert = False AndAlso TypeOf Z.Mittel Is Datenmodel.Betriebsmittel.WirtschaftsDuenger AndAlso ((Z.Datum.Year = Bilanzwerte.AktuellesJahr.Jahr - 1 AndAlso Z.Datum.Month > 6) OrElse Z.Datum.Year = Bilanzwerte.AktuellesJahr.Jahr AndAlso Z.Datum.Month < 7)).ToList
        Else
            OrgDung = (From Z In Me.DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values Where TypeOf Z Is Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge AndAlso Z.Anzeigen AndAlso (Z.Aufnehmer Is Me.DModell.AktuellerBetrieb OrElse Z.Lieferant Is Me.DModell.AktuellerBetrieb) AndAlso Z.Datum.Year = Bilanzwerte.AktuellesJahr.Jahr AndAlso CType(Z, Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge).Simuliert = False AndAlso TypeOf Z.Mittel Is Datenmodel.Betriebsmittel.WirtschaftsDuenger).ToList
        End If
        ' The counters only feed the debug output at the end.
        Dim ZuZähler As Integer
        Dim AbZähler As Integer


        For Each Z In OrgDung
            Dim OrDü As Datenmodel.Betriebsmittel.WirtschaftsDuenger = Z.Mittel
            Dim Typ As Datenmodel.Stammdaten.StoffStromTypen.StoffStromTyp = Nothing
            ' Typ stays Nothing when the manure has no reference type or GetElement finds none,
            ' and the movement then takes the manure branch below.
            If OrDü.ReferenzTyp IsNot Nothing Then Typ = Me.DModell.Stammdaten.StoffStromTyp.GetElement(OrDü.ReferenzTyp.Id)
            If Typ IsNot Nothing AndAlso (Typ.Kategorie = "FuMi" Or Typ.Kategorie = "Kult") Then
                ZuZähler += 1


                If IstBiogas = True Then
                    If Typ.Kategorie = "Kult" Then
                        xBilz.Biogasanlagen.Add(New BilanzBiogasanlage With {.KulturCode = OrDü.ReferenzTyp.Id, .Menge = Z.Menge})
                    Else
                        xBilz.Biogasanlagen.Add(New BilanzBiogasanlage With {.FuttermittelCode = OrDü.ReferenzTyp.Id, .Menge = Z.Menge})
                    End If
                Else
                    Dim VPP As BilanzVerkaufPflProdukte

                    If Typ.Kategorie = "Kult" Then
                        VPP = New BilanzVerkaufPflProdukte With {.KulturCode = OrDü.ReferenzTyp.Id, .Menge = Z.Menge}
                    Else
                        VPP = New BilanzVerkaufPflProdukte With {.FuttermittelCode = OrDü.ReferenzTyp.Id, .Menge = Z.Menge}
                    End If

                    ' Dry matter is passed on only when the movement itself carries a TS value.
                    Dim Whz = TryCast(Z, Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge)
                    If Whz IsNot Nothing AndAlso Whz.TS.HasValue Then
                        VPP.Trockensubstanz = Whz.TS
                    End If

                    xBilz.VerkaufPflProdukte.Add(VPP)
                End If

            Else
                AbZähler += 1
                Dim OrgD = CType(Z, Datenmodel.Betriebsmittel.WDZuAbgaengeMengen.WdZuAbgangMenge)
                ' Values recorded on the movement take precedence over the manure's master values.
                ' For example, a movement with NGehalt 5.2 uses 5.2 even if the master value is
                ' 4.0.
                Dim N As Double = If(OrgD.NGehalt, OrDü.NGehalt)
                Dim P As Double = If(OrgD.PGehalt, OrDü.PGehalt)
                Dim K As Double = If(OrgD.KGehalt, OrDü.KGehalt)
                Dim TS As Double = If(OrgD.TS, OrDü.TS)
                Dim NT As Double = If(OrgD.NTier, OrDü.NTier)
                Dim Mg As Double = If(OrgD.MgGehalt, OrDü.MgGehalt)


                ' The code is chosen in this order: the movement's BWCode, then the manure's
                ' reference type id, and only when both are blank the fallback mapping below.
                Dim NTyp As String = If(String.IsNullOrWhiteSpace(OrgD.BWCode), OrDü?.ReferenzTyp?.Id, OrgD.BWCode)
                If String.IsNullOrWhiteSpace(NTyp) AndAlso
                        OrDü.WirtschaftsduengerTyp.Id = -998 Then
                    'Jetzt sage ich Dünger zu, bei irgendwelchen Misch-Dinger geben die Sauen sonst die Post ab:
                    If OrDü.Id = Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.WDTyp, 5, Nothing) Then
                        ' A dry matter of 25 gives "gäfe". A dry matter of exactly 20 gives
                        ' "gäfl", because the test is strictly greater than 20.
                        NTyp = If(TS > 20, "gäfe", "gäfl")
                    ElseIf OrDü.Id = Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.WDTyp, 7, Nothing) Then
                        NTyp = "gma1"
                    ElseIf OrDü.Id = Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.WDTyp, 8, Nothing) Then
                        NTyp = "jari"
                    ElseIf OrDü.Id = Datenmodel.Stuff.KeyFunktionen.GetUUIDfromValue(Datenmodel.Stuff.KeyFunktionen.UUIDArt.WDTyp, 9, Nothing) Then
                        NTyp = "fera"
                    Else
                        NTyp = "gma1"
                    End If
                ElseIf String.IsNullOrWhiteSpace(NTyp) Then
                    ' A manure of any other type without a code also falls back to "gma1".
                    NTyp = "gma1"
                End If


                ' A manure whose N + P + K is zero or less is left out entirely, both as a
                ' delivery and as an intake.
                If N + P + K > 0 Then
                    Dim xDuenger As New BilanzHandelsOrgDuengerContainer
                    xDuenger.Name = OrDü.Name
                    ' The sampling date is set to the moment the request is built.
                    xDuenger.Beprobungsdzatum = Now
                    xDuenger.DuengerCode = NTyp
                    xDuenger.NGehalt = N
                    xDuenger.P2o5Gehalt = P
                    xDuenger.K2oGehalt = K
                    xDuenger.TsGehalt = TS
                    ' CInt rounds the animal N value to a whole number, with ties going to the
                    ' even number.
                    xDuenger.NTiere = CInt(NT)
                    xDuenger.MgoGhelalt = Mg
                    ' With its own N value, the movement uses its NH4 value, or else half of its
                    ' own N, so N 4.0 without NH4 gives 2.0. Without its own N, the master NH4 is
                    ' used when it is positive, and half the master N otherwise.
                    If OrgD.NGehalt.HasValue Then
                        xDuenger.AmmoniumGehalt = If(OrgD.NH4Gehalt, OrgD.NGehalt / 2)
                    Else
                        xDuenger.AmmoniumGehalt = If(OrDü.NH4Gehalt > 0, OrDü.NH4Gehalt, OrDü.NGehalt / 2)
                    End If

                    ' When the current farm supplies the manure it counts as a delivery. Otherwise
                    ' it is an intake whose applied amount equals the amount received, flagged for
                    ' biogas only in biogas mode.
                    If OrgD.Lieferant Is Me.DModell.AktuellerBetrieb Then
                        xBilz.OrgduengerAbgabe.Add(New BilanzOrgduengerAbgabe With {.DuengerContainer = xDuenger, .Menge = OrgD.Menge})
                    Else
                        xBilz.OrgduengerAufnahme.Add(New BilanzOrgduengerAufnahme With {.DuengerContainer = xDuenger, .MengeAufgenommen = OrgD.Menge, .MengeAusgebracht = OrgD.Menge, .Biogas = IstBiogas})
                    End If


                End If
            End If

        Next
        ' Debug output only; it has no effect on the request.
        Debug.WriteLine(String.Format("Zu: {0}, Ab: {1}", ZuZähler, AbZähler))

    End Sub
    ''' <summary>
    ''' Turns every crop in AnbauListe into a special-crop, arable or forage entry. Returns False
    ''' only when a crop for a year before 2020 uses one of the blocked keys.
    ''' </summary>
    Private Function AnbauEintragen() As Boolean
        ' Vegetable keys listed in ohneGemuese are not flagged with an unavoidable N surplus. Keys
        ' listed in MitNitrat get the phosphorus surcharge.
        Dim ohneGemuese As New List(Of String)(New String() {"chir", "kürb", "möhb", "möhw", "past", "schw", "mair", "terü", "stbo", "pewu", "zwtr"})
        Dim MitNitrat As New List(Of String)(New String() {"spa1", "spa2", "spa3", "spa3", "rhs1"})


        For Each V In Bilanzwerte.AnbauListe
            Dim Ertrag As Double? = Nothing
            ' The yield is the documented value or a numeric own value. In every other case Ertrag
            ' stays Nothing and is sent without a value.
            If V.Modell = ErtragsOptionen.Dokumentiert Then
                Ertrag = V.DokuErtrag
            End If
            If V.Modell = ErtragsOptionen.Eigenwert Then
                If IsNumeric(V.EigenErtrag) Then
                    Ertrag = V.EigenErtrag
                End If
            End If


            Dim Nutzung As String
            ' Use number 0 is the main use, sent as a set-aside or main crop. Any other number is
            ' sent as a second crop.
            If V.NutzNummer = 0 Then
                If V.IstStillgelgt = True Then
                    Nutzung = "STILLGELEGT"
                Else
                    Nutzung = "HAUPTFRUCHT"
                End If
            Else
                Nutzung = "ZWEITFRUCHT"
            End If


            ' Before 2020 these keys stop the crop entry with a message. The False result stops the
            ' run before anything is sent, and BilanzErstellen returns Nothing.
            If Bilanzwerte.AktuellesJahr.Jahr < 2020 Then
                Select Case V.KulturKey
                    Case "rlre", "klg3", "klg5", "klg7", "lug3", "lug5", "lug7"

                        Dim Str As New Text.StringBuilder


                        Str.Append("Sie haben im Jahr ")
                        Str.Append(Bilanzwerte.AktuellesJahr)
                        Str.AppendLine(" eine oder mehrere der folgenden Kulturen im Anbau:")
                        Str.AppendLine()

                        Str.AppendLine("● Klee")
                        Str.AppendLine("● Kleegras")
                        Str.AppendLine("● Luzerne")
                        Str.AppendLine("● Luzernegras")
                        Str.AppendLine()

                        Str.AppendLine("Ein Nähstoffvergleich / Stoffstrombilanz für Betriebe ist aus ProFlura heraus nicht mehr erstellbar, da die Landesverwaltung Änderungen an der Schnittstelle vorgenommen hat.")
                        Str.AppendLine()
                        Str.AppendLine("Falls Sie noch eine Berechnung für diese Jahr durchführen wollen, verwenden Sie bitte das Online-Portal.")

                        MsgBox(Str.ToString, MsgBoxStyle.Critical, "ProFlura")

                        Return False
                End Select
            End If

            ' Areas "G" and "O" become special crops. Only "G" crops are checked against the two
            ' key lists, and the vegetable flags apply to the main use only.
            Select Case V.Bereich
                Case "G", "O"
                    Dim SK As New BilanzSonderkultur With {.Flaeche = Math.Round(V.Fläche, 4), .KulturCode = V.KulturKey, .NutzungCode = Nutzung, .Ertrag = Ertrag, .VerwendungInBiogasanlage = V.BioGas}
                    If V.Bereich = "G" Then
                        If V.NutzNummer = 0 Then
                            SK.Gemuesekultur = True
                            If ohneGemuese.Contains(V.KulturKey) = False Then
                                SK.UnvermeidlicherNUeberschuss = True
                            End If
                        End If
                        If MitNitrat.Contains(V.KulturKey) = True Then
                            SK.PhosphorZuschlag = True
                        End If
                    End If

                    ' An "erdp" crop is built like the others but never added to the request.
                    If Not V.KulturKey = "erdp" Then
                        xBilz.Sonderkulturen.Add(SK)
                    End If
                Case Else
                    ' Crops of all other areas go either to arable farming, with yield and biogas
                    ' use, or to forage growing, with only area, key and use.
                    If V.IstKeinRaufutter = True Then
                        Dim PBau As New BilanzPflanzenbau With {.Biogas = V.BioGas, .Ertrag = Ertrag, .Flaeche = Math.Round(V.Fläche, 4), .KulturCode = V.KulturKey, .NutzungCode = Nutzung}
                        xBilz.Pflanzenbau.Add(PBau)
                    Else
                        Dim GFrüb As New BilanzPflanzenbauGrobfutter With {.Flaeche = Math.Round(V.Fläche, 4), .KulturCode = V.KulturKey, .NutzungCode = Nutzung}
                        xBilz.PflanzenbauGrobfutter.Add(GFrüb)
                    End If


            End Select
        Next
        Return True
    End Function
    ''' <summary>
    ''' Adds every mineral fertilizer used in the year as an intake. A fertilizer without BWCode is
    ''' sent as a container with its own contents; one with a code is sent by code. Amounts are
    ''' divided by 1000 and rounded to 3 decimals, so 2500 gives 2.5.
    ''' </summary>
    Private Sub MDEintragen()
        For Each MDjahr In Bilanzwerte.MDWerte.VerwendeteMineralduengeListe
            Dim MD As Datenmodel.Betriebsmittel.MineralDuenger = MDjahr.Duenger
            Try
                Dim MDA As New BilanzMineralduengerAufnahme

                If String.IsNullOrWhiteSpace(MD.BWCode) = True Then
                    Dim XD As New BilanzHandelsMinDuengerContainer
                    XD.Name = MD.Name
                    ' Contents are divided by the density, for example NGehalt 27 with Dichte 1.32
                    ' gives about 20.45.
                    XD.NGehalt = MD.NGehalt / MD.Dichte
                    XD.P2o5Gehalt = MD.PGehalt / MD.Dichte
                    XD.K2oGehalt = MD.KGehalt / MD.Dichte
                    MDA.DuengerContainer = XD
                Else
                    MDA.DuengerCode = MD.BWCode
                End If


                ' An applied amount is sent only when a nutrient comparison is requested and
                ' AusMenge has a value. Otherwise it is 0.
                If Me.Bilanzwerte.ErstelleDungBilanz = True AndAlso MDjahr.AusMenge.HasValue Then
                    MDA.MengeAusgebracht = Math.Round(MDjahr.AusMenge.Value / 1000, 3)
                Else
                    MDA.MengeAusgebracht = 0
                End If

                ' Only with the material flow balance: a purchase of zero or more becomes the
                ' intake, a negative purchase adds a separate delivery entry instead, and without
                ' a purchase amount the applied amount counts as the intake when
                ' ZugangGleichAusbringung is set.
                If DModell.AktuelleSettings.Stoffstrombilanz = True Then
                    If MDjahr.ZukaufMenge.HasValue Then
                        If Not MDjahr.ZukaufMenge < 0 Then
                            MDA.MengeAufgenommen = Math.Round(MDjahr.ZukaufMenge.Value / 1000, 3)
                        Else
                            'Wird eine Abgabe über die Zukaufmenge angezeigt?
                            Dim MDABG As New BilanzMineralduengerAbgabe With {.Menge = MDjahr.ZukaufMenge / 1000}

                            If String.IsNullOrWhiteSpace(MD.BWCode) Then
                                Dim XD As New BilanzHandelsMinDuengerContainer
                                XD.Name = MD.Name
                                XD.NGehalt = MD.NGehalt
                                XD.P2o5Gehalt = MD.PGehalt
                                XD.K2oGehalt = MD.KGehalt
                                MDABG.DuengerContainer = XD
                            Else
                                MDABG.DuengerCode = MD.BWCode
                            End If

                            xBilz.MineralduengerAbgabe.Add(MDABG)
                        End If
                    Else
                        If MDjahr.ZugangGleichAusbringung = True AndAlso MDjahr.AusMenge.HasValue Then
                            MDA.MengeAufgenommen = Math.Round(MDjahr.AusMenge.Value / 1000, 3)
                        End If
                    End If
                Else
                    MDA.MengeAufgenommen = 0
                End If

                ' An intake whose received and applied amounts add up to zero is left out, for
                ' example a negative purchase without a nutrient comparison.
                If Not MDA.MengeAufgenommen + MDA.MengeAusgebracht = 0 Then
                    xBilz.MineralduengerAufnahme.Add(MDA)
                End If

            Catch ex As Exception
                ' A failure shows the error window and skips only that fertilizer, and the loop
                ' goes on with the next one.
                Datenmodel.Print.FehlerWindow(ex, "ImExport -> BilanzRechner -> MDEintragen", 8, False, Nothing)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Adds the current farm's visible bookings in the year window, using the same window as
    ''' OrganischerDung. Amounts are GrundMenge divided by 1000 and are not rounded. Returns False
    ''' with a message when a booking uses an outdated type.
    ''' </summary>
    Private Function VerarbeiteTagebuch() As Boolean

        Dim Buchungen As List(Of Datenmodel.GrundDaten.StoffStromBuchungen.StoffStromBuchung)

        If Bilanzwerte.AktuellesJahr.HalbJahr = True Then
            Buchungen = (From B In Me.DModell.Grunddaten.StoffStromBuchungen.BuchungsListe.Values Where B.Anzeigen AndAlso B.Betrieb Is Me.DModell.AktuellerBetrieb AndAlso ((B.Datum.Year = Bilanzwerte.AktuellesJahr.Jahr - 1 AndAlso B.Datum.Month > 6) OrElse B.Datum.Year = Bilanzwerte.AktuellesJahr.Jahr AndAlso B.Datum.Month < 7)).ToList
        Else
            Buchungen = (From B In Me.DModell.Grunddaten.StoffStromBuchungen.BuchungsListe.Values Where B.Anzeigen AndAlso B.Betrieb Is Me.DModell.AktuellerBetrieb AndAlso B.Datum.Year = Bilanzwerte.AktuellesJahr.Jahr).ToList
        End If

        For Each B In Buchungen
            ' Bookings are checked one at a time, so earlier bookings may already be in the
            ' request, but a False result stops the run before anything is sent.
            If B.StoffStromTyp IsNot Nothing AndAlso (B.StoffStromTyp.Id = "wogd" OrElse B.StoffStromTyp.Id = "sonst") Then
                Dim Mld = "Es wurde in einer Stoffstrombewegung veraltete Daten gefunden, die vom Server nicht mehr verarbeitet werden können." & vbNewLine & vbNewLine
                Mld &= $"Buchung vom: {B.Datum.ToShortDateString}" & vbNewLine
                Mld &= $"Produkt: {B.StoffStromTyp.Name} "
                MsgBox(Mld, vbInformation, "ProFlura")
                Return False
            End If
            ' Areas without a case here, including 0 to 2, add nothing. The cases for 105, 205 and
            ' 206 are empty too, so mineral fertilizer reaches the request only through
            ' MDEintragen.
            Select Case DirectCast(B.Bereich, AufAbnahmeModi)
                Case AufAbnahmeModi.AbGrobFutter                '203
                    xBilz.GrobfutterEingabe.Add(New BilanzGrobfutterEingabe With {.FuttermittelCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000, .NutzungGrobfutterCode = "ANDERE"})
                Case AufAbnahmeModi.AbTierischesProdukt         '201
                    xBilz.TierischesProdukt.Add(New BilanzTierischesProdukt With {.TierischesProduktCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000})
                Case AufAbnahmeModi.AbPflanzlichesProdukt, AufAbnahmeModi.AbPflanzlichesProduktOGS    '202, 210
                    Dim VPP As BilanzVerkaufPflProdukte

                    If B.StoffStromTyp.Kategorie = "Kult" Then
                        VPP = New BilanzVerkaufPflProdukte With {.KulturCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000}
                    Else
                        VPP = New BilanzVerkaufPflProdukte With {.FuttermittelCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000}
                    End If

                    ' For plant products a nonzero DetailWert is sent as dry matter. For milk,
                    ' below, it is sent as protein content.
                    If B.DetailWert <> 0 Then
                        VPP.Trockensubstanz = B.DetailWert
                    End If

                    xBilz.VerkaufPflProdukte.Add(VPP)
                Case AufAbnahmeModi.AbMilch                     '209
                    Dim MBW As New BilanzMilch With {.TierischesProduktCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000}
                    If Not B.DetailWert = 0 Then
                        MBW.Eiweissgehalt = B.DetailWert
                    End If
                    xBilz.Milch.Add(MBW)
                Case AufAbnahmeModi.AbNutztierSchlacht          '204
                    xBilz.TierischesProduktMitSchlachtgewicht.Add(New BilanzTierischesProduktMitSchlachtgewicht With {.TierischesProduktCode = B.StoffStromTyp.Id, .Schlachtgewicht = B.GrundMenge / 1000})
                Case AufAbnahmeModi.ZuFuttermittel              '102
                    ' A feed purchase without a type is sent as a feed container built from the
                    ' booking's own material. With a type, category "FuMi" is sent as a feed code
                    ' and any other category as a crop code.
                    If B.StoffStromTyp Is Nothing Then
                        Dim F As New FuttermittelContainer With {.Bezeichnung = B.EigenStoff.Name}

                        F.CaoGehalt = B.EigenStoff.CaGehalt
                        F.GaerresteFaktor = 0.03
                        F.K2oGehalt = B.EigenStoff.KGehalt
                        F.MgoGhelalt = B.EigenStoff.MgGehalt
                        F.NGehalt = B.EigenStoff.NGehalt
                        F.P2o5Gehalt = B.EigenStoff.PGehalt
                        F.Trockensubstanz = B.EigenStoff.TSGehalt


                        xBilz.Futtermittelzukaufe.Add(New BilanzFuttermittelZukauf With {.Menge = B.GrundMenge / 1000, .Futtermittel = F, .Trockensubstanz = F.Trockensubstanz})
                    Else
                        If B.StoffStromTyp.Kategorie = "FuMi" Then
                            xBilz.Futtermittelzukaufe.Add(New BilanzFuttermittelZukauf With {.FuttermittelCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000})
                        Else
                            xBilz.Futtermittelzukaufe.Add(New BilanzFuttermittelZukauf With {.KulturCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000})
                        End If
                    End If
                Case AufAbnahmeModi.AbSaatgut                   '207
                    xBilz.Saatgutverkaufe.Add(New BilanzSaatgut With {.Menge = B.GrundMenge / 1000, .SaatgutCode = B.StoffStromTyp.Id})
                Case AufAbnahmeModi.ZuOrgDünger, AufAbnahmeModi.ZuWirtDünger                '104, 106
                    xBilz.OrgduengerAufnahme.Add(New BilanzOrgduengerAufnahme With {.DuengerCode = B.StoffStromTyp.Id, .MengeAufgenommen = B.GrundMenge / 1000, .MengeAusgebracht = B.GrundMenge / 1000, .Biogas = B.BioGas})
                Case AufAbnahmeModi.AbWirtDünger                '208
                    xBilz.OrgduengerAbgabe.Add(New BilanzOrgduengerAbgabe With {.DuengerCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000})
                Case AufAbnahmeModi.ZuSaatgut                   '101
                    xBilz.Saatgutzukaufe.Add(New BilanzSaatgut With {.Menge = B.GrundMenge / 1000, .SaatgutCode = B.StoffStromTyp.Id})
                Case AufAbnahmeModi.ZuTiere                     '103
                    xBilz.Tierzukauf.Add(New BilanzTierzukauf With {.TierischesProduktCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000})
                Case AufAbnahmeModi.ZuSubstratBG                '107
                    If B.StoffStromTyp.Kategorie = "FuMi" Then
                        xBilz.Biogasanlagen.Add(New BilanzBiogasanlage With {.FuttermittelCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000})
                    Else
                        xBilz.Biogasanlagen.Add(New BilanzBiogasanlage With {.KulturCode = B.StoffStromTyp.Id, .Menge = B.GrundMenge / 1000})
                    End If
                Case AufAbnahmeModi.ZuMineralDünger             '105

                Case AufAbnahmeModi.AbOrgDünger                 '205

                Case AufAbnahmeModi.AbMieralDünger              '206

            End Select

        Next
        Return True
    End Function
    Private Sub Tierbestand()
        ' Takes the current farm's visible herds of the balance year, by exact year and without a
        ' half-year window.
        Dim Bestaende = From T In Me.DModell.Grunddaten.Tierbestand.Tierbestandsliste.Values Where T.Anzeigen AndAlso T.Jahr = Bilanzwerte.AktuellesJahr.Jahr AndAlso T.Betrieb Is Me.DModell.AktuellerBetrieb

        For Each T In Bestaende
            Dim HF = "GUELLE"
            ' Housing ids 2 to 5 get the codes listed here, and any other id, including 1, keeps
            ' "GUELLE". CInt rounds the grazing hours to a whole number.
            Select Case T.Haltungsform.Id
                Case 2
                    HF = "TROCKENKOT"
                Case 3
                    HF = "FESTMIST_WENIG"
                Case 4
                    HF = "FESTMIST_MITTEL"
                Case 5
                    HF = "FESTMIST_VIEL"
            End Select
            xBilz.Tierbestand.Add(New BilanzTierbestand With {
                                  .HaltungsverfahrenCode = HF,
                                  .TierartCode = T.Tierart.BwCode,
                                  .MittlererJahresbestand = T.Anzahl,
                                  .VerwendungInBioagsanlage = T.BioGas,
                                  .Weidestunden = CInt(T.Weidestunden),
                                  .Weidetage = T.Weidetage})
        Next
    End Sub

    ''' <summary>
    ''' Runs one complete balance: builds and fills the request, sends it, writes the returned PDFs,
    ''' and stores the N and P results in the farm's year record. Returns the response, or Nothing
    ''' when the data was rejected before sending or an exception was caught.
    ''' </summary>
    Public Async Function BilanzErstellen(value As BilanzenVW) As Task(Of BilanzBerechnungWsResponse)
        Try
            Bilanzwerte = value

            xBilz = GrundmodellErstellen()

            If value.NurBioGas = True Then
                FüllenBGA()
            Else
                If FüllenNoraml() = False Then Return Nothing
            End If

            ' In support configuration the request JSON is copied to the clipboard before sending.
            If Me.DModell.IstSupportConfig = True Then
                System.Windows.Clipboard.SetText(xBilz.ToJson)
            End If

            Dim xResut As BilanzBerechnungWsResponse = Await ClientPortal.ComputeBilanzAsync(xBilz)
            Dim DD

            If xResut.PdfData IsNot Nothing Then
                DD = BilanzBDFschreiben(xResut.PdfData, PDFinhalt.Bilanz)
                RaiseEvent PDFangelgt(DD, PDFinhalt.Bilanz)
            End If

            ' The material flow PDF is written only when the material flow balance setting is on.
            If xResut.PdfSsbData IsNot Nothing AndAlso Me.DModell.AktuelleSettings.Stoffstrombilanz = True Then
                DD = BilanzBDFschreiben(xResut.PdfSsbData, PDFinhalt.Stoffstrom)
                RaiseEvent PDFangelgt(DD, PDFinhalt.Stoffstrom)
            End If

            ' Server error details are reported, but the response is still processed and saved
            ' below.
            If xResut.ErrorDetails IsNot Nothing Then
                RaiseEvent ServerFehler(xResut.ErrorDetails)
            End If

            ' Finds the year record of the current farm for the balance year, or creates one when
            ' none exists.
            Dim Bilanzjahr As Datenmodel.GrundDaten.JahresWerte.Jahreswert = (From JW In Me.DModell.Grunddaten.JahresWerte.JahresWertListe.Values Where JW.Jahr = Bilanzwerte.AktuellesJahr.Jahr AndAlso JW.Betrieb Is Me.DModell.AktuellerBetrieb).FirstOrDefault
            If Bilanzjahr Is Nothing Then
                Bilanzjahr = New Datenmodel.GrundDaten.JahresWerte.Jahreswert(Me.DModell.Grunddaten.JahresWerte)
                Bilanzjahr.Betrieb = Me.DModell.AktuellerBetrieb
                Bilanzjahr.Jahr = Bilanzwerte.AktuellesJahr.Jahr
            End If

            ' The multi-year averages are rounded with CInt first. An "NSV_SALDO" line then
            ' replaces them with its per-hectare values, and if several such lines occur the last
            ' one wins.
            Bilanzjahr.N = CInt(xResut.BilanzMehrjaehrigResponse.DurchschnittN)
            Bilanzjahr.P = CInt(xResut.BilanzMehrjaehrigResponse.DurchschnittP)

            For Each Z In xResut.BilanzResponseZeilen
                If Z.Type = "NSV_ZU_FIXIERUNG" Then
                    Bilanzjahr.NLeguminosen = Z.NfeldGes
                End If
                If Z.Type = "NSV_SALDO" Then
                    Bilanzjahr.N = Z.NfeldHa
                    Bilanzjahr.P = Z.PhosphorOxidHa
                End If
            Next

            ' Saves the year record with the values from the response.
            Bilanzjahr.Speichern(True, True, Nothing)

            Return xResut
        Catch ex As SwaggerException(Of BilanzBerechnungWsResponse)
            ' A typed server error is passed on through ServerFehler, and the method returns
            ' Nothing.
            RaiseEvent ServerFehler(ex.Result.ErrorDetails)
        Catch ex As SwaggerException
            ' For other HTTP errors the raw response text is copied to the clipboard,
            ' UnbehandelterFehler is raised, and the text is shown as an HTML page in a dialog.
            Dim S = ex.StatusCode

            Dim ErrPage As New fwpFehler
            System.Windows.Clipboard.SetText(ex.Response)

            RaiseEvent UnbehandelterFehler()
            ' The response is base64-encoded into a data URI, so the browser shows it as given
            ' without any escaping.
            ErrPage.wBrowser.Source = New Uri("data:text/html;charset=utf-8;base64," & Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(ex.Response)))
            ErrPage.ShowDialog()

        Catch ex As Exception
            ' Any other exception opens the error window, and the method returns Nothing.
            Datenmodel.Print.FehlerWindow(ex, "ImExport -> BilanzRechner -> BilanzErstellen", 2, False, Nothing)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Saves the PDF bytes under Bilanz_Path and returns the full path, which is then raised
    ''' through PDFangelgt.
    ''' </summary>
    Private Function BilanzBDFschreiben(Daten() As Byte, FTyp As PDFinhalt) As String
        If Not IO.Directory.Exists(Bilanz_Path) Then IO.Directory.CreateDirectory(Bilanz_Path)
        Dim T As String = Me.DModell.AktuellerBetrieb.Name.Replace("Ä", "Ae")
        T = T.Replace("ä", "ae")
        T = T.Replace("Ö", "Oe")
        T = T.Replace("ö", "oe")
        T = T.Replace("Ü", "Ue")
        T = T.Replace("ü", "ue")
        T = T.Replace("ß", "ss")
        T = String.Join("_", T.Split(IO.Path.GetInvalidFileNameChars))

        ' The file name is the report type, the year, and the farm name with umlauts and ß spelled
        ' out. For example, "Ölmühle" becomes "Oelmuehle". The timestamp has unpadded day and
        ' month and two-digit time parts. Characters not allowed in file names, such as "/" or
        ' ":", become "_"; other characters are taken over unchanged.
        Dim Dateiname As String = String.Format("{0}_{1}_{2}_{3}.{4}.{5}-{6}.{7:00}.{8:00}.pdf", FTyp.ToString, Bilanzwerte.AktuellesJahr.Jahr, T, Now.Day, Now.Month, Now.Year, Now.Hour, Now.Minute, Now.Second)

        Dim Pfad As String = IO.Path.Combine(Bilanz_Path, Dateiname)

        ' WriteAllBytes replaces an existing file of the same name, for example a second PDF of
        ' the same type, year and farm written within the same second.
        IO.File.WriteAllBytes(Pfad, Daten)

        Return Pfad

    End Function

End Class
End Namespace
