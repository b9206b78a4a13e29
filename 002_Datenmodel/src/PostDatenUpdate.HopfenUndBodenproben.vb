' Partial class with one-off data migration routines. Each routine picks records from the
' in-memory lists under Data, changes them, and collects the queries returned by Speichern(False,
' True) into a list. It then sends that list to Data.Query in one batch, so the records are only
' written there. Two routines check existing data before writing: HopfenUmbau stops if its target
' record already exists, and NeueObstsorten skips names already present. The others apply their
' changes unconditionally each time they are called.
Imports Datenmodel.Datenbank
Imports Datenmodel.Betriebsmittel
Imports Datenmodel.GrundDaten.Kulturen
Imports Datenmodel.Stammdaten.StammdatenMaster
Imports Datenmodel.GrundDaten.KontrollWerte
Imports Datenmodel.Stammdaten.KulturKategorien

Partial Public Class PostDatenUpdate

    ''' <summary>
    ''' Creates ten locked control values named "Stärkeabbau Stufe 1" to "Stufe 10". ReferenzID and
    ''' the derived Id come from the same number, so i = 3 gives ReferenzID 203 and an Id derived
    ''' from (Kontrolle, 203).
    ''' </summary>
    Private Sub StärkeAbbauStufen()
        Dim Q As New List(Of Query)
        Dim KulturGruppe As GrundDaten.KulturGruppen.KulturGruppe = Data.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 401))
        Dim KontrollKategorie As StammdatenElement = Data.Stammdaten.KontrollKategorie.GetElement(8)
        Dim KulturKategorie As StammdatenElement = Data.Stammdaten.KulturKategorie.GetElement(0)

        For i As Integer = 1 To 10
            Dim EDU As New GrundDaten.KontrollWerte.Kontrolle(Data.Grunddaten.KontrollWerte)
            EDU.KontrollEH = Data.Stammdaten.DosierEH.getEinheit(29)
            EDU.KulturGruppe = KulturGruppe
            EDU.KulturKategorie = KulturKategorie
            EDU.KontrollKategorie = KontrollKategorie
            EDU.ReferenzID = 200 + i
            EDU.Gesperrt = True
            EDU.Name = "Stärkeabbau Stufe " & i.ToString
            EDU.Insert = True
            EDU.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kontrolle, 200 + i)
            Q.AddRange(EDU.Speichern(False, True))
        Next
        Data.Query(Q, False, False)
    End Sub

    ''' <summary>
    ''' Splits the work steps of culture group 72 into two groups. Each step is cloned into group
    ''' 402, and the original step itself is moved to group 401.
    ''' </summary>
    Private Sub Handarbeitsgänge()
        Dim KulturGruppeMutter As GrundDaten.KulturGruppen.KulturGruppe = Data.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 72))
        Dim KulturGruppeOuterClone As GrundDaten.KulturGruppen.KulturGruppe = Data.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 401))
        Dim KulturGruppeInnerClone As GrundDaten.KulturGruppen.KulturGruppe = Data.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 402))
        ' ToList takes a fixed snapshot before the loop, because the loop changes each original's
        ' Kulturgruppe away from the filter value.
        Dim AGListe As List(Of GrundDaten.Arbeitsgaenge.Arbeitsgang) = Data.Grunddaten.Arbeitsgaenge.TaetigkeitsListe.Values.Where(Function(A) A.Kulturgruppe = KulturGruppeMutter).ToList

        Dim Q As New List(Of Query)

        For Each AG As GrundDaten.Arbeitsgaenge.Arbeitsgang In AGListe
            Dim FrischCopy As GrundDaten.Arbeitsgaenge.Arbeitsgang = AG.Clone()
            FrischCopy.Kulturgruppe = KulturGruppeInnerClone
            ' Gives the copy its own id so that saving it does not reuse the original's key.
            ' Without this, the copy and the moved original would share a key.
            FrischCopy.CreateNewId()
            Q.AddRange(FrischCopy.Speichern(False, True))

            AG.Kulturgruppe = KulturGruppeOuterClone
            Q.AddRange(AG.Speichern(False, True))

        Next
        Data.Query(Q, False, False)
    End Sub

    Private Sub ADDatum110001()
        Dim Q As New List(Of Query)
        ' The string literal is converted to a Date for the comparison. Assignments dated on or
        ' before 1 Jan 2001 get the first date of their collective booking, unless that booking is
        ' marked deleted.
        Dim BZList As List(Of Buchen.BuchungsZuordnung) = Data.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values.Where(Function(Z) Z.Datum <= "01.01.2001" AndAlso Z.Sammelbuchung.geloescht = False).ToList
        For Each BZ As Buchen.BuchungsZuordnung In BZList
            BZ.Datum = BZ.Sammelbuchung.FirstDate
            Q.AddRange(BZ.Speichern(False, True))
        Next
        Data.Query(Q, False, False)
    End Sub

    Private Sub VolumenGewichte()
        Dim Q As New List(Of Query)
        ' Maps numeric culture group keys to volume weights. For example, key 09 looks up the
        ' group derived from value 9 and sets its VolumenGewicht to 0.81.
        Dim D As New Dictionary(Of Integer, Double) From {{01, 0.75}, {02, 0.72}, {03, 0.63}, {04, 0.7}, {05, 0.6}, {06, 0.5}, {07, 0.7}, {08, 0.55}, {09, 0.81}, {10, 0.77}, {22, 0.6}, {27, 0.8}, {28, 0.8}, {29, 0.7}, {30, 0.55}, {31, 0.6}, {32, 0.35}, {35, 0.75}, {220, 0.5}, {224, 0.6}, {226, 0.75}, {232, 0.68}, {233, 0.6}}

        For Each Kp In D
            Dim KT As GrundDaten.KulturGruppen.KulturGruppe = Data.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, Kp.Key))

            ' Keys with no matching group are skipped rather than failing.
            If Not KT Is Nothing Then
                KT.VolumenGewicht = Kp.Value
                Q.AddRange(KT.Speichern(False, True))
            End If

        Next
        Data.Query(Q, False, False)
    End Sub

    Private Sub ArbeitLaubheften()
        Dim NewAg As New GrundDaten.Arbeitsgaenge.Arbeitsgang(Data.Grunddaten.Arbeitsgaenge)
        NewAg.Name = "Laub heften"
        NewAg.CreateNewId()
        ' Overwrites the id produced by CreateNewId with a fixed key, so the record is always
        ' stored under the same Id.
        NewAg.Id = Guid.Parse("{AAAAAAAA-AAAA-AAAA-0025-000000000378}")
        NewAg.Bereich = "BO"
        ' Saved directly through Speichern(True, True), not through a collected query list.
        NewAg.Speichern(True, True)
    End Sub

    Private Sub ParallelMittel()
        Dim Q As New List(Of Query)
        ' Targets products that have no reference product yet and whose PSNummer contains a slash.
        Dim PSLST As IEnumerable(Of PsMittel) = Data.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values.Where(Function(P) P.ReferenzMittel Is Nothing AndAlso String.IsNullOrEmpty(P.PSNummer) = False AndAlso P.PSNummer.Contains("/"))

        For Each PSm As PsMittel In PSLST
            ' The part before the first slash names the reference. For "X/2", TX is "X", and only
            ' a product whose PSNummer is exactly "X" matches. The current product never matches
            ' itself, because its own number contains the slash.
            Dim TX As String = PSm.PSNummer.Split("/"c)(0)
            Dim Ref As PsMittel = Data.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values.Where(Function(P) P.PSNummer = TX).FirstOrDefault
            ' Products with no matching reference are left unchanged.
            If Not Ref Is Nothing Then
                PSm.ReferenzMittelId = Ref.Id.Value
                PSm.ReferenzMittel = Ref
                Q.AddRange(PSm.Speichern(False, True))
            End If
        Next
        If Q.Count > 0 Then
            Data.Query(Q, False, False)
        End If
    End Sub

    Private Sub DatumSatzADBuchung()
        Dim Q As New List(Of Query)
        ' Takes assignments that have a Satz and are dated 1 Jan 2001, and groups them by
        ' collective booking. This way each collective booking is handled once.
        For Each GrBu In Data.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe.Values.Where(Function(Z) Not Z.Satz Is Nothing AndAlso Z.Datum = "01.01.2001").GroupBy(Function(Z) Z.Sammelbuchung, Function(Sammelbuchung, Group) New With {Sammelbuchung, Group})
            ' FirstDate is read once, before any dates in the group are changed.
            Dim FirstDateSB As Date = GrBu.Sammelbuchung.FirstDate
            ' Walks all assignments of the collective booking, not just the grouped ones. So
            ' assignments without a Satz but with the same placeholder date are moved to FirstDate
            ' too.
            For Each BZ As Buchen.BuchungsZuordnung In GrBu.Sammelbuchung.Zuordnungen
                If BZ.Datum = "01.01.2001" Then
                    BZ.Datum = FirstDateSB
                    Q.AddRange(BZ.Speichern(False, True))
                End If
            Next
        Next
        If Q.Count > 0 Then Data.Query(Q, False, False)
    End Sub

    Private Sub NWirkMD()
        Dim Q As New List(Of Query)
        For Each MD In Data.Betriebsmittel.Mineralduenger.MDListe.Values
            ' Organic fertilisers get an N effectiveness of 0.6, all others 1.
            MD.NWirksamkeit = If(MD.Organisch, 0.6, 1)
            ' Only entries with a parent are saved. The others keep the new value in memory only.
            If Not MD.parent Is Nothing Then Q.AddRange(MD.Speichern(False, True))
        Next
        Data.Query(Q, False, False)
    End Sub

    Private Sub HopfenUmbau()
        Dim Q As New List(Of Query)
        ' Leaves immediately if the culture with key 365 already exists. This routine creates that
        ' culture, so a second run does nothing.
        If Not Data.Grunddaten.Kulturen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 365)) Is Nothing Then Exit Sub

        Dim HP As GrundDaten.Kulturen.Kultur = Data.Grunddaten.Kulturen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 70))
        If Not HP Is Nothing Then
            HP.Name = "Hopfen"
            HP.Ertrag = 16
            Q.AddRange(HP.Speichern(False, True))
        End If

        Dim Het As GrundDaten.Kulturen.Kultur = Data.Grunddaten.Kulturen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 292))

        ' Both clones are taken before Het is renamed. This way HH and HT start from Het's values
        ' before its name and yield are changed.
        Dim HH As GrundDaten.Kulturen.Kultur = Het.Clone
        Dim HT As GrundDaten.Kulturen.Kultur = Het.Clone

        Het.Name = "Hopfen (Typ Tettnanger)"
        Het.Ertrag = 14
        Q.AddRange(Het.Speichern(False, True))

        HH.CreateNewId()
        ' The new id from CreateNewId is replaced by a fixed key. AltId carries the same number,
        ' 364 here and 365 for HT.
        HH.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 364)
        HH.Name = "Hopfen (Typ Herkules)"
        HH.Ertrag = 35
        HH.AltId = 364
        HH.BWCodeNSV = "hoph"
        Q.AddRange(HH.Speichern(False, True))

        HT.CreateNewId()
        HT.Id = Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 365)
        HT.Name = "Hopfen (Typ Perle)"
        HT.Ertrag = 20
        HT.AltId = 365
        HT.BWCodeNSV = "hopp"
        Q.AddRange(HT.Speichern(False, True))

        Data.Query(Q, False, False)

    End Sub

    Private Sub BodenprobenTo23()
        ' Where is deferred, so Schlagliste re-filters the 2022 fields on each of the two passes
        ' below.
        Dim Schlagliste As IEnumerable(Of GrundDaten.Schlaege.Schlag) = Data.Grunddaten.Schlaege.SchlagListe.Values.Where(Function(S) S.Erntejahr = 2022)
        Dim Q As New List(Of Query)
        For Each schlag In Schlagliste
            ' First pass: if a field has several soil test assignments pointing at the same Probe
            ' object (reference comparison), the first one is kept. Later ones are marked deleted
            ' and saved.
            If schlag.BodenUntersuchungsZuordnungen.Count > 1 Then
                Dim ExistingUnter As New List(Of GrundDaten.BodenuntersuchungsZuordnungen.BUZuodnung)
                For Each BU In schlag.BodenUntersuchungsZuordnungen
                    If ExistingUnter.Any(Function(E) E.Probe Is BU.Probe) Then
                        BU.geloescht = True
                        Q.AddRange(BU.Speichern(False, True))
                    Else
                        ExistingUnter.Add(BU)
                    End If
                Next
            End If
        Next

        For Each schlag In Schlagliste
            If schlag.FolgeSchlag IsNot Nothing Then
                ' Second pass: gathers this field's assignments whose sample is not dated in 2022.
                ' These are assignments found in the global assignment list.
                Dim UM = Data.Grunddaten.ProbenZuodrnung.ZuodrdnungsListe.Values.Where(Function(Z) Z.Schlag Is schlag AndAlso Z.Probe.Datum.Year <> 2022).ToList
                ' The follow-on field's assignment list is emptied before it is refilled.
                schlag.FolgeSchlag.BodenUntersuchungsZuordnungen.Clear()
                ' Walks from the last gathered entry to the first, so the follow-on field receives
                ' the clones in reverse order. Each clone gets a new id and is pointed at the
                ' follow-on field, and that field is then saved.
                For i = UM.Count - 1 To 0 Step -1

                    Dim NEU As GrundDaten.BodenuntersuchungsZuordnungen.BUZuodnung = UM(i).Clone
                    NEU.CreateNewId()
                    NEU.Schlag = schlag.FolgeSchlag
                    schlag.FolgeSchlag.BodenUntersuchungsZuordnungen.Add(NEU)
                    Q.AddRange(schlag.FolgeSchlag.Speichern(False, True))
                Next

            End If
        Next
        If Q.Count > 0 Then Data.Query(Q, False, False)
    End Sub

    Private Sub NeueObstsorten()
        ' Adds each listed fruit variety to group 401 unless a variety with exactly that name
        ' already exists there.
        Dim ListeSorten = New List(Of String) From {"Mairac", "James Grive", "Sunrise", "Goldparmäne", "Champagnerrenette", "Zuccalmagliorenette", "Arkcharm"}
        Dim KG As GrundDaten.KulturGruppen.KulturGruppe = Data.Grunddaten.KulturGruppen(Stuff.KeyFunktionen.GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.KulturGruppe, 401))
        ' Deferred query, so the existing varieties of group 401 are re-read for every name in the
        ' list.
        Dim Sorten = Data.Betriebsmittel.Saatgut.SortenListe.Values.Where(Function(S) S.KulturGruppe Is KG)
        Dim Q As New List(Of Query)
        For Each SN In ListeSorten
            Dim Existiert As Boolean = False
            For Each S In Sorten
                If S.Name = SN Then Existiert = True
            Next
            If Existiert = False Then
                Dim Sorte As New Betriebsmittel.Sorten.Sorte(Data.Betriebsmittel.Saatgut)
                Sorte.Name = SN
                Sorte.KulturGruppe = KG
                ' New varieties get Gruppe 401 and Gewichtung 1, with dosage and price units both
                ' looked up as "kg".
                Sorte.Gruppe = 401
                Sorte.Gewichtung = 1
                Sorte.DosierEH = Data.Stammdaten.DosierEH.getEinheit("kg")
                Sorte.PreisEH = Data.Stammdaten.PreisEH.getEinheit("kg")
                Sorte.CreateNewId()
                Q.AddRange(Sorte.Speichern(False, True))
            End If
        Next
        If Q.Count > 0 Then Data.Query(Q, False, False)
    End Sub

End Class
