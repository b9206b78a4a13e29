' Holds every Schlag record keyed by Guid, and CreateTabelle declares how each Schlag property
' maps to a column of tblSchlagliste; the constructor hands that table to the DatenMaster base.
' After the base Init, Init links each Schlag to the predecessor named by its Vornummer. It also
' completes records flagged AppAngelegt by copying data from that predecessor and saving them.
' ElementIsCreated takes each newly built Schlag with its DataRow, carries over links from an
' existing instance with the same Id and fills defaults, including legacy columns when AccessAlt
' is set. TrackingSchlaege and Hofstellen are lazily built filtered lists, and AppSchlagErgaenzen
' and UpdateElement reset both.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports Datenmodel.GrundDaten.BodenuntersuchungsZuordnungen
Imports Datenmodel.Buchungen
Imports Datenmodel.Datenbank
Imports Datenmodel.GrundDaten.SchlagFlurstueckeZuOrdnungen
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stammdaten.Bodenarten
Imports Datenmodel.Stammdaten.Hangneigungen
Imports Datenmodel.Stammdaten.Wasserfuehrungen
Imports Datenmodel.Stuff.KeyFunktionen
Imports Google.Protobuf.Reflection
Imports MySql.Data.MySqlClient
Imports Renci.SshNet.Messages

Imports Datenmodel.RestAPITypes
Imports Datenmodel.Kulturen
Imports Datenmodel.GrundDaten
Imports EinsatzdatenZugriff
Imports WinAPI
Imports RestAPI
Namespace GrundDaten
Partial Public Class Schlaege
    Inherits DatenMaster
    ''' <summary>
    ''' Primary store of all Schlag objects keyed by their Id. Init, TrackingSchlaege, Hofstellen
    ''' and ElementIsCreated all read from it, and the constructor gives this property's name to the
    ''' base as Variablenname.
    ''' </summary>
    Public Property SchlagListe As ObservableDictionary(Of Guid, Schlag) = New ObservableDictionary(Of Guid, Schlag)
    Public Function GetSchlag(id As Guid) As Schlag
        Return GetElement(id)
    End Function
    Private _FlurStueckeVerwenden As Object = False
    ''' <summary>
    ''' On the server the value comes from the backing field; on a client the getter reads
    ''' AktuelleSettings instead. A value set on a client is stored in the field but is not returned
    ''' by the getter.
    ''' </summary>
    Public Property FlurStueckeVerwenden As Boolean
        Get
            If Datenmodel.IstServer Then
                Return _FlurStueckeVerwenden
            Else
                Return Datenmodel.AktuelleSettings.FlurStueckeVerwenden
            End If
        End Get
        Set(value As Boolean)
            _FlurStueckeVerwenden = value
        End Set
    End Property

    ''' <summary>
    ''' Configures the DatenMaster base (HauptKlasse, list property name, element type Schlag, UUID
    ''' kind) before assigning Tabelle, so the Tabelle built from Me already sees these settings.
    ''' </summary>
    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        HauptKlasse = True
        Variablenname = "SchlagListe"
        MyType = GetType(Schlag)
        _datenArt = UUIDArt.Schlag
        Tabelle = CreateTabelle()
    End Sub


    Protected Function CreateTabelle() As Tabelle
        ' Each key is a Schlag property and each Spalte holds the stored column name, its data
        ' type and, for references, the UUIDArt of the target. Several keys differ from their
        ' columns, e.g. PlanSorte is stored as Zwischenfrucht and Nitratgebiet as RoteZone, so
        ' property and column names are independent.
        Dim _Arr = New Dictionary(Of String, Spalte) From {{"Id", New Spalte("SchlagID", DatenArt.UUID, UUIDArt.Schlag)},
                                                             {"Vornummer", New Spalte("VorNummer", DatenArt.UUID, UUIDArt.Schlag)},
                                                             {"PlanSorte", New Spalte("Zwischenfrucht", DatenArt.UUID, UUIDArt.Sorte, "Id")},
                                                             {"geloescht", New Spalte("", DatenArt.BOOL)},
                                                             {"Name", New Spalte("Bezeichnung", DatenArt.VARCHAR(50))},
                                                             {"SmartKey", New Spalte("", DatenArt.UUID, UUIDArt.SmartSprayKey)},
                                                             {"FLIK", New Spalte("FLIK", DatenArt.VARCHAR(20))},
                                                             {"Kommentar", New Spalte("Kommentar", DatenArt.LONGTEXT)},
                                                             {"Beschreibung", New Spalte("Bemerkung", DatenArt.LONGTEXT)},
                                                             {"ErweiteterName", New Spalte("", DatenArt.VARCHAR(255))},
                                                             {"AuswaschungsKlasse", New Spalte("AuswaschungKlasse", DatenArt.VARCHAR(2), UUIDArt.Stammdaten)},
                                                             {"PKlasse", New Spalte("", DatenArt.VARCHAR(2), UUIDArt.Stammdaten)},
                                                             {"KKlasse", New Spalte("", DatenArt.VARCHAR(2), UUIDArt.Stammdaten)},
                                                             {"MgKlasse", New Spalte("", DatenArt.VARCHAR(2), UUIDArt.Stammdaten)},
                                                             {"SchlagNr", New Spalte("SchlagNr", DatenArt.INT)},
                                                             {"Ertrag", New Spalte("Ertragserwartung", DatenArt.DOUBLE_)},
                                                             {"Flaeche", New Spalte("Fläche", DatenArt.DOUBLE_)},
                                                             {"Zinssatz", New Spalte("Zinssatz", DatenArt.DOUBLE_)},
                                                             {"Zinsdauer", New Spalte("Zinsdauer", DatenArt.DOUBLE_)},
                                                             {"NettoFlaeche", New Spalte("NettoFläche", DatenArt.DOUBLE_)},
                                                             {"Humusgehalt", New Spalte("Humus", DatenArt.DOUBLE_)},
                                                             {"Erntejahr", New Spalte("Erntejahr", DatenArt.INT)},
                                                             {"NutzNummer", New Spalte("NutzungsNummer", DatenArt.INT)},
                                                             {"WSGZone", New Spalte("WSGZone", DatenArt.INT)},
                                                             {"WSGArt", New Spalte("WSGsan", DatenArt.INT)},
                                                             {"Leguminosenanteil", New Spalte("Leguminosenanteil", DatenArt.DOUBLE_)},
                                                             {"Durchwurzelungstiefe", New Spalte("Durchwurzelungstiefe", DatenArt.INT)},
                                                             {"Ansaatjahr", New Spalte("Ansaatjahr", DatenArt.INT)},
                                                             {"Bodenwertzahl", New Spalte("BodenZahl", DatenArt.INT)},
                                                             {"Wasserfuehrung", New Spalte("Gewässerabstand", DatenArt.INT, UUIDArt.Stammdaten)},
                                                             {"Hangneigung", New Spalte("Hangneigung", DatenArt.INT, UUIDArt.Stammdaten)},
                                                             {"Bundesland", New Spalte("Bundesland", DatenArt.INT)},
                                                             {"QSNummer", New Spalte("", DatenArt.INT)},
                                                             {"Drainage", New Spalte("Drainage", DatenArt.BOOL)},
                                                             {"Saumstruktur", New Spalte("Saumstruktur", DatenArt.BOOL)},
                                                             {"Verfrueht", New Spalte("Verfrüht", DatenArt.INT, UUIDArt.Stammdaten)},
                                                             {"KommentarDrucken", New Spalte("Drucken", DatenArt.BOOL)},
                                                             {"BeschreibungDrucken", New Spalte("", DatenArt.BOOL)},
                                                             {"Satzanbau", New Spalte("", DatenArt.BOOL)},
                                                             {"BioGas", New Spalte("BioGas", DatenArt.BOOL)},
                                                             {"Aktiv", New Spalte("", DatenArt.BOOL)},
                                                             {"AutoDokAktiv", New Spalte("", DatenArt.BOOL)},
                                                             {"DemoSchlag", New Spalte("DemoSchlag", DatenArt.BOOL)},
                                                             {"StrohBergen", New Spalte("", DatenArt.BOOL)},
                                                             {"AppAngelegt", New Spalte("", DatenArt.BOOL)},
                                                             {"LPVertrag", New Spalte("LPVertrag", DatenArt.BOOL)},
                                                             {"GuelleVerbot", New Spalte("GVF", DatenArt.DOUBLE_)},
                                                             {"DuenegeVerbot", New Spalte("DüngeVB", DatenArt.DOUBLE_)},
                                                             {"Nitratgebiet", New Spalte("RoteZone", DatenArt.BOOL)},
                                                             {"NitratgebietKuerzungBefreit", New Spalte("", DatenArt.BOOL)},
                                                             {"Phosphatgebiet", New Spalte("", DatenArt.BOOL)},
                                                             {"ErnterestVKweg", New Spalte("", DatenArt.BOOL)},
                                                             {"NminSpaet", New Spalte("", DatenArt.BOOL)},
                                                             {"Ueberwintert", New Spalte("", DatenArt.BOOL)},
                                                             {"TeilschlagSkizzen", New Spalte("TeilSchlagSkizzen", DatenArt.BOOL)},
                                                             {"Unterglas", New Spalte("", DatenArt.BOOL)},
                                                             {"PoseidonAuschluss", New Spalte("", DatenArt.BOOL)},
                        {"Gemarkung", New Spalte("Gemarkung", DatenArt.UUID,UUIDArt.Gemarkung, "Id")},
                        {"Hauptkultur", New Spalte("Hauptfrucht", DatenArt.UUID, UUIDArt.Kultur, "Id")},
                        {"Vorkultur", New Spalte("Vorfrucht", DatenArt.UUID, UUIDArt.Kultur, "Id")},
                        {"VorVorkultur", New Spalte("VorVorfrucht", DatenArt.UUID, UUIDArt.Kultur, "Id")},
                        {"GeoDaten", New Spalte("GeoDaten", DatenArt.UUID, UUIDArt.GeoDaten, "Id")},
                        {"Betrieb", New Spalte("Betrieb", DatenArt.UUID, UUIDArt.Betrieb, "Id")},
                        {"BioDiversitaet", New Spalte("", DatenArt.UUID, UUIDArt.BioDiversitaet, "Id")},
                        {"Bodenart", New Spalte("Bodenart", DatenArt.VARCHAR(5), UUIDArt.Stammdaten)},
                        {"BodenKlimaRaum", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                        {"WindErosion", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                        {"WasserErosion", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)}
                     }

        Return New Tabelle(Me, "Schlag", "tblSchlagliste", _Arr)
    End Function


    Public Overrides Function Init() As Boolean
        ' The loop below works on whatever SchlagListe holds after the base Init; a False from the
        ' base returns before any linking.
        If Not MyBase.Init() Then Return False
        For Each Schl In SchlagListe.Values
            ' Vornummer is nullable, and its value is looked up in SchlagListe. The link is set in
            ' both directions only when the predecessor exists and is not geloescht, so a deleted
            ' predecessor leaves Vorschlag and FolgeSchlag unset.
            If Schl.Vornummer IsNot Nothing Then
                Dim Vor As Schlag = SchlagListe(Schl.Vornummer)
                If Vor IsNot Nothing AndAlso (Not Vor.geloescht) Then
                    Schl.Vorschlag = Vor
                    Vor.FolgeSchlag = Schl
                End If
            End If
            ' AppSchlagErgaenzen clears AppAngelegt and saves, so a Schlag is completed this way
            ' once and a later Init skips it.
            If (Schl.AppAngelegt) Then
                AppSchlagErgaenzen(Schl)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Kopiert die werden aus der VorNummer in den neuen Schlag, da ein App Schlag nichts kann
    ''' </summary>
    Private Sub AppSchlagErgaenzen(AngelegterSchlag As Schlag)
            Dim Vorschlag As Schlag = Nothing
            ' The predecessor is fetched through Datenmodel.Grunddaten.Schlaege rather than
            ' SchlagListe. Without a Vornummer, or when nothing is found, only the default
            ' Bodenart "sL" is set in the Else branch.
            If AngelegterSchlag.Vornummer.HasValue Then Vorschlag = Datenmodel.Grunddaten.Schlaege(AngelegterSchlag.Vornummer.Value)
            If Vorschlag IsNot Nothing Then
                AngelegterSchlag.Bodenart = Vorschlag.Bodenart
                AngelegterSchlag.Gemarkung = Vorschlag.Gemarkung
                If Vorschlag.BodenUntersuchungsZuordnungen IsNot Nothing Then
                    ' Each soil-test assignment is cloned, given a new Id and pointed at the new
                    ' Schlag, then appended to the new Schlag's existing collection. The
                    ' predecessor's own assignment objects are left unchanged.
                    For Each B In Vorschlag.BodenUntersuchungsZuordnungen
                        Dim C = DirectCast(B.Clone, BUZuodnung)
                        C.CreateNewId()
                        C.Schlag = AngelegterSchlag
                        AngelegterSchlag.BodenUntersuchungsZuordnungen.Add(C)
                    Next
                End If
                If Vorschlag.FlurstueckZuordnungen IsNot Nothing Then
                    ' Unlike the soil tests, the Flurstück assignments replace the collection with
                    ' a fresh one holding only the cloned entries, so any assignments the Schlag
                    ' already had are dropped.
                    AngelegterSchlag.FlurstueckZuordnungen = New ObservableCollection(Of SchlagFlurstueckZuordnung)
                    For Each B In Vorschlag.FlurstueckZuordnungen
                        Dim C = DirectCast(B.Clone, SchlagFlurstueckZuordnung)
                        C.CreateNewId()
                        C.Schlag = AngelegterSchlag
                        AngelegterSchlag.FlurstueckZuordnungen.Add(C)
                    Next
                End If
                ' Properties are copied one by one. Fields not listed here, such as Name, Flaeche,
                ' Hauptkultur, Erntejahr or NutzNummer, keep the values the Schlag was created
                ' with.
                AngelegterSchlag.FLIK = Vorschlag.FLIK
                AngelegterSchlag.ErweiteterName = Vorschlag.ErweiteterName
                AngelegterSchlag.AnzeigeOptionen = Vorschlag.AnzeigeOptionen
                AngelegterSchlag.Beschreibung = Vorschlag.Beschreibung
                AngelegterSchlag.Bodenwertzahl = Vorschlag.Bodenwertzahl
                AngelegterSchlag.Bundesland = Vorschlag.Bundesland
                AngelegterSchlag.Drainage = Vorschlag.Drainage
                AngelegterSchlag.DuenegeVerbot = Vorschlag.DuenegeVerbot
                AngelegterSchlag.Durchwurzelungstiefe = Vorschlag.Durchwurzelungstiefe
                AngelegterSchlag.GuelleVerbot = Vorschlag.GuelleVerbot
                AngelegterSchlag.Humusgehalt = Vorschlag.Humusgehalt
                AngelegterSchlag.LPVertrag = Vorschlag.LPVertrag
                AngelegterSchlag.Nitratgebiet = Vorschlag.Nitratgebiet
                AngelegterSchlag.NitratgebietKuerzungBefreit = Vorschlag.NitratgebietKuerzungBefreit
                AngelegterSchlag.Saumstruktur = Vorschlag.Saumstruktur
                AngelegterSchlag.SmartKey = Vorschlag.SmartKey
                AngelegterSchlag.Hangneigung = Vorschlag.Hangneigung
                AngelegterSchlag.Wasserfuehrung = Vorschlag.Wasserfuehrung
                AngelegterSchlag.WSGArt = Vorschlag.WSGArt
                AngelegterSchlag.WSGZone = Vorschlag.WSGZone
            Else
                AngelegterSchlag.Bodenart = Datenmodel.Stammdaten.Bodenart.GetElement("sL")
            End If

            ' The flag is cleared before Speichern, so the saved record is no longer marked
            ' app-created. Both caches are then cleared so their next read rebuilds from
            ' SchlagListe.
            AngelegterSchlag.AppAngelegt = False
            AngelegterSchlag.Speichern(True, True, Nothing)
            _TrackingSchlaege = Nothing
            _Hofstellen = Nothing
        End Sub

    ''' <summary>
    ''' Time of the last TrackingSchlaege rebuild; it is only consulted on the server to expire the
    ''' cached list.
    ''' </summary>
    Private AlterTrackingSchlagListe As Date
    Private _TrackingSchlaege As List(Of Schlag)
    Public Property TrackingSchlaege As List(Of Schlag)
        Get
            ' The list is rebuilt when it has not been built yet, or on the server when it is more
            ' than 3 seconds old. On a client it stays until the setter, AppSchlagErgaenzen or
            ' UpdateElement clears it.
            If (_TrackingSchlaege Is Nothing OrElse (Datenmodel.IstServer AndAlso DateDiff(DateInterval.Second, AlterTrackingSchlagListe, DateTime.Now) > 3)) Then
                Dim Liste As New List(Of Schlag)
                For Each S In SchlagListe.Values
                    ' Only Schlaege that are Aktiv and have GeoDaten qualify. Each remaining
                    ' Schlag is added by the first of four rules it meets, and Continue For
                    ' prevents double entries.
                    If Not S.Aktiv Then Continue For
                    If S.GeoDaten Is Nothing Then Continue For
                    ' Rule 1: in the current Erntejahr a Dauerkultur main crop is tracked unless
                    ' its KulturKategorie key is "X". If Hauptkultur or any link of the Kategorie
                    ' chain is Nothing, the nullable comparison is not True and the rule does not
                    ' apply.
                    Dim Dauerk = If(S.Erntejahr = DateTime.Now.Year, S.Hauptkultur?.Dauerkultur, False)
                    If (Dauerk AndAlso S.Hauptkultur?.Kulturgruppe?.KulturKategorie?.Key <> "X") Then
                        Liste.Add(S)
                        Continue For
                    End If
                    'Nutzungsbeginn naher als 3 Monate
                    Dim DatumNaher3Monate = S.Erntejahr = DateTime.Now.Year + 1 AndAlso S.Hauptkultur?.Dauerkultur = False
                    If DatumNaher3Monate AndAlso (If(S.AutoDokAktiv, False)) AndAlso S.NutzNummer = 0 Then
                        Liste.Add(S)
                        Continue For
                    End If
                    ' Rule 3: current year, non-permanent crop and NutzNummer 0. Here an unset
                    ' AutoDokAktiv counts as True, so only an explicit False excludes the Schlag.
                    If (If(S.Erntejahr = DateTime.Now.Year, S.Hauptkultur?.Dauerkultur = False, False)) AndAlso (If(S.AutoDokAktiv Is Nothing, True, S.AutoDokAktiv)) AndAlso S.NutzNummer = 0 Then
                        Liste.Add(S)
                        Continue For
                    End If
                    ' Rule 4: current year with NutzNummer above 0 requires AutoDokAktiv to be
                    ' explicitly True; the crop type is not checked here.
                    If (S.Erntejahr = DateTime.Now.Year AndAlso S.NutzNummer > 0 AndAlso (If(S.AutoDokAktiv, False))) Then
                        Liste.Add(S)
                    End If
                Next
                _TrackingSchlaege = Liste
                ' The timestamp is set only after a rebuild, so the 3-second window counts from
                ' the last rebuild, not from the last read.
                AlterTrackingSchlagListe = DateTime.Now
            End If
            Return _TrackingSchlaege
        End Get
        Set(value As List(Of Schlag))
            ' Assigning Nothing forces a rebuild on the next read.
            _TrackingSchlaege = value
        End Set
    End Property

    Private _Hofstellen As List(Of Schlag)
    Public ReadOnly Property Hofstellen As List(Of Schlag)
        Get
            ' The list is built once from shown Schlaege of the current Erntejahr that have
            ' GeoDaten and are marked IstHofstelle. Unlike TrackingSchlaege it has no time-based
            ' expiry; it is rebuilt only after AppSchlagErgaenzen or UpdateElement clear
            ' _Hofstellen.
            If _Hofstellen Is Nothing Then
                _Hofstellen = (From S As Schlag In SchlagListe.Values Where S.Anzeigen AndAlso S.Erntejahr = DateTime.Now.Year AndAlso S.GeoDaten IsNot Nothing AndAlso S.IstHofstelle).ToList
            End If
            Return _Hofstellen
        End Get
    End Property

    ''' <summary>
    ''' Receives a newly built Schlag and its DataRow. When SchlagListe already holds a Schlag with
    ''' the same Id, its related collections and Vorschlag/FolgeSchlag links are moved onto the new
    ''' instance. These are not in the column map, so the new object would otherwise start without
    ''' them.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object
        Dim o As Schlag = o2
        If SchlagListe.ContainsKey(o2.Id) Then
            Dim os = SchlagListe(o2.Id)
            o.BuchungsZuordnungen = os.BuchungsZuordnungen
            o.FlurstueckZuordnungen = os.FlurstueckZuordnungen
            o.Duegebedarfsrechnugen = os.Duegebedarfsrechnugen
            o.BodenUntersuchungsZuordnungen = os.BodenUntersuchungsZuordnungen
            o.SatzListe = os.SatzListe
            o.Vorschlag = os.Vorschlag
            o.FolgeSchlag = os.FolgeSchlag
        End If

        ' Every Schlag gets the display options held in Grunddaten.
        o.AnzeigeOptionen = Datenmodel.Grunddaten.SchlagAnzeigeOptionen

        ' Missing references get defaults: both erosion values take their element 0 and Bodenart
        ' the entry with key "sL".
        If o.WasserErosion Is Nothing Then o.WasserErosion = Datenmodel.Stammdaten.WasserErosion.GetElement(0)
        If o.WindErosion Is Nothing Then o.WindErosion = Datenmodel.Stammdaten.WindErosion.GetElement(0)
        If o.Bodenart Is Nothing Then o.Bodenart = Datenmodel.Stammdaten.Bodenart.GetElement("sL")
        ' Legacy layout: values whose columns differ from the map are read directly from the row,
        ' and Hangneigung and Wasserfuehrung get their element 0 when missing.
        If Tabelle.AccessAlt Then
            o.Aktiv = getDBItem(row, "AktiveNutzung", Nothing)
            Dim SmartKey As String = getDBItem(row, "SmartKey", Nothing)
            ' SmartKey arrives as text. Blank text leaves the property as it is; any other text
            ' must be a valid Guid, otherwise Guid.Parse throws.
            If Not String.IsNullOrWhiteSpace(SmartKey) Then o.SmartKey = Guid.Parse(SmartKey)
            If o.Hangneigung Is Nothing Then o.Hangneigung = Datenmodel.Stammdaten.Hangneigung.GetElement(0)
            If o.Wasserfuehrung Is Nothing Then o.Wasserfuehrung = Datenmodel.Stammdaten.Wasserfuehrung.GetElement(0)
            Dim GemarungsNr As Integer = getDBItem(row, "Gemarkung", Nothing)
            ' Gemarkung is stored as a number here. A value of 0 or below, an already set
            ' Gemarkung or an empty Gemarkungen list skips the search. Otherwise a linear scan
            ' takes the first Gemarkung with that GemarkungsNr, and no match leaves Gemarkung
            ' Nothing.
            If GemarungsNr > 0 AndAlso o.Gemarkung Is Nothing AndAlso Datenmodel.Grunddaten.Gemarkungen.GemarkungsListe.Count > 0 Then
                For Each g In Datenmodel.Grunddaten.Gemarkungen.GemarkungsListe.Values
                    If g.GemarkungsNr = GemarungsNr Then
                        o.Gemarkung = g
                        Exit For
                    End If
                Next
            End If
            If o.Bodenart Is Nothing Then o.Bodenart = Datenmodel.Stammdaten.Bodenart.GetElement("sL")
            ' In the legacy layout the Satz column supplies Satzanbau.
            Dim ob = getDBItem(row, "Satz", Nothing)
            o.Satzanbau = ob
        End If

        Return o
    End Function


    Friend Overrides Sub UpdateElement(o As Object)
        ' After the base update, a Schlag still flagged AppAngelegt is completed from its
        ' predecessor and saved. The data model is then notified, and both cached lists are
        ' cleared last so their next read reflects the change.
        MyBase.UpdateElement(o)
        If o.AppAngelegt Then AppSchlagErgaenzen(o)
        Datenmodel.OnElementUpdate(o)
        _TrackingSchlaege = Nothing
        _Hofstellen = Nothing
    End Sub

End Class

End Namespace
