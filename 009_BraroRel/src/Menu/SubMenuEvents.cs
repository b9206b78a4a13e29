/*
 * Second-level menu entries, one line per area, with prefixes that mirror the main menu:
 * Betriebsmittel, Anbau, Fs, Technik and Ma, Bu, Dung, Betrieb, Smart, Sonstiges, Biogas, Lager,
 * Ausgabe, Settings and Mandanten. keine, which is zero, means no submenu choice.
 */
namespace BraroRel.Menu
{
    public enum SubMenuEvents
    {
        /// <summary>
        /// Numbering runs on across the lines, from keine at 0 to MandantenWechseln at 72; for
        /// example, BiogasSimulator is 58 and LagerVerwaltung is 60, and any insertion shifts every
        /// value after it.
        /// </summary>
        keine
        , StammdatenBodenuntersuchung, BetriebsmittelPS, BetriebsmittelMD, BetreiebsmittelWD, BetriebsmittelWA, BetriebsmittelSorten, BetriebsmittelZF, BetriebsmittelSammelkauf, BetriebsmittelWDübersicht
        , AnbauPlanung, AnbauSammelerfassung, AnbauNeuesJahr, AnbauNutzung, AnbauAutodok, AnbauPunkteADok, AnbauSkizzenZuordnen, AnbauSkizzenZeichnen
        , FsFlurstuecke, FsEigentuemer, FsGemarkungen, FsPachtvertraege
        , TechnikMaschinen, TechnikKombis, TechnikISOxml, TechnikIsoSolo, TechnikDevice, MaMitarbeiter, MaDienstleister, MaBerater
        , BuProben, BuZuordnen, BuMAP, BuGehaltsklassen
        , DungErtrag, DungRoteGebiete, DungHand, DungRechnen, DungStoffStrom, DungStoffFumi, DungZuAbgang, DungBilanzErstellen, DungBilanzenAnzeigen
        , BetriebPartner, BetriebBetriebe
        , SmartFarmblick, SmartAgrirouter, SmartVorschlag, SmartAktuellePosition, SmartTagesspuren, SmartFarmUnited, SmartISOxmlImport
        , SonstigesKontrollen, SonstigesHandarbeit, SonstigesPreise, SonsigesWelvavia
        , BiogasSubstrat, BiogasGaerrest, BiogasSimulator
        , LagerKulturen, LagerVerwaltung
        , AusgabeBetrieb, AusgabeDung
        , AusgabeOGS, AusgabeOekonomie, AusgabeBetriebsmittel, AusgabeBilanzen, AusgabeWeitereExporte
        , SettingsAllgemein, SettingsErfassen, SettingDatabase
        , MandantenVerwalten, MandantenWechseln
    }
}
