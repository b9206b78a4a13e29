Imports MySql.Data.MySqlClient
Imports Xunit

' Mono's runtime crashed now and then in its class loader when the test classes ran side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens one farm database on the local MariaDB the way the program does after the login:
''' Daten.createInstance, the login's configuration record pointing at the database server, and
''' Daten.Init on a new, empty database. Daten is one instance per process, so all database
''' tests share it.
''' </summary>
Public Class DatenbankFixture
    Implements IDisposable

    ' Test account of .ci/db.sql; the schema name follows from the farm number (DB<Betrieb>).
    Public Const Server As String = "localhost"
    Public Const Benutzer As String = "proflura_test"
    Public Const Passwort As String = "proflura_test"
    Public Const Betrieb As Integer = 2002001

    Public ReadOnly Daten As Daten
    Public ReadOnly InitErgebnis As Boolean?
    Private ReadOnly ProgrammServer As ProgrammServer

    Public Sub New()
        ' The program reads its data files from its working directory.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ProgrammServer = New ProgrammServer("{""Name"":""Testhof"",""Ort"":""Musterdorf""}")
        Stuff.Http.ServerUrl = ProgrammServer.Url

        ' What the server's DB/CreateDatabase does for a new client: an empty schema.
        Using c As New MySqlConnection($"server={Server};uid={Benutzer};pwd={Passwort};")
            c.Open()
            Using cmd As New MySqlCommand($"DROP DATABASE IF EXISTS DB{Betrieb}; CREATE DATABASE DB{Betrieb};", c)
                cmd.ExecuteNonQuery()
            End Using
        End Using

        Daten = Daten.createInstance(False, 0)
        Daten.BetriebsId = Betrieb
        Daten.ProgrammConfig = New DorreTecConfiguration With {
            .Betrieb = Betrieb, .DBServerPfad = Server, .DBServerUser = Benutzer, .DBServerPWD = Passwort,
            .DatenAppBestand = DatenPfade.ProFluraServer, .DatenRestBestand = DatenPfade.ProFluraServer,
            .DatenAppNeu = DatenPfade.ProFluraServer, .DatenRestNeu = DatenPfade.ProFluraServer,
            .DatenBankStandort = DatenBankStandorte.NeuNichtAngelegt}
        InitErgebnis = Daten.Init(Function(x) True, Betrieb).Result
        ' The background refresh would reload tables while the tests change them.
        Daten.DiensteStoppen()
    End Sub

    ''' <summary>
    ''' One value through the program's own query path.
    ''' </summary>
    Public Function Wert(sql As String) As Object
        Dim dt = Daten.Query(New Datenbank.Query(sql, Datenbank.DatenbankArt.Mysql))
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)(0)
    End Function

    ''' <summary>
    ''' The next start: the database exists now, so Init loads what was saved.
    ''' </summary>
    Public Function Neustart() As Boolean
        Daten.ProgrammConfig.DatenBankStandort = DatenBankStandorte.AllesServer
        Dim ergebnis = Daten.Init(Function(x) True, Betrieb).Result
        Daten.DiensteStoppen()
        Return ergebnis
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ProgrammServer.Dispose()
    End Sub
End Class

<CollectionDefinition("MariaDB")>
Public Class DatenbankSammlung
    Implements ICollectionFixture(Of DatenbankFixture)
End Class
