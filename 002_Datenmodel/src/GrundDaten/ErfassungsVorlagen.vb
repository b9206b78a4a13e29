Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.Stammdaten

Namespace GrundDaten

    ''' <summary>
    ''' Templates that preset a field-work record: business, machine set, crew member, crop group,
    ''' crop category and area of use, plus Wassermenge and Geschwindigkeit. The boolean columns are
    ''' stored as the flags declared on ErfassungsVorlage.
    ''' </summary>
    Public Class ErfassungsVorlagen
        Inherits DatenMaster

        ''' <summary>
        ''' The constructor hands the shared Daten model to DatenMaster, marks this as a main class
        ''' and describes the table, where each dictionary key is a column name and each Spalte
        ''' gives its stored type and, for references, the UUIDArt and target column "Id".
        ''' </summary>
        Sub New(ByVal Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            ' NameOf keeps this name in step with the VorlagenListe property if that property is
            ' renamed.
            Variablenname = NameOf(VorlagenListe)
            MyType = GetType(ErfassungsVorlage)
            _datenArt = UUIDArt.Erfasssungvorlage
            ' Only Wassermenge and Geschwindigkeit pass "BLand" as the first Spalte argument;
            ' every other column passes an empty string.
            Tabelle = New Tabelle(Me, "ErfassungsVorlagen", "",
                 New Dictionary(Of String, Spalte) From {
                   {"Id", New Spalte("", DatenArt.UUID, UUIDArt.Erfasssungvorlage)},
                   {"geloescht", New Spalte("", DatenArt.BOOL)},
                   {"Betrieb", New Spalte("", DatenArt.UUID, UUIDArt.Betrieb, "Id")},
                   {"MaschinenKombi", New Spalte("", DatenArt.UUID, UUIDArt.MaschinenKombi, "Id")},
                   {"Mitarbeiter", New Spalte("", DatenArt.UUID, UUIDArt.Mitarbeiter, "Id")},
                   {"Kulturgruppe", New Spalte("", DatenArt.UUID, UUIDArt.KulturGruppe, "Id")},
                   {"KulturKategorie", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                   {"Einsatzbereich", New Spalte("", DatenArt.INT, UUIDArt.Stammdaten)},
                   {"Dienstleister", New Spalte("", DatenArt.BOOL)},
                   {"Handarbeiten", New Spalte("", DatenArt.BOOL)},
                   {"Entfaellt", New Spalte("", DatenArt.BOOL)},
                   {"KombiErstellen", New Spalte("", DatenArt.BOOL)},
                   {"Helferstunden", New Spalte("", DatenArt.BOOL)},
                   {"Wassermenge", New Spalte("BLand", DatenArt.DOUBLE_)},
                   {"Geschwindigkeit", New Spalte("BLand", DatenArt.DOUBLE_)}
                   })
        End Sub

        ''' <summary>
        ''' Templates are held by Guid key, and Variablenname names this property, so the two must
        ''' stay together.
        ''' </summary>
        Property VorlagenListe As New ObservableDictionary(Of Guid, ErfassungsVorlage)

        Public Class ErfassungsVorlage
            Inherits DatenElemetMaster

            ''' <summary>
            ''' The owning collection is passed in and stored as parent, so each template is tied to
            ''' the ErfassungsVorlagen instance that created it.
            ''' </summary>
            Sub New(ByVal P As DatenMaster)
                parent = P
            End Sub
            ''' <summary>
            ''' These references are resolved by Id through the UUIDArt given for each column.
            ''' KulturKategorie and Einsatzbereich are stored as INT Stammdaten keys.
            ''' </summary>
            Public Property Betrieb As Betriebe.Betrieb
            Public Property Kulturgruppe As KulturGruppen.KulturGruppe
            Public Property MaschinenKombi As MaschinenKombinationen.MaschinenKombi
            Public Property Mitarbeiter As Mitarbeitende.Mitarbeiter
            ''' <summary>
            ''' These five flags correspond by name to the BOOL columns declared in the table.
            ''' </summary>
            Public Property Handarbeiten As Boolean
            Public Property Dienstleister As Boolean
            Public Property KombiErstellen As Boolean
            Public Property Helferstunden As Boolean
            Public Property Entfaellt As Boolean

            ''' <summary>
            ''' Both values correspond to DOUBLE_ columns.
            ''' </summary>
            Public Property Wassermenge As Double
            Public Property Geschwindigkeit As Double


            Public Property KulturKategorie As KulturKategorien.KulturKategorie
            ''' <summary>
            ''' Einsatzbereich uses the general StammdatenElement type, while KulturKategorie uses
            ''' its specific class, although both columns are declared the same way.
            ''' </summary>
            Public Property Einsatzbereich As StammdatenMaster.StammdatenElement
        End Class
    End Class
End Namespace
