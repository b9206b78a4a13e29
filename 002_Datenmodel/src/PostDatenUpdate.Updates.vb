' Applies data corrections to the loaded data model held in Data. Each routine walks an in-memory
' collection (Schläge, Kulturen, Buchungen, Stoffstrombuchungen), changes matching objects and
' persists them in one of two ways. Some collect the Query objects returned by Speichern(False,
' True) and send them as one batch through Data.Query. Others save each object right away with
' Speichern(True, True). UpdateObst is the public routine; the numbered Update methods are
' private, and several swallow exceptions so that a failed step does not abort the caller.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff.KeyFunktionen
Imports Datenmodel.GrundDaten
Imports Datenmodel.GrundDaten.Schlaege
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.GrundDaten.KulturGruppen
Imports Datenmodel.GrundDaten.Arbeitsgaenge
Imports Datenmodel.GrundDaten.Betriebe
Imports Datenmodel.GrundDaten.MaschinenKombinationen
Imports Datenmodel.Buchen
Imports Datenmodel.Betriebsmittel.Sorten

Partial Public Class PostDatenUpdate

    ''' <summary>
    ''' Plain holder for a crop's Id, name, Ernterest flag, application code and colour value.
    ''' </summary>
    Private Class UpdateKultur

        Public Id As Guid
        Public Name As String
        Public Ernterest As Boolean
        Public AntragsCode As Integer
        Public FarbWert As String = ""

        ''' <summary>
        ''' Sets every field except FarbWert, which keeps its initial empty string.
        ''' </summary>
        Public Sub New(id As Guid, name As String, rest As Boolean, ACode As Integer)
            Me.Id = id
            Me.Name = name
            Ernterest = rest
            AntragsCode = ACode
        End Sub

    End Class

#Region "Evtl. nur einmalig oder immer"

#Disable Warning BC42356 ' Diese asynchrone Methode fehlt "Await"-Operatoren und wird synchron ausgeführt. Verwenden Sie den "Await"-Operator, um auf nicht blockierende API-Aufrufe zu warten, oder verwenden Sie "Await Task.Run(...)", um Hintergrundthreadarbeitsspeicher zu verwenden.
    Public Sub UpdateObst()
        Try
            ' Data is assigned lazily here only; the numbered Update methods use Data without this
            ' check, so it must already be set before they run.
            If Data Is Nothing Then Data = Daten.Instance
            Dim Query As New List(Of Query)

            'Nachträgliche Kulturzuordung zu den Sätzen KMU
            Dim Schlaglist As List(Of Schlag) = Data.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr > 2018 AndAlso Not S.Hauptkultur Is Nothing AndAlso S.Hauptkultur.AltId > 400 AndAlso S.Hauptkultur.AltId < 420 AndAlso Not S.SatzListe Is Nothing).ToList

            ' Only Schläge after harvest year 2018 whose main crop has an AltId between 401 and
            ' 419 get here, so each Satz is forced onto its Schlag's main crop. All changes are
            ' batched and written in one call after both loops.
            For Each S In Schlaglist
                For Each Satz In S.SatzListe
                    If Not Satz.Kultur.AltId = S.Hauptkultur.AltId Then
                        Satz.Kultur = S.Hauptkultur
                        Query.AddRange(Satz.Speichern(False, True))
                    End If
                Next
            Next

            If Query.Count > 0 Then Data.Query(Query, False, False)
            Schlaglist.Clear()

            'ABU ab 2024
            Dim KMUGruppen As New List(Of KulturGruppe)

            ' Second pass covers visible Schläge with main crop AltId 72 or 74 that have at least
            ' one Satz. Query is cleared and sent per Schlag, so an exception on a later Schlag
            ' leaves earlier ones already written.
            Schlaglist = Data.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) Not S.Hauptkultur Is Nothing AndAlso (S.Hauptkultur.AltId = 72 OrElse S.Hauptkultur.AltId = 74) AndAlso S.Erntejahr > 2018 AndAlso S.Anzeigen AndAlso Not S.SatzListe Is Nothing AndAlso S.SatzListe.Count > 0).ToList
            For Each S In Schlaglist
                KMUGruppen.Clear()
                Query.Clear()
                For Each Satz In S.SatzListe
                    If Not Satz.Sorte Is Nothing Then
                        If Not KMUGruppen.Contains(Satz.Sorte.KulturGruppe) Then
                            KMUGruppen.Add(Satz.Sorte.KulturGruppe)
                        End If
                    End If
                Next
                ' cnt is the number of distinct KulturGruppen among the Sätze' varieties. For
                ' example, Sätze with varieties from groups A, A and none give cnt = 1, and all
                ' three Sätze and the Schlag get GetKultur(A). With groups A and B, the Schlag
                ' gets the crop for value 398, each Satz with a variety gets its own group's crop,
                ' and the Satz without a variety is left unchanged.
                Dim cnt As Integer = KMUGruppen.Count
                If cnt > 0 Then
                    S.Hauptkultur = If(cnt = 1, GetKultur(KMUGruppen(0)), Data.Grunddaten.Kulturen(GetUUIDfromValue(UUIDArt.Kultur, 398)))
                    Query.AddRange(S.Speichern(False, True))
                    For Each Satz In S.SatzListe
                        If cnt > 1 AndAlso Satz.Sorte Is Nothing Then Continue For
                        Satz.Kultur = If(cnt = 1, GetKultur(KMUGruppen(0)), GetKultur(Satz.Sorte.KulturGruppe))
                        Query.AddRange(Satz.Speichern(False, True))
                    Next
                End If
                If Query.Count > 0 Then Data.Query(Query, False, False)
            Next

        Catch ex As Exception
            ' Any exception ends the whole routine and is only logged.
            Print.Log("Datenmodel -> DatenUpdate: UpdateObst " & ex.Message)

        End Try

    End Sub

#Enable Warning BC42356 ' Diese asynchrone Methode fehlt "Await"-Operatoren und wird synchron ausgeführt. Verwenden Sie den "Await"-Operator, um auf nicht blockierende API-Aufrufe zu warten, oder verwenden Sie "Await Task.Run(...)", um Hintergrundthreadarbeitsspeicher zu verwenden.

    ''' <summary>
    ''' Matches by the group's KulturKategorie Id rather than by the group itself, and returns the
    ''' first crop in the list's order that shares that category, or Nothing if none does.
    ''' </summary>
    Private Function GetKultur(value As KulturGruppe) As Kultur

        Return Data.Grunddaten.Kulturen.KulturListe.Values.Where(Function(k) k.Kulturgruppe?.KulturKategorie?.Id = value.KulturKategorie?.Id).FirstOrDefault
    End Function

    ''' <summary>
    ''' Beschreibung und Kommentar der Schläge von RTF in reinen Text umwandeln
    ''' </summary>
    Private Function Update14Async() As Integer

        ' The hidden RichTextBox is used only as an RTF-to-text converter: assigning Rtf and
        ' reading Text drops the formatting.
        Dim Query As New List(Of Query)
        Dim RTFConverter As New RichTextBox

        For Each Schlag In Data.Grunddaten.Schlaege.SchlagListe.Values
            ' Entries with an empty Id are skipped.
            If Schlag.Id = Guid.Empty Then Continue For
            ' A conversion error skips that Schlag's save silently, although a Beschreibung
            ' already converted before the failure stays changed in memory.
            Try
                RTFConverter.Rtf = Schlag.Beschreibung
                Schlag.Beschreibung = RTFConverter.Text
                RTFConverter.Rtf = Schlag.Kommentar
                Schlag.Kommentar = RTFConverter.Text
                Query.AddRange(Schlag.Speichern(False, True))
            Catch ex As Exception

            End Try

        Next
        RTFConverter.Dispose()
        If Query.Count > 0 Then Data.Query(Query, False, False)
        ' Returns the number of collected queries, not the number of Schläge converted.
        Return Query.Count
    End Function

    ''' <summary>
    ''' Wasserführung in TSN raus aus PSRahmenDetail, rein in Zuordnung
    ''' </summary>
    Private Sub Update13()

        Dim Query As New List(Of Query)

        For Each SammelBuchung In Data.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
            If SammelBuchung.Bereich = BuchungsBereich.Pflanzenschutz Then
                For Each Detail In SammelBuchung.Details
                    If TypeOf Detail Is PSRahmenDetail Then
                        Dim D As PSRahmenDetail = Detail
                        ' Only plant-protection details that still carry the water flag are
                        ' processed. The flag moves to those Zuordnungen whose Satz has
                        ' Wasserfuehrung Id 1 or 12.
                        If D.Wasserfuehrung Then
                            For Each Zuordnung In SammelBuchung.Zuordnungen
                                If Not Zuordnung Is Nothing AndAlso Not Zuordnung.Satz Is Nothing AndAlso (Zuordnung.Satz.Wasserfuehrung.Id = 1 OrElse Zuordnung.Satz.Wasserfuehrung.Id = 12) Then
                                    Zuordnung.Wasserfuehrend = True
                                    Query.AddRange(Zuordnung.Speichern(False, True))
                                End If
                            Next
                            ' Clearing the detail's value means a repeated run no longer selects
                            ' this detail.
                            D.Wasserfuehrung = 0
                            Query.AddRange(D.Speichern(False, True))
                        End If
                    End If
                Next
            End If
        Next

        If Query.Count > 0 Then Data.Query(Query, False, False)

    End Sub

    Private Sub Update12()
        Dim Kult As Kultur = Data.Grunddaten.Kulturen.Item(GetUUIDfromValue(UUIDArt.Kultur, 55))
        ' The name check guards against the looked-up Id pointing at a different crop; if it does
        ' not match, nothing is changed.
        If Not Kult Is Nothing AndAlso Kult.Name.Contains("Magerrasen") Then
            Kult.BWCode = "grl1"
            Kult.Speichern(True, True)
        End If

        Dim Kult2 As Kultur = Data.Grunddaten.Kulturen.Item(GetUUIDfromValue(UUIDArt.Kultur, 64))
        If Not Kult2 Is Nothing AndAlso Kult2.Name.Contains("Hanf") Then
            Kult2.BWCode = "hanf"
            Kult2.BWCodeNSV = Nothing
            Kult2.Speichern(True, True)
        End If

    End Sub

    ''' <summary>
    ''' Terminaltabelle in die Access-Datenbank übertragen
    ''' </summary>
    Private Sub Update11()
        ' Runs only when the terminal table is not yet on Access but the owner table already is,
        ' so it does nothing on a second run.
        Dim _TAB = Data.Grunddaten.Terminal
        Dim V As DatenbankArt = _TAB.Tabelle.DatenbankArt
        If V = DatenbankArt.Access Then Return
        If Data.Grunddaten.Eigentuemer.Tabelle.DatenbankArt <> DatenbankArt.Access Then Return
        ' V keeps the previous database kind, which is passed to writeAllToDatabase after the
        ' property is switched and the table is re-initialised.
        _TAB.Tabelle.DatenbankArt = DatenbankArt.Access
        _TAB.Init()
        _TAB.writeAllToDatabase(V)

    End Sub

    ''' <summary>
    ''' Kontrolleinträge in die Datenbank einfügen
    ''' </summary>
    Private Sub Update10()

        ' All work is delegated to LeerDBFuellen.KontrollInsert.
        Dim MySQLUpdate As New LeerDBFuellen

        MySQLUpdate.KontrollInsert()

    End Sub

    Private Sub Update8()
        Try
            Dim Try1 As Integer
            ' Zuordnungen whose Einsatzflaeche exceeds their Satz's area get Teilflaeche clamped
            ' to that area. Try1 counts them for the log line.
            For Each Z In Data.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values
                If Z.Satz Is Nothing Then Continue For
                If Z.Einsatzflaeche > Z.Satz.Flaeche Then
                    Z.Teilflaeche = Z.Satz.Flaeche
                    Try1 += 1
                    Z.Speichern(True, True)
                End If
            Next
            If Try1 > 0 Then Print.Log("Datenmodel -> DatenUpdate: " & CStr(Try1) & " Zuordnungen Fläche Satz korrigiert")
            Dim AG As New Arbeitsgang(Data.Grunddaten.Arbeitsgaenge) With {
                     .Bereich = "BO",
                     .Standard = True,
                    .Name = "BS mit Rollhacke bearbeiten"
                }
            ' CreateNewId runs first, and its Id is then replaced by the fixed Arbeitsgang Id, so
            ' every run targets the same record.
            AG.CreateNewId()
            AG.Id = GetUUIDfromValue(UUIDArt.Arbeitsgang, 376)
            ' Any exception, including one in the loop above, silently skips the rest, so the
            ' Arbeitsgang may not be created.
            AG.Speichern(True, True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Update7()

        'Lagerstoffstrombuchungen Bereich
        Dim BA As Betrieb = Data.Grunddaten.Betriebe(GetUUIDfromValue(UUIDArt.Betrieb, 1))
        ' Bookings in Bereich above 200 are marked as Abgabe. Any booking without a Betrieb gets
        ' BA. A booking that gets both is saved once, because the second check then finds a
        ' Betrieb.
        For Each B In Data.Grunddaten.StoffStromBuchungen.BuchungsListe.Values
            If B.Bereich > 200 Then
                B.Abgabe = True
                If B.Betrieb Is Nothing Then
                    B.Betrieb = BA
                End If
                B.Speichern(True, True)
            End If
            If B.Betrieb Is Nothing Then
                B.Betrieb = BA
                B.Speichern(True, True)
            End If
        Next

        'Beratungsbuchungen checken
        For Each SB In Data.Buchungen.Sammelbuchungen.SammelbuchungsListe.Values
            ' In advisory collective bookings, every unread BeratungsDetail is marked as read and
            ' saved.
            If SB.Bereich = BuchungsBereich.Beratung Then
                For Each Det In SB.Details
                    Dim B As Beratungsdetails.BeratungsDetail = TryCast(Det, Beratungsdetails.BeratungsDetail)
                    If Not B Is Nothing Then
                        If B.Gelesen = False Then
                            B.Gelesen = True
                            B.Speichern(True, True)
                        End If
                    End If
                Next
            End If
        Next

    End Sub


    Private Sub Update6()
        Try
            ' If the fixed-Guid combination is absent or saving fails, the exception is swallowed
            ' and nothing is renamed.
            Dim alt As MaschinenKombi = Data.Grunddaten.MaschinenKombinationen(New Guid("AAAAAAAA-AAAA-AAAA-0018-000000000001"))
            alt.Name = "[entfällt]"
            alt.Speichern(True, True)
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Einträge Kommentar und DuBedZuordnung aus der Versionsliste löschen
    ''' </summary>
    Private Sub Update5()

        Dim query As New List(Of Datenbank.Query)
        ' The table name for versionsliste is resolved with the database kind of the betrieb
        ' table, so the DELETE statements match that backend's naming.
        Dim A As Datenbank.DatenbankArt = Data.Tabellen.getDatenbankArt("betrieb")
        Dim Q As New Datenbank.Query(String.Format("DELETE FROM {0} WHERE (Name='Kommentar')",
                                                        Datenbank.Query.getTabellenname(A, "versionsliste")), A, Nothing, False)
        query.Add(Q)
        Q = New Datenbank.Query(String.Format("DELETE FROM {0}  WHERE (Name='DuBedZuordnung')",
                                                        Datenbank.Query.getTabellenname(A, "versionsliste")), A, Nothing, False)
        query.Add(Q)
        Data.Query(query, True)
    End Sub

    Private Sub Update4()


        'Saatgutkonfekt
        For Each Kult In Data.Grunddaten.Kulturen.KulturListe.Values
            ' The unit checks are grouped, so a crop with an empty Id is never selected.
            If (Kult.DosierEH Is Nothing OrElse Kult.PreisEH Is Nothing) AndAlso Not Kult.Id = Guid.Empty Then
                ' Crops in category key "O" get unit 2 for both dosage and price, and all others
                ' get unit 24. Only crops missing either unit are touched.
                If Not Kult.Kulturgruppe Is Nothing AndAlso Kult.Kulturgruppe.KulturKategorie.Key = "O" Then
                    Kult.DosierEH = Data.Stammdaten.DosierEH.getEinheit(2)
                    Kult.PreisEH = Data.Stammdaten.PreisEH.getEinheit(2)
                Else
                    Kult.DosierEH = Data.Stammdaten.DosierEH.getEinheit(24)
                    Kult.PreisEH = Data.Stammdaten.PreisEH.getEinheit(24)
                End If
                ' Crops without a parent are updated in memory but not saved.
                If Not Kult.parent Is Nothing Then
                    Kult.Speichern(True, True)
                End If
            End If
        Next


        Dim Sorte As New Sorte(Data.Betriebsmittel.Saatgut) With {
            .Name = "Migo®Cepuna"
            }

        ' As in Update8, the generated Id is overwritten by a fixed Sorte Id, with zeroed seed
        ' values and group 402.
        Sorte.CreateNewId()
        Sorte.Id = GetUUIDfromValue(UUIDArt.Sorte, 1162)
        Sorte.DosierEH = Data.Stammdaten.DosierEH.getEinheit(0)
        Sorte.PreisEH = Data.Stammdaten.PreisEH.getEinheit(0)
        Sorte.TKG = 0
        Sorte.Keimfaehigkeit = 0
        Sorte.Gewichtung = 1.0
        Sorte.KulturGruppe = Data.Grunddaten.KulturGruppen(GetUUIDfromValue(UUIDArt.KulturGruppe, 402))
        Sorte.Gruppe = 402
        Sorte.Speichern(True, True)

    End Sub


    Private Sub Update3()

        ' All work is delegated to LeerDBFuellen.ErtragUpdate.
        Dim _whatever As New LeerDBFuellen
        _whatever.ErtragUpdate()

    End Sub

    Private Sub Update2()
        Try
            ' Marks the crop for value 398 as a permanent crop and the one for value 399 as not
            ' permanent. If the first lookup or save throws, the second is never attempted.
            Dim kult As Kultur = Data.Grunddaten.Kulturen.Item(GetUUIDfromValue(UUIDArt.Kultur, 398))
            kult.Dauerkultur = True
            kult.Speichern(True, True)
            kult = Data.Grunddaten.Kulturen.Item(GetUUIDfromValue(UUIDArt.Kultur, 399))
            kult.Dauerkultur = False
            kult.Speichern(True, True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Alle Schläge ohne Flik aktiv setzen
    ''' </summary>
    Private Sub Update1()

        ' SCount counts Schläge without a Flik number (NutzNummer 0) that are already active,
        ' including entries with an empty Id.
        Dim SCount As Integer = Aggregate S In Data.Grunddaten.Schlaege.SchlagListe.Values
                                Where S.NutzNummer = 0 AndAlso S.Aktiv
                                Into Count

        ' Activation runs only when fewer than 10 such Schläge are active. For example, 3 active
        ' leads to every NutzNummer-0 Schlag being activated, while 12 active changes nothing.
        If SCount < 10 Then
            Dim S As Schlag
            For Each S In Data.Grunddaten.Schlaege.SchlagListe.Values
                If S.Id = Guid.Empty Then
                    Continue For
                End If
                If S.NutzNummer = 0 Then
                    S.Aktiv = True
                    S.Speichern(True, True)
                End If

            Next

        End If

    End Sub

#End Region

End Class
