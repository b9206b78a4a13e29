' Defines the data-model lists for clones, yearly start quantities of operating inputs and mineral
' fertilizers. Each list is a DatenMaster subclass. Its constructor names its dictionary property
' in Variablenname, sets the element type in MyType, and builds a Tabelle that maps element
' property names to Spalte column definitions. The ElementIsCreated overrides post-process each
' element built from a DataRow. Start quantities resolve their referenced input by searching
' several input lists. Mineral fertilizers get units, a standard flag and a scaled price when the
' table is in the AccessAlt form. BetriebsmittelElementMaster supplies the shared name, units and
' a price derived from a stored base price.
Imports System.Windows
Imports Datenmodel.Flaechen
Imports Datenmodel.Stammdaten
Imports Datenmodel.Stuff

Namespace Betriebsmittel


    Public Class SortenKlone
        Inherits DatenMaster

        ''' <summary>
        ''' Elements keyed by Guid; the constructor repeats this property's name in Variablenname,
        ''' so the two must stay in step.
        ''' </summary>
        Property KlonListe As New ObservableDictionary(Of Guid, SortenKlon)

        Sub New(Datenmodel As Daten)

            MyBase.New(Datenmodel)
            Variablenname = "KlonListe"
            MyType = GetType(SortenKlon)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.Klone

            ' Kultur and Sorte store UUIDs of the given kind, with "Id" as the key they refer to;
            ' Name is limited to 30 characters.
            Tabelle = New Datenbank.Tabelle(Me, "Klone", "tblObstMutant", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("MuID", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Klone)},
                {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Name", New Spalte("Mutant", Datenbank.DatenArt.VARCHAR(30))},
                {"Kultur", New Spalte("Kultur", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Kultur, "Id")},
                {"Sorte", New Spalte("Sorte", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Sorte, "Id")}
                                                                    }, False)

        End Sub

        ''' <summary>
        ''' A single clone linking a name to a variety and a crop.
        ''' </summary>
        Public Class SortenKlon
            Inherits DatenElemetMaster
            Property Name As String
            Property Sorte As Sorten.Sorte
            Property Kultur As GrundDaten.Kulturen.Kultur

            ''' <summary>
            ''' Stores the owning list as parent.
            ''' </summary>
            Sub New(P As DatenMaster)
                parent = P
            End Sub

        End Class


    End Class

    Public Class BetriebsmittelJahresStartMengen
        Inherits DatenMaster

        ''' <summary>
        ''' Keyed by Guid, with the name repeated in Variablenname below.
        ''' </summary>
        Property StartMengen As New ObservableDictionary(Of Guid, BetriebsmittelJahresStartMenge)

        Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "StartMengen"
            MyType = GetType(BetriebsmittelJahresStartMenge)

            ' The Mittel column is typed only as a generic Betriebsmittel UUID, so the concrete
            ' input it points to is resolved in ElementIsCreated.
            Tabelle = New Datenbank.Tabelle(Me, "BetriebsmittelJahresStart", "tblBetriebsmittelJahresStart",
                      New Dictionary(Of String, Spalte) From {
                      {"Id", New Spalte("Id", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Betriebsmittel, Nothing, True)},
                      {"Mittel", New Spalte("Mittel", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Betriebsmittel, "Id", True, True)},
                      {"Jahr", New Spalte("Jahr", Datenbank.DatenArt.INT)},
                      {"Betrieb", New Spalte("Betrieb", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Betrieb, "Id")},
                      {"Menge", New Spalte("Menge", Datenbank.DatenArt.DOUBLE_)},
                      {"MengeFix", New Spalte("MengeFix", Datenbank.DatenArt.BOOL)},
                      {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)}
                              }, False)
        End Sub

        ''' <summary>
        ''' Resolves the Mittel UUID by querying the plant-protection, mineral-fertilizer,
        ''' farm-manure, seed and catch-crop lists in that order, taking the first non-Nothing hit.
        ''' If one Guid exists in two lists, the earlier list wins; if none has it, Mittel stays
        ''' Nothing. Because o is typed Object, the assignment to o.Mittel is late-bound.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            Dim id As Guid = getDBItem(row, "Mittel", Datenbank.DatenArt.UUID)
            Dim Mittel As DatenElemetMaster = Datenmodel.Betriebsmittel.Pflanzenschutzmittel(id)
            If Mittel Is Nothing Then Mittel = Datenmodel.Betriebsmittel.Mineralduenger(id)
            If Mittel Is Nothing Then Mittel = Datenmodel.Betriebsmittel.Wirtschftsduenger(id)
            If Mittel Is Nothing Then Mittel = Datenmodel.Betriebsmittel.Saatgut(id)
            If Mittel Is Nothing Then Mittel = Datenmodel.Betriebsmittel.Zwischenfruechte(id)
            o.Mittel = Mittel
            Return o


        End Function

        ''' <summary>
        ''' Runs the base initialisation first and returns False if it fails. For AccessAlt tables
        ''' it then hands this same StartMengen dictionary to a WDJahresMengen instance so its Init
        ''' can work on it. That Init's result is ignored and True is returned.
        ''' </summary>
        Public Overrides Function Init() As Boolean
            If Not MyBase.Init Then Return False
            If Tabelle.AccessAlt Then
                Dim Wd = New WDJahresMengen(Datenmodel)
                Wd.StartMengen = StartMengen
                Wd.Init()
            End If
            Return True
        End Function

        ''' <summary>
        ''' One input's quantity for a year and farm; Menge may be Nothing.
        ''' </summary>
        Public Class BetriebsmittelJahresStartMenge
            Inherits DatenElemetMaster

            Property Jahr As Integer
            Property Menge As Double?
            Property Betrieb As GrundDaten.Betriebe.Betrieb
            Property MengeFix As Boolean
            Property Mittel As BetriebsmittelElementMaster

            Sub New(P As DatenMaster)
                parent = P
            End Sub
        End Class

    End Class
    ''' <summary>
    ''' Common base for operating inputs; MittelTyp is overridden per kind.
    ''' </summary>
    Public Class BetriebsmittelElementMaster
        Inherits DatenElemetMaster
        Property Name As String
        Property DosierEH As Einheiten.Einheit
        Property PreisEH As Einheiten.Einheit
        ''' <summary>
        ''' Preis is GrundPreis scaled by the price unit's factor. With Faktor 100 and GrundPreis
        ''' 0.5, Preis reads 50, and setting Preis to 50 stores 0.5. Without a PreisEH the two are
        ''' equal. A Nothing GrundPreis reads as Nothing.
        ''' </summary>
        Property Preis As Double?
            Get
                If Not PreisEH Is Nothing AndAlso Not GrundPreis Is Nothing Then
                    Return GrundPreis * PreisEH.Faktor
                Else
                    Return GrundPreis
                End If
            End Get
            Set(value As Double?)
                If Not PreisEH Is Nothing Then
                    GrundPreis = value / PreisEH.Faktor
                Else
                    GrundPreis = value
                End If
            End Set
        End Property
        ''' <summary>
        ''' The value actually mapped to the table (column "Preis" in the fertilizer list); Preis is
        ''' derived from it.
        ''' </summary>
        Property GrundPreis As Double?
        ''' <summary>
        ''' Defaults to Undefiniert for subclasses that don't override it.
        ''' </summary>
        Overridable ReadOnly Property MittelTyp As MittelTypen = MittelTypen.Undefiniert

    End Class

    Public Class MineralduengerListe
        Inherits DatenMaster

        Property MDListe As New ObservableDictionary(Of Guid, MineralDuenger)

        Sub New(Datenmodel As Daten)
            MyBase.New(datenmodel)
            HauptKlasse = True
            Variablenname = "MDListe"
            MyType = GetType(MineralDuenger)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.Mineraldünger

            ' DosierEH and PreisEH are INT unit references; the AccessAlt path in ElementIsCreated
            ' sets them directly.
            Tabelle = New Datenbank.Tabelle(Me, "Mineralduenger", "tblDüngemittel", New Dictionary(Of String, Spalte) From {
                {"Id", New Spalte("DüngerID", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Mineraldünger)},
                {"geloescht", New Spalte("Ausblenden", Datenbank.DatenArt.BOOL)},
                {"Standard", New Spalte("", Datenbank.DatenArt.BOOL)},
                {"Name", New Spalte("Düngemittel", Datenbank.DatenArt.VARCHAR(50))},
                {"BWCode", New Spalte("BWCode", Datenbank.DatenArt.VARCHAR(10))},
                {"GrundPreis", New Spalte("Preis", Datenbank.DatenArt.DOUBLE_)},
                {"Dichte", New Spalte("SpezGewicht", Datenbank.DatenArt.DOUBLE_)},
                {"NWirksamkeit", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                {"DosierEH", New Spalte("", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"PreisEH", New Spalte("", Datenbank.DatenArt.INT, KeyFunktionen.UUIDArt.Stammdaten)},
                {"NGehalt", New Spalte("NGehalt", Datenbank.DatenArt.DOUBLE_)},
                {"PGehalt", New Spalte("PGehalt", Datenbank.DatenArt.DOUBLE_)},
                {"KGehalt", New Spalte("KGehalt", Datenbank.DatenArt.DOUBLE_)},
                {"MgGehalt", New Spalte("MgGehalt", Datenbank.DatenArt.DOUBLE_)},
                {"CaGehalt", New Spalte("CaGehalt", Datenbank.DatenArt.DOUBLE_)},
                {"SGehalt", New Spalte("SGehalt", Datenbank.DatenArt.DOUBLE_)},
                {"BGehalt", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                {"ZnGehalt", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                {"MnGehalt", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                {"Fluessig", New Spalte("Flüssig", Datenbank.DatenArt.BOOL)},
                {"BlattDuenger", New Spalte("Blattdünger", Datenbank.DatenArt.BOOL)},
                {"Organisch", New Spalte("OrgDünger", Datenbank.DatenArt.BOOL)}
                            }, False)
        End Sub


        ''' <summary>
        ''' Only for AccessAlt tables. It relies on Fluessig already being filled on o and picks
        ''' unit 1 for liquids, otherwise 2, for both dosing and price. It also reads the raw
        ''' DüngerID column: values below 500 set Standard.
        ''' </summary>
        Protected Overrides Function ElementIsCreated(o As Object, row As DataRow) As Object
            If Tabelle.AccessAlt Then
                Dim Md As MineralDuenger = o
                Md.DosierEH = Datenmodel.Stammdaten.DosierEH.getEinheit(If(Md.Fluessig, 1, 2))
                Md.PreisEH = Datenmodel.Stammdaten.PreisEH.getEinheit(If(Md.Fluessig, 1, 2))

                If getDBItem(row, "DüngerID") < 500 Then
                    Md.Standard = True
                End If

                ' Scales a loaded base price down by 100, e.g. 2500 becomes 25; Nothing is left as
                ' is.
                If Not Md.GrundPreis Is Nothing Then Md.GrundPreis = Md.GrundPreis / 100

            End If
            Return o

        End Function

    End Class

    ''' <summary>
    ''' Fertilizer with nutrient contents, density and N-efficiency.
    ''' </summary>
    Public Class MineralDuenger
        Inherits BetriebsmittelElementMaster
        Property NGehalt As Double
        Property PGehalt As Double
        Property KGehalt As Double
        Property MgGehalt As Double
        Property CaGehalt As Double
        Property SGehalt As Double
        Property MnGehalt As Double
        Property BGehalt As Double
        Property ZnGehalt As Double
        Property Fluessig As Boolean
        ''' <summary>
        ''' Defaults to 1 when no density is loaded.
        ''' </summary>
        Property Dichte As Double = 1
        Private _NWirksamkeit As Double = 1
        ''' <summary>
        ''' Non-organic fertilizers always report 1, whatever was stored. The stored value is kept,
        ''' so with 0.6 stored, the getter returns 1 while Organisch is False and 0.6 once it is
        ''' True.
        ''' </summary>
        Property NWirksamkeit As Double
            Get
                If Not Organisch Then Return 1
                Return _NWirksamkeit
            End Get
            Set(value As Double)
                _NWirksamkeit = value
            End Set
        End Property
        Property BWCode As String
        Property Organisch As Boolean
        Property BlattDuenger As Boolean
        Property Standard As Boolean

        Sub New(P As DatenMaster)
            parent = P
        End Sub

        ''' <summary>
        ''' Marks this element as a mineral fertilizer.
        ''' </summary>
        Public Overrides ReadOnly Property MittelTyp As MittelTypen
            Get
                Return MittelTypen.Mineralduenger
            End Get
        End Property

    End Class

End Namespace
