/*
 * Top-level menu events, grouped by area on each line; keine, which is zero, means no event.
 */
namespace BraroRel.Menu
{
    /// <summary>
    /// Thirty-four members, numbered 0 to 33 in order; BiogasSimulator is 30 here but 58 in
    /// SubMenuEvents, so casting between the two by number would not keep names.
    /// </summary>
    public enum MenuEvents 
    {   keine
        , Schlagkartei, Auftragsverwaltung, DatenBetriebe, DatenFlurstuecke, DatenTechnik, DatenMitarbeiter, DatenAnbau, DatenKulturen, DatenBetriebsmittel, DatenDungbedarf, DatenStoffstrom
        , DatenBodenproben, DatenInovel, KontrollePS, KontrolleDunng, KontrolleOrganisch, DungVerordnung, SmartFarming
        , Agrirouter, TrackingBuchen, TrackingPositionen, TrakingTagesspuren, Ausgaben, Sonstiges, Mandanten
        , DatenBiogas, DatenLager
        , BiogasAnlage, LagerVerwaltung
        , BiogasSimulator
        , Settings
        , Data, CropGuide
    }


}
