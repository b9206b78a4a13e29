' Upgrades an existing database's schema and content before the data model uses it, driven by a
' version number stored in the settings table. Constructing the class reads that number through
' the shared Daten singleton and runs every migration whose threshold lies above it, in a fixed
' ascending order, so later steps can rely on columns and ids written by earlier ones. Most steps
' build SQL text per DatenbankArt, wrap ids in braces for the Access kinds, collect the statements
' in a list of Datenbank.Query and send the list in one Datenmodel.Query call. Some steps copy
' tables from the kind returned by getDatenbankArt(2) into the kind returned by
' getDatenbankArt(1).
Imports Datenmodel.Datenbank
Imports Datenmodel.Stuff

Public Class PreDatenUpdate
    Private Version As Integer
    ''' <summary>
    ''' Shared data model through which every statement in this class is executed and every database
    ''' kind is looked up.
    ''' </summary>
    Private Datenmodel As Daten = Daten.Instance

    Public Sub New()
        ' The whole upgrade runs as a side effect of construction; there is nothing to call
        ' afterwards.
        Prüfen()
    End Sub

    ''' <summary>
    ''' Reads the stored version and chooses the migrations. Version stays -1 when the settings row
    ''' is missing, and the guards differ on that case. With -1, only the steps guarded by a plain
    ''' "Version &lt; n" run: the two table moves, WDReferenzTyp, IndikationAbstandEH,
    ''' UmbauKontrollen, the version-46 block, WirkstoffePruefen, PSIndikationZeitpunktCode,
    ''' KulturGruppenECCodes and VerfruehtUmbau. The steps guarded by "Version &gt; -1" are skipped.
    ''' With version 20, every step from the "&lt; 21" block onward runs, and BUSpaltenUmbennen and
    ''' Update15 do not.
    ''' </summary>
    Private Sub Prüfen()
        Try
            Dim Art = Datenmodel.Tabellen.getDatenbankArt("settings")
            Dim CMD = String.Format("SELECT * FROM {0} WHERE Id=", Datenbank.Query.getTabellenname(Art, "settings"))
            Select Case Art
                Case Datenbank.DatenbankArt.Access, Datenbank.DatenbankArt.AccessAlt
                    ' Access kinds compare Id against the GUID text in braces; other kinds use the
                    ' bare text. GetID applies the same rule further down.
                    CMD += "'{AAAAAAAA-AAAA-AAAA-0041-000000000001}'"
                Case Else
                    CMD += "'AAAAAAAA-AAAA-AAAA-0041-000000000001'"
            End Select
            Dim Query As New Datenbank.Query(CMD, Art)
            Dim Version As Integer = -1
            Dim _temp = Datenmodel.Query(Query, False)
            ' If the settings query itself returns Nothing, no migration runs at all. This is
            ' different from an empty result, which leaves Version at -1.
            If IsNothing(_temp) Then Exit Sub

            If _temp.Rows.Count > 0 Then
                Version = CInt(_temp.Rows(0)!Wert)
            End If

            ' Each block below is independent and tested against the same Version, so an old
            ' database runs several of them in sequence, lowest threshold first.
            If Version > -1 AndAlso Version < 12 Then
                BUSpaltenUmbennen()
            End If

            If Version > -1 AndAlso Version < 15 Then
                Update15()
            End If

            If Version < 21 Then
                TabelleUmziehen("maschine", GetType(GrundDaten.Maschinen))
            End If

            If Version > -1 AndAlso Version < 22 Then
                BeconSpaltenUmbennen()
            End If

            If Version < 25 Then
                TabelleUmziehen("tierbestand", GetType(GrundDaten.Tierbestandsdaten))
            End If

            If Version > -1 AndAlso Version < 26 Then
                JahreMaschinenErzeugen()
            End If

            If Version > -1 AndAlso Version < 31 Then
                GeoDaten()
            End If

            ' Within this block versionlisteLCase needs an existing settings row, while the two
            ' data fixes around it run in either case.
            If Version < 44 Then
                WDReferenzTyp()
                If Version > -1 Then
                    versionlisteLCase()
                End If
                IndikationAbstandEH()
            End If
            If Version < 45 Then
                UmbauKontrollen()
            End If

            ' Order matters here. The PSMittel reset runs first. IDumschluesselnAuflagen then adds
            ' PSMittel and PSIndikation if needed, fills them and drops Indikation. Only after
            ' that can IDUmschluesselnAuflagen2 read PSMittel and PSauflage.
            If Version < 46 Then
                psauflagenzuordnungUmbau()

                IDumschluesselnKulturZO()
                IDumschluesselnAuflagen()
                IDumschlusselnWSGehalt()
                IDUmschluesselnAuflagen2()
            End If
            If Version < 47 Then
                WirkstoffePruefen()
            End If
            If Version < 50 Then
                PSIndikationZeitpunktCode()
            End If
            ' Placed before the version-55 and version-56 blocks; it trims versionsliste whenever
            ' a settings row exists, regardless of how old the version is.
            If Version > -1 Then
                VersionslistePruefen()
            End If
            If Version < 55 Then
                KulturGruppenECCodes()
            End If

            If Version < 56 Then
                VerfruehtUmbau()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rewrites ECGruppe values in kulturgruppe in four passes, all collected in one list and sent
    ''' together at the end. The passes are: a value-to-value remap, per-row assignments by computed
    ''' Id, per-row assignments from grouped lists, and defaults for rows still at 0 chosen by
    ''' KulturKategorie.
    ''' </summary>
    Public Sub KulturGruppenECCodes()
        Dim Art = Datenmodel.Tabellen.getDatenbankArt("kulturgruppe")

        Dim Liste As New List(Of Datenbank.Query)

        ' Old ECGruppe value mapped to new value, e.g. every row with ECGruppe 74 becomes 161. No
        ' target value in this table is also a source key, so one row is never remapped twice
        ' within this pass.
        Dim _PairsUUID As New Dictionary(Of Integer, Integer)
        _PairsUUID(74) = 161
        _PairsUUID(72) = 160
        _PairsUUID(70) = 158
        _PairsUUID(69) = 162
        _PairsUUID(9) = 155
        _PairsUUID(8) = 171
        _PairsUUID(7) = 170
        _PairsUUID(6) = 163
        _PairsUUID(5) = 156
        _PairsUUID(4) = 157
        _PairsUUID(3) = 153
        _PairsUUID(2) = 152
        _PairsUUID(1) = 151


        For Each _paar In _PairsUUID
            Liste.Add(New Datenbank.Query(String.Format("UPDATE kulturgruppe SET ECGruppe = {0} WHERE ECGruppe = {1}", _paar.Value, _paar.Key), Art))
        Next
        ' The dictionary is reused for the second pass. Here the key is no longer an ECGruppe
        ' value but a number turned into a kulturgruppe Id by KeyFunktionen.GetUUIDfromValue.
        _PairsUUID.Clear()

        _PairsUUID(73) = 164
        _PairsUUID(130) = 152
        _PairsUUID(45) = 154
        _PairsUUID(27) = 154
        _PairsUUID(28) = 154
        _PairsUUID(48) = 154
        _PairsUUID(250) = 154

        _PairsUUID(252) = 151

        _PairsUUID(363) = 150

        For Each _paar In _PairsUUID
            Dim abfrage = String.Format("UPDATE kulturgruppe SET ECGruppe = {0} WHERE Id='{1}'", _paar.Value, KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, _paar.Key))
            Liste.Add(New Datenbank.Query(abfrage, Art))
        Next


        ' Target ECGruppe mapped to the numbers whose computed kulturgruppe Ids receive it. For
        ' example, the rows whose Ids derive from 104 and 131 both get 172. Each listed number
        ' yields one UPDATE.
        Dim _Pairs As New Dictionary(Of Integer, List(Of Integer))

        _Pairs(172) = New List(Of Integer)({104, 131})
        _Pairs(173) = New List(Of Integer)({100, 106, 107, 113, 118, 119, 255, 257, 258})
        _Pairs(174) = New List(Of Integer)({84, 88, 89, 97, 105, 111, 115, 126, 127, 129, 254})
        _Pairs(175) = New List(Of Integer)({83, 86, 90, 91, 94, 96, 98, 103, 112, 116, 117, 120, 123, 253, 256, 366, 367, 368, 369, 399, 175, 110, 85, 121, 122})
        _Pairs(176) = New List(Of Integer)({79, 80})
        _Pairs(177) = New List(Of Integer)({87, 95, 99, 128, 259})
        _Pairs(178) = New List(Of Integer)({78, 102, 125, 75})

        _Pairs(161) = New List(Of Integer)({335, 336})
        _Pairs(162) = New List(Of Integer)({68, 332, 333, 334, 337})
        _Pairs(152) = New List(Of Integer)({20, 55})


        For Each pair In _Pairs
            For Each item In pair.Value
                Dim abfrage = String.Format("UPDATE {0} SET {1} = {2} WHERE Id='{3}'", Datenbank.Query.getTabellenname(Art, "kulturgruppe"), Datenbank.Query.getSpaltenname(Art, "ECGruppe"), pair.Key, KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, item))
                Liste.Add(New Datenbank.Query(abfrage, Art))
            Next
        Next

        ' These defaults run after all explicit assignments and only touch rows whose ECGruppe is
        ' still 0. A row with ECGruppe 0 and KulturKategorie 1 gets 150, with KulturKategorie 7
        ' gets 175, and with KulturKategorie 5 gets 150.
        Dim Zwischenfruchte = String.Format("UPDATE {0} SET {1} = 150 WHERE ({2} =  0 AND {3} = 1) ", Datenbank.Query.getTabellenname(Art, "kulturgruppe"),
                                Datenbank.Query.getSpaltenname(Art, "ECGruppe"), Datenbank.Query.getSpaltenname(Art, "ECGruppe"), Datenbank.Query.getSpaltenname(Art, "KulturKategorie"))
        Liste.Add(New Datenbank.Query(Zwischenfruchte, Art))
        Zwischenfruchte = String.Format("UPDATE {0} SET {1} = 175 WHERE ({2} =  0 AND {3} = 7) ", Datenbank.Query.getTabellenname(Art, "kulturgruppe"),
                               Datenbank.Query.getSpaltenname(Art, "ECGruppe"), Datenbank.Query.getSpaltenname(Art, "ECGruppe"), Datenbank.Query.getSpaltenname(Art, "KulturKategorie"))
        Liste.Add(New Datenbank.Query(Zwischenfruchte, Art))


        Zwischenfruchte = String.Format("UPDATE {0} SET ECGruppe = 150 WHERE ({1} =  0 AND {2} = 5) ", Datenbank.Query.getTabellenname(Art, "kulturgruppe"),
                                      Datenbank.Query.getSpaltenname(Art, "ECGruppe"), Datenbank.Query.getSpaltenname(Art, "KulturKategorie"))
        Liste.Add(New Datenbank.Query(Zwischenfruchte, Art))

        Datenmodel.Query(Liste)

    End Sub

    Private Function getTabellenname(DatenbankArt As DatenbankArt, name As String) As String
        Return Datenbank.Query.getTabellenname(DatenbankArt, name)
    End Function

    Private Function getSpaltenname(DatenbankArt As DatenbankArt, name As String) As String
        Return Datenbank.Query.getSpaltenname(DatenbankArt, name)
    End Function

    Private Function getValue(zielSpalte As Spalte, element As DatenElemetMaster) As Object
        Return Datenbank.Query.getValue(zielSpalte, element)
    End Function

    ''' <summary>
    ''' Makes ZeitpunktCODE in psindikation a nullable VARCHAR(30). Only DatenbankArt.Access takes
    ''' the ALTER COLUMN form; every other kind gets the MySQL-style CHANGE COLUMN form.
    ''' </summary>
    Public Sub PSIndikationZeitpunktCode()
        Dim Art = Datenmodel.Tabellen.getDatenbankArt("psindikation")
        Dim Liste As New List(Of Datenbank.Query)

        If Art = DatenbankArt.Access Then
            Liste.Add(New Datenbank.Query(String.Format("ALTER TABLE {0} ALTER COLUMN ZeitpunktCODE VARCHAR(30) NULL;", getTabellenname(Art, "psindikation")), Art))
        Else
            Liste.Add(New Datenbank.Query(String.Format("ALTER TABLE {0} CHANGE COLUMN ZeitpunktCODE ZeitpunktCODE VARCHAR(30) NULL DEFAULT NULL ;", getTabellenname(Art, "psindikation")), Art))

        End If
        Datenmodel.Query(Liste)
    End Sub

    ''' <summary>
    ''' Ensures every active substance referenced from pswirkstoffgehalte exists in pswirkstoffe. It
    ''' gathers the Ids already present, then finds referenced Ids with the given prefix that are
    ''' absent, then copies those rows from PSMittel.pswirkstoffe.
    ''' </summary>
    Public Sub WirkstoffePruefen()
        Dim _WSIDGefunden As New List(Of String)


        Dim Art = Datenmodel.Tabellen.getDatenbankArt("pswirkstoffe")
        Dim CMD = String.Format("SELECT * FROM {0}", getTabellenname(Art, "pswirkstoffe"))
        Dim Query As New Datenbank.Query(CMD, Art)
        Dim _tmp = Datenmodel.Query(Query, False)
        If Not IsNothing(_tmp) Then

            For Each item In _tmp.Rows
                If Not IsDBNull(item!ID) Then
                    ' Ids are kept as their ToString text, and the comparison below is
                    ' case-sensitive ordinal string matching on that text.
                    _WSIDGefunden.Add(item!Id.ToString)

                End If

            Next


        End If


        Dim _WSNochEinmal As New List(Of String)

        Dim ArtGehalte = Datenmodel.Tabellen.getDatenbankArt("pswirkstoffgehalte")
        CMD = String.Format("SELECT * FROM {0}", getTabellenname(ArtGehalte, "pswirkstoffgehalte"))
        Query = New Datenbank.Query(CMD, ArtGehalte)
        _tmp = Datenmodel.Query(Query, False)
        If Not IsNothing(_tmp) Then

            For Each item In _tmp.Rows
                If Not IsDBNull(item!PSMittel) AndAlso
                    Not IsDBNull(item!Wirkstoff) Then
                    If item!Wirkstoff.ToString.StartsWith("aaaaaaaa-aaaa-aaaa-0065") Then
                        ' The second check removes duplicates. Three gehalte rows pointing at the
                        ' same missing substance produce one entry and later one INSERT.
                        If Not _WSIDGefunden.Contains(item!Wirkstoff.ToString) AndAlso Not _WSNochEinmal.Contains(item!Wirkstoff.ToString) Then
                            _WSNochEinmal.Add(item!Wirkstoff.ToString)

                        End If
                    End If
                End If
            Next
        End If

        If _WSNochEinmal.Count > 0 Then
            Dim _Ziel As New List(Of Datenbank.Query)
            ' Builds a filter such as "Id = 'x' Or Id = 'y'"; the _or flag puts the separator only
            ' between entries, never before the first.
            Dim _SB As New Text.StringBuilder
            Dim _or = False
            For Each item In _WSNochEinmal

                If _or Then _SB.Append(" Or ")
                _SB.Append($"Id = '{item}'")
                _or = True

            Next

            Dim _tmp2 = Datenmodel.Query(New Datenbank.Query($"SELECT * FROM PSMittel.pswirkstoffe WHERE ({_SB})",
                                                   Datenmodel.Tabellen.getDatenbankArt("pswirkstoffe")), False)
            If Not IsNothing(_tmp2) Then
                For Each wirkstoff In _tmp2.Rows
                    ' New rows are inserted with geloescht and Genemigt set to '0'. Single quotes
                    ' in Name are doubled so the literal stays intact.
                    _Ziel.Add(New Datenbank.Query($"INSERT INTO {getTabellenname(Art, "pswirkstoffe")} (Id, geloescht, Genemigt, Name) VALUES ('{wirkstoff!id}', '0', '0', '{wirkstoff!Name.ToString.Replace("'", "''")}');", Art))
                Next
            End If
            ' Runs even when the source query returned Nothing; the list is then empty.
            Datenmodel.Query(_Ziel, False)
        End If

    End Sub

    ''' <summary>
    ''' Clears PSMittel on rows that already have a psindikation value, so those rows refer only to
    ''' their indication. When the columns do not exist yet, the statement fails and the exception
    ''' is swallowed here, so the rest of the Version &lt; 46 block still runs.
    ''' </summary>
    Public Sub psauflagenzuordnungUmbau()
        Try
            Dim Art = Datenmodel.Tabellen.getDatenbankArt("psauflagenzuordnung")
            Dim CMD = String.Format("UPDATE {0} SET {1} = NULL WHERE not {2} is null;",
                                    getTabellenname(Art, "psauflagenzuordnung"), getSpaltenname(Art, "PSMittel"),
                                    Datenbank.Query.getSpaltenname(Art, "psindikation"))

            Datenmodel.Query(New Datenbank.Query(CMD, Art))

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Moves kontrolldetail rows from one fixed Mittel id to another, lowering Schadschwelle by 70
    ''' (for example 100 becomes 30). It then deletes the kontrollwerte row with the old id. The
    ''' update is sent first, so detail rows no longer point at that id when it is removed.
    ''' </summary>
    Private Sub UmbauKontrollen()

        Dim Liste As New List(Of Datenbank.Query)

        Dim Art = Datenmodel.Tabellen.getDatenbankArt("kontrolldetail")

        ' getIdColumn formats the replacement id for this kind; the WHERE literal is added below
        ' with braces for the Access kinds.
        Dim CMD = String.Format("UPDATE {0}  SET {1}  = {2} , Schadschwelle = Schadschwelle - 70  WHERE Mittel=",
                                getTabellenname(Art, "kontrolldetail"), getSpaltenname(Art, "Mittel"),
                                Datenbank.Query.getIdColumn(Art, Guid.Parse("AAAAAAAA-AAAA-AAAA-0038-000000001001")))

        Select Case Art
            Case DatenbankArt.Access, DatenbankArt.AccessAlt
                CMD += "'{AAAAAAAA-AAAA-AAAA-0038-000000001008}'"
            Case Else
                CMD += "'AAAAAAAA-AAAA-AAAA-0038-000000001008'"
        End Select

        Dim Query As New Datenbank.Query(CMD, Art)
        Datenmodel.Query(Query)

        Art = Datenmodel.Tabellen.getDatenbankArt("kontrollwerte")

        Liste.Add(New Datenbank.Query(String.Format("DELETE FROM {0}  WHERE Id=", getTabellenname(Art, "kontrollwerte")) & If(Art = DatenbankArt.Access OrElse Art = DatenbankArt.AccessAlt, "'{AAAAAAAA-AAAA-AAAA-0038-000000001008}'", "'AAAAAAAA-AAAA-AAAA-0038-000000001008'"), Art))


        Datenmodel.Query(Liste)
    End Sub

    ''' <summary>
    ''' Counts versionsliste entries in both database kinds. If either count exceeds 150, all
    ''' entries are deleted in both kinds, not only in the one that is too large. For example,
    ''' counts of 151 and 10 clear both tables. A failed count query leaves its count at 0.
    ''' </summary>
    Public Sub VersionslistePruefen()
        Dim Cmd = "SELECT COUNT(Name) AS anz FROM versionsliste"

        Dim Artstandart = Datenmodel.Tabellen.getDatenbankArt(1)
        Dim Artalt = Datenmodel.Tabellen.getDatenbankArt(2)

        Dim _Dttemp = Datenmodel.Query(New Datenbank.Query(Cmd, Artstandart), False)
        Dim Standartcount As Integer
        Dim Altcount As Integer

        If Not IsNothing(_Dttemp) AndAlso _Dttemp.Rows.Count > 0 Then
            Standartcount = _Dttemp.Rows(0)(0)
        End If

        _Dttemp = Datenmodel.Query(New Datenbank.Query(Cmd, Artalt), False)

        If Not IsNothing(_Dttemp) AndAlso _Dttemp.Rows.Count > 0 Then
            Altcount = _Dttemp.Rows(0)(0)
        End If

        Dim _grosse As Integer = 150
        If Standartcount > _grosse OrElse Altcount > _grosse Then
            'Löschen

            Cmd = "DELETE FROM versionsliste"
            Datenmodel.Query(New Datenbank.Query(Cmd, Artstandart))
            Datenmodel.Query(New Datenbank.Query(Cmd, Artalt))
        End If
    End Sub

    ''' <summary>
    ''' Re-keys pswirkstoffgehalte rows to ids built from their PSmittel and Wirkstoff values. Rows
    ''' missing either value are deleted. When two rows produce the same new id, the first is
    ''' updated and later ones are deleted.
    ''' </summary>
    Public Sub IDumschlusselnWSGehalt()
        Dim CMD = "SELECT * FROM pswirkstoffgehalte"

        Dim Art = Datenmodel.Tabellen.getDatenbankArt("pswirkstoffgehalte")
        Dim UebergangsTabelle = Datenmodel.Query(New Datenbank.Query(CMD, Art), False)
        If IsNothing(UebergangsTabelle) Then Exit Sub

        Dim Liste As New List(Of Datenbank.Query)
        Dim _IDGefunden As New List(Of String)
        Dim _Ziel As String
        For Each item In UebergangsTabelle.Rows

            If IsDBNull(item!PSmittel) OrElse
                IsDBNull(item!Wirkstoff) Then

                Liste.Add(New Datenbank.Query($"DELETE FROM {getSpaltenname(Art, "pswirkstoffgehalte")} WHERE(Id={GetID(item!Id.ToString, Art)})", Art))
            Else
                ' Characters 19 to 22 of GUID text are the fourth group. Rows whose PSmittel or
                ' Wirkstoff carry a different group are left untouched.
                If item!PSmittel.ToString.Substring(19, 4) <> "0003" OrElse
                item!Wirkstoff.ToString.Substring(19, 4) <> "0065" Then
                    Continue For
                End If

                Dim _psmittel = item!PSmittel.ToString
                ' The new id replaces "aaaaaaaa" in the lowercased PSmittel with characters 32 to
                ' 35 of Wirkstoff followed by "aaaa". For a Wirkstoff ending in "12ab", "aaaaaaaa"
                ' becomes "12abaaaa".
                Dim _Wirkstoffid = item!Wirkstoff.ToString.Substring(32, 4) & "aaaa"
                _Ziel = _psmittel.ToLower.Replace("aaaaaaaa", _Wirkstoffid)

                If _IDGefunden.Contains(_Ziel) Then
                    Liste.Add(New Datenbank.Query($"DELETE FROM {getSpaltenname(Art, "pswirkstoffgehalte")} WHERE(Id={GetID(item!Id.ToString, Art)})", Art))

                Else
                    _IDGefunden.Add(_Ziel)
                    Liste.Add(New Datenbank.Query($"UPDATE {getSpaltenname(Art, "pswirkstoffgehalte")} Set Id='{_Ziel}' WHERE(Id={GetID(item!Id.ToString, Art)})", Art))
                End If
            End If

        Next

        Datenmodel.Query(Liste)

    End Sub

    ''' <summary>
    ''' Formats an id literal for a WHERE clause: "x" becomes "'{x}'" for Access and AccessAlt and
    ''' "'x'" for any other kind.
    ''' </summary>
    Private Function GetID(value As String, DBart As DatenbankArt) As String
        Return If(DBart = DatenbankArt.Access Or DBart = DatenbankArt.AccessAlt,
             "'{" & value & "}'", $"'{value}'")
    End Function

    ''' <summary>
    ''' Re-keys kulturzo rows whose Indikation has "0013" as its fourth group. Rows without PSKultur
    ''' are deleted. Others get an Id computed from the indication's code, PSKultur and an exclusion
    ''' letter. A second row with the same computed Id is deleted instead of updated.
    ''' </summary>
    Public Sub IDumschluesselnKulturZO()
        Dim Liste As New List(Of Datenbank.Query)
        Dim CMD = "SELECT * FROM kulturzo"

        Dim Art = Datenmodel.Tabellen.getDatenbankArt("kulturzo")
        Dim UebergangsTabelle = Datenmodel.Query(New Datenbank.Query(CMD, Art), False)

        Dim _Dubletten As New Dictionary(Of Guid, Guid)
        If Not IsNothing(UebergangsTabelle) Then

            For Each item In UebergangsTabelle.Rows
                Dim indikation = item!Indikation.ToString
                If Not indikation.Substring(19, 4) = "0013" Then Continue For

                Dim zwischenuuid = KeyFunktionen.GetPSCodeFromUUID(Guid.Parse(item!Indikation.ToString))

                If IsDBNull(item!PSKultur) Then
                    Liste.Add(New Datenbank.Query($"DELETE FROM kulturzo WHERE(Id={GetID(item!Id.ToString, Art)})", Art))
                Else
                    ' "J" only when Ausschluss is non-null and True; null or False gives "N". The
                    ' letter is appended to PSKultur before the Id is computed, so the same
                    ' culture with and without exclusion yields different Ids.
                    Dim code = If(Not (IsDBNull(item!Ausschluss) OrElse Not item!Ausschluss = True), "J", "N")

                    Dim zielId = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturZO, zwischenuuid, item!PSKultur & code)
                    If _Dubletten.ContainsKey(zielId.Value) Then
                        Liste.Add(New Datenbank.Query($"DELETE FROM {getTabellenname(Art, "kulturzo")} WHERE(Id={GetID(item!Id.ToString, Art)})", Art))
                    Else
                        _Dubletten(zielId.Value) = zielId.Value
                        Liste.Add(New Datenbank.Query($"UPDATE {getTabellenname(Art, "kulturzo")} Set Id='{zielId}' WHERE(Id={GetID(item!Id.ToString, Art)})", Art))

                    End If

                End If
            Next

            ' Statements are sent only when the table could be read; otherwise nothing changes.
            Datenmodel.Query(Liste)

        End If

    End Sub

    ''' <summary>
    ''' Converts psauflagenzuordnung from a single Indikation column to PSMittel and PSIndikation
    ''' references, then drops Indikation. A table that no longer has Indikation is treated as
    ''' converted and left alone.
    ''' </summary>
    Public Sub IDumschluesselnAuflagen()
        Dim Liste As New List(Of Datenbank.Query)

        Dim Art = Datenmodel.Tabellen.getDatenbankArt("psauflagenzuordnung")

        Dim _Dubletten As New Dictionary(Of Guid, Guid)
        Dim _tmp = Datenmodel.Query(New Datenbank.Query($"SELECT * FROM {getTabellenname(Art, "psauflagenzuordnung")}", Art), False)
        If Not IsNothing(_tmp) Then
            Dim _Indikation As Boolean
            Dim _PSMittel As Boolean
            ' DataColumn.Caption defaults to the column name, so this detects whether the columns
            ' exist in the table that was read.
            For Each spalten As DataColumn In _tmp.Columns
                If spalten.Caption = "Indikation" Then
                    _Indikation = True
                End If
                If spalten.Caption = "PSMittel" Then
                    _PSMittel = True
                End If
            Next
            If Not _Indikation Then Exit Sub
            If Not _PSMittel Then
                If Art = DatenbankArt.Access Then
                    Datenmodel.Query(New Datenbank.Query($"ALTER TABLE {getTabellenname(Art, "psauflagenzuordnung")} ADD COLUMN PSMittel VARCHAR(36) NULL;",
                                                         Art), True)
                    Datenmodel.Query(New Datenbank.Query($"ALTER TABLE {getTabellenname(Art, "psauflagenzuordnung")} ADD COLUMN PSIndikation VARCHAR(36) NULL;",
                                                         Art), True)
                Else
                    Datenmodel.Query(New Datenbank.Query($"ALTER TABLE {getTabellenname(Art, "psauflagenzuordnung")} ADD COLUMN PSMittel VARCHAR(36) NULL, ADD COLUMN PSIndikation VARCHAR(36) NULL;",
                                                         Art), True)
                End If

            End If

            ' Rows with no computed id, or whose id was already produced by an earlier row, get no
            ' values here. Where PSMittel and PSIndikation are still null, the DELETE below
            ' removes them.
            For Each item In _tmp.Rows
                Dim ziel = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.PSAuflage, item!Indikation, item!PSAuflage)
                If Not ziel.HasValue Then
                    Continue For
                End If
                If _Dubletten.ContainsKey(ziel.Value) Then
                    Continue For
                End If
                _Dubletten(ziel.Value) = ziel.Value
                ' Values longer than 10 characters are treated as indication codes. PSIndikation
                ' is derived from the whole value and PSMittel from its first 9 characters.
                ' Shorter values are used whole as the product code, and PSIndikation is left
                ' unchanged.
                If item!Indikation.ToString.Length > 10 Then
                    Dim ziel2 = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.PSIndikation, item!Indikation)
                    Dim ziel1 = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Pflanzenschutzmittel, item!Indikation.ToString.Substring(0, 9))
                    Liste.Add(New Datenbank.Query($"UPDATE {getTabellenname(Art, "psauflagenzuordnung")} Set Id='{ziel}', {getSpaltenname(Art, "PSmittel")} ='{ziel1}', {getSpaltenname(Art, "PSIndikation")}='{ziel2}' WHERE({getSpaltenname(Art, "Id")}={GetID(item!Id.ToString, Art)})", Art))
                Else
                    Dim ziel1 = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Pflanzenschutzmittel, item!Indikation)
                    Liste.Add(New Datenbank.Query($"UPDATE {getTabellenname(Art, "psauflagenzuordnung")} Set Id='{ziel}', {getSpaltenname(Art, "PSmittel")} ='{ziel1}' WHERE({getSpaltenname(Art, "Id")}={GetID(item!Id.ToString, Art)})", Art))

                End If
            Next
            Liste.Add(New Datenbank.Query($"DELETE FROM {getTabellenname(Art, "psauflagenzuordnung")} where ({getSpaltenname(Art, "PSmittel")} is null and {getSpaltenname(Art, "PSIndikation")} is null)", Art))


            ' Dropped last, after every UPDATE that reads Indikation has been queued in the same
            ' list.
            Liste.Add(New Datenbank.Query($"ALTER TABLE {getTabellenname(Art, "psauflagenzuordnung")} DROP COLUMN Indikation;", Art))

            Datenmodel.Query(Liste)

        End If

    End Sub

    ''' <summary>
    ''' Gives psauflagenzuordnung rows that reference a product an Id derived from that product and
    ''' the PSauflage code. Rows whose PSMittel is null, or whose Id already starts with "aaaaaaaa",
    ''' are skipped.
    ''' </summary>
    Public Sub IDUmschluesselnAuflagen2()
        Dim Liste As New List(Of Datenbank.Query)

        Dim Art = Datenmodel.Tabellen.getDatenbankArt("psauflagenzuordnung")

        Dim _Dubletten As New Dictionary(Of Guid, Guid)

        Dim tmp = Datenmodel.Query(New Datenbank.Query($"SELECT * FROM {getTabellenname(Art, "psauflagenzuordnung")}", Art), False)

        If Not IsNothing(tmp) Then
            ' Holds every existing Id in lowercase plus each newly assigned Id. A new Id equal to
            ' any of them causes the row to be deleted rather than renamed.
            Dim neu As New List(Of String)
            For Each item In tmp.Rows
                neu.Add(item!Id.ToString.ToLower)
            Next

            For Each item In tmp.Rows

                If IsDBNull(item!PSMittel) OrElse
                    item!ID.ToString.StartsWith("aaaaaaaa") Then
                    Continue For
                End If
                ' Rows whose Id ends in "aaa" are not re-keyed; only their PSmittel is cleared.
                If item!ID.ToString.EndsWith("aaa") Then

                    Liste.Add(New Datenbank.Query($"UPDATE {getTabellenname(Art, "psauflagenzuordnung")}  SET {getSpaltenname(Art, "PSmittel")} = NULL WHERE(Id={GetID(item!Id.ToString, Art)})", Art))
                    Continue For

                End If

                Dim Auflage = KeyFunktionen.CodeToHex_M(CStr(item!PSauflage))

                Dim Psmittel = item!Psmittel.ToString
                ' The first Replace changes the fourth group from 0003 to 0067. The second
                ' collapses the leading "aaaaaaaa-aaaa-aaaa-" into "aaaaaaaa" followed by the hex
                ' form of PSauflage, so "aaaaaaaa-aaaa-aaaa-0003-" plus a rest becomes "aaaaaaaa",
                ' the hex text, "0067-" and that rest.
                Psmittel = Psmittel.Replace("aaaaaaaa-aaaa-aaaa-0003", "aaaaaaaa-aaaa-aaaa-0067")
                Psmittel = Psmittel.Replace("aaaaaaaa-aaaa-aaaa-", "aaaaaaaa" & Auflage)

                Psmittel = Psmittel.ToLower


                If Not neu.Contains(Psmittel) Then
                    Liste.Add(New Datenbank.Query($"UPDATE {getTabellenname(Art, "psauflagenzuordnung")} Set {getSpaltenname(Art, "Id")}='{Psmittel}' WHERE(Id={GetID(item!Id.ToString, Art)})", Art))
                    neu.Add(Psmittel)
                Else
                    Liste.Add(New Datenbank.Query($"DELETE FROM {getTabellenname(Art, "psauflagenzuordnung")} WHERE({getSpaltenname(Art, "Id")}={GetID(item!Id.ToString, Art)})", Art))

                End If


            Next
        End If


        Datenmodel.Query(Liste, False)

    End Sub

    ''' <summary>
    ''' Changes every psindikation row with AbstandEH 'T' to 'D'.
    ''' </summary>
    Private Sub IndikationAbstandEH()
        Dim Art = Datenmodel.Tabellen.getDatenbankArt("psindikation")
        Dim CMD = String.Format("UPDATE {0} Set {1} = 'D' WHERE({2} = 'T');",
                                getTabellenname(Art, "psindikation"), getSpaltenname(Art, "AbstandEH"),
                                getSpaltenname(Art, "AbstandEH"))
        Datenmodel.Query(New Datenbank.Query(CMD, Art))
    End Sub

    ''' <summary>
    ''' Lowercases versionsliste names in each backend that is present. Access uses LCase with the
    ''' table and column names formatted for Access; MySQL uses lower on the plain table name.
    ''' </summary>
    Private Sub versionlisteLCase()
        Dim CMDMYSQL = "Update versionsliste set Name = lower(Name);"
        Dim ArtAccess = DatenbankArt.Access

        Dim CMDAccess = String.Format("Update {0} set {1} = LCase(Name);",
                                getTabellenname(ArtAccess, "versionsliste"), getSpaltenname(ArtAccess, "Name"))

        If Datenmodel.Tabellen.hasAccess Then Datenmodel.Query(New Datenbank.Query(CMDAccess, DatenbankArt.Access), False)
        If Datenmodel.Tabellen.hasMysql Then Datenmodel.Query(New Datenbank.Query(CMDMYSQL, DatenbankArt.Mysql), False)


    End Sub

    ''' <summary>
    ''' Merges the ReferenzTyp values 'fera' and 'ferg' into 'feri' in wirtschaftsduenger.
    ''' </summary>
    Private Sub WDReferenzTyp()

        Dim Art = Datenmodel.Tabellen.getDatenbankArt("wirtschaftsduenger")
        Dim CMD = String.Format("UPDATE {0} Set {1} = 'feri' WHERE({2} = 'fera' Or {3} = 'ferg');",
                                getTabellenname(Art, "wirtschaftsduenger"), getSpaltenname(Art, "ReferenzTyp"),
                                getSpaltenname(Art, "ReferenzTyp"), getSpaltenname(Art, "ReferenzTyp"))

        Datenmodel.Query(New Datenbank.Query(CMD, Art))
    End Sub

    ''' <summary>
    ''' Folds geodetaillinie into geodaten. Existing geodaten rows get LinienTyp 0 before the copy,
    ''' so copied rows keep their own LinienTyp. The versionsliste entry 'GeoDetailLinie' is removed
    ''' from kind 1.
    ''' </summary>
    Private Sub GeoDaten()
        Dim _DT As New GrundDaten.GeoDaten(Datenmodel)
        Dim Art = Datenmodel.Tabellen.getDatenbankArt("geodaten")

        Dim CMDUpDate = "UPDATE geodaten SET LinienTyp = 0"
        Datenmodel.Query(New Datenbank.Query(CMDUpDate, Art), False)

        Dim CMDDeleteVL = "DELETE FROM versionsliste WHERE(Name = 'GeoDetailLinie')"

        Dim Liste As New List(Of Datenbank.Query)
        Liste.Add(New Datenbank.Query(CMDDeleteVL, Datenmodel.Tabellen.getDatenbankArt(1)))
        Datenmodel.Query(Liste, False)

        ' The INSERT has no column list, so geodaten's column order must match this select list,
        ' with GeoData filling the ParentGeoDataID position.
        Dim text = "INSERT INTO geodaten SELECT ID, GeoData as ParentGeoDataID, geloescht, Verwenden, Radius, Name, LinienTyp, Gruppe, GData FROM geodetaillinie"
        Datenmodel.Query(New Datenbank.Query(text, Art), False)
    End Sub

    ''' <summary>
    ''' When the two database kinds differ and kind 1 holds fewer maschine rows than kind 2, the
    ''' table is copied again and the yearly cost rows are rebuilt. For example, 10 rows against 7
    ''' triggers the copy.
    ''' </summary>
    Private Sub MaschineServerCheck()
        Dim _Tab = Datenmodel.Tabellen
        Dim ArtStandard = _Tab.getDatenbankArt(1)
        Dim ArtAktuel = _Tab.getDatenbankArt(2)
        If ArtStandard = ArtAktuel Then Exit Sub

        Dim Ergebnis = Datenmodel.Query(New Datenbank.Query($"SELECT * FROM {getTabellenname(ArtAktuel, "maschine")}", ArtAktuel), False)
        If IsNothing(Ergebnis) Then Exit Sub
        Dim Rows = Ergebnis.Rows.Count
        Ergebnis = Datenmodel.Query(New Datenbank.Query($"SELECT * FROM maschine", ArtStandard), False)
        Dim Rowsnew As Integer = 0
        If Not IsNothing(Ergebnis) Then
            Rowsnew = Ergebnis.Rows.Count
        End If

        If Rowsnew < Rows Then
            TabelleUmziehen("maschine", GetType(GrundDaten.Maschinen))
            JahreMaschinenErzeugen()
        End If
    End Sub

    ''' <summary>
    ''' Renames beaconzuordnung.Dauer to Zeitpunkt. Only DatenbankArt.Access uses add, copy, drop;
    ''' the copy must run before the drop or the values are lost. All other kinds rename in one
    ''' CHANGE COLUMN statement.
    ''' </summary>
    Public Sub BeconSpaltenUmbennen()


        Dim Art = Datenmodel.Tabellen.getDatenbankArt("beaconzuordnung")
        Dim Liste As New List(Of Datenbank.Query)
        If Art = Datenbank.DatenbankArt.Access Then
            Liste.Add(New Datenbank.Query(String.Format("ALTER TABLE {0} ADD COLUMN Zeitpunkt Long;",
                                                        getTabellenname(Art, "beaconzuordnung")), Art))

            Liste.Add(New Datenbank.Query(String.Format("UPDATE {0} SET Zeitpunkt = Dauer;",
                                                        getTabellenname(Art, "beaconzuordnung")), Art))
            Liste.Add(New Datenbank.Query(String.Format("ALTER TABLE  {0} DROP COLUMN Dauer;",
                                                        getTabellenname(Art, "beaconzuordnung")), Art))
        Else
            Liste.Add(New Datenbank.Query("ALTER TABLE beaconzuordnung CHANGE COLUMN Dauer Zeitpunkt INT(11) NULL DEFAULT NULL ;", Art))
        End If

        Datenmodel.Query(Liste, False)
    End Sub

    ''' <summary>
    ''' Rebuilds jahreskostenmaschinen from scratch. It drops the table and its versionsliste entry,
    ''' then inserts one row per machine and per distinct Erntejahr found in schlag. Three years and
    ''' four machines give 12 inserts.
    ''' </summary>
    Public Sub JahreMaschinenErzeugen()
        Dim _Tab = Datenmodel.Tabellen


        Datenmodel.Query(New Datenbank.Query("DROP TABLE jahreskostenmaschinen",
                                             _Tab.getDatenbankArt("jahreskostenmaschinen")), False)
        Datenmodel.Query(New Datenbank.Query("DELETE FROM versionsliste WHERE Name = 'jahreskostenmaschinen'",
                                             _Tab.getDatenbankArt("jahreskostenmaschinen")), False)

        Dim _DT As New GrundDaten.JahreskostenMaschinen(Datenmodel)

        Dim _DTTemp = Datenmodel.Query(New Datenbank.Query("SELECT Erntejahr FROM schlag GROUP BY Erntejahr",
                                                           _Tab.getDatenbankArt("schlag")), False)

        If IsNothing(_DTTemp) Then Exit Sub
        Dim _Jahre As New List(Of Integer)

        For Each item In _DTTemp.Rows
            ' The years come from GROUP BY, so each appears once; a year that cannot be converted
            ' by CInt throws.
            _Jahre.Add(CInt(item(0)))
        Next

        _DTTemp = Datenmodel.Query(New Datenbank.Query("SELECT Id, KostenEH, VariabeleKosten FROM maschine",
                                                       _Tab.getDatenbankArt("maschine")), False)

        If IsNothing(_DTTemp) Then Exit Sub

        Dim _Liste = New List(Of Datenbank.Query)
        Dim DatenbankArt = _Tab.getDatenbankArt("jahreskostenmaschinen")
        ' These Spalte objects only tell getDBString how to format each value for the target kind;
        ' their names stay empty.
        Dim _SpalteId = New Spalte("", Datenbank.DatenArt.UUID, KeyFunktionen.UUIDArt.JahreskostenMaschine)
        Dim _SpalteB = New Spalte("", Datenbank.DatenArt.BOOL)
        Dim _SpalteD = New Spalte("", Datenbank.DatenArt.DOUBLE_)
        Dim _SpalteI = New Spalte("", Datenbank.DatenArt.INT)
        For Each item As DataRow In _DTTemp.Rows

            If item Is Nothing Then
                Continue For
            Else
                Dim MaschienenId = Guid.Parse(item(0).ToString)
                ' Machines whose Id parses to the empty GUID get no cost rows. A null KostenEH or
                ' VariabeleKosten becomes 0 rather than NULL.
                If MaschienenId = Guid.Empty Then Continue For
                Dim Kosten As Double = 0

                If Not IsDBNull(item(1)) Then
                    Kosten = CDbl(item(1))
                End If

                Dim variableKosten As Double = 0
                If Not IsDBNull(item(2)) Then
                    variableKosten = CDbl(item(2))
                End If
                For Each jahr In _Jahre
                    ' Each row gets a fresh GUID and geloescht False, so running this again
                    ' creates new Ids rather than updating old rows.
                    _Liste.Add(New Datenbank.Query($"INSERT INTO jahreskostenmaschinen (Id, geloescht, Maschine, Jahr, KostenEH, VariableKosten) VALUES (" &
                                                   $"{Stuff.Stuff.getDBString(Guid.NewGuid, _SpalteId, DatenbankArt)}, {Stuff.Stuff.getDBString(False, _SpalteB, DatenbankArt)}, " &
                                                   $"{Stuff.Stuff.getDBString(MaschienenId, _SpalteId, DatenbankArt)}, {Stuff.Stuff.getDBString(jahr, _SpalteI, DatenbankArt)}," &
                                                   $"{Stuff.Stuff.getDBString(Kosten, _SpalteD, DatenbankArt)}, {Stuff.Stuff.getDBString(variableKosten, _SpalteD, DatenbankArt)})", DatenbankArt))
                Next
            End If

        Next

        Datenmodel.Query(_Liste, False)

    End Sub

    ''' <summary>
    ''' Copies a whole table from kind 2 into kind 1 when the two kinds differ. The rows are read
    ''' first, and the target table is dropped only if the read succeeded. The rows are then
    ''' re-inserted column by column, using the column list of the data class given as t.
    ''' </summary>
    Private Sub TabelleUmziehen(TabellenName As String, t As Type)
        Dim _Tab = Datenmodel.Tabellen
        Dim ArtStandard = _Tab.getDatenbankArt(1)
        Dim ArtAktuel = _Tab.getDatenbankArt(2)
        If ArtStandard = ArtAktuel Then Exit Sub

        Dim DtTemp = Datenmodel.Query(New Datenbank.Query($"SELECT * FROM {TabellenName}",
                                                          ArtAktuel), False)
        If IsNothing(DtTemp) Then Exit Sub

        Dim Liste As New List(Of Datenbank.Query)

        Datenmodel.Query(New Datenbank.Query($"DROP TABLE {TabellenName}",
                                             ArtStandard), True, True)


        ' t must have a constructor taking a Daten instance; Tabelle.spalten is reached through
        ' late binding on Object.
        Dim _Daten As Object = Activator.CreateInstance(t, Daten.Instance)
        For Each row In DtTemp.Rows


            Dim Feldnamen As String = ""
            Dim FeldWerte As String = ""
            For Each Spalte As Spalte In _Daten.Tabelle.spalten.Values

                ' The Version column is never copied, so inserted rows get whatever the target
                ' table uses for it.
                If Spalte.Name = "Version" Then
                    Continue For
                End If
                Dim Item = Stuff.Stuff.getDBItem(row, Spalte.Name, _Daten.Tabelle)
                Feldnamen &= $"{Spalte.Name}, "
                ' Nothing becomes NULL and Boolean source values are written unquoted. Everything
                ' else is quoted with single quotes doubled, so "a'b" becomes 'a''b'. Doubles use
                ' invariant culture, so 2.5 is written as '2.5' whatever the current culture is.
                FeldWerte &= If(Item Is Nothing, "NULL, ",
                                If(TypeOf row(Spalte.Name) Is Boolean,
                                Item, $"'{If(TypeOf Item Is Double, CDbl(Item).ToString(System.Globalization.CultureInfo.InvariantCulture), Item.ToString).Replace("'", "''")}'") & ", ")
            Next
            ' Both lists end in ", ", which the Substring calls cut off; a row that produced no
            ' columns is skipped.
            If Feldnamen.Length > 2 Then
                Liste.Add(New Datenbank.Query($"INSERT INTO {TabellenName} ({Feldnamen.Substring(0, Feldnamen.Length - 2)}) VALUES ({FeldWerte.Substring(0, FeldWerte.Length - 2)})", ArtStandard))

            End If
        Next
        Datenmodel.Query(Liste)
        ' Clearing TabellenListe drops whatever table information the data model holds in it,
        ' since the table in kind 1 was just replaced.
        _Tab.TabellenListe.Clear()

    End Sub

    ''' <summary>
    ''' Removes only the 'GeoDetailPunkt' entry from versionsliste in kind 1.
    ''' </summary>
    Private Sub Update15()
        Dim CMDDeleteVL = "DELETE FROM versionsliste WHERE(Name = 'GeoDetailPunkt')"
        Dim Liste As New List(Of Datenbank.Query)
        Liste.Add(New Datenbank.Query(CMDDeleteVL, Datenmodel.Tabellen.getDatenbankArt(1)))
        Datenmodel.Query(Liste, False)
    End Sub


    ''' <summary>
    ''' Renames PGehalt to P2O5Gehalt and KGehalt to K2OGehalt in bodenproben. Access has no rename
    ''' here, so each column is added, filled from the old one and then the old one is dropped, in
    ''' that order. Other kinds use CHANGE COLUMN.
    ''' </summary>
    Public Sub BUSpaltenUmbennen()
        Dim Art = Datenmodel.Tabellen.getDatenbankArt("bodenproben")
        Dim Liste As New List(Of Datenbank.Query)
        If Art = Datenbank.DatenbankArt.Access Then
            Liste.Add(New Datenbank.Query("ALTER TABLE bodenproben ADD COLUMN P2O5Gehalt DOUBLE;",
                                          Art))
            Liste.Add(New Datenbank.Query("UPDATE bodenproben SET P2O5Gehalt = PGehalt;",
                                          Art))
            Liste.Add(New Datenbank.Query("ALTER TABLE bodenproben DROP COLUMN PGehalt;",
                                          Art))
            Liste.Add(New Datenbank.Query("ALTER TABLE bodenproben ADD COLUMN K2OGehalt DOUBLE;",
                                          Art))
            Liste.Add(New Datenbank.Query("UPDATE bodenproben SET K2OGehalt = KGehalt;",
                                          Art))
            Liste.Add(New Datenbank.Query("ALTER TABLE bodenproben DROP COLUMN KGehalt;",
                                          Art))
        Else
            Liste.Add(New Datenbank.Query("ALTER TABLE bodenproben CHANGE COLUMN PGehalt P2O5Gehalt DOUBLE NULL DEFAULT NULL ;", Art))
            Liste.Add(New Datenbank.Query("ALTER TABLE bodenproben CHANGE COLUMN KGehalt K2OGehalt DOUBLE NULL DEFAULT NULL ;", Art))
        End If

        Datenmodel.Query(Liste, True)
    End Sub

    ''' <summary>
    ''' Only for Access: Verfrueht in schlag and satz becomes INT. Negative values, such as -1, are
    ''' then set to 1; the type change is queued before the updates that read the column.
    ''' </summary>
    Public Sub VerfruehtUmbau()

        Dim Art = Datenmodel.Tabellen.getDatenbankArt("schlag")
        If Art = DatenbankArt.Access Then

            Dim Liste As New List(Of Datenbank.Query)

            Liste.Add(New Datenbank.Query("ALTER TABLE [schlag] ALTER COLUMN [Verfrueht] INT;", Art))

            Liste.Add(New Datenbank.Query("ALTER TABLE [satz] ALTER COLUMN [Verfrueht] INT;", Art))

            Liste.Add(New Datenbank.Query("UPDATE [schlag] SET Verfrueht = 1 WHERE (Verfrueht < 0);", Art))

            Liste.Add(New Datenbank.Query("UPDATE [satz] SET Verfrueht = 1 WHERE (Verfrueht < 0);", Art))


            Datenmodel.Query(Liste, True)

        End If
    End Sub


End Class
