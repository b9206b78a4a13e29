' Keeps yearly cost records per machine. The constructor describes the JahreskostenMaschinen table
' with a geloescht flag, a Maschine reference, the year and two DOUBLE cost columns, and
' ElementIsCreated attaches each created record to the JahresKostenListe of its Maschine.
Imports Datenmodel.Stammdaten
Namespace GrundDaten
    Public Class JahreskostenMaschinen
        Inherits DatenMaster

        Public Property JahresKostenListe As New ObservableDictionary(Of Guid, JahreskostenMaschine)
        Public Sub New(Datenmodel As Daten)
            MyBase.New(Datenmodel)
            Variablenname = "JahresKostenListe"
            MyType = GetType(JahreskostenMaschine)
            _datenArt = Stuff.KeyFunktionen.UUIDArt.JahreskostenMaschine
            ' The UUID columns use the Spalte overload with a UUIDArt, since the two-argument
            ' constructor raises an error for the UUID type.
            Tabelle = New Datenbank.Tabelle(Me, "JahreskostenMaschinen", "",
                      New Dictionary(Of String, Spalte) From {
                      {"Id", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.JahreskostenMaschine)},
                      {"geloescht", New Spalte("", Datenbank.DatenArt.BOOL)},
                      {"Maschine", New Spalte("", Datenbank.DatenArt.UUID, Stuff.KeyFunktionen.UUIDArt.Maschine, "Id")},
                      {"Jahr", New Spalte("", Datenbank.DatenArt.INT)},
                      {"KostenEH", New Spalte("", Datenbank.DatenArt.DOUBLE_)},
                      {"VariableKosten", New Spalte("", Datenbank.DatenArt.DOUBLE_)}
                     }, False, Nothing)
        End Sub

        Protected Overrides Function ElementIsCreated(o2 As Object, row As DataRow) As Object

            Dim le As JahreskostenMaschine = o2
            ' Without a resolved Maschine the record is not attached, and Nothing is returned.
            If le.Maschine Is Nothing Then Return Nothing
            ' Searches the machine's list linearly by Id; an older instance with the same Id is
            ' removed before the new one is appended, so each Id appears at most once.
            Dim al = le.Maschine.JahresKostenListe.FirstOrDefault(Function(aa) aa.Id = le.Id)
            If Not al Is Nothing Then le.Maschine.JahresKostenListe.Remove(al)
            le.Maschine.JahresKostenListe.Add(le)
            Return le
        End Function

        Public Class JahreskostenMaschine
            Inherits DatenElemetMaster
            Public Sub New(P As DatenMaster)
                parent = P
            End Sub
            Public Property VariableKosten As Double

            Public Property KostenEH As Double

            Public Property Jahr As Integer

            Public Property Maschine As Maschinen.Maschine
        End Class

    End Class
End Namespace
