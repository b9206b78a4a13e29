''' <summary>
''' Drives periodic work for one Daten model. start launches an async loop, run, that wakes about
''' every 500 ms. Each pass writes out the version-list entries that addTable collected, and on a
''' client it also refreshes all tables every 10 seconds. singleRun performs one manual step
''' instead, and it is the only path in this class by which a server refreshes tables. The updating
''' flag, the CancellationTokenSource and the two next-run times are shared by all of these, and
''' Stoppen ends the loop.
''' </summary>
Public Class Updater
    ''' <summary>
    ''' Refresh intervals: 10 s on a client and 2 s on the server. The version-list tick is 500 ms.
    ''' </summary>
    Private intervallUpdate As Integer = 10
    Private intervallUpdateServer As Integer = 2
    Private intervallVersionsliste As Integer = 500
    Private nextUpdate As DateTime
    Private nextVersionsliste As DateTime
    Private Datenmodel As Daten
    Private updating As Boolean = False
    Private token As Threading.CancellationTokenSource

    Public ReadOnly Property IsUpdating
        Get
            Return updating
        End Get
    End Property

    ''' <summary>
    ''' The updating check comes before the model is touched, so calls made before start, or after
    ''' Stoppen, do nothing. A change to the table held in Tabellen.Tabelle is not recorded. Each
    ''' call sets the entry's due time 1.1 s ahead, so a burst of changes gives one version write.
    ''' For example, changes at t = 0 and t = 0.8 s make the entry due at 1.9 s, and the first tick
    ''' after that writes it. Exceptions are swallowed.
    ''' </summary>
    Public Sub addTable(Tabelle As Datenbank.Tabelle)
        If Tabelle IsNot Nothing AndAlso updating AndAlso Tabelle IsNot Datenmodel.Tabellen.Tabelle Then
            Dim velzi = Now.AddMilliseconds(1100)
            Try
                If Versionsliste.ContainsKey(Tabelle.Name) Then
                    Versionsliste(Tabelle.Name).time = velzi
                Else
                    Versionsliste(Tabelle.Name) = New UpdateElement(Tabelle, velzi)
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Sub New()



    End Sub
    ''' <summary>
    ''' Only the first call stores the model; later calls keep the stored one. A second start while
    ''' the loop is running returns at once. A token that Stoppen cancelled is replaced, so the loop
    ''' can be restarted. The first tick comes after 500 ms, and the first table refresh on a client
    ''' after 10 s.
    ''' </summary>
    Public Sub start(Datenmodel As Daten)
        If Me.Datenmodel Is Nothing Then
            init(Datenmodel)
        End If
        If updating Then Exit Sub
        If token.IsCancellationRequested Then token = New Threading.CancellationTokenSource

        updating = True
        nextUpdate = Now.AddSeconds(intervallUpdate)
        nextVersionsliste = Now.AddMilliseconds(intervallVersionsliste)
        run()
    End Sub
    ''' <summary>
    ''' The first call only prepares: it stores the model, runs Tabellen.Init and makes both
    ''' schedules due now, without refreshing anything. Later calls made before nextUpdate update
    ''' only those tables whose dataParent has komplettGelesen = 1. Once nextUpdate is due, a call
    ''' runs a full refresh, and that refresh also moves nextUpdate forward.
    ''' </summary>
    Public Sub singleRun(Datenmodel As Daten)
        If Me.Datenmodel Is Nothing Then
            init(Datenmodel)
            Datenmodel.Tabellen.Init()
            nextUpdate = Now
            nextVersionsliste = Now
        ElseIf nextUpdate > Now Then
            For Each tabelle In Datenmodel.Tabellen.TabellenListe.Values
                If tabelle?.dataParent?.komplettGelesen = 1 Then
                    tabelle.dataParent.Update()
                End If
            Next
        Else
            _runDatenmodel()
        End If
    End Sub

    ''' <summary>
    ''' Pairs a changed table with the time at which its version entry is due.
    ''' </summary>
    Public Class UpdateElement
        Public Tabelle As Datenbank.Tabelle
        Public time As DateTime
        Public Sub New(Tabelle As Datenbank.Tabelle, time As DateTime)
            Me.Tabelle = Tabelle
            Me.time = time
        End Sub

    End Class
    Private Sub init(Datenmodel As Daten)
        Me.Datenmodel = Datenmodel
        Me.token = New Threading.CancellationTokenSource
    End Sub
    Private Versionsliste As New Dictionary(Of String, UpdateElement)
    ''' <summary>
    ''' First collects the entries that are due, then sends one version UPDATE per table in a single
    ''' Query call. Entries are removed only after that call returns, because changing the
    ''' dictionary while enumerating it would throw. If the loop fails part way, the queries
    ''' collected so far are still sent.
    ''' </summary>
    Private Sub _runVersionsliste()
        Dim elementeltfernen As New List(Of String)
        Dim elementeMitVersion As New List(Of Datenbank.Query)
        Try
            For Each kvp In Versionsliste
                If kvp.Value.time < Now Then
                    elementeltfernen.Add(kvp.Key)
                    Dim query = kvp.Value.Tabelle.UpdateQuery
                    query.kommando = $"UPDATE versionsliste SET Version=NOW() WHERE Name='{kvp.Value.Tabelle.Name}'"
                    elementeMitVersion.Add(query)
                End If
            Next
        Catch ex As Exception
            Print.Fehler("Updater -> _runVersionsliste -> Fehler: " & ex.ToString)
        End Try
        If elementeMitVersion.Count > 0 Then
            Datenmodel.Query(elementeMitVersion, True, False)
        End If
        For Each e In elementeltfernen
            Versionsliste.Remove(e)
        Next
    End Sub
    ''' <summary>
    ''' The next run is scheduled before the refresh starts. OnUpdateDone is raised only on a
    ''' client.
    ''' </summary>
    Private Sub _runDatenmodel()
        nextUpdate = Now.AddSeconds(If(Datenmodel.IstServer, intervallUpdateServer, intervallUpdate))
        Datenmodel.Tabellen.Update()
        If Not Datenmodel.IstServer Then Datenmodel.OnUpdateDone()

    End Sub
    Public Sub Stoppen()
        ' The pending delay is cancelled, so the loop ends at its next wake-up at once.
        updating = False
        token.Cancel()
    End Sub
    ''' <summary>
    ''' Each pass waits until nextVersionsliste, sets the next tick 500 ms later, and returns if
    ''' updating has been cleared. It then writes out due versions, refreshes the tables on a client
    ''' when that is due, and calls itself. If a pass takes longer than 500 ms, the delay is zero or
    ''' negative, no await happens, and the next pass runs at once within the same call.
    ''' </summary>
    Private Async Sub run()
        Dim delay As Integer = CInt((nextVersionsliste - Now).TotalMilliseconds)
        Try
            If delay > 0 Then Await Threading.Tasks.Task.Delay(delay, token.Token)
        Catch ex As OperationCanceledException
            Exit Sub
        End Try
        nextVersionsliste = Now.AddMilliseconds(intervallVersionsliste)
        If Not updating Then Exit Sub
        _runVersionsliste()
        If nextUpdate <= Now AndAlso Not Datenmodel.IstServer Then
            _runDatenmodel()
        End If
        run()
    End Sub

End Class
