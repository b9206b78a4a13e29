' Builds and loads the base data of a Daten model in two passes: init creates the contacts, farms,
' settings, crops, parcels, machines and similar master tables, and init2 then creates plots, soil
' samples, yield models, material flows and terminals. Each table object is constructed with the
' model and then its Init is called, and the first Init that returns False ends the pass at once
' with False. Tables assigned before a failure stay set and later ones stay Nothing. init2 reads
' PSWirkstoffe, so init must have run successfully first. With LogErweitert set on the parent,
' progress messages are printed between groups.
Imports Datenmodel.Arbeitsvorgaenge.Arbeitsvorgang
Imports Datenmodel.DataProxy
Imports Google.Protobuf.WellKnownTypes

Namespace GrundDaten
    Public Class Grunddaten

        ''' <summary>
        ''' Owning model, used only for the LogErweitert check and OnPrint logging; the loaders get
        ''' the model passed to init or init2 instead.
        ''' </summary>
        Friend Parent As Daten

        Public Sub New(parent As Daten)
            Me.Parent = parent
        End Sub

        ''' <summary>
        ''' Each table property stays Nothing until init or init2 assigns it, so callers must not
        ''' read it before the matching pass has completed.
        ''' </summary>
        Public Property Kontakte As Kontakte
        Public Property KulturGruppen As KulturGruppen
        Public Property Kulturen As Kulturen
        Public Property Gemarkungen As Gemarkungen
        Public Property Eigentuemer As Eigentuemer
        Public Property Flurstuecke As Flurstuecke
        Public Property Maschinen As Maschinen
        Public Property MaschinenISOxml As MaschinenISOxml
        Public Property MaschinenKombinationen As MaschinenKombinationen
        Public Property MaschinenEinsatz As MaschinenEinsaetze
        Public Property MaschinenISOsolo As MaschinenISOsolo
        Public Property Mitarbeiter As Mitarbeitende
        Public Property Schlaege As Schlaege
        Public Property Betriebe As Betriebe
        Public Property BetriebsNummern As BetriebsNummern
        Public Property SatzDaten As Saetze
        Public Property AnlagenDaten As ObstanlagenDaten
        Public Property ObstBiodivers As ObstBiodiversitaet
        Public Property SchlagFlurstueckZuordnung As SchlagFlurstueckeZuOrdnungen
        Public Property GeoDaten As GeoDaten

        Public Property Arbeitsgaenge As Arbeitsgaenge
        Public Property SpritzDuesen As SpritzDuesen


        Public Property JahreskostenMaschinen As JahreskostenMaschinen

        Public Property KontrollWerte As KontrollWerte

        Public Property BodenProben As BodenProben
        Public Property ProbenZuodrnung As BodenuntersuchungsZuordnungen

        Public Property DuengeBedarfsWerte As DungBedarfswerte

        Public Property Tierbestand As Tierbestandsdaten

        Public Property SchlagAnzeigeOptionen As SchlagAnzeigeOptionen

        Public Property BUSufen As BUStufenDaten

#Region "UserInterface"
        Private _UserSettingsDatacollection As ObjectModel.ObservableCollection(Of Object)

        Public Property UserSettings As UserSettings


#End Region

        Public Property JahresWerte As JahresWerte


        Public Property SpruehProgramme As SpruehProgramme


        Public Property Settings As Settings


        Public Property ObstPrognoseModell As ObstPrognoseModelle


        Public Property ErfassungsVorlagen As ErfassungsVorlagen


        Public Property KulturJahresErtrag As KulturJahesErtraege


        Public Property JahresErtagsModell As JahresErtragsModelle


        Public Property PSWirkstoffe As PSWirkstoffe


        ''' <summary>
        ''' Filled by init or by init2, depending on the AccessAlt flag of the PSWirkstoffe table.
        ''' </summary>
        Public Property PSWirkstoffGehalte As PSWirkstoffGehalte


        Public Property StoffStromEigenmaterial As StoffStromEigenmaterialien


        Public Property StoffStromBuchungen As StoffStromBuchungen

        Public Property Terminal As Terminals


        Public Property KommunikationsLog As KommunikationsLogs
        Public Property Verpackungen As Verpackungen

        Public Property KulturVerpackungen As KulturVerpackungen


        ''' <summary>
        ''' Shared key and Id for the placeholder entries that init adds to the crop, district and
        ''' owner lists, so all three placeholders are found under the same Guid.
        ''' </summary>
        Dim xNullGuid = System.Guid.Parse("00000000-0000-0000-0000-000000000000")

        ''' <summary>
        ''' Steps run in a fixed order and stop at the first failed Init, so a later table is never
        ''' loaded when an earlier one failed. Kontakte comes first because the owner placeholder
        ''' below builds its contact from Me.Kontakte.
        ''' </summary>
        Friend Function init(Datenmodel As Daten) As Boolean

            ' Constructing and then calling Init is split so the property already holds the object
            ' even when its Init fails.
            Kontakte = New Kontakte(Datenmodel)

            If Not Kontakte.Init Then Return False

            Betriebe = New Betriebe(Datenmodel)
            If Not Betriebe.Init Then Return False

            BetriebsNummern = New BetriebsNummern(Datenmodel)
            If Not BetriebsNummern.Init Then Return False

            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init -> Betriebe", Daten.MsgTyps.LogLokal)

            Settings = New Settings(Datenmodel)
            If Not Settings.Init Then Return False

            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init -> Settings", Daten.MsgTyps.LogLokal)


            UserSettings = New UserSettings(Datenmodel)
            If Not UserSettings.Init Then Return False

            Dim x As UserSettings.UserSetting = Daten.Instance.AktuelleSettings

            ' Made without the model and without Init; it only carries a starting Anzeigewert of
            ' 1.
            SchlagAnzeigeOptionen = New SchlagAnzeigeOptionen With {.Anzeigewert = 1}

            Verpackungen = New Verpackungen(Datenmodel)
            If Not Verpackungen.Init Then Return False

            KulturGruppen = New KulturGruppen(Datenmodel)
            If Not KulturGruppen.Init Then Return False


            Kulturen = New Kulturen(Datenmodel)
            If Not Kulturen.Init Then Return False

            ' Added after Init so that a "[Kultur festlegen]" choice sits next to the loaded
            ' crops; its Id and key are both xNullGuid.
            Kulturen.KulturListe.Add(xNullGuid, New Kulturen.Kultur(Kulturen) With {.Id = xNullGuid, .Name = "[Kultur festlegen]"})


            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init -> Kulturen", Daten.MsgTyps.LogLokal)

            Gemarkungen = New Gemarkungen(Datenmodel)
            If Not Gemarkungen.Init Then Return False

            ' Adds an "[Alle]" district entry after loading; it is created with Nothing instead of
            ' the Gemarkungen object.
            Gemarkungen.GemarkungsListe.Add(xNullGuid, New Gemarkungen.Gemarkung(Nothing) With {.Id = xNullGuid, .Name = "[Alle]"})

            Eigentuemer = New Eigentuemer(Datenmodel)
            If Not Eigentuemer.Init Then Return False

            ' The "[Alle]" owner wraps a new contact of type Eigentuemer attached to Me.Kontakte,
            ' which is why Kontakte must be initialised before this line.
            Eigentuemer.EigentuemerListe.Add(xNullGuid, New Eigentuemer.Eigner(Nothing) With {.Id = xNullGuid, .Kontakt = New Kontakte.Kontakt(Me.Kontakte, KontakType.Eigentuemer) With {.Name = "[Alle]"}})


            Flurstuecke = New Flurstuecke(Datenmodel)
            If Not Flurstuecke.Init Then Return False


            Mitarbeiter = New Mitarbeitende(Datenmodel)
            If Not Mitarbeiter.Init Then Return False


            Arbeitsgaenge = New Arbeitsgaenge(Datenmodel)
            If Not Arbeitsgaenge.Init Then Return False

            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init -> Arbeitsgang", Daten.MsgTyps.LogLokal)


            Maschinen = New Maschinen(Datenmodel)
            If Not Maschinen.Init Then Return False

            SpritzDuesen = New SpritzDuesen(Datenmodel)
            If Not SpritzDuesen.Init Then Return False

            SpruehProgramme = New SpruehProgramme(Datenmodel)
            If Not SpruehProgramme.Init Then Return False

            JahreskostenMaschinen = New JahreskostenMaschinen(Datenmodel)
            If Not JahreskostenMaschinen.Init Then Return False

            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init -> Jahreskosten Maschinen", Daten.MsgTyps.LogLokal)


            MaschinenKombinationen = New MaschinenKombinationen(Datenmodel)
            If Not MaschinenKombinationen.Init Then Return False

            MaschinenEinsatz = New MaschinenEinsaetze(Datenmodel)
            If Not MaschinenEinsatz.Init Then Return False

            MaschinenISOxml = New MaschinenISOxml(Datenmodel)
            If Not MaschinenISOxml.Init Then Return False

            MaschinenISOsolo = New MaschinenISOsolo(Datenmodel)
            If Not MaschinenISOsolo.Init Then Return False


            Tierbestand = New Tierbestandsdaten(Datenmodel)
            If Not Tierbestand.Init Then Return False

            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init -> Tierbestand", Daten.MsgTyps.LogLokal)

            GeoDaten = New GeoDaten(Datenmodel)
            If Not GeoDaten.Init Then Return False

            BUSufen = New BUStufenDaten(Datenmodel)
            If Not BUSufen.Init Then Return False

            PSWirkstoffe = New PSWirkstoffe(Datenmodel)
            If Not PSWirkstoffe.Init Then Return False

            ' When AccessAlt is true the contents table is loaded here right after PSWirkstoffe;
            ' init2 tests the same flag and loads it only when it is false.
            If PSWirkstoffe.Tabelle.AccessAlt Then
                PSWirkstoffGehalte = New PSWirkstoffGehalte(Datenmodel)
                If Not PSWirkstoffGehalte.Init Then Return False
            End If


            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init -> PSWirkstoffe", Daten.MsgTyps.LogLokal)

            KulturVerpackungen = New KulturVerpackungen(Datenmodel)
            If Not KulturVerpackungen.Init Then Return False

            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init -> Kulturverpackung", Daten.MsgTyps.LogLokal)
            Return True
        End Function

        ''' <summary>
        ''' Second loading pass; it reads PSWirkstoffe.Tabelle, so it throws if init has not
        ''' assigned PSWirkstoffe. It returns False at the first failed Init, like init.
        ''' </summary>
        Friend Function init2(Datenmodel As Daten) As Boolean


            ' All four objects are constructed before any Init runs, so each property is set even
            ' if OrElse skips its Init after an earlier failure.
            Schlaege = New Schlaege(Datenmodel)

            ObstBiodivers = New ObstBiodiversitaet(Datenmodel)
            AnlagenDaten = New ObstanlagenDaten(Datenmodel)
            SatzDaten = New Saetze(Datenmodel)

            ' The load order of these four tables depends on altesAccess: the older layout loads
            ' plots, then sets, then biodiversity, then orchard data; otherwise biodiversity,
            ' orchard data and plots come first and sets last. OrElse stops at the first Init that
            ' returns False.
            If Datenmodel.altesAccess Then
                If Not Schlaege.Init OrElse
                       Not SatzDaten.Init OrElse
                       Not ObstBiodivers.Init Then Return False


                If Not AnlagenDaten.Init Then Return False
            Else
                If Not ObstBiodivers.Init OrElse
                       Not AnlagenDaten.Init OrElse
                       Not Schlaege.Init Then Return False

                If Not SatzDaten.Init Then Return False


            End If

            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init2 -> Biodiversität", Daten.MsgTyps.LogLokal)

            ' Loaded only after plots; the plot-parcel assignments follow the Schlaege table in
            ' this pass.
            SchlagFlurstueckZuordnung = New SchlagFlurstueckeZuOrdnungen(Datenmodel)
            If Not SchlagFlurstueckZuordnung.Init Then Return False

            KontrollWerte = New KontrollWerte(Datenmodel)
            If Not KontrollWerte.Init Then Return False

            ObstPrognoseModell = New ObstPrognoseModelle(Datenmodel)
            If Not ObstPrognoseModell.Init Then Return False

            BodenProben = New BodenProben(Datenmodel)
            If Not BodenProben.Init Then Return False

            ' The sample assignments are loaded right after BodenProben, so the samples table is
            ' already filled when this Init runs.
            ProbenZuodrnung = New BodenuntersuchungsZuordnungen(Datenmodel)
            If Not ProbenZuodrnung.Init Then Return False
            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init2 -> BodenProben", Daten.MsgTyps.LogLokal)

            DuengeBedarfsWerte = New DungBedarfswerte(Datenmodel)
            If Not DuengeBedarfsWerte.Init Then Return False


            JahresWerte = New JahresWerte(Datenmodel)
            If Not JahresWerte.Init Then Return False

            ErfassungsVorlagen = New ErfassungsVorlagen(Datenmodel)
            If Not ErfassungsVorlagen.Init Then Return False

            KulturJahresErtrag = New KulturJahesErtraege(Datenmodel)
            If Not KulturJahresErtrag.Init Then Return False


            JahresErtagsModell = New JahresErtragsModelle(Datenmodel)
            If Not JahresErtagsModell.Init Then Return False
            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init2 -> JahresErtagsModell", Daten.MsgTyps.LogLokal)

            ' Covers the case that init skipped: with AccessAlt false the contents table is
            ' created here, after the yield models.
            If PSWirkstoffe.Tabelle.AccessAlt = False Then
                PSWirkstoffGehalte = New PSWirkstoffGehalte(Datenmodel)
                If Not PSWirkstoffGehalte.Init Then Return False
            End If

            ' Own materials are loaded before the stock movements.
            StoffStromEigenmaterial = New StoffStromEigenmaterialien(Datenmodel)
            If Not StoffStromEigenmaterial.Init Then Return False

            StoffStromBuchungen = New StoffStromBuchungen(Datenmodel)
            If Not StoffStromBuchungen.Init Then Return False


            Terminal = New Terminals(Datenmodel)
            If Not Terminal.Init Then Return False

            KommunikationsLog = New KommunikationsLogs(Datenmodel)
            If Not KommunikationsLog.Init Then Return False
            If Parent.LogErweitert Then Parent.OnPrint("Grunddaten -> init2 -> Kommunikatioslog", Daten.MsgTyps.LogLokal)


            ' Reached only when every Init in this pass returned True.
            Return True

        End Function


    End Class

End Namespace
