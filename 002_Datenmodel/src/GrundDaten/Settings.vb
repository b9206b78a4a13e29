' Loads the rows of the settings table into SettingsListe and reacts to three fixed setting Ids as
' they load. The data version is copied to the model, a lock text can stop services and raise a
' lock event, and a changed restart counter raises a restart event. The shared readers query the
' settings table directly, so they return the stored value rather than the loaded one. Each
' Setting keeps its last loaded or saved Wert in lastWert.
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.Datenbank
Namespace GrundDaten
Public Class Settings
    Inherits DatenMaster
    ''' <summary>
    ''' These Ids are built once from UUIDArt.Setting and fixed numbers, then compared with each
    ''' loaded element's Id.
    ''' </summary>
    Private Shared ReadOnly _DatenVersionId As Guid? = GetUUIDfromValue(UUIDArt.Setting, 1, Nothing)
    Private Shared ReadOnly _DatenbanksperreId As Guid? = GetUUIDfromValue(UUIDArt.Setting, 1026, Nothing)
    Private Shared ReadOnly _RestartId As Guid? = GetUUIDfromValue(UUIDArt.Setting, 1027, Nothing)

    Public Property SettingsListe As New ObservableDictionary(Of Guid, Setting)
    Private DatenbankSperre As String = ""
    Private Restart As Integer

    Public ReadOnly Property DatenbankIstGesperrt
        Get
            ' DatenbankSperreUpdate stores "" for any text shorter than five characters, so such
            ' values never count as locked here.
            Return DatenbankSperre.Length > 1
        End Get
    End Property
    Public Sub New(ByVal Datenmodel As Daten)

        MyBase.New(Datenmodel)
        Variablenname = "SettingsListe"
        MyType = GetType(Setting)
        Me._datenArt = UUIDArt.Setting

        Dim sp As New Dictionary(Of String, Spalte)
        ' The keys Id and Wert are the column names _readWert queries; KatID is the column read
        ' from rows when Tabelle.AccessAlt is set.
        sp.Add("Id", New Spalte("KatID", DatenArt.UUID, UUIDArt.Setting, Nothing, False, False))
        sp.Add("Wert", New Spalte("Beschreibung", DatenArt.LONGTEXT))
        Tabelle = New Tabelle(Me, "Settings", "tblZusatzInfo", sp, False, Nothing)

    End Sub
    Protected Overrides Function ElementIsCreated(ByVal o As Object, ByVal row As DataRow) As Object

        o.lastWert = o.Wert
        If Tabelle.AccessAlt Then
            Dim ID As Object = getDBItem(row, "KatID", Nothing)
            ' In the AccessAlt layout, rows with these fixed KatIDs are dropped by returning
            ' Nothing instead of the element.
            If (ID = 110011 OrElse ID = 110012 OrElse ID = 191919) OrElse ID = 99899 Then
                Return Nothing
            End If
        End If

        If (CType(o.Id, Guid?) = _DatenVersionId) Then
            Datenmodel.DatenVersion = o.Wert
        End If
        If (CType(o.Id, Guid?) = _DatenbanksperreId) Then
            DatenbankSperreUpdate(CStr(o.Wert))
        End If

        If (CType(o.Id, Guid?) = _RestartId) Then
            ResetUpdate(CInt(o.Wert))
        End If
        Return MyBase.ElementIsCreated(o, row)

    End Function
    Public Function getSetting(ByVal wert As UserSettings.UserSetting.SharedSettings) As String
        Dim ID As Guid? = GetUUIDfromValue(UUIDArt.Setting, CInt(wert), Nothing)

        If SettingsListe.ContainsKey(ID) Then
            Return SettingsListe(ID).Wert
        End If
        Return Nothing
    End Function

    Private Sub ResetUpdate(ByVal value As Integer)

        If value = Me.Restart Then Exit Sub
        Me.Restart = value
        ' Before Sammelbuchungen is loaded the counter is only stored, so the initial load raises
        ' no restart event.
        If Datenmodel.Buchungen.Sammelbuchungen Is Nothing Then Exit Sub

        Datenmodel.OnRestart()
    End Sub
    Private Sub DatenbankSperreUpdate(ByVal value As String)

        ' Texts shorter than five characters mean no lock, and case is ignored when comparing.
        If value Is Nothing OrElse value.Length < 5 Then value = ""
        value = value.ToLower
        If DatenbankSperre = value Then Exit Sub

        DatenbankSperre = value
        If Datenmodel.Buchungen.Sammelbuchungen Is Nothing Then Exit Sub
        If value = "" Then
            Exit Sub
        End If

        Datenmodel.DiensteStoppen()
        Datenmodel.OnSperren(True)

        ' Clearing after the event means the same lock text, if loaded again, stops services again
        ' instead of being skipped as unchanged.
        DatenbankSperre = ""

    End Sub
    Enum DatenbankSperreValues
        keinInternet = 0
        nichtGesperrt = 1
        Gesperrt = 2
    End Enum

    Shared Function readDatenbanksperre() As DatenbankSperreValues

        Dim wert As Object = _readWert(_DatenbanksperreId)
        ' Nothing from _readWert means the query failed, reported as keinInternet; False means no
        ' row was found.
        If wert Is Nothing Then Return DatenbankSperreValues.keinInternet

        If TypeOf (wert) Is Boolean AndAlso wert = False Then
            Return DatenbankSperreValues.nichtGesperrt
        End If

        ' Late-bound length check: six or more characters count as locked, so a five-character
        ' text gives nichtGesperrt.
        If wert.length > 5 Then Return DatenbankSperreValues.Gesperrt
        Return DatenbankSperreValues.nichtGesperrt

    End Function


    Function readRestart() As Boolean?

        Dim wert As Object = _readWert(_RestartId)
        If wert Is Nothing Then Return Nothing
        Dim restartZahl As Integer
        ' Example: with Restart at 3, a stored 4 returns True and sets Restart to 4; the next call
        ' then returns False.
        If (TypeOf (wert) Is Boolean AndAlso wert = False) OrElse Not Integer.TryParse(wert, restartZahl) Then Return False
        If restartZahl = Me.Restart Then Return False

        Restart = wert
        Return True
    End Function

    Private Shared Function _readWert(ByVal Id As Guid) As Object
        Dim Datenmodel As Daten = Daten.Instance
        ' Static locals are set on the first call and reused, so the connection type is looked up
        ' once.
        Static connectionName As DatenbankArt = Datenmodel.Tabellen.getDatenbankArt("settings")
        Static Query As String = "SELECT Wert FROM settings WHERE Id='{0}'"
        Dim Result As DataTable = Datenmodel.Query(New Query(String.Format(Query, Id), connectionName))

        If Result Is Nothing Then Return Nothing
        If Result.Rows.Count < 1 Then Return False

        Return Result.Rows(0)("Wert")

    End Function

    Private Sub DatenbankSperren()

        _SetDatenbankSperren(DatenbankSperreValues.Gesperrt)

    End Sub

    Private Sub _SetDatenbankSperren(ByVal value As Integer)

        DatenbankSperre = value
        Datenmodel.AktuelleSettings.Datenbanksperre = value

    End Sub
    Public Class Setting
        Inherits DatenElemetMaster
        Sub New(ByVal P As DatenMaster)
            parent = P
        End Sub
        Public Property Wert As String
        Public Property lastWert As String

        Public Overrides Function Speichern(Optional ausfuehren As Boolean = True, Optional childs As Boolean = True, Optional speichernVorgaenger As System.Collections.Generic.List(Of Object) = Nothing) As List(Of Query)
            lastWert = Wert

            Return MyBase.Speichern(ausfuehren, childs, speichernVorgaenger)
        End Function
    End Class

End Class
End Namespace
