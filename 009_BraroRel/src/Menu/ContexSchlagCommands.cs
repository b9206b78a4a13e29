/*
 * Context-menu commands for selected fields, covering selection, editing, printing and the export
 * formats. None, which is zero, stands for no command.
 */
namespace BraroRel.Menu
{
    public enum ContexSchlagCommands { None, AuswahlAufheben, Listendarstellung, SchlagBearbeiten, SchlagTeilen, SchlagZusammenlegen, SchlagVerschieben, SchlagKartenDrucken, SchlagImFolgejahr, WeiterNutzung, Dungbedarf
        , ValnoniaProbe, ListeDrucken, ExakteKosten, ExportShapefile, ExportGeoJson, ExportKml, ExportISOxml, ExportBGpower, ExportBetriebsmitteleinsatz, KulturFarben, SatzEdit, SatzDelete, SatzValnonia
    }

}
