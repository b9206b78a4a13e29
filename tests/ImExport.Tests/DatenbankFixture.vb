Imports MySql.Data.MySqlClient

' The jobs read and write the shared data model (Daten.Instance), so the tests run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Opens one farm database on the local MariaDB the way the program does after the login
''' (Daten.createInstance, the login's configuration, Daten.Init on a new, empty database), with a
''' farm and the current year chosen. Daten is one instance per process, so all tests share it.
''' </summary>
Public Class DatenbankFixture
    Implements IDisposable

    ' Test account of .ci/db.sql; the schema name follows from the farm number (DB<Betrieb>).
    Public Const Server As String = "localhost"
    Public Const Benutzer As String = "proflura_test"
    Public Const Passwort As String = "proflura_test"
    Public Const Betrieb As Integer = 2005001

    Public ReadOnly Daten As Daten
    Private ReadOnly ProgrammServer As ProgrammServer

    Public Sub New()
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        ProgrammServer = New ProgrammServer("{""Name"":""Testhof"",""Ort"":""Musterdorf""}")
        Stuff.Http.ServerUrl = ProgrammServer.Url

        Ausfuehren($"DROP DATABASE IF EXISTS DB{Betrieb}; CREATE DATABASE DB{Betrieb};")

        Daten = Daten.createInstance(False, 0)
        Daten.BetriebsId = Betrieb
        Daten.ProgrammConfig = New DorreTecConfiguration With {
            .Betrieb = Betrieb, .DBServerPfad = Server, .DBServerUser = Benutzer, .DBServerPWD = Passwort,
            .DatenAppBestand = DatenPfade.ProFluraServer, .DatenRestBestand = DatenPfade.ProFluraServer,
            .DatenAppNeu = DatenPfade.ProFluraServer, .DatenRestNeu = DatenPfade.ProFluraServer,
            .DatenBankStandort = DatenBankStandorte.NeuNichtAngelegt}
        If Not Daten.Init(Function(x) True, Betrieb).Result Then Throw New InvalidOperationException("Daten.Init failed")
        Daten.DiensteStoppen()
        Daten.AktuellesJahr = Now.Year
        Daten.AktuellerBetrieb = Daten.Grunddaten.Betriebe.BetriebsListe.Values.First
    End Sub

    ''' <summary>SQL on the test server, outside the program (test set-up and read-back).</summary>
    Public Shared Sub Ausfuehren(sql As String, Optional db As String = Nothing)
        Using c As New MySqlConnection($"server={Server};uid={Benutzer};pwd={Passwort};" & If(db Is Nothing, "", $"database={db};"))
            c.Open()
            Using cmd As New MySqlCommand(sql, c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>A field of the current farm, saved as the program saves its records.</summary>
    Public Function NeuerSchlag(name As String, nr As Integer, Optional jahr As Integer = 0, Optional kulturNr As Integer = 116) As GrundDaten.Schlaege.Schlag
        Dim s As New GrundDaten.Schlaege.Schlag(Daten.Grunddaten.Schlaege)
        s.CreateNewId()
        s.Name = name
        s.SchlagNr = nr
        s.Flaeche = 2.5
        s.Erntejahr = If(jahr = 0, Now.Year, jahr)
        s.Hauptkultur = Daten.Grunddaten.Kulturen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, kulturNr).Value)
        s.Betrieb = Daten.AktuellerBetrieb
        Daten.Query(s.Speichern(False, True), True)
        Return s
    End Function

    ''' <summary>One value read through the program's own query path.</summary>
    Public Function Wert(sql As String) As Object
        Dim dt = Daten.Query(New Datenbank.Query(sql, Datenbank.DatenbankArt.Mysql))
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
        Return dt.Rows(0)(0)
    End Function

    ''' <summary>A field of this year with its outline, saved; tracking reads the fields anew.</summary>
    Public Function SchlagMitUmriss(name As String, nr As Integer, umriss As String) As GrundDaten.Schlaege.Schlag
        Dim schlag = NeuerSchlag(name, nr)
        schlag.GeoDaten = New GrundDaten.GeoDaten.GeoData(Daten.Grunddaten.GeoDaten) With {.GData = umriss}
        schlag.GeoDaten.CreateNewId()
        Daten.Query(schlag.GeoDaten.Speichern(False, True), True)
        Daten.Grunddaten.Schlaege.TrackingSchlaege = Nothing
        Return schlag
    End Function

    ''' <summary>A known ISOXML machine used alone in the combination, saved with it.</summary>
    Public Sub BekannteMaschine(clientName As String, name As String, kombi As GrundDaten.MaschinenKombinationen.MaschinenKombi)
        Dim iso As New GrundDaten.MaschinenISOxml.MaschineISOxml(Daten.Grunddaten.MaschinenISOxml) With {.ClientName = clientName, .Name = name}
        iso.CreateNewId()
        kombi.CreateNewId()
        Dim solo As New GrundDaten.MaschinenISOsolo.MaschineISOsolo(Daten.Grunddaten.MaschinenISOsolo) With {.ISOMaschine = iso, .MaschinenKombiation = kombi}
        solo.CreateNewId()
        For Each r In New DatenElemetMaster() {iso, kombi, solo}
            Daten.Query(r.Speichern(False, True), True)
        Next
    End Sub

    ''' <summary>Orders the field's sample from the lab through the order's own sample choice (Valnonia.ValnoniaFtpClient set to a port on this machine that takes the connection and hangs up), with the handler on RaisError; True once the lab was called.</summary>
    Public Function ProbeBeimLaborBestellen(bestellung As Valnonia.BOLAPerstellen, schlag As GrundDaten.Schlaege.Schlag, h As Daten.RaisErrorEventHandler) As Boolean
        AddHandler Daten.RaisError, h
        Dim server As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        server.Start()
        Dim verbunden = server.AcceptTcpClientAsync().ContinueWith(Sub(t) t.Result.Close())
        Dim vorher = (Valnonia.ValnoniaFtpClient.Host, Valnonia.ValnoniaFtpClient.Port)
        Try
            Valnonia.ValnoniaFtpClient.Host = "localhost"
            Valnonia.ValnoniaFtpClient.Port = CType(server.LocalEndpoint, Net.IPEndPoint).Port
            bestellung.ProbeBestellen(schlag)
        Finally
            RemoveHandler Daten.RaisError, h
            server.Stop()
            Valnonia.ValnoniaFtpClient.Host = vorher.Host
            Valnonia.ValnoniaFtpClient.Port = vorher.Port
        End Try
        Return verbunden.Wait(5000)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ProgrammServer.Dispose()
    End Sub
End Class

''' <summary>
''' Base of the tests on the farm database: the program's German number and date format.
''' </summary>
<Collection("MariaDB")>
Public MustInherit Class DatenbankTest
    Protected ReadOnly f As DatenbankFixture

    Protected Sub New(fixture As DatenbankFixture)
        f = fixture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
    End Sub

    Protected Shared Function Datei(name As String) As String
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Daten", name)
    End Function
End Class

<CollectionDefinition("MariaDB")>
Public Class DatenbankSammlung
    Implements ICollectionFixture(Of DatenbankFixture)
End Class
