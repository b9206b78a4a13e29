' Loads manure and organic-material movements as a specialisation of ZuAbgaengeMengen. The
' constructor takes the inherited column set, points it at its own table name and at the Access
' table "tblOrgZuAbgang", and adds columns for nutrients, dry matter and text. Init builds the
' integer remapping when the table is in the old Access format, then sets BewegungsListe to the
' MapObject of Datenmodel.Betriebsmittel.ZuAbGaenge and calls the base Init. ElementIsCreated
' fills each WdZuAbgangMenge with its farms and its material. In the old format these come from
' legacy integer ids; in other formats the material comes from a UUID.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Betriebsmittel

    Public Class WDZuAbgaengeMengen
        Inherits ZuAbgaengeMengen

        ''' <summary>
        ''' Maps legacy material ids to Wirtschaftdünger ids. It is created only by
        ''' FuelleUmschluesselung, which runs only in the old Access format, and ElementIsCreated
        ''' reads it only in that format.
        ''' </summary>
        Private Umschluessung As Dictionary(Of Integer, Integer)

        ''' <summary>
        ''' The base constructor builds the columns but does not register them, because the runtime
        ''' type name is not "ZuAbgaengeMengen". This constructor renames, registers and creates the
        ''' table itself, after all columns are adjusted.
        ''' </summary>
        Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Me.Datenmodel = Datenmodel
            HauptKlasse = True

            MyType = GetType(WdZuAbgangMenge)


            _datenArt = UUIDArt.Betriebsmittel

            Tabelle.Name = "WDZuAbgaengeMengen".ToLower
            Tabelle.dataParent = Me
            Tabelle.AccessName = "tblOrgZuAbgang"
            ' For the Access source, Id is read from "OrgId" as a plain value rather than a UUID.
            ' The listed columns get an empty AccessName, the same value the base table gives
            ' Mittel, Lieferant and Aufnehmer.
            For Each s In Tabelle.spalten
                Select Case s.Key
                    Case "Id"
                        s.Value.AccessName = "OrgId"
                        s.Value.AccessHatUUID = False
                    Case "Preis", "IstZugang", "Partner", "LieferscheinNr", "Mittel", "geloescht", "Aufnehmer"
                        s.Value.AccessName = ""
                End Select
            Next
            Tabelle.spalten.Add("NGehalt", New Spalte("N", DatenArt.DOUBLE_) With {.Name = "NGehalt"})
            Tabelle.spalten.Add("PGehalt", New Spalte("P", DatenArt.DOUBLE_) With {.Name = "PGehalt"})
            Tabelle.spalten.Add("KGehalt", New Spalte("K", DatenArt.DOUBLE_) With {.Name = "KGehalt"})
            Tabelle.spalten.Add("MgGehalt", New Spalte("Mg", DatenArt.DOUBLE_) With {.Name = "MgGehalt"})
            Tabelle.spalten.Add("NH4Gehalt", New Spalte("NH4", DatenArt.DOUBLE_) With {.Name = "NH4Gehalt"})
            ' Simuliert has an empty first argument and is set in ElementIsCreated from the legacy
            ' farm ids instead.
            Tabelle.spalten.Add("Simuliert", New Spalte("", DatenArt.BOOL) With {.Name = "Simuliert"})
            Tabelle.spalten.Add("NTier", New Spalte("NTier", DatenArt.DOUBLE_))
            Tabelle.spalten.Add("TS", New Spalte("TS", DatenArt.DOUBLE_))
            Tabelle.spalten.Add("BWCode", New Spalte("BWCode", DatenArt.VARCHAR(8)))
            Tabelle.spalten.Add("Kommentar", New Spalte("Kommentar", DatenArt.VARCHAR(255)))
            Tabelle.spalten.Add("Zusammensetzung", New Spalte("Zusammensetzung", DatenArt.VARCHAR(255)))
            Tabelle.spalten.Add("Transporteur", New Spalte("Transporteur", DatenArt.UUID, UUIDArt.Betrieb, "Id"))
            ' Registration comes only after every column has been added, so the map holds the full
            ' column set; creation is skipped for the old Access format.
            Tabelle.parent.addToMap(Tabelle)
            If Not Tabelle.DatenbankArt = Global.Datenmodel.Datenbank.DatenbankArt.AccessAlt Then Tabelle.create()
        End Sub

        ''' <summary>
        ''' Umschluessung must exist before any old-format row reaches ElementIsCreated, because the
        ''' material fallback there reads it without a null check.
        ''' </summary>
        Public Overrides Function Init() As Boolean
            If Tabelle.AccessAlt Then FuelleUmschluesselung()
            BewegungsListe = Datenmodel.Betriebsmittel.ZuAbGaenge.MapObject

            Return MyBase.Init()
        End Function

        ''' <summary>
        ''' Writes nothing for this subclass. The base writeAllToDatabase recreates the
        ''' "wdzuabgaengemengen" table before its own write.
        ''' </summary>
        Public Overrides Sub writeAllToDatabase(DatenbankArt As DatenbankArt)
        End Sub

        'noetig ist, das hier abzublasen, da ZuAbgaengeMengen hinzugefuegt wurden
        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object


            If Tabelle.AccessAlt Then
                Dim o As WdZuAbgangMenge = o2
                Dim BereichzuFruecht As Integer = getDBItem(row, "Bereich")
                Dim BetriebID_ As Integer = getDBItem(row, "Verbund")
                Dim LieferanteID_ As Integer = getDBItem(row, "AufAbNehmer")
                Dim BetriebID As Integer = getDBItem(row, "Betrieb")
                Dim MittelID_ As Integer = getDBItem(row, "DüngerID")

                ' Legacy material ids 1–4 become 7, 8, 9 and 5. The checks run in sequence, but no
                ' target is itself remapped, so each id changes at most once. Negative ids yield
                ' Nothing, and zero passes on.
                If MittelID_ = 1 Then MittelID_ = 7
                If MittelID_ = 2 Then MittelID_ = 8
                If MittelID_ = 3 Then MittelID_ = 9
                If MittelID_ = 4 Then MittelID_ = 5
                If MittelID_ < 0 Then Return Nothing
                ' If the Verbund id, turned into a Betriebsmittel UUID, is already a key of
                ' ZuAbGaenge.BewegungsListe, the row returns Nothing instead of an element.
                If BetriebID_ > 0 Then
                    If Datenmodel.Betriebsmittel.ZuAbGaenge.BewegungsListe.ContainsKey(KeyFunktionen.GetUUIDfromValue(UUIDArt.Betriebsmittel, BetriebID_)) Then
                        Return Nothing
                    End If
                End If

                ' Farm ids 901–999 and 1028, 1156 and 1412 are shifted down by 900 and mark the
                ' row as Simuliert; for example 950 becomes 50 and 1028 becomes 128. Either the
                ' Betrieb id or the AufAbNehmer id alone is enough to set the flag.
                If BetriebID > 900 And BetriebID < 1000 OrElse
                   BetriebID = 1028 OrElse BetriebID = 1156 OrElse BetriebID = 1412 Then
                    BetriebID -= 900
                    o.Simuliert = True
                End If
                If LieferanteID_ > 900 And LieferanteID_ < 1000 OrElse
                   LieferanteID_ = 1028 OrElse LieferanteID_ = 1156 OrElse LieferanteID_ = 1412 Then
                    LieferanteID_ -= 900
                    o.Simuliert = True
                End If


                ' For Bereich 2, 3 or 6, Betrieb is the receiver and AufAbNehmer the supplier. For
                ' other areas, a simulated row only sets the receiver from Betrieb. An ordinary
                ' row reverses the roles: Betrieb supplies and AufAbNehmer receives. A zero id
                ' leaves that party unset.
                If BereichzuFruecht = 2 Or BereichzuFruecht = 3 Or BereichzuFruecht = 6 Then
                    If BetriebID <> 0 Then o.Aufnehmer = Datenmodel.Grunddaten.Betriebe(KeyFunktionen.GetUUIDfromValue(UUIDArt.Betrieb, BetriebID)) 'Simulierte Betriebe kommen von einem Betrieb, oder gehen
                    If LieferanteID_ <> 0 Then o.Lieferant = Datenmodel.Grunddaten.Betriebe(KeyFunktionen.GetUUIDfromValue(UUIDArt.Betrieb, LieferanteID_))
                Else
                    If o.Simuliert = True Then
                        If BetriebID <> 0 Then o.Aufnehmer = Datenmodel.Grunddaten.Betriebe(KeyFunktionen.GetUUIDfromValue(UUIDArt.Betrieb, BetriebID))
                    Else
                        If BetriebID <> 0 Then o.Lieferant = Datenmodel.Grunddaten.Betriebe(KeyFunktionen.GetUUIDfromValue(UUIDArt.Betrieb, BetriebID))
                        If LieferanteID_ <> 0 Then o.Aufnehmer = Datenmodel.Grunddaten.Betriebe(KeyFunktionen.GetUUIDfromValue(UUIDArt.Betrieb, LieferanteID_))
                    End If
                End If

                ' Material ids above 100000 are taken as Wirtschaftdünger UUIDs. Ids from 1001 to
                ' 100000 must be in OrgMatImportMaterial, or the row is logged and returns
                ' Nothing. Smaller ids go through the fallback chain below.
                If MittelID_ > 100000 Then
                    o.Mittel = Datenmodel.Betriebsmittel.Wirtschftsduenger(KeyFunktionen.GetUUIDfromValue(UUIDArt.Wirtschaftdünger, MittelID_))

                ElseIf MittelID_ > 1000 Then
                    If Not Datenmodel.Betriebsmittel.OrgMatImportMaterial.ContainsKey(MittelID_) Then
                        Print.LogLokal("Datenmodel -> WdZuAbgang -> Material nicht vorhanden " & MittelID_)
                        Return Nothing
                    Else
                        o.Mittel = Datenmodel.Betriebsmittel.OrgMatImportMaterial.Item(MittelID_)
                    End If
                Else
                    ' Fallback order: OrgMatAltGesamtListe, then a NaWaRo UUID, then the
                    ' Umschluessung target as a Wirtschaftdünger (for example 15 becomes 38), then
                    ' the id itself as a Wirtschaftdünger, then OrgMatVerweiseWDAltAccessMap. The
                    ' first non-Nothing result wins.
                    If Datenmodel.Betriebsmittel.OrgMatAltGesamtListe.ContainsKey(MittelID_) Then
                        o.Mittel = Datenmodel.Betriebsmittel.OrgMatAltGesamtListe.Item(MittelID_)
                    Else
                        o.Mittel = Datenmodel.Betriebsmittel.Wirtschftsduenger(KeyFunktionen.GetUUIDfromValue(UUIDArt.NaWaRo, MittelID_))
                        If o.Mittel Is Nothing AndAlso Umschluessung.ContainsKey(MittelID_) Then
                            o.Mittel = Datenmodel.Betriebsmittel.Wirtschftsduenger(KeyFunktionen.GetUUIDfromValue(UUIDArt.Wirtschaftdünger, Umschluessung.Item(MittelID_)))
                        End If
                        If o.Mittel Is Nothing Then o.Mittel = Datenmodel.Betriebsmittel.Wirtschftsduenger(KeyFunktionen.GetUUIDfromValue(UUIDArt.Wirtschaftdünger, MittelID_))
                        If o.Mittel Is Nothing Then
                            If Datenmodel.Betriebsmittel.OrgMatVerweiseWDAltAccessMap.ContainsKey(MittelID_) Then

                                o.Mittel = Datenmodel.Betriebsmittel.OrgMatVerweiseWDAltAccessMap.Item(MittelID_)
                            End If
                        End If

                    End If
                End If
                ' Any old-format row whose material stays unresolved returns Nothing instead of
                ' the element.
                If o.Mittel Is Nothing Then Return Nothing

                Return o2
            Else
                ' Outside the old format, Mittel is looked up only among Wirtschaftsduenger. The
                ' other catalogues the base override tries are not consulted, so Mittel can stay
                ' Nothing here.
                Dim MittelID As Guid = getDBItem(row, "Mittel", DatenArt.UUID)
                o2.Mittel = Datenmodel.Betriebsmittel.Wirtschftsduenger(MittelID)
                Return o2
            End If


        End Function

        ''' <summary>
        ''' A new dictionary is created on every call, so repeated calls never hit a duplicate-key
        ''' exception from Add. Keys 10 to 30 each appear once; 15 and 16 both map to 38, and 25 and
        ''' 26 both map to 42.
        ''' </summary>
        Private Sub FuelleUmschluesselung()
            Umschluessung = New Dictionary(Of Integer, Integer)
            Umschluessung.Add(10, 14)
            Umschluessung.Add(11, 17)
            Umschluessung.Add(12, 8)
            Umschluessung.Add(13, 11)
            Umschluessung.Add(14, 20)
            Umschluessung.Add(15, 38)
            Umschluessung.Add(16, 38)
            Umschluessung.Add(17, 53)
            Umschluessung.Add(18, 22)
            Umschluessung.Add(19, 25)
            Umschluessung.Add(20, 28)
            Umschluessung.Add(21, 31)
            Umschluessung.Add(22, 40)
            Umschluessung.Add(23, 41)
            Umschluessung.Add(24, 54)
            Umschluessung.Add(25, 42)
            Umschluessung.Add(26, 42)
            Umschluessung.Add(27, 43)
            Umschluessung.Add(28, 45)
            Umschluessung.Add(29, 51)
            Umschluessung.Add(30, 52)
        End Sub

        ''' <summary>
        ''' Its property names match the column keys added in the constructor, such as NGehalt, TS
        ''' and Transporteur.
        ''' </summary>
        Public Class WdZuAbgangMenge
            Inherits ZuAbgangMenge

            Sub New(P As DatenMaster)
                MyBase.New(P)

            End Sub

            ''' <summary>
            ''' Nullable, so a missing content value stays distinct from zero.
            ''' </summary>
            Public Property NGehalt As Double?
            Public Property PGehalt As Double?
            Public Property KGehalt As Double?
            Public Property MgGehalt As Double?
            Public Property NH4Gehalt As Double?
            Public Property TS As Double?
            Public Property BWCode As String
            Public Property NTier As Double?
            Public Property Simuliert As Boolean
            Public Property Transporteur As GrundDaten.Betriebe.Betrieb
            Public Property Kommentar As String
            Public Property Zusammensetzung As String

        End Class


    End Class

End Namespace
