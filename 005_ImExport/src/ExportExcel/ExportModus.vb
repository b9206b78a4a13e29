Namespace ExportExcel
    ''' <summary>
    ''' The spreadsheet report ExportToExcel writes. The second block holds the names the menus and
    ''' screens use, each set to the report it asks for.
    ''' </summary>
    Public Enum ExportModus
        SchlagListe
        MaschinenListe
        MaschinenEinsatz
        BetriebsmittelDetail
        Weidetagebuch
        SchlagBilanz
        Anbauplanung
        Erfassungsblatt
        BetriebsmittelMonatsbestand
        FlurstueckSchlag
        SchlagFlurstueck
        Aussaat
        Erntemengen
        AnbauUmfang
        BetriebsmittelSummen
        PachtVertrag
        ObstAnbau
        ObstGrafikAnbau
        ObstPSSorte
        GemueseAnbau
        GemueseSatz
        GemueseFruchtfolge
        Oekonomik
        ExakteSchlagkosten
        Pacht
        ErntemengeSchlag
        ErntemengeSorten
        ObstSortenMitClone
        Bodenuntersuchung
        OhneBodenuntersuchung
        Naehrstoffejahr
        Wasserblatt
        Bewaesserung
        Mitarbeiter
        StoffStromBuch
        GemuseSortenAnbau
        GemuseAberntung
        SymedexAnbau

        SchlagDetail = SchlagListe
        ExaktKosten = ExakteSchlagkosten
        kosten = Oekonomik
        DungFruchtEinzel = SchlagBilanz
        FoerderProtokoll = Naehrstoffejahr
        Anbauplan = Anbauplanung
        Anabuliste = AnbauUmfang
        AussaatListe = Aussaat
        Erntelist = Erntemengen
        Erfassungsformular = Erfassungsblatt
        EinzelMitarbeiter = Mitarbeiter
        BodenuntersuchungAlle = Bodenuntersuchung
        BodenuntersuchungGueltig = OhneBodenuntersuchung
        SchlagFlurstueckJahr = SchlagFlurstueck
        Flurstuecke = FlurstueckSchlag
        ''' <summary>Parcels by owner: the parcel list, which names each parcel's owner.</summary>
        FlurstueckIndex = FlurstueckSchlag
        Mittel = BetriebsmittelSummen
        Einzelblatt = BetriebsmittelDetail
        MonatsBestand = BetriebsmittelMonatsbestand
        BestandsLagerBlock = BetriebsmittelMonatsbestand
        WasserJahr = Wasserblatt
        PachtExcel = PachtVertrag
        StoffStromListe = StoffStromBuch
        GemueseSatzdaten = GemueseSatz
        GemuesePflanzdaten = GemueseSatz
        GemueseSortiment = GemueseAnbau
        GemueseSorten = GemuseSortenAnbau
        GemueseAberntung = GemuseAberntung
        ObstAnbauGrafik = ObstGrafikAnbau
        obstSortiment = ObstSortenMitClone
        ObstPflanzschutzSorten = ObstPSSorte
        ObstErnteSchlaege = ErntemengeSchlag
        ObstErnteSorten = ErntemengeSorten
    End Enum

    ''' <summary>
    ''' The period or scope of a report. Festlegen asks for the dates; Zeitraum is the same choice
    ''' made in the output panel.
    ''' </summary>
    Public Enum ExportUmfang
        Undefiniert
        keiner
        Festlegen
        Kalenderjahr
        Erntejahr
        AktuellesJahr
        AktuellesMittel
        Alle
        BetriebAlle
        Detailiert
        nur_Anzeige
        Zeitraum = Festlegen
    End Enum
End Namespace
