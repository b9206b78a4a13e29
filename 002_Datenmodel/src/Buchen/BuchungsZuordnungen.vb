' Loads the booking assignments from tblBasis, keyed by Id, and mirrors them into their Schlag and
' Sammelbuchung. ElementIsCreated filters rows and links each assignment into its Sammelbuchung's
' Zuordnungen. addToMap stores it in the Schlag's own dictionary before the base map, and
' OnMapObjectChanged notifies the Schlag before the base listeners. UpdateElement detaches the
' assignment from another Sammelbuchung in Auftrag status before the base update runs.
Imports Datenmodel.Stuff
Namespace Buchen
Public Class BuchungsZuordnungen
    Inherits DatenMaster
    Public Property BuchungsZuordnungsListe As New ObservableDictionary(Of Guid, BuchungsZuordnung)
    Public Sub New(ByVal Datenmodel As Daten)
        MyBase.New(Datenmodel)
        Variablenname = "BuchungsZuordnungsListe"
        MyType = GetType(BuchungsZuordnung)
        _datenArt = KeyFunktionen.UUIDArt.BuchungsZuordnung

        HauptKlasse = True

        Tabelle = New Datenbank.Tabelle(Me, "BuchungsZuordnung", "tblBasis",
                                      New Dictionary(Of String, Spalte) From {
    {"Id", New Spalte("BasisID", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.BuchungsZuordnung, Nothing, False, False)},
    {"Schlag", New Spalte("Schlag", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Schlag, "Id", False, False)},
    {"Satz", New Spalte("Satz", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Satz, "Id", False, False)},
    {"Teilflaeche", New Spalte("TFläche", Datenbank.DatenArt.DOUBLE_)},
    {"Datum", New Spalte("Datum", Datenbank.DatenArt.DATETIME)},
    {"Dauer", New Spalte("Dauer", Datenbank.DatenArt.DOUBLE_)},
    {"Faktor", New Spalte("Faktor", Datenbank.DatenArt.DOUBLE_)},
    {"Reihung", New Spalte("", Datenbank.DatenArt.INT)},
    {"Status", New Spalte("", Datenbank.DatenArt.INT)},
    {"Wasserfuehrend", New Spalte("", Datenbank.DatenArt.BOOL)},
    {"TSK", New Spalte("", Datenbank.DatenArt.VARCHAR(14))},
    {"Sammelbuchung", New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.Sammelbuchung, "Id", False, False)}
                                        }, False, Nothing)

        ' In the old Access format, the map object is fetched by reflection through the property
        ' named in Variablenname.
        If Tabelle.AccessAlt Then MapObject = Me.GetType().GetProperty(Variablenname).GetValue(Me)
    End Sub

    Public Overrides Function Init() As Boolean
        ' Old Access data skips the base initialisation entirely.
        If Tabelle.AccessAlt Then Return True
        Return MyBase.Init()
    End Function
    Protected Overrides Function ElementIsCreated(ByVal o As Object, row As DataRow) As Object


        ' Rows without a Schlag are always dropped. Rows without a Sammelbuchung are dropped only
        ' outside the old Access format, and they are logged only on the client.
        If o.Schlag Is Nothing Then
            Print.AccessAlt($"({Datenmodel.BetriebsId}) Datenmodel -> BuchungsZuordnung -> ElementIsCreated: kein Schlag bei Buchung {o.Id}")
            Return Nothing
        End If
        If o.Sammelbuchung Is Nothing AndAlso Not Tabelle.AccessAlt Then
            If Not Datenmodel.IstServer Then
                Print.AccessAlt($"({Datenmodel.BetriebsId}) Datenmodel -> BuchungsZuordnung -> ElementIsCreated: kein Sammelbuchung bei Buchung {o.Id}")
            End If
            Return Nothing
        End If
        If Not Tabelle.AccessAlt Then
            Dim vorhanden As Boolean = False
            ' Compared by Id rather than by reference, so a reloaded copy of an assignment already
            ' listed is not added again.
            For Each vz In o.Sammelbuchung.Zuordnungen
                If vz.Id = o.Id Then
                    vorhanden = True
                    Exit For
                End If
            Next
            If Not vorhanden Then o.Sammelbuchung.Zuordnungen.Add(o)
            o.Sammelbuchung.OnRefreshFirstDate()
            ' AuflagenErmitteln runs only when this Id is already in the map, that is, when an
            ' existing assignment is loaded again.
            If BuchungsZuordnungsListe.ContainsKey(o.Id) Then
                Dim z As BuchungsZuordnung = BuchungsZuordnungsListe(o.Id)
                o.AuflagenErmitteln()
            End If

        Else
            Dim s = getDBItem(row, "Status", Nothing)
            ' In the old format, a Status of -1 marks the assignment as deleted instead of
            ' dropping the row.
            If IsNumeric(s) AndAlso s = -1 Then o.geloescht = True
        End If
        Return o
    End Function
    Public Overrides Function addToMap(o As Object) As Object
        If o.Schlag IsNot Nothing Then
            ' An existing Schlag entry is updated in place through CopyFrom, so the Schlag keeps
            ' its existing instance.
            If o.Schlag.BuchungsZuordnungen.ContainsKey(o.Id) Then
                o.Schlag.BuchungsZuordnungen(o.Id).CopyFrom(o)
            Else
                o.Schlag.BuchungsZuordnungen(o.Id) = o
            End If
        End If
        Return MyBase.addToMap(o)
    End Function
    Friend Overrides Sub OnMapObjectChanged(ByVal ID As Guid)
        ' Expects ID to be in BuchungsZuordnungsListe with a Schlag set, otherwise the lookup
        ' fails.
        BuchungsZuordnungsListe(ID).Schlag.OnBuchungsZuordnungCollectionChanged()
        MyBase.OnMapObjectChanged(ID)
    End Sub
    Friend Overrides Sub UpdateElement(o2 As Object)
        If o2 Is Nothing Then Exit Sub
        Dim b As BuchungsZuordnung = o2
        Dim entfernt As Boolean
        For Each s In Datenmodel.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
            ' Scans Sammelbuchungen in Auftrag status other than b's own. The first one holding an
            ' entry with b's Id loses it, and the search then stops. b.Sammelbuchung must be set.
            If s.Status = BuchungsStatus.Auftrag AndAlso s.Id <> b.Sammelbuchung.Id Then
                For i As Integer = s.Zuordnungen.Count - 1 To 0 Step -1
                    If s.Zuordnungen(i).Id = b.Id Then
                        s.Zuordnungen.Remove(s.Zuordnungen(i))
                        entfernt = True
                        Exit For
                    End If
                Next
            End If
            If entfernt Then Exit For
        Next
        MyBase.UpdateElement(b)
    End Sub

End Class
End Namespace
