' Describes communication log entries and their KommunikationsLog table. Each entry can point to a
' Betrieb, a Schlag and a Satz, and has a date, a file name, a long text body, read and sent
' flags, a deletion flag and a document type from the Stammdaten. Unlike the number and cost
' stores, it sets HauptKlasse and overrides no ElementIsCreated.
Namespace GrundDaten
    Public Class KommunikationsLogs
        Inherits DatenMaster
        Public Property LogListe As New ObservableDictionary(Of Guid, KommunikationsLog)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            HauptKlasse = True
            Variablenname = "LogListe"
            MyType = GetType(KommunikationsLog)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.KommunikationsLog
            ' Datei is limited to VARCHAR(110) and Data to LONGTEXT; DokumentTyp is an INT column
            ' tagged with UUIDArt.Stammdaten yet mapped onto a DokumentTyp object.
            Tabelle = New Datenbank.Tabelle(Me, "KommunikationsLog", "",
                      New Dictionary(Of String, Spalte) From {
                      {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.JahresWert)},
                      {"Betrieb", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Betrieb, "Id")},
                      {"Schlag", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Schlag, "Id")},
                      {"Satz", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Satz, "Id")},
                      {"DokumentTyp", New Spalte("", Datenbank.DatenArt.INT, Stuff.KeyFunktionen.UUIDArt.Stammdaten)},
                      {"Datum", New Spalte("", Datenbank.DatenArt.DATETIME)},
                      {"Datei", New Spalte("", Datenbank.DatenArt.VARCHAR(110))},
                      {"Data", New Spalte("Bemerkung", Datenbank.DatenArt.LONGTEXT)},
                      {"Gelesen", New Spalte("", Datenbank.DatenArt.BOOL)},
                      {"Gesendet", New Spalte("", Datenbank.DatenArt.BOOL)},
                      {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)}
                      }, False, Nothing)
        End Sub
        Public Class KommunikationsLog
            Inherits DatenElemetMaster
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property Schlag As Schlaege.Schlag
            Public Property Satz As Saetze.Satz
            Public Property Betrieb As Betriebe.Betrieb
            Public Property Datum As DateTime
            Public Property Datei As String
            ''' <summary>
            ''' Held in the column whose Spalte is built with "Bemerkung", which becomes both its
            ''' AccessName and Name; it is the only non-empty first argument in this table.
            ''' </summary>
            Public Property Data As String
            Public Property Gelesen As Boolean
            Public Property Gesendet As Boolean
            Public Property DokumentTyp As Stammdaten.DokumentTypen.DokumentTyp
        End Class
    End Class
End Namespace
