' One-off data migrations that rewrite a fertilizer-requirement CSV and reshape crop (Kultur) and
' crop-group (KulturGruppe) master data. Records are found by turning a numeric key into a UUID
' with KeyFunktionen.GetUUIDfromValue and indexing the Data.Grunddaten collections. Existing
' records are edited, or cloned and given a fresh Id. Most methods collect the queries returned by
' Speichern into one list and send them in a single Data.Query call. The keys 366 to 369 written
' into the CSV are the Ids that UpdateGemuesekulturen gives its new crops.
Imports MySql.Data.MySqlClient
Imports Datenmodel.Stuff

Partial Public Class PostDatenUpdate

    ''' <summary>
    ''' Rebuilds KulturRLP.csv through a temp file, overwriting columns 2 to 5 or 2 to 3 for two
    ''' lettuce rows, then renames crops 106 and 119.
    ''' </summary>
    Public Sub UpdateCSV()
        ' The original file stays untouched until the whole rewritten copy exists.
        Dim tmpfile As String = IO.Path.GetTempFileName
        Dim orgfile As String = Environment.CurrentDirectory & "\Duengebedarf\KulturRLP.csv"
        Dim txt As New IO.FileStream(tmpfile, IO.FileMode.Create)
        Using sw As New IO.StreamWriter(txt, System.Text.Encoding.UTF8)
            ' The source is read as UTF-7, while the writer above always writes UTF-8, so the
            ' file's encoding changes on rewrite.
            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(
            orgfile, System.Text.Encoding.UTF7)
                MyReader.TextFieldType = FileIO.FieldType.Delimited
                MyReader.Delimiters = New String() {";"}
                Dim currentRow As String()
                While Not MyReader.EndOfData
                    Try
                        currentRow = MyReader.ReadFields()
                        ' Rows with fewer than two fields are written back unchanged.
                        If currentRow.Count >= 2 Then
                            If currentRow(0) = "Salate, Blatt-, grün (Lollo, Eichblatt, Krul)" Then
                                ' Integers are implicitly converted into the string array. For
                                ' example, the green row becomes "name;col1;86;366;367;369;..."
                                ' with column 1 and any later columns kept.
                                currentRow(2) = 86
                                currentRow(3) = 366
                                currentRow(4) = 367
                                currentRow(5) = 369

                            ElseIf currentRow(0) = "Salate, Blatt-, rot (Lollo, Eichblatt, Krul)" Then
                                currentRow(2) = 98
                                currentRow(3) = 368

                            End If

                        End If
                        ' Every parsed row is re-emitted, whether changed or not, joined with ";".
                        sw.WriteLine(String.Join(";", currentRow))

                    Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                        ' A malformed line is reported and never written, so it is gone from the
                        ' file after the swap below.
                        MsgBox("Line " & ex.Message & " is invalid.  Skipping")
                    End Try
                End While
            End Using
        End Using
        ' This runs only after both Using blocks have closed the reader and writer, so neither
        ' file is still open.
        IO.File.Delete(orgfile)
        IO.File.Move(tmpfile, orgfile)
        Dim Pls As New List(Of Datenbank.Query)
        ' .Value assumes the lookup returns a key for crop 106.
        Dim Radies As GrundDaten.Kulturen.Kultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 106, Nothing).Value)
        Radies.Name = "Radies (Bund-)"
        Pls.AddRange(Radies.Speichern(False, True, Nothing))

        Dim Sellerie As GrundDaten.Kulturen.Kultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 119, Nothing).Value)
        Sellerie.Name = "Sellerie (Bund-)"
        Pls.AddRange(Sellerie.Speichern(False, True, Nothing))

        ' The two renames are committed together in one batch.
        Data.Query(Pls, False, False)
    End Sub

    ''' <summary>
    ''' Marks mineral fertilizer 1 as liquid. It then makes a new parent crop 366 from crop 86 and
    ''' hangs crops 86, 367, 368, 369 and the existing 98 under it. Each new crop gets its own new
    ''' group, using the same key number.
    ''' </summary>
    Public Sub UpdateGemuesekulturen()

        Dim Pls As New List(Of Datenbank.Query)
        Dim degiro As Betriebsmittel.MineralDuenger = Data.Betriebsmittel.Mineralduenger(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Mineraldünger, 1, Nothing).Value)
        ' This is the only lookup in the method that is null-checked; every other one assumes the
        ' record exists.
        If degiro IsNot Nothing Then
            degiro.Fluessig = True
            Pls.AddRange(degiro.Speichern(False, True, Nothing))
        End If

        'Standard Salate=86 -Bl
        Dim KulturSalatBl As GrundDaten.Kulturen.Kultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 86, Nothing).Value)
        ' The clone is taken before the edits below, so the new crop 366 does not get the
        ' "Sonstige Blattsalate" name, the BWCode or the parent link.
        Dim KulturSalatkopf0 As GrundDaten.Kulturen.Kultur = CType(KulturSalatBl.Clone(Nothing), GrundDaten.Kulturen.Kultur)
        KulturSalatBl.Name = "Sonstige Blattsalate"
        KulturSalatBl.BWCode = "sabr"
        KulturSalatBl.ParentKulturID = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 366, Nothing)

        KulturSalatkopf0.CreateNewId()
        ' CreateNewId is overridden at once, so the stored Id is the UUID derived from key 366.
        KulturSalatkopf0.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 366, Nothing)
        KulturSalatkopf0.Name = "Blattsalate"
        KulturSalatkopf0.Anzeigen = True
        KulturSalatkopf0.AltId = 366

        Dim KGruppeBl As GrundDaten.KulturGruppen.KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 86, Nothing).Value)
        Dim KGruppeSalatkopf0 As GrundDaten.KulturGruppen.KulturGruppe = CType(KGruppeBl.Clone(Nothing), GrundDaten.KulturGruppen.KulturGruppe)
        KGruppeSalatkopf0.CreateNewId()
        KGruppeSalatkopf0.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 366, Nothing)
        ' Each new group in this file is set as its own ArbeitsGruppenID instead of keeping the
        ' reference copied from the group it was cloned from.
        KGruppeSalatkopf0.ArbeitsGruppenID = KGruppeSalatkopf0
        KGruppeSalatkopf0.Name = "Blattsalate"
        ' The group's queries are queued before the queries of the crop that points to it.
        Pls.AddRange(KGruppeSalatkopf0.Speichern(False, True, Nothing))
        KulturSalatkopf0.Kulturgruppe = KGruppeSalatkopf0
        Pls.AddRange(KulturSalatkopf0.Speichern(False, True, Nothing))
        Pls.AddRange(KulturSalatBl.Speichern(False, True, Nothing))

        ''Eichblattgrün
        Dim KGruppeSalatkopf1 As GrundDaten.KulturGruppen.KulturGruppe = CType(KGruppeSalatkopf0.Clone(Nothing), GrundDaten.KulturGruppen.KulturGruppe)
        KGruppeSalatkopf1.CreateNewId()
        KGruppeSalatkopf1.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 367, Nothing)
        KGruppeSalatkopf1.Name = "Eichblatt grün"
        KGruppeSalatkopf1.ArbeitsGruppenID = KGruppeSalatkopf1
        Pls.AddRange(KGruppeSalatkopf1.Speichern(False, True, Nothing))
        ' Cloned from crop 86 after its edits, so this crop starts with BWCode "sabr" and parent
        ' 366 already set.
        Dim KulturSalatkopf1 As GrundDaten.Kulturen.Kultur = CType(KulturSalatBl.Clone(Nothing), GrundDaten.Kulturen.Kultur)
        KulturSalatkopf1.CreateNewId()
        KulturSalatkopf1.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 367, Nothing)
        KulturSalatkopf1.Name = "Eichblatt grün"
        KulturSalatkopf1.ParentKulturID = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 366, Nothing)
        KulturSalatkopf1.Kulturgruppe = KGruppeSalatkopf1
        KulturSalatkopf1.AltId = 367

        Pls.AddRange(KulturSalatkopf1.Speichern(False, True, Nothing))
        ''Eichblatt rot
        Dim KGruppeSalatkopf2 As GrundDaten.KulturGruppen.KulturGruppe = CType(KGruppeSalatkopf0.Clone(Nothing), GrundDaten.KulturGruppen.KulturGruppe)
        KGruppeSalatkopf2.CreateNewId()
        KGruppeSalatkopf2.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 368, Nothing)
        KGruppeSalatkopf2.Name = "Eichblatt rot"
        KGruppeSalatkopf2.ArbeitsGruppenID = KGruppeSalatkopf2
        Pls.AddRange(KGruppeSalatkopf2.Speichern(False, True, Nothing))
        Dim KulturSalatkopf2 As GrundDaten.Kulturen.Kultur = CType(KulturSalatBl.Clone(Nothing), GrundDaten.Kulturen.Kultur)
        KulturSalatkopf2.CreateNewId()
        KulturSalatkopf2.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 368, Nothing)
        KulturSalatkopf2.Name = "Eichblatt rot"
        KulturSalatkopf2.Kulturgruppe = KGruppeSalatkopf2
        KulturSalatkopf2.BWCode = "sabr"
        KulturSalatkopf2.ParentKulturID = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 366, Nothing)

        KulturSalatkopf2.AltId = 368
        Pls.AddRange(KulturSalatkopf2.Speichern(False, True, Nothing))

        ''Lollo
        Dim KulturSalatkopf3 As GrundDaten.Kulturen.Kultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 98, Nothing).Value)
        KulturSalatkopf3.Name = "Lollo Rosso"
        KulturSalatkopf3.ParentKulturID = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 366, Nothing)

        Pls.AddRange(KulturSalatkopf3.Speichern(False, True, Nothing))
        Dim KGruppeSalatkopf3 As GrundDaten.KulturGruppen.KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 98, Nothing).Value)
        KGruppeSalatkopf3.Name = "Lollo Rosso"
        Pls.AddRange(KGruppeSalatkopf3.Speichern(False, True, Nothing))
        ' Group 369 is cloned from group 98, while crop 369 further down is cloned from crop 86.
        Dim KGruppeSalatkopf4 As GrundDaten.KulturGruppen.KulturGruppe = CType(KGruppeSalatkopf3.Clone(Nothing), GrundDaten.KulturGruppen.KulturGruppe)
        KGruppeSalatkopf4.Name = "Lollo Bionda"
        KGruppeSalatkopf4.CreateNewId()
        KGruppeSalatkopf4.ArbeitsGruppenID = KGruppeSalatkopf4

        ' The key-369 Id replaces the one CreateNewId produced two lines up.
        KGruppeSalatkopf4.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 369, Nothing)
        Pls.AddRange(KGruppeSalatkopf4.Speichern(False, True, Nothing))
        Dim KulturSalatkopf4 As GrundDaten.Kulturen.Kultur = CType(KulturSalatBl.Clone(Nothing), GrundDaten.Kulturen.Kultur)
        KulturSalatkopf4.CreateNewId()
        KulturSalatkopf4.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 369, Nothing)
        KulturSalatkopf4.Name = "Lollo Bionda"
        KulturSalatkopf4.ParentKulturID = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 366, Nothing)
        KulturSalatkopf4.Kulturgruppe = KGruppeSalatkopf4
        KulturSalatkopf4.AltId = 369
        Pls.AddRange(KulturSalatkopf4.Speichern(False, True, Nothing))

        ' All fertilizer, group and crop changes of this method go out in a single batch.
        Data.Query(Pls, False, False)
    End Sub

    ''' <summary>
    ''' Splits crop group 119 into a root group and a new stalk group 121, then moves crop 121 into
    ''' the new group.
    ''' </summary>
    Public Sub UmbauSellerie()
        ' Runs only while group 121 is absent, so a second call does nothing once the group has
        ' been saved.
        If Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 121, Nothing).Value) Is Nothing Then
            Dim Pls As New List(Of Datenbank.Query)
            'SEllerieknolle
            Dim KgSell As GrundDaten.KulturGruppen.KulturGruppe = Data.Grunddaten.KulturGruppen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 119, Nothing).Value)
            KgSell.Name = "Sellerie (Knolle)"
            Pls.AddRange(KgSell.Speichern(False, True, Nothing))
            'Sellerie Stangen
            Dim KgSellB As GrundDaten.KulturGruppen.KulturGruppe = CType(KgSell.Clone(Nothing), GrundDaten.KulturGruppen.KulturGruppe)
            KgSellB.Name = "Sellerie (Stangen)"
            ' Only the new stalk group gets this PSCode; group 119 keeps its own.
            KgSellB.PSCode = "APUGD"
            KgSellB.CreateNewId()
            KgSellB.ArbeitsGruppenID = KgSellB

            KgSellB.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.KulturGruppe, 121, Nothing)
            Pls.AddRange(KgSellB.Speichern(False, True, Nothing))

            Dim KulturSell As GrundDaten.Kulturen.Kultur = Data.Grunddaten.Kulturen(KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Kultur, 121, Nothing).Value)
            ' Crop 121 leaves group 119 and points at the new group; its queries follow the
            ' group's in the batch.
            KulturSell.Kulturgruppe = KgSellB
            Pls.AddRange(KulturSell.Speichern(False, True, Nothing))
            Data.Query(Pls, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Adds work step 49 in area "S" and sets AntragsCode 156 on one crop. Both are saved with
    ''' Speichern(True, ...), whose returned queries are not passed to Data.Query.
    ''' </summary>
    Public Sub Update28()
        ' Any exception while creating the work step is swallowed, so the crop update below still
        ' runs.
        Try
            Dim Asang As New GrundDaten.Arbeitsgaenge.Arbeitsgang(Data.Grunddaten.Arbeitsgaenge)
            Asang.Bereich = "S"
            Asang.Standard = True
            Asang.Name = "Dispenser aufhängen"
            Asang.CreateNewId()
            Asang.Id = KeyFunktionen.GetUUIDfromValue(KeyFunktionen.UUIDArt.Arbeitsgang, 49, Nothing)
            Asang.Speichern(True, True, Nothing)
        Catch ex As Exception

        End Try
        ' The crop is found by a literal GUID instead of GetUUIDfromValue and is updated only if
        ' the lookup returns a record.
        Dim Mais As GrundDaten.Kulturen.Kultur = Data.Grunddaten.Kulturen(Guid.Parse("{AAAAAAAA-AAAA-AAAA-0007-000000000011}"))
        If Mais IsNot Nothing Then
            Mais.AntragsCode = 156
            Mais.Speichern(True, True, Nothing)
        End If
    End Sub

End Class
