Imports Datenmodel.Stammdaten

Namespace GrundDaten
    Public Class MaschinenISOxml
        Inherits DatenMaster

        ''' <summary>
        ''' Entries are keyed by Guid, and the key name "ISOxmlMachinenListe" set in the constructor
        ''' is spelled exactly like this property.
        ''' </summary>
        Public Property ISOxmlMachinenListe As New ObservableDictionary(Of Guid, MaschineISOxml)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "ISOxmlMachinenListe"
            ' MaschineISOxml is the element type whose instances fill the dictionary above.
            MyType = GetType(MaschineISOxml)
            ' This is the same UUID kind that the table's "Id" column is declared with, so the
            ' collection and its key column agree.
            _datenArt = Stuff.KeyFunktionen.UUIDArt.MaschineISOxml
            ' Name and ClientName are VARCHAR(35) columns, so values longer than 35 characters do
            ' not fit.
            Tabelle = New Datenbank.Tabelle(Me, "MaschineISOxml", "",
                      New Dictionary(Of String, Spalte) From {
                      {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.MaschineISOxml)},
                      {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                      {"Ignorieren", New Spalte("", Datenbank.DatenArt.BOOL)},
                      {"Maschine", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Maschine, "Id")},
                      {"Name", New Spalte("", Datenbank.DatenArt.VARCHAR(35))},
                      {"ClientName", New Spalte("", Datenbank.DatenArt.VARCHAR(35))}
                     }, False, Nothing)
        End Sub
        ''' <summary>
        ''' A machine as known from ISO-XML, optionally linked to a Maschine through the "Maschine"
        ''' UUID column.
        ''' </summary>
        Public Class MaschineISOxml
            Inherits DatenElemetMaster

            ''' <summary>
            ''' Each element keeps the DatenMaster that created it in parent.
            ''' </summary>
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property Name As String
            Public Property ClientName As String
            ''' <summary>
            ''' This is held as an object here, while the table's "Maschine" column stores only a
            ''' UUID that refers to the machine's "Id".
            ''' </summary>
            Public Property Maschine As Maschinen.Maschine
            ''' <summary>
            ''' This matches the "Ignorieren" BOOL column, whereas the "geloescht" column has no
            ''' property declared in this class.
            ''' </summary>
            Public Property Ignorieren As Boolean
        End Class
    End Class
End Namespace
