/*
 * Names each output or support action a menu can raise: printouts, Excel lists, fertiliser and
 * crop reports, remote-help and support calls, database backup and restore, and PDF printing.
 * Members have implicit values in declaration order.
 */
namespace BraroRel.Menu
{
    public enum AusgabeEvents
    {
        /// <summary>
        /// Being first, None is zero, so a default or unset AusgabeEvents means no action.
        /// </summary>
        None,
        About,
        /// <summary>
        /// Two members on one line still count separately: Schlagkarte is 2 and SchlagkarteAlle is
        /// 3.
        /// </summary>
        Schlagkarte, SchlagkarteAlle,
        HelpAnydesk, 
        HelpTeamviewer,
        HelpCallURL,
        HelpDB2Support,
        ExcelExakteKosten,
        ExcelSchlagListe,
        ExcelSchlagKosten,
        ExcelKulturKosten,
        DungAlleKulturen,
        DungKulturWaehlen,
        DungAnlage5,
        DungEnni,
        DungEndo,
        SymedexPflanzmelgung,
        BilanzenDung,
        Flurstueck_mit_Schlag,
        Schlag_mit_FlurstueckAlle,
        Schlag_mit_FlurstueckKultur,
        Tierbestand,
        Mitarbeiter,
        MaschinenListe,
        MaschinenEinsatz,
        BodenUntersuchungAlleWert,
        BodenUntersuchungOhnegueltige,
        Weidetagebuch,
        Betriebsmittel,
        OrgDungJahr,
        MonatsBestandPS,
        MonatsBestandMD,
        WasserJahr,
        AnbauListe,
        AussaatListe,
        ErnteListe,
        Anbauplanung,
        Erfassungsblatt,
        GemueseSortiment,
        GemueseSatzdaten,
        GemueseFruchtfolge,
        GemueseSorten,
        GemuesePfanzdaten,
        ObstAnbau,
        ObstAnbauGrafik,
        ObstPsSorten,
        ObstErnteSorten,
        ObstErnteSchlag,
        GemueseAberntung,
        ObstSortiment,
        AktuellesMittelAusbringung,
        AktuellesMittelAusDetail,
        BestandFortschreiben,
        DatabaseSave,
        DatabaseRestore,
        PrintAuftragPDF,
        AusgabePachtvertrag,
        EigentuemerFlurstueck,
        /// <summary>
        /// AusgabePachtUebersicht also exists in MenuSchlagCommand, but the two are separate types
        /// and only their names match, not their numbers.
        /// </summary>
        AusgabePachtUebersicht
    }
}
