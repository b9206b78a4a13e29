' Holds one-off data updates on the shared Data store: each routine finds records by ids built
' from numeric keys with GetUUIDfromValue, changes fields and saves them. Most collect the query
' lists returned by Speichern(False, True, Nothing) and run them together in one Data.Query call
' at the end. Guards on empty lists or missing records let several routines run again without
' creating duplicates. VerpackungenZuordnen looks up packagings with Menge 300, 20 and 5.
' Verpackungen creates those, so Verpackungen has to run first for the links to get a packaging.
Imports Datenmodel.Stuff
Imports Datenmodel.Stuff.KeyFunktionen

Partial Public Class PostDatenUpdate

    ''' <summary>
    ''' Sets trace-element, sulfur, magnesium and boron contents, the liquid flag and the density on
    ''' a fixed set of mineral fertilizers, each found by its numeric key. If a key resolves to no
    ''' id, mdb.Value throws before Data.Query is reached, so none of the collected changes are
    ''' written.
    ''' </summary>
    Public Sub BorManganZinkDünger()
        Dim NewSql As New List(Of Datenbank.Query)
        Dim mdb As Nullable(Of Guid)
        Dim bmm As Betriebsmittel.MineralDuenger


        ' Each block repeats one pattern: key to nullable id, cached fertilizer cast to
        ' MineralDuenger, change only the listed fields, then append that record's save queries.
        ' Fields a block does not set keep their stored values.
        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 141, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.ZnGehalt = 1
        bmm.MnGehalt = 1
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 140, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.ZnGehalt = 0.1
        bmm.MnGehalt = 1
        bmm.MgGehalt = 5
        bmm.SGehalt = 12
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 141, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.ZnGehalt = 3
        bmm.MnGehalt = 4
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 204, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.ZnGehalt = 2
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 207, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.BGehalt = 11
        bmm.Fluessig = True
        ' Only this entry and key 276 set a density; the other entries marked liquid keep whatever
        ' Dichte they already have.
        bmm.Dichte = 1.36
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 208, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.BGehalt = 17.4
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 210, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.SGehalt = 80
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 211, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.SGehalt = 80
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 212, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.MgGehalt = 15
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 220, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.ZnGehalt = 1
        bmm.MnGehalt = 4
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 222, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.BGehalt = 0.5
        bmm.MnGehalt = 4
        bmm.ZnGehalt = 1.5
        bmm.MgGehalt = 3.3
        bmm.SGehalt = 4.4
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 227, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.MnGehalt = 4.5
        bmm.Fluessig = True
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 228, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.MnGehalt = 4.5
        bmm.ZnGehalt = 3.3
        bmm.Fluessig = True
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 229, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.MnGehalt = 19
        bmm.Fluessig = True
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 230, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.ZnGehalt = 17
        bmm.Fluessig = True
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 241, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.MnGehalt = 6
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))


        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 248, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        ' Besides its boron content, this entry is also renamed.
        bmm.Name = "Solubor DF"
        bmm.BGehalt = 17.5
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))

        mdb = GetUUIDfromValue(UUIDArt.Mineraldünger, 276, Nothing)
        bmm = CType(Data.Betriebsmittel.Mineralduenger(mdb.Value), Betriebsmittel.MineralDuenger)
        bmm.MnGehalt = 15
        bmm.Fluessig = True
        bmm.Dichte = 1.55
        NewSql.AddRange(bmm.Speichern(False, True, Nothing))


        Data.Query(NewSql, False, False)
    End Sub

    ''' <summary>
    ''' Creates a universal employee under the fixed key 7777, linked to a contact named "alle", but
    ''' only when no employee with that id exists yet.
    ''' </summary>
    Public Sub UniversalMitarbeiter()
        ' Universal Mitarbeiter anlegen
        Dim mi As GrundDaten.Mitarbeitende.Mitarbeiter = CType(Data.Grunddaten.Mitarbeiter(GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Mitarbeiter, 7777, Nothing).Value), GrundDaten.Mitarbeitende.Mitarbeiter)
        ' The check relies on the lookup returning Nothing for an unknown id. The new record gets
        ' the same key-derived id, so a second run finds it and does nothing.
        If mi Is Nothing Then
            Dim ko As New GrundDaten.Kontakte.Kontakt(Data.Grunddaten.Kontakte)
            ko.CreateNewId()
            ' CreateNewId is followed by an overwrite with the id derived from key 105, so the
            ' contact gets the same id in every database.
            ko.Id = GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kontakt, 105, Nothing)
            ko.Name = "alle"

            mi = New GrundDaten.Mitarbeitende.Mitarbeiter(Data.Grunddaten.Mitarbeiter)
            mi.CreateNewId()
            mi.Id = GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Mitarbeiter, 7777, Nothing)
            ' The record is created already flagged as deleted and as universal.
            mi.geloescht = True
            mi.Universal = True
            mi.Kontakt = ko
            ' The employee function is simply the first entry of the qualification list.
            mi.MitarbeiterFunktion = Data.Stammdaten.MitarbeiterQualifikation.GetElement(0)
            ' Unlike the batched saves in this file, this one passes True as the first argument
            ' and does not hand the returned value to Data.Query.
            mi.Speichern(True, True, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Seeds packaging-to-culture links only while no link exists. Culture key 401 gets the
    ''' packagings with Menge 300 and 20, and culture key 67 gets the one with Menge 5.
    ''' </summary>
    Public Sub VerpackungenZuordnen()
        If Data.Grunddaten.KulturVerpackungen.KulturVerpackungsListe.Count = 0 Then
            Dim NewSql As New List(Of Datenbank.Query)
            Dim Zucker As DatenElemetMaster = Data.Grunddaten.Kulturen(GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 401, Nothing).Value)
            Dim Rüben As DatenElemetMaster = Data.Grunddaten.Kulturen(GetUUIDfromValue(Stuff.KeyFunktionen.UUIDArt.Kultur, 67, Nothing).Value)
            ' Packagings are chosen by quantity alone, taking the first match. With the data from
            ' Verpackungen these are kg boxes, because the piece list has no 5, 20 or 300. If
            ' nothing matches, FirstOrDefault yields Nothing and the link is saved without a
            ' packaging.
            Dim Big As GrundDaten.Verpackungen.Verpackung = (From K As GrundDaten.Verpackungen.Verpackung In Data.Grunddaten.Verpackungen.Verpackungsliste.Values Where K.Menge = 300).FirstOrDefault
            Dim Klein As GrundDaten.Verpackungen.Verpackung = (From K As GrundDaten.Verpackungen.Verpackung In Data.Grunddaten.Verpackungen.Verpackungsliste.Values Where K.Menge = 20).FirstOrDefault
            Dim lkl As GrundDaten.Verpackungen.Verpackung = (From K As GrundDaten.Verpackungen.Verpackung In Data.Grunddaten.Verpackungen.Verpackungsliste.Values Where K.Menge = 5).FirstOrDefault

            Dim NeuZuOrdnung As New GrundDaten.KulturVerpackungen.KulturVerpackung(Data.Grunddaten.KulturVerpackungen)
            NeuZuOrdnung.CreateNewId()
            NeuZuOrdnung.Verpackung = Big
            ' The cultures were fetched as DatenElemetMaster and are cast to Kultur only here,
            ' when assigned.
            NeuZuOrdnung.Kultur = CType(Zucker, GrundDaten.Kulturen.Kultur)
            NewSql.AddRange(NeuZuOrdnung.Speichern(False, True, Nothing))

            Dim [String] As New GrundDaten.KulturVerpackungen.KulturVerpackung(Data.Grunddaten.KulturVerpackungen)
            [String].CreateNewId()
            [String].Verpackung = Klein
            [String].Kultur = CType(Zucker, GrundDaten.Kulturen.Kultur)
            NewSql.AddRange([String].Speichern(False, True, Nothing))

            Dim ToroSack As New GrundDaten.KulturVerpackungen.KulturVerpackung(Data.Grunddaten.KulturVerpackungen)
            ToroSack.CreateNewId()
            ToroSack.Verpackung = lkl
            ToroSack.Kultur = CType(Rüben, GrundDaten.Kulturen.Kultur)
            NewSql.AddRange(ToroSack.Speichern(False, True, Nothing))

            Data.Query(NewSql, False, False)
        End If

    End Sub

    ''' <summary>
    ''' Cuts every packaging name at its first comma, for example "Kiste, 5 kg" becomes "Kiste". A
    ''' name without a comma splits into one element and stays unchanged. Every packaging is saved,
    ''' changed or not.
    ''' </summary>
    Public Sub VPname()
        Dim sql As New List(Of Datenbank.Query)
        For Each v As GrundDaten.Verpackungen.Verpackung In Data.Grunddaten.Verpackungen.Verpackungsliste.Values
            Dim tmp() As String = v.Name.Split(","c)
            v.Name = tmp(0)
            sql.AddRange(v.Speichern(False, True, Nothing))
        Next
        Data.Query(sql, False, False)
    End Sub

    ''' <summary>
    ''' Seeds the packaging list only when it is empty: nine kg boxes, then eight piece boxes, all
    ''' saved in one batch.
    ''' </summary>
    Public Sub Verpackungen()
        If Data.Grunddaten.Verpackungen.Verpackungsliste.Count = 0 Then
            Dim sql As New List(Of Datenbank.Query)

            Dim s As New List(Of Double) From {1, 5, 7.5, 10, 12.5, 15, 20, 150, 300}
            Dim eh As Stammdaten.Einheiten.Einheit = Data.Stammdaten.DosierEH.getEinheit("kg")
            For Each d As Double In s
                Dim V As New GrundDaten.Verpackungen.Verpackung(Data.Grunddaten.Verpackungen)
                V.CreateNewId()
                ' The id key is the unit id × 10000 plus the whole part of the size, for example
                ' unit id 3 with 7.5 gives 30007 and with 12.5 gives 30012. Floor truncates
                ' fractional sizes instead of letting CInt round them (CInt(7.5) would give 8).
                V.Id = GetUUIDfromValue(UUIDArt.Verpackung, CInt(eh.Id * 10000 + Math.Floor(d)), Nothing)
                V.DosierEH = eh
                V.Menge = d
                ' Only 150 and 300 exceed 60, so only those two are named "Großkiste".
                V.Name = If(d > 60, "Großkiste", "Kiste")
                sql.AddRange(V.Speichern(False, True, Nothing))
            Next
            Dim s2 As New List(Of Double) From {6, 8, 9, 10, 11, 12, 15, 18}
            Dim eh2 As Stammdaten.Einheiten.Einheit = Data.Stammdaten.DosierEH.getEinheit("Stk.")
            For Each d As Double In s2
                Dim V As New GrundDaten.Verpackungen.Verpackung(Data.Grunddaten.Verpackungen)
                V.CreateNewId()
                ' Piece sizes are whole numbers and need no Floor. The different unit id keeps
                ' keys for 10 and 15 apart from the kg boxes of the same size.
                V.Id = GetUUIDfromValue(UUIDArt.Verpackung, CInt(eh2.Id * 10000 + d), Nothing)
                V.DosierEH = eh2
                V.Menge = d
                V.Name = "Kiste"
                sql.AddRange(V.Speichern(False, True, Nothing))
            Next
            Data.Query(sql, False, False)
        End If
    End Sub

    ''' <summary>
    ''' Marks as granulate every plant protection product whose WirkbereichsWert has bit 16 set. For
    ''' example 18 (16 + 2) qualifies, while 15 does not.
    ''' </summary>
    Public Sub PSGranulat()
        Dim sql As New List(Of Datenbank.Query)

        Dim liste As List(Of Betriebsmittel.PsMittel) = (From P In Data.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values Where (P.WirkbereichsWert And 16) <> 0).ToList
        For Each p As Betriebsmittel.PsMittel In liste
            ' Only products not yet flagged are saved, so a second run sends an empty query list.
            If p.Granulat = False Then
                p.Granulat = True
                sql.AddRange(p.Speichern(False, True, Nothing))
            End If
        Next
        Data.Query(sql, False, False)
    End Sub

    ''' <summary>
    ''' Completes the product named "Quassia" if it exists: it gets a PSNummer when that is blank
    ''' and an active ingredient when it has none.
    ''' </summary>
    Public Sub Quassia()
        Dim PS As Betriebsmittel.PsMittel = (From P In Data.Betriebsmittel.Pflanzenschutzmittel.PSListe.Values Where P.Name = "Quassia").FirstOrDefault
        If PS IsNot Nothing Then
            ' The number is the BetriebsId followed by "E2001".
            If String.IsNullOrWhiteSpace(PS.PSNummer) Then PS.PSNummer = Data.BetriebsId & "E2001"
            If PS.WirkstoffListe.Count = 0 Then
                ' An existing ingredient named "Quassin" is reused. Otherwise one is created with
                ' the fixed id from key 99907001.
                Dim Quassin As GrundDaten.PSWirkstoffe.PSwirkstoff = (From W In Data.Grunddaten.PSWirkstoffe.WirkstoffListe.Values Where W.Name = "Quassin").FirstOrDefault
                If Quassin Is Nothing Then
                    Quassin = New GrundDaten.PSWirkstoffe.PSwirkstoff(Data.Grunddaten.PSWirkstoffe)
                    Quassin.Name = "Quassin"
                    Quassin.CreateNewId()
                    Quassin.Id = GetUUIDfromValue(UUIDArt.PSWirkstoff, 99907001, Nothing) '99907001 WIrkstoff + EigeneId mit 7 Stellen
                End If
                Dim Q As New GrundDaten.PSWirkstoffGehalte.PSWirkstoffGehalt(Data.Grunddaten.PSWirkstoffGehalte)
                Q.PSMittel = PS
                Q.Wirkstoff = Quassin
                ' The content entry records 12 g/kg of Quassin for this product.
                Q.Menge = 12
                Q.Einheit = "g/kg"
                PS.WirkstoffListe.Add(Q)
            End If
            ' Saved directly with True as the first argument, even when neither field was changed
            ' above.
            PS.Speichern(True, True, Nothing)
        End If
    End Sub
End Class
