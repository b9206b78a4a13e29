' Holds stock movements of farm inputs, meaning deliveries in and out, keyed by Guid in
' BewegungsListe, and loads them from "tblBetriebsmittelZuAbgang". The constructor defines the
' columns, and WDZuAbgaengeMengen reuses and extends them. ElementIsCreated attaches the material
' to each ZuAbgangMenge by searching five catalogues in turn. In the old Access format it also
' resolves supplier and receiver: it matches the partner's name against known farms and creates a
' new partner farm when no name matches. writeAllToDatabase recreates the derived table before the
' base write.
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff
Imports Datenmodel.Stuff.KeyFunktionen

Namespace Betriebsmittel

    Public Class ZuAbgaengeMengen
        Inherits DatenMaster

        Public Property BewegungsListe As New ObservableDictionary(Of Guid, ZuAbgangMenge)

        Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "BewegungsListe"

            MyType = GetType(ZuAbgangMenge)
            _datenArt = UUIDArt.Betriebsmittel

            Tabelle = New Tabelle(Me, "", "tblBetriebsmittelZuAbgang",
                                                New Dictionary(Of String, Spalte) From
                {
                    {"Id", New Spalte("Id", DatenArt.UUID, UUIDArt.Betriebsmittel, Nothing, True)},
                    {"Mittel", New Spalte("", DatenArt.UUID, UUIDArt.Betriebsmittel, "Id", False, True)},
                    {"Datum", New Spalte("Datum", DatenArt.DATETIME)},
                    {"Menge", New Spalte("Menge", DatenArt.DOUBLE_)},
                    {"Preis", New Spalte("Preis", DatenArt.DOUBLE_)},
                    {"LieferscheinNr", New Spalte("LieferscheinNr", DatenArt.VARCHAR(25))},
                    {"Lieferant", New Spalte("", DatenArt.UUID, UUIDArt.Betrieb,
                     "Id")},
                    {"Aufnehmer", New Spalte("", DatenArt.UUID, UUIDArt.Betrieb,
                     "Id")},
                    {"geloescht", New Spalte("Ausblenden", DatenArt.BOOL)}
                }, False)

            ' Only the exact base type registers and creates its table here. Subclasses reach this
            ' with a different type name and register themselves after changing the columns.
            If Me.GetType.Name = "ZuAbgaengeMengen" Then
                Tabelle.Name = "ZuAbgaengeMengen".ToLower
                Tabelle.parent.addToMap(Tabelle)
                If Not Tabelle.DatenbankArt = Global.Datenmodel.Datenbank.DatenbankArt.AccessAlt Then Tabelle.create()
            End If

        End Sub

        ''' <summary>
        ''' This relies on "wdzuabgaengemengen" being a key of TabellenListe, which the
        ''' WDZuAbgaengeMengen constructor registers.
        ''' </summary>
        Public Overrides Sub writeAllToDatabase(DatenbankArt As DatenbankArt)
            Dim tab = Datenmodel.Tabellen.TabellenListe("wdzuabgaengemengen")
            tab.DatenbankArt = Datenmodel.Tabellen.getDatenbankArt(tab.Name)
            tab.createOrDrop()

            MyBase.writeAllToDatabase(DatenbankArt)
        End Sub

        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object


            ' The material Guid is tried against Pflanzenschutzmittel, Mineralduenger,
            ' Wirtschftsduenger, Saatgut and Zwischenfruechte in that order, and the first hit
            ' wins. If none matches, Mittel is Nothing.
            Dim MittelID As Guid = getDBItem(row, "Mittel", DatenArt.UUID)
            Dim mitt As DatenElemetMaster = Datenmodel.Betriebsmittel.Pflanzenschutzmittel(MittelID)

            If mitt Is Nothing Then mitt = Datenmodel.Betriebsmittel.Mineralduenger(MittelID)
            If mitt Is Nothing Then mitt = Datenmodel.Betriebsmittel.Wirtschftsduenger(MittelID)
            If mitt Is Nothing Then mitt = Datenmodel.Betriebsmittel.Saatgut(MittelID)
            If mitt Is Nothing Then mitt = Datenmodel.Betriebsmittel.Zwischenfruechte(MittelID)

            o.Mittel = mitt

            If Tabelle.AccessAlt Then
                Dim LieferantName As String = getDBItem(row, "Lieferant")

                Dim Impo As GrundDaten.Betriebe.Betrieb = Nothing
                Dim Zugang As Boolean = getDBItem(row, "Zugang", DatenArt.BOOL)
                ' Names are compared trimmed and lowercased on both sides. The loop does not stop
                ' early, so with duplicate names the last match wins. When nothing matches, a new
                ' partner farm is created with a Kontakt carrying the raw name, flagged from
                ' Zugang, given ids and added to its maps.
                If Not String.IsNullOrWhiteSpace(LieferantName) Then
                    Dim Name As String = LieferantName.ToLower.Trim
                    For Each b In Datenmodel.Grunddaten.Betriebe.BetriebsListe.Values
                        If b.Name.Trim.ToLower = Name Then
                            Impo = b
                        End If
                    Next
                    If Impo Is Nothing Then
                        Impo = New GrundDaten.Betriebe.Betrieb(Datenmodel.Grunddaten.Betriebe)
                        Impo.IstPartner = True
                        If Zugang Then
                            Impo.BetriebsmittelLieferant = True
                        Else
                            Impo.BetriebsmittelAbnehmer = True
                        End If

                        Impo.Kontakt = New GrundDaten.Kontakte.Kontakt(Datenmodel.Grunddaten.Kontakte)
                        Impo.Kontakt.Name = LieferantName
                        Impo.Kontakt.CreateNewId()
                        Datenmodel.Grunddaten.Kontakte.addToMap(Impo.Kontakt)
                        Impo.CreateNewId()
                        Impo.parent.addToMap(Impo)
                    End If

                End If

                Dim BetriebID As Integer = getDBItem(row, "Betrieb")
                ' A zero Betrieb id falls back to farm 1.
                If BetriebID = 0 Then BetriebID = 1
                ' For a Zugang, the own farm receives and the named partner supplies; otherwise
                ' the roles are swapped. An existing matched farm gets the matching supplier or
                ' receiver flag added.
                If Zugang = True Then
                    o.Aufnehmer = Datenmodel.Grunddaten.Betriebe(KeyFunktionen.GetUUIDfromValue(UUIDArt.Betrieb, BetriebID))
                    If Impo IsNot Nothing Then
                        If Impo.BetriebsmittelLieferant = False Then Impo.BetriebsmittelLieferant = True
                        o.Lieferant = Impo
                    End If
                Else
                    o.Lieferant = Datenmodel.Grunddaten.Betriebe(KeyFunktionen.GetUUIDfromValue(UUIDArt.Betrieb, BetriebID))
                    If Impo IsNot Nothing Then
                        If Impo.BetriebsmittelAbnehmer = False Then Impo.BetriebsmittelAbnehmer = True
                        o.Aufnehmer = Impo
                    End If
                End If
            End If


            Return o
        End Function

        Public Class ZuAbgangMenge
            Inherits DatenElemetMaster

            Public Sub New(P As DatenMaster)
                parent = P
            End Sub

            Public Property Datum As Date

            Public Property Mittel As BetriebsmittelElementMaster

            Public Property Menge As Double

            ''' <summary>
            ''' The amount is converted by the dosing unit's factor, for example Menge 2 with Faktor
            ''' 1000 gives 2000. Without a Mittel or a DosierEH, Menge is returned unchanged.
            ''' </summary>
            Public ReadOnly Property GrundMenge As Double
                Get
                    If Mittel?.DosierEH IsNot Nothing Then
                        Return Menge * Mittel.DosierEH.Faktor

                    Else
                        Return Menge

                    End If
                End Get
            End Property

            Public Property Preis As Double?

            Public Property Aufnehmer As Datenmodel.GrundDaten.Betriebe.Betrieb

            Public Property Lieferant As Datenmodel.GrundDaten.Betriebe.Betrieb

            Public Property LieferscheinNr As String
        End Class


    End Class

End Namespace
