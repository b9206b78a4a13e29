' Betriebsmittel.Init builds each catalogue with the shared Daten object and calls its Init in a
' fixed sequence. It returns False at the first Init that fails, so any catalogue after that one
' stays Nothing. Cross-links such as Saatgut.KloneZuordnen and the manure movements run only after
' the lists they come after have been loaded. WDJahresMengen reads rows of tblWDJahr and resolves
' the Betrieb and Mittel references into objects that are already loaded. It then passes each
' finished element to JahresStartMengen.addtoMap.
Imports System.Diagnostics.Eventing.Reader
Imports Datenmodel.Grunddaten
Imports Datenmodel.Kultur
Imports Datenmodel.Stammdaten
Imports Datenmodel.Warenlager
Imports Mysqlx
Imports Mysqlx.Crud

Namespace Betriebsmittel
''' <summary>
''' Holds one instance of each catalogue; the properties without an initializer stay Nothing until
''' Init assigns them.
''' </summary>
Public Class Betriebsmittel

    Public Property PSMauflagen As PSMAuflagen
    Public Property Pflanzenschutzmittel As Pflanzenschutzmittel
    Public Property Saatgut As Sorten
    Public Property Mineralduenger As MineralduengerListe
    Public Property Wirtschftsduenger As WirschaftsduengerListe
    Public Property Zwischenfruechte As ZwischenFruechte
    Public Property Wasser As Wasserherkunft
    Public Property Klone As SortenKlone
    Public Property Unterlagen As ObstUnterlagen
    Public Property PSIndikationen As PsIndikationen
    Public Property KulturZuodrdnungen As KulturZuOrdnungen
    Public Property PSAuflagenZuordnungen As PSAuflagenZuordnungen
    Public Property JahresStartMengen As BetriebsmittelJahresStartMengen
    Public Property ZuAbGaenge As ZuAbgaengeMengen
    Public Property Spritbruehe As BetriebsmittelElementMaster
    ''' <summary>
    ''' These three lookups are created empty with the object, and Init does not fill them.
    ''' </summary>
    Public Property kulturCodeToPflanzenschutzmittel As New Dictionary(Of String, Dictionary(Of Guid, PsMittel))
    Public Property kulturCodeToBeizmittel As New Dictionary(Of String, Dictionary(Of Guid, PsMittel))
    Public Property kulturCodeToAusschluss As New Dictionary(Of String, Dictionary(Of Guid, PsMittel))
    '---------------------------------------übergangsvariablen---------------------------------------------
    Friend OrgMatImportID As Dictionary(Of Integer, WirtschaftsDuenger)
    ''' <summary>
    ''' These integer-keyed manure maps, like the one above, are created only when
    ''' Datenmodel.altesAccess is True, so anything that reads them must allow for Nothing.
    ''' </summary>
    Friend OrgMatImportMaterial As Dictionary(Of Integer, WirtschaftsDuenger)
    Friend OrgMatVerweiseWDAltAccessMap As Dictionary(Of Integer, WirtschaftsDuenger)
    Friend OrgMatAltGesamtListe As Dictionary(Of Integer, WirtschaftsDuenger)
    ''' <summary>
    ''' Returns True only if every step succeeds. On a False, the failed catalogue is already
    ''' assigned but every later one is still Nothing, so the object is left half-built.
    ''' </summary>
    Public Function Init(Datenmodel As Daten) As Boolean
        Dim leerGuid As Guid = System.Guid.Parse("00000000-0000-0000-0000-000000000000")
        Saatgut = New Sorten(Datenmodel)
        If Not Saatgut.Init() Then
            Return False
        End If
        Unterlagen = New ObstUnterlagen(Datenmodel)
        If Not Unterlagen.Init() Then
            Return False
        End If
        Klone = New SortenKlone(Datenmodel)
        If Not Klone.Init() Then
            Return False
        End If


        Pflanzenschutzmittel = New Pflanzenschutzmittel(Datenmodel)
        If Not Pflanzenschutzmittel.Init() Then
            Return False
        End If
        PSIndikationen = New PsIndikationen(Datenmodel)
        If Not PSIndikationen.Init() Then
            Return False
        End If
        KulturZuodrdnungen = New KulturZuOrdnungen(Datenmodel)
        If Not KulturZuodrdnungen.Init() Then
            Return False
        End If
        PSAuflagenZuordnungen = New PSAuflagenZuordnungen(Datenmodel)
        If Not PSAuflagenZuordnungen.Init() Then
            Return False
        End If
        ' Spritbruehe is not loaded from storage; it is built here with a fixed name and the
        ' dosing unit that getEinheit(1) returns.
        Spritbruehe = New BetriebsmittelElementMaster With {
            .Name = "Spritzbrühe",
            .DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(1)
        }

        Mineralduenger = New MineralduengerListe(Datenmodel)
        If Not Mineralduenger.Init() Then
            Return False
        End If
        ' Adds one extra entry after the list has loaded, keyed by the same Guid that it is given
        ' as Id, so its key and Id match.
        Mineralduenger.MDListe.Add(leerGuid, New MineralDuenger(Nothing) With {.Id = leerGuid})
        ' The old-format maps are created before Wirtschftsduenger is constructed and loaded.
        If Datenmodel.altesAccess Then
            OrgMatVerweiseWDAltAccessMap = New Dictionary(Of Integer, WirtschaftsDuenger)
            OrgMatAltGesamtListe = New Dictionary(Of Integer, WirtschaftsDuenger)
            OrgMatImportID = New Dictionary(Of Integer, WirtschaftsDuenger)
            OrgMatImportMaterial = New Dictionary(Of Integer, WirtschaftsDuenger)
        End If
        Wirtschftsduenger = New WirschaftsduengerListe(Datenmodel)
        If Not Wirtschftsduenger.Init() Then
            Return False
        End If
        Zwischenfruechte = New ZwischenFruechte(Datenmodel)
        If Not Zwischenfruechte.Init() Then
            Return False
        End If
        Wasser = New Wasserherkunft(Datenmodel)
        If Not Wasser.Init() Then
            Return False
        End If
        ' Called only after Klone and the other catalogues above have finished Init.
        Saatgut.KloneZuordnen()

        JahresStartMengen = New BetriebsmittelJahresStartMengen(Datenmodel)
        If Not JahresStartMengen.Init Then
            Return False
        End If
        ZuAbGaenge = New ZuAbgaengeMengen(Datenmodel)
        If Not ZuAbGaenge.Init Then
            Return False
        End If

        ' This manure movement loader gets ZuAbGaenge's BewegungsListe before its Init runs. It is
        ' a local and is not kept on this object afterwards.
        Dim WDZuAbGaenge As WDZuAbgaengeMengen = New WDZuAbgaengeMengen(Datenmodel)
        WDZuAbGaenge.BewegungsListe = ZuAbGaenge.BewegungsListe
        If Not WDZuAbGaenge.Init Then
            Return False
        End If
        Return True
    End Function

End Class
Public Class WDJahresMengen
    Inherits Datenmodel.DatenMaster


    Public Property StartMengen As ObservableDictionary(Of Guid, BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge)
    ''' <summary>
    ''' Maps tblWDJahr columns to element properties. The Mittel entry has an empty database column
    ''' name, and its primary key comes from WDJid.
    ''' </summary>
    Public Sub New(Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Me.Variablenname = "StartMengen"
        MyType = GetType(BetriebsmittelJahresStartMengen.BetriebsmittelJahresStartMenge)
        Tabelle = New Datenbank.Tabelle(Me, "", "tblWDJahr",
        New Dictionary(Of String, Spalte) From
        {{"Id", New Spalte("WDJid", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Wirtschaftdünger, Nothing, False, False)},
            {"Betrieb", New Spalte("Betrieb", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Betrieb, "Id", False, False)},
            {"Mittel", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Betriebsmittel, "Id", False, True)},
            {"Jahr", New Spalte("Jahr", Datenbank.DatenArt.INT)},
            {"Menge", New Spalte("Menge", Datenbank.DatenArt.DOUBLE_)}}, False, Nothing)
        ' The database kind is set to the old Access format after the table definition is built.
        Me.Tabelle.DatenbankArt = Datenbank.DatenbankArt.AccessAlt
    End Sub
    ''' <summary>
    ''' o is late bound. In the old-format branch, Betrieb, Mittel and parent are set from integer
    ''' keys; otherwise only Mittel is set, from a Guid.
    ''' </summary>
    Protected Overrides Function ElementIsCreated(ByVal o As Object, row As DataRow) As Object
        If Tabelle.AccessAlt Then
            Dim betrieb As Integer = getDBItem(row, "Betrieb", Nothing)
            ' Values 901 to 999, plus 1028, 1156 and 1412, are shifted down by 900 (905 gives 5,
            ' 1028 gives 128). Any other value, such as 12 or 1000, leaves o.Betrieb as it was.
            If (betrieb > 900 AndAlso betrieb < 1000) Or betrieb = 1028 OrElse betrieb = 1156 OrElse betrieb = 1412 Then
                betrieb -= 900
                o.Betrieb = Datenmodel.Grunddaten.Betriebe(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Betrieb, betrieb, Nothing).Value)
            End If
            ' Reads column WDM, which is not among the declared columns. It turns that value into
            ' a Guid with GetUUIDfromValue and looks the Guid up in the loaded manure list.
            o.Mittel = Datenmodel.Betriebsmittel.Wirtschftsduenger(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Wirtschaftdünger, getDBItem(row, "WDM", Nothing), Nothing).Value)
            ' parent is set only in the old-format branch.
            o.parent = Datenmodel.Betriebsmittel.JahresStartMengen
        Else
            ' Here the Mittel column already holds a Guid, so no conversion is needed.
            o.Mittel = Datenmodel.Betriebsmittel.Wirtschftsduenger(CType(getDBItem(row, "Mittel", Nothing), Guid))
        End If
        Return o
    End Function
    ''' <summary>
    ''' Elements are stored in JahresStartMengen's map, not in this object's StartMengen.
    ''' </summary>
    Public Overrides Function addToMap(ByVal o As Object) As Object
        Return Datenmodel.Betriebsmittel.JahresStartMengen.addtoMap(o)
    End Function
End Class
End Namespace
