/*
 * Defines the menu commands, view styles and sort orders of the Schlag view. None of the three
 * enums sets explicit values, so each member's number is its position from zero, and inserting a
 * member shifts every later one.
 */
namespace BraroRel.Ansichten.Schlag
{
    /// <summary>
    /// Members are grouped by prefix on each line: Daten for data entry, then planning and Autodok,
    /// Ausgabe for printouts, Smart for farming services, and Optionen last. DatenBetrieb is zero
    /// and therefore the default.
    /// </summary>
    public enum MenuSchlagCommand { DatenBetrieb
        , DatenSchlag, DatenSchlagSammel, DatenSchlagNeuesJahr, DatenSchlagZusammen, DatenSchlagFreiSatz
        , DatenFlurstueck, DatenKulturen, DatenMaschinen, DatenMitarbeiter
        , DatenBodenuntersuchung, DatenSkizzen
        , DatenBedarfRechnen, DatenBedarfErtrag, DatenBedarfRoteGebiete, DatenBedarfHand, DatenNutzung, DatenStoffstrom, DatenKontrolle
        , DatenPartner, DatenPrognose, DatenHandarbeit, DatenMD, DatenPS, DatenWD, DatenZF, DatenWasser, DatenSorten
        , DatenADokuSchlag, DatenADokuPunkte, DatenADokuMaschine
        , AuftragsVerwaltung, PlanungPS, PlanungDung, PlaungOrgJahr, AutodokSchlaege, AutodokPunkte, AutodokMaschinen
        , AusgabeSchlagkarte, AusgabeDuengebedarf, AusgabeFlurstueckeSchlag, AusgabeSchlagFlurstuecke, AusgabePachtUebersicht, AusgabePachtVertrag
        , AusgabeBUalle, AusgabeBUohneAlt, AusgabeMaschinen, AusgabeMaschEinsatzErntejahr, AusgabeMaschEinsatzZeitraum
        , AusgabeMascheinsatzKaldenderjahr, AusgabeSchlagKosten, AusgabeKulturKosten, AusgabeExakteKosten
        , AusgabeAnbau, AusgabeBestellung, AusgabeErnte, AusgabeTiere, AusgabeMitarbeiter, AusgabeOrgDungJahr, AusgabeDungNPKalle
        , AusgabeDungNPKKulturWahl, AusgabeDungAnlage5, AusgabeDungEnni, AusgbeBetMitKalenderjahr, AusgabeBetMitErntejahr, AusgabeBetMitZeitraum, AusgabeBetMitPSmonat, AusgabeBetMitMDmonat, AusgabeBetMitWasser
        , SmartFarmblick, SmartAgrirouter, SmartIsoXML, SmartTracking, SmartTagesspur, SmartAktuellePosition
        , Optionen
    }

    /// <summary>
    /// Four view styles; SchlagKlassisch is zero, so an unset field shows the classic view.
    /// </summary>
    internal enum SchlagAnsichten { SchlagKlassisch, SchlagMap, Tagebuch, Timeline }
    /// <summary>
    /// Sort keys for the field list; Fläche and Bewässerung are valid C# identifiers even with
    /// non-ASCII letters, and Nummer is the default.
    /// </summary>
    internal enum SchlagSortierungen { Nummer, Name, Kultur, Fläche, Aussaat, Erntebeginn, Wartezeit, Bemerkung, Bewässerung, Nmin, Letzte }

}
