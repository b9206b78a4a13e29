/*
 * Turns the main window's menu choices into module switches, sub-menu contents and shown views.
 * OnMenuEvent empties the sub-menu, print list and shown view, records the event in
 * AktuellesEvent, makes sure the needed module is loaded through ModulGeladen, which may re-enter
 * OnMenuEvent, and fills the sub-menu from the static tables via Eintragen. The items Eintragen
 * creates call OnSubMenuEvent, which builds the matching view model and shows it through Zeigen or
 * Anzeigen, lets it open its own window, or passes a command to the field view through Befehl.
 * Anzeigen places content in the shown module's menu container, otherwise in a modal window.
 */
using BraroRel.Ansichten.Biogas;
using BraroRel.Ansichten.Lager;
using BraroRel.Ansichten.Schlag;
using BraroRel.Formulare;
using BraroRel.Formulare.Mandanten;
using BraroRel.Modelle;
using Datenmodel;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace BraroRel.Menu
{
    /// <summary>
    /// Menu of the main window: a left-menu button (MenuEvents) switches the module or fills the
    /// sub-menu; a sub-menu entry (SubMenuEvents) opens the view of the other parts that does its
    /// job. Views with an in-place control are shown over the current module (its menu
    /// container) and kept in datenView; the others open their own window.
    /// </summary>
    public class MenuSchlagHandler : MenuHandler
    {
        /// <summary>
        /// Keeps the main-window view model; the module mode, the field view, the current farm, the
        /// output handler and the main window itself are all reached through this parent.
        /// </summary>
        public MenuSchlagHandler(VmMainwindow p)
        {
            parent = p;
        }

        /// <summary>Sub-menu entries that are left-menu events themselves (planning, tracking).</summary>
        public ObservableCollection<MenuEventItem> MenuEventItems { get; } = new ObservableCollection<MenuEventItem>();

        /// <summary>
        /// An entry that carries a MenuEvents value instead of a SubMenuEvents one, so it stands
        /// for a left-menu event such as DatenKulturen or TrackingBuchen rather than a sub-menu
        /// event.
        /// </summary>
        public class MenuEventItem
        {
            public MenuEventItem(string titel, MenuEvents befehl)
            {
                Titel = titel;
                Befehl = befehl;
            }

            public string Titel { get; set; }
            public MenuEvents Befehl { get; set; }
        }

        /// <summary>
        /// Master-data sub-menu as (title, event) pairs, added in this order by Eintragen. Several
        /// titles lead to one view in another mode: Flurstücke, Eigentümer and Gemarkungen all open
        /// FlurstueckeVW, and the four machine entries all open MaschinenVW.
        /// </summary>
        private static readonly (string, SubMenuEvents)[] DatenMenue =
        {
            ("Betriebe", SubMenuEvents.BetriebBetriebe), ("Partner", SubMenuEvents.BetriebPartner),
            ("Anbauplanung", SubMenuEvents.AnbauPlanung), ("Sammelerfassung", SubMenuEvents.AnbauSammelerfassung), ("Neues Anbaujahr", SubMenuEvents.AnbauNeuesJahr), ("Nutzung", SubMenuEvents.AnbauNutzung),
            ("Autodokumentation", SubMenuEvents.AnbauAutodok), ("Punkte von Interesse", SubMenuEvents.AnbauPunkteADok), ("Skizzen zuordnen", SubMenuEvents.AnbauSkizzenZuordnen), ("Skizzen zeichnen", SubMenuEvents.AnbauSkizzenZeichnen),
            ("Flurstücke", SubMenuEvents.FsFlurstuecke), ("Eigentümer", SubMenuEvents.FsEigentuemer), ("Gemarkungen", SubMenuEvents.FsGemarkungen), ("Pachtverträge", SubMenuEvents.FsPachtvertraege),
            ("Maschinen", SubMenuEvents.TechnikMaschinen), ("Kombinationen", SubMenuEvents.TechnikKombis), ("ISOXML-Maschinen", SubMenuEvents.TechnikISOxml), ("ISOXML-Einzelgeräte", SubMenuEvents.TechnikIsoSolo), ("Geräte", SubMenuEvents.TechnikDevice),
            ("Mitarbeiter", SubMenuEvents.MaMitarbeiter), ("Dienstleister", SubMenuEvents.MaDienstleister), ("Berater", SubMenuEvents.MaBerater),
            ("Bodenuntersuchung", SubMenuEvents.StammdatenBodenuntersuchung), ("Proben", SubMenuEvents.BuProben), ("Proben zuordnen", SubMenuEvents.BuZuordnen), ("Probenkarte", SubMenuEvents.BuMAP), ("Gehaltsklassen", SubMenuEvents.BuGehaltsklassen),
            ("Mineraldünger", SubMenuEvents.BetriebsmittelMD), ("Pflanzenschutzmittel", SubMenuEvents.BetriebsmittelPS), ("Wirtschaftsdünger", SubMenuEvents.BetreiebsmittelWD), ("Wasser", SubMenuEvents.BetriebsmittelWA),
            ("Saatgut und Sorten", SubMenuEvents.BetriebsmittelSorten), ("Zwischenfrüchte", SubMenuEvents.BetriebsmittelZF), ("Sammelkauf", SubMenuEvents.BetriebsmittelSammelkauf), ("Zu- und Abgänge WD", SubMenuEvents.BetriebsmittelWDübersicht),
            ("Kontrollen", SubMenuEvents.SonstigesKontrollen), ("Handarbeit", SubMenuEvents.SonstigesHandarbeit), ("Preise", SubMenuEvents.SonstigesPreise), ("Welvavia", SubMenuEvents.SonsigesWelvavia),
        };

        /// <summary>
        /// Fertiliser-ordinance sub-menu; Stoffstrom, Stoffzufuhr and Zu- und Abgänge all open the
        /// same StoffStromVW, each with its own event kept as ReLoadType, and Bedarf rechnen works
        /// only through the field view.
        /// </summary>
        private static readonly (string, SubMenuEvents)[] DuVOMenue =
        {
            ("Ertragsmodell", SubMenuEvents.DungErtrag), ("Rote Gebiete", SubMenuEvents.DungRoteGebiete), ("Bedarf von Hand", SubMenuEvents.DungHand), ("Bedarf rechnen", SubMenuEvents.DungRechnen),
            ("Stoffstrom", SubMenuEvents.DungStoffStrom), ("Stoffzufuhr", SubMenuEvents.DungStoffFumi), ("Zu- und Abgänge", SubMenuEvents.DungZuAbgang), ("Bilanz erstellen", SubMenuEvents.DungBilanzErstellen), ("Bilanzen", SubMenuEvents.DungBilanzenAnzeigen),
        };

        /// <summary>
        /// Smart-farming sub-menu; FarmBlick, AgriRouter, Aktuelle Position, Tagesspuren and
        /// ISOXML-Import become field-view commands, while Vorschlagsmittel shows the same Welvavia
        /// control as the master-data entry Welvavia.
        /// </summary>
        private static readonly (string, SubMenuEvents)[] SmartMenue =
        {
            ("FarmBlick", SubMenuEvents.SmartFarmblick), ("AgriRouter", SubMenuEvents.SmartAgrirouter), ("Vorschlagsmittel", SubMenuEvents.SmartVorschlag), ("Aktuelle Position", SubMenuEvents.SmartAktuellePosition),
            ("Tagesspuren", SubMenuEvents.SmartTagesspuren), ("FarmUnited", SubMenuEvents.SmartFarmUnited), ("ISOXML-Import", SubMenuEvents.SmartISOxmlImport),
        };

        /// <summary>
        /// The three output pages offered with the field-card module; Ausgaben Betrieb shows
        /// ucAusgabeBGA instead of ucAusgabeBetrieb only while the biogas module is the current
        /// mode.
        /// </summary>
        private static readonly (string, SubMenuEvents)[] AusgabeMenue =
        {
            ("Ausgaben Betrieb", SubMenuEvents.AusgabeBetrieb), ("Obst und Gemüse", SubMenuEvents.AusgabeOGS), ("Weitere Exporte", SubMenuEvents.AusgabeWeitereExporte),
        };

        /// <summary>
        /// A left-menu button. The module buttons switch the module (loading it calls back here);
        /// the others fill the sub-menu or start their job.
        /// </summary>
        public void OnMenuEvent(MenuEvents e)
        {
            // Runs while the previous view is still shown, before Anzeigen(null) removes it; the
            // four lists are then emptied so each left-menu event starts from a blank sub-menu and
            // print list.
            SpeichernAbfragen();
            Anzeigen(null);
            SubMenuItems.Clear();
            SubMenuCommands.Clear();
            MenuEventItems.Clear();
            DruckCommands.Clear();
            // Set before the switch because ModulGeladen reads it as the wanted event and compares
            // it afterwards to detect that loading the module already ran OnMenuEvent.
            AktuellesEvent = e;
            switch (e)
            {
                // Ausgaben shares this case, so both give the field-card header, the output
                // sub-menu and the two field-card print entries.
                case MenuEvents.Schlagkartei:
                case MenuEvents.Ausgaben:
                    // On false this call ends at once and skips the ZeigeMenuContaier and
                    // HatDruckOption updates at the end; any nested OnMenuEvent started by
                    // ModulGeladen has already run its own.
                    if (!ModulGeladen(AnzeigeModi.Schlagkarte)) return;
                    HeaderText = "Schlagkartei";
                    Eintragen(AusgabeMenue);
                    DruckCommands.Add(new PrintMenuItem("Schlagkarte", AusgabeEvents.Schlagkarte));
                    DruckCommands.Add(new PrintMenuItem("Alle Schlagkarten", AusgabeEvents.SchlagkarteAlle));
                    break;
                case MenuEvents.LagerVerwaltung:
                    if (!ModulGeladen(AnzeigeModi.Lagerverwaltung)) return;
                    HeaderText = "Lagerverwaltung";
                    break;
                case MenuEvents.BiogasAnlage:
                    if (!ModulGeladen(AnzeigeModi.BiogasAnlage)) return;
                    HeaderText = "Biogasanlage";
                    // The biogas sub-menu has one entry that reuses AusgabeBetrieb; OnSubMenuEvent
                    // shows ucAusgabeBGA for it while AnzeigeModus is BiogasAnlage.
                    Eintragen(("Lieferscheine", SubMenuEvents.AusgabeBetrieb));
                    break;
                // Every data event, including the narrower ones such as DatenFlurstuecke, loads
                // the field-card module and fills the whole DatenMenue; none of them selects a
                // particular entry.
                case MenuEvents.Data:
                case MenuEvents.DatenBetriebe:
                case MenuEvents.DatenFlurstuecke:
                case MenuEvents.DatenTechnik:
                case MenuEvents.DatenMitarbeiter:
                case MenuEvents.DatenAnbau:
                case MenuEvents.DatenBetriebsmittel:
                case MenuEvents.DatenBodenproben:
                case MenuEvents.DatenInovel:
                case MenuEvents.Sonstiges:
                    if (!ModulGeladen(AnzeigeModi.Schlagkarte)) return;
                    HeaderText = "Stammdaten";
                    Eintragen(DatenMenue);
                    // Kulturen is a MenuEvents entry (DatenKulturen), not a SubMenuEvents one; the
                    // DatenKulturen case below opens its view.
                    MenuEventItems.Add(new MenuEventItem("Kulturen", MenuEvents.DatenKulturen));
                    break;
                case MenuEvents.DatenKulturen:
                    // SubMenuEvents.keine becomes the view's ReLoadType, as Kulturen has no
                    // sub-menu event. No module check runs here, and since the lists were emptied
                    // above, ZeigeMenuContaier ends false.
                    Zeigen(new DatenVerwaltung.Kultur.KulturenVW(), "Kulturen", SubMenuEvents.keine);
                    break;
                case MenuEvents.CropGuide:
                    if (!ModulGeladen(AnzeigeModi.Schlagkarte)) return;
                    HeaderText = "Cropguide";
                    MenuEventItems.Add(new MenuEventItem("Pflanzenschutz planen", MenuEvents.KontrollePS));
                    MenuEventItems.Add(new MenuEventItem("Düngung planen", MenuEvents.KontrolleDunng));
                    MenuEventItems.Add(new MenuEventItem("Organische Düngung", MenuEvents.KontrolleOrganisch));
                    break;
                case MenuEvents.KontrollePS:
                    // The planning events need no module check; Befehl switches on the field mode
                    // itself when no field view exists.
                    Befehl(MenuSchlagCommand.PlanungPS);
                    break;
                case MenuEvents.KontrolleDunng:
                    Befehl(MenuSchlagCommand.PlanungDung);
                    break;
                case MenuEvents.KontrolleOrganisch:
                    Befehl(MenuSchlagCommand.PlaungOrgJahr);
                    break;
                case MenuEvents.DungVerordnung:
                case MenuEvents.DatenDungbedarf:
                case MenuEvents.DatenStoffstrom:
                    if (!ModulGeladen(AnzeigeModi.Schlagkarte)) return;
                    HeaderText = "Düngeverordnung";
                    Eintragen(DuVOMenue);
                    break;
                case MenuEvents.SmartFarming:
                    if (!ModulGeladen(AnzeigeModi.Schlagkarte)) return;
                    HeaderText = "Smart Farming";
                    Eintragen(SmartMenue);
                    MenuEventItems.Add(new MenuEventItem("Tracking buchen", MenuEvents.TrackingBuchen));
                    break;
                case MenuEvents.TrackingBuchen:
                    Befehl(MenuSchlagCommand.SmartTracking);
                    break;
                case MenuEvents.TrackingPositionen:
                    Befehl(MenuSchlagCommand.SmartAktuellePosition);
                    break;
                case MenuEvents.TrakingTagesspuren:
                    Befehl(MenuSchlagCommand.SmartTagesspur);
                    break;
                case MenuEvents.Agrirouter:
                    Befehl(MenuSchlagCommand.SmartAgrirouter);
                    break;
                case MenuEvents.Auftragsverwaltung:
                    Befehl(MenuSchlagCommand.AuftragsVerwaltung);
                    break;
                // Biogas and storage master data, Mandanten and Settings skip ModulGeladen, so
                // their sub-menu appears with whichever module is currently shown.
                case MenuEvents.DatenBiogas:
                    HeaderText = "Biogas-Stammdaten";
                    Eintragen(("Substrate", SubMenuEvents.BiogasSubstrat), ("Gärrest", SubMenuEvents.BiogasGaerrest), ("Gärrest-Simulation", SubMenuEvents.BiogasSimulator));
                    break;
                case MenuEvents.BiogasSimulator:
                    OnSubMenuEvent(SubMenuEvents.BiogasSimulator);
                    break;
                case MenuEvents.DatenLager:
                    HeaderText = "Lager-Stammdaten";
                    Eintragen(("Lagerkulturen", SubMenuEvents.LagerKulturen), ("Lager und Zellen", SubMenuEvents.LagerVerwaltung));
                    break;
                case MenuEvents.Mandanten:
                    HeaderText = "Mandanten";
                    Eintragen(("Mandanten verwalten", SubMenuEvents.MandantenVerwalten), ("Mandant wechseln", SubMenuEvents.MandantenWechseln));
                    // Runs after the sub-menu is filled; it is the same call the Mandant wechseln
                    // entry makes.
                    parent.LadeMandant();
                    break;
                case MenuEvents.Settings:
                    HeaderText = "Einstellungen";
                    Eintragen(("Allgemein", SubMenuEvents.SettingsAllgemein), ("Erfassung", SubMenuEvents.SettingsErfassen), ("Datenbank", SubMenuEvents.SettingDatabase));
                    break;
                // Any other event leaves the sub-menu empty and keeps the previous header, since
                // HeaderText is set only inside the cases.
                default:
                    break;
            }
            // The container is shown when either list has entries; print commands alone do not
            // count. Example: Settings adds three SubMenuItems and no MenuEventItems, so 3 + 0 > 0
            // gives true.
            ZeigeMenuContaier = SubMenuItems.Count + MenuEventItems.Count > 0;
            // DruckCommands was emptied and maybe refilled above, so bindings to HatDruckOption
            // are told to read it again.
            OnPropertyChanged("HatDruckOption");
        }

        /// <summary>A sub-menu entry: opens the view that does its job.</summary>
        public void OnSubMenuEvent(SubMenuEvents e)
        {
            // Unlike OnMenuEvent, this leaves SubMenuItems, MenuEventItems and DruckCommands as
            // they are, so the sub-menu stays in place while the chosen view replaces the previous
            // one.
            SpeichernAbfragen();
            Anzeigen(null);
            // Year for the year-bound views: the field view's current year, or
            // DModell.AktuellesJahr when there is no field view. It is read once, before any view
            // is created.
            int jahr = parent.VmSchlag?.AktuellesJahr ?? DModell.AktuellesJahr;
            switch (e)
            {
                case SubMenuEvents.BetriebBetriebe:
                    Zeigen(new DatenVerwaltung.Betriebsdaten.BetriebeVW(), "Betriebe", e);
                    break;
                case SubMenuEvents.BetriebPartner:
                    Zeigen(new DatenVerwaltung.Betriebsdaten.vmPartner(), "Partner", e);
                    break;
                case SubMenuEvents.FsFlurstuecke:
                case SubMenuEvents.FsEigentuemer:
                case SubMenuEvents.FsGemarkungen:
                    var flurstuecke = new DatenVerwaltung.FlurstueckeVW();
                    // Opening the lease contracts from this view re-enters OnSubMenuEvent, which
                    // replaces this view with the contract view.
                    flurstuecke.ShowPachtvertrag += () => OnSubMenuEvent(SubMenuEvents.FsPachtvertraege);
                    // Printing hands the contract to the output handler as the third argument,
                    // with null in between; the contract view under FsPachtvertraege makes the
                    // same call.
                    flurstuecke.PrintPachtVertrag += vertrag => parent.MenuAusgabeHandler.OnMenuEvent(AusgabeEvents.AusgabePachtvertrag, null, vertrag);
                    Zeigen(flurstuecke, "Flurstücke", e);
                    // The mode follows the event: FsEigentuemer gives Eigentümer, FsGemarkungen
                    // gives Gemarkungen, and FsFlurstuecke falls through to Flurstücke. It is set
                    // after Zeigen has placed the control.
                    flurstuecke.AnzeigeModus = e == SubMenuEvents.FsEigentuemer ? DatenVerwaltung.Anzeigemodi.Eigentümer : e == SubMenuEvents.FsGemarkungen ? DatenVerwaltung.Anzeigemodi.Gemarkungen : DatenVerwaltung.Anzeigemodi.Flurstücke;
                    break;
                case SubMenuEvents.FsPachtvertraege:
                    var pacht = new ImExport.ExportExcel.vmPachtvertrag();
                    pacht.Print += vertrag => parent.MenuAusgabeHandler.OnMenuEvent(AusgabeEvents.AusgabePachtvertrag, null, vertrag);
                    Zeigen(pacht, "Pachtverträge", e);
                    break;
                case SubMenuEvents.TechnikMaschinen:
                case SubMenuEvents.TechnikKombis:
                case SubMenuEvents.TechnikISOxml:
                case SubMenuEvents.TechnikIsoSolo:
                    var maschinen = new DatenVerwaltung.MaschinenVerwaltung.MaschinenVW();
                    Zeigen(maschinen, "Maschinen", e);
                    // Same pattern: TechnikKombis gives Kombinationen, TechnikISOxml gives
                    // ISOxmlMaschinen, TechnikIsoSolo gives SoloMaschinen, and TechnikMaschinen
                    // takes the default Maschinen.
                    maschinen.VerwaltungsModus = e == SubMenuEvents.TechnikKombis ? DatenVerwaltung.MaschinenModus.Kombinationen : e == SubMenuEvents.TechnikISOxml ? DatenVerwaltung.MaschinenModus.ISOxmlMaschinen
                        : e == SubMenuEvents.TechnikIsoSolo ? DatenVerwaltung.MaschinenModus.SoloMaschinen : DatenVerwaltung.MaschinenModus.Maschinen;
                    break;
                case SubMenuEvents.TechnikDevice:
                    Zeigen(new DatenVerwaltung.AutoDoku.VmTrackingGeraete(), "Geräte", e);
                    break;
                case SubMenuEvents.MaMitarbeiter:
                    Zeigen(new DatenVerwaltung.MitarbeiterVerwaltung.MitarbeiterVW(), "Mitarbeiter", e);
                    break;
                case SubMenuEvents.MaDienstleister:
                    // Only starts the new-provider action on a fresh MitarbeiterVW; Zeigen is not
                    // called, so datenView is not set and the content area stays empty after
                    // Anzeigen(null).
                    new DatenVerwaltung.MitarbeiterVerwaltung.MitarbeiterVW().OnNeuDienstleister();
                    break;
                case SubMenuEvents.MaBerater:
                    // Shown with Anzeigen directly, like the other controls below that skip
                    // Zeigen, so no save or reload handlers are attached and datenView is not
                    // replaced.
                    Anzeigen(new ucBeratungsClient { DataContext = new VmBerater() });
                    HeaderText = "Berater";
                    break;
                case SubMenuEvents.AnbauPlanung:
                    // A year of 0 only triggers the notice; the planning view still opens with
                    // ErnteJahr 0 and the current farm.
                    if (jahr == 0) MessageBox.Show("Für diesen Betrieb sind noch keine Schläge angelegt.", "ProFlura");
                    Zeigen(new DatenVerwaltung.Anbauplan.AnbauVW { ErnteJahr = jahr, Betrieb = parent.AktuellerBetrieb }, "Anbauplanung", e);
                    break;
                case SubMenuEvents.AnbauSammelerfassung:
                    Zeigen(new DatenVerwaltung.VmSchlagSammelEdit(), "Sammelerfassung", e);
                    break;
                case SubMenuEvents.AnbauNeuesJahr:
                    Befehl(MenuSchlagCommand.DatenSchlagNeuesJahr);
                    break;
                case SubMenuEvents.AnbauNutzung:
                    Zeigen(new DatenVerwaltung.AktiverSchlag(), "Nutzung", e);
                    break;
                case SubMenuEvents.AnbauAutodok:
                    Zeigen(new DatenVerwaltung.AutoDoku.VmAutoDokSchlagVW(), "Autodokumentation", e);
                    break;
                case SubMenuEvents.AnbauPunkteADok:
                    Zeigen(new DatenVerwaltung.AutoDoku.VmPunkteVonInteresse(), "Punkte von Interesse", e);
                    break;
                case SubMenuEvents.AnbauSkizzenZuordnen:
                case SubMenuEvents.AnbauSkizzenZeichnen:
                    Befehl(MenuSchlagCommand.DatenSkizzen);
                    break;
                case SubMenuEvents.BuZuordnen:
                    // The assignment view gets the year through its constructor, while the sample
                    // view below gets it as Jahr.
                    Zeigen(new DatenVerwaltung.Boden.vmProbenZuordnen(jahr), "Bodenuntersuchung", e);
                    break;
                case SubMenuEvents.StammdatenBodenuntersuchung:
                case SubMenuEvents.BuProben:
                    var boden = new DatenVerwaltung.Boden.vmBodenuntersuchung { Jahr = jahr };
                    Zeigen(boden, "Bodenuntersuchung", e);
                    boden.VerwaltungsModus = e == SubMenuEvents.BuZuordnen ? DatenVerwaltung.BodenprobenModus.Zuordnen : DatenVerwaltung.BodenprobenModus.Erfassen;
                    break;
                case SubMenuEvents.BuGehaltsklassen:
                    // Gehaltsklassen, Sammelkauf, the storage editor, the digestate simulation and
                    // the general settings open through the view model's own show method instead
                    // of the content area.
                    new DatenVerwaltung.Boden.vmBuStufen().ShowBUStufen();
                    break;
                case SubMenuEvents.BuMAP:
                    Zeigen(new DatenVerwaltung.Boden.VmProbenViewer(), "Probenkarte", e);
                    break;
                case SubMenuEvents.BetriebsmittelMD:
                    // Each supplies entry goes through Betriebsmittel and differs only in its
                    // BetriebsmittelModus and title.
                    Betriebsmittel(DatenVerwaltung.Betriebsmittel.BetriebsmittelModus.Mineraldünger, "Mineraldünger", e);
                    break;
                case SubMenuEvents.BetriebsmittelPS:
                    Betriebsmittel(DatenVerwaltung.Betriebsmittel.BetriebsmittelModus.Pflanzenschutz, "Pflanzenschutzmittel", e);
                    break;
                case SubMenuEvents.BetreiebsmittelWD:
                    Betriebsmittel(DatenVerwaltung.Betriebsmittel.BetriebsmittelModus.Wirtschaftsdünger, "Wirtschaftsdünger", e);
                    break;
                case SubMenuEvents.BetriebsmittelWA:
                    Betriebsmittel(DatenVerwaltung.Betriebsmittel.BetriebsmittelModus.Wasser, "Wasser", e);
                    break;
                case SubMenuEvents.BetriebsmittelSorten:
                    Betriebsmittel(DatenVerwaltung.Betriebsmittel.BetriebsmittelModus.Saatgut, "Saatgut und Sorten", e);
                    break;
                case SubMenuEvents.BetriebsmittelZF:
                    Betriebsmittel(DatenVerwaltung.Betriebsmittel.BetriebsmittelModus.Zwischenfrüchte, "Zwischenfrüchte", e);
                    break;
                case SubMenuEvents.BetriebsmittelSammelkauf:
                    new DatenVerwaltung.Betriebsmittel.VmSammelZugang().ShowSammelerfassung();
                    break;
                case SubMenuEvents.BetriebsmittelWDübersicht:
                case SubMenuEvents.DungZuAbgang:
                case SubMenuEvents.DungStoffFumi:
                case SubMenuEvents.DungStoffStrom:
                    // Four events share this view and differ only in the ReLoadType that Zeigen
                    // stores for each.
                    var stoffstrom = new DatenVerwaltung.StoffStrom.StoffStromVW();
                    // Mineral fertiliser and manure receipts are entered in their supplies view.
                    stoffstrom.ZeigeErfassung += modul => OnSubMenuEvent(modul == (int)DatenVerwaltung.StoffStrom.ModulModus.Mineraldünger ? SubMenuEvents.BetriebsmittelMD : SubMenuEvents.BetreiebsmittelWD);
                    Zeigen(stoffstrom, "Stoffstrom", e);
                    break;
                case SubMenuEvents.DungErtrag:
                    Zeigen(new DatenVerwaltung.ErtragsModell(), "Ertragsmodell", e);
                    break;
                case SubMenuEvents.DungRoteGebiete:
                    Zeigen(new DatenVerwaltung.Duengebedarf.RoteGebieteVerwalten(), "Rote Gebiete", e);
                    break;
                case SubMenuEvents.DungHand:
                    Zeigen(new DatenVerwaltung.Duengebedarf.vmBedarfHand(), "Düngebedarf von Hand", e);
                    break;
                case SubMenuEvents.DungRechnen:
                    // Runs only when a field view exists; otherwise the shown view has been
                    // cleared and nothing else happens.
                    parent.VmSchlag?.OnSammelBedarfRechnen();
                    break;
                case SubMenuEvents.DungBilanzErstellen:
                    var bilanz = new ImExport.Bilanzen.BilanzenVW();
                    // The balance's value buttons open the year's animal stock, the manure supplies and
                    // the material-flow entry as dialogs; the balance rechecks the animals afterwards.
                    bilanz.WertBearbeiten += (typ, bilanzJahr) =>
                    {
                        // bilanzJahr goes to the animal stock and becomes the material-flow view's
                        // AktuellesJahr; the manure supplies view opens without a year.
                        if (typ == ImExport.Bilanzen.BilanzenVW.EditTyp.Tierbestand) new DatenVerwaltung.Betriebsmittel.WirtschaftsdüngerVW().OnTierBestand(bilanzJahr);
                        else if (typ == ImExport.Bilanzen.BilanzenVW.EditTyp.Stoffstrom) new DatenVerwaltung.StoffStrom.StoffStromVW { AktuellesJahr = bilanzJahr }.Show();
                        else new DatenVerwaltung.Betriebsmittel.BetriebsmittelVW().Show(DatenVerwaltung.Betriebsmittel.BetriebsmittelModus.Wirtschaftsdünger);
                    };
                    // GetControl is called after the handler is attached; the balance view is
                    // shown through Anzeigen, so it is not kept as datenView.
                    Anzeigen(bilanz.GetControl());
                    HeaderText = "Bilanz erstellen";
                    break;
                case SubMenuEvents.DungBilanzenAnzeigen:
                    Anzeigen(new ImExport.Bilanzen.VmBilanzviewer().GetControl());
                    HeaderText = "Bilanzen";
                    break;
                case SubMenuEvents.SmartFarmblick:
                    Befehl(MenuSchlagCommand.SmartFarmblick);
                    break;
                case SubMenuEvents.SmartAgrirouter:
                    Befehl(MenuSchlagCommand.SmartAgrirouter);
                    break;
                case SubMenuEvents.SmartAktuellePosition:
                    Befehl(MenuSchlagCommand.SmartAktuellePosition);
                    break;
                case SubMenuEvents.SmartTagesspuren:
                    Befehl(MenuSchlagCommand.SmartTagesspur);
                    break;
                case SubMenuEvents.SmartISOxmlImport:
                    Befehl(MenuSchlagCommand.SmartIsoXML);
                    break;
                case SubMenuEvents.SmartVorschlag:
                // Both events show the one Welvavia control under the header Welvavia.
                case SubMenuEvents.SonsigesWelvavia:
                    Anzeigen(new ImExport.WelvaVia.WelvaViaFunktionen().GetControl());
                    HeaderText = "Welvavia";
                    break;
                case SubMenuEvents.SonstigesKontrollen:
                    Zeigen(new DatenVerwaltung.Kontrolle.KontrollenVW(), "Kontrollen", e);
                    break;
                case SubMenuEvents.SonstigesHandarbeit:
                    Zeigen(new DatenVerwaltung.ArbeitsgangVerwaltung(), "Handarbeit", e);
                    break;
                case SubMenuEvents.SonstigesPreise:
                    Zeigen(new DatenVerwaltung.PreisEintragen.PreiseEintragen(), "Preise", e);
                    break;
                case SubMenuEvents.BiogasSubstrat:
                    Zeigen(new DatenVerwaltung.Biogas.vmMaterialVerwaltung(), "Substrate", e);
                    break;
                case SubMenuEvents.BiogasGaerrest:
                    Zeigen(new DatenVerwaltung.Biogas.BiogasAnlagenVW(parent.AktuellerBetrieb), "Gärrest", e);
                    break;
                case SubMenuEvents.BiogasSimulator:
                    new DatenVerwaltung.Biogas.vmGaerrestsimulation { Jahr = jahr, Betrieb = parent.AktuellerBetrieb }.ShowSimulation();
                    break;
                case SubMenuEvents.LagerVerwaltung:
                    new DatenVerwaltung.LagerVerwaltung.VmLagerEdit().Show();
                    break;
                case SubMenuEvents.SmartFarmUnited:
                    Anzeigen(new ImExport.TorveTra.SmartSpryVerwaltung().GetControl());
                    HeaderText = "FarmUnited";
                    break;
                case SubMenuEvents.LagerKulturen:
                    Anzeigen(new DatenVerwaltung.ucKulturGruppeLagerung());
                    HeaderText = "Lagerkulturen";
                    break;
                case SubMenuEvents.AusgabeBetrieb:
                case SubMenuEvents.AusgabeDung:
                case SubMenuEvents.AusgabeOekonomie:
                case SubMenuEvents.AusgabeBetriebsmittel:
                    // These output events pick their page by the current mode: for the biogas
                    // plant ucAusgabeBGA with its own view model, otherwise ucAusgabeBetrieb bound
                    // to the shared output handler.
                    if (parent.AnzeigeModus == AnzeigeModi.BiogasAnlage)
                        Anzeigen(new ucAusgabeBGA { DataContext = new VmAusgabeBGA() });
                    else
                        Anzeigen(new ucAusgabeBetrieb { DataContext = parent.MenuAusgabeHandler });
                    break;
                case SubMenuEvents.AusgabeOGS:
                    Anzeigen(new ucAusgabeOGS { DataContext = parent.MenuAusgabeHandler });
                    break;
                case SubMenuEvents.AusgabeBilanzen:
                case SubMenuEvents.AusgabeWeitereExporte:
                    Anzeigen(new ucAusgabeWeitere { DataContext = parent.MenuAusgabeHandler });
                    break;
                case SubMenuEvents.SettingsAllgemein:
                    new VmSettings(parent).ShowWindow();
                    break;
                case SubMenuEvents.SettingsErfassen:
                    Zeigen(new DatenErfassen.vmErfassungsOptionen(), "Erfassung", e);
                    break;
                case SubMenuEvents.SettingDatabase:
                    Anzeigen(new ucSettingsDatabase { DataContext = parent.MenuAusgabeHandler });
                    HeaderText = "Datenbank";
                    break;
                case SubMenuEvents.MandantenVerwalten:
                    // The client view model is created once and stored in parent.Mandanten, so
                    // later visits reuse the same instance.
                    Zeigen(parent.Mandanten ?? (parent.Mandanten = new VmMandanten(parent)), "Mandanten", e);
                    break;
                case SubMenuEvents.MandantenWechseln:
                    parent.LadeMandant();
                    break;
                default:
                    // Events without a case, such as SubMenuEvents.keine, only bring up a message
                    // that names the event.
                    MessageBox.Show($"Command {e} is not implemented.");
                    break;
            }
        }

        /// <summary>
        /// Adds the (title, event) pairs in order and ties each item's OnSelectChanged to
        /// OnSubMenuEvent; the params form accepts a whole table or single tuples.
        /// </summary>
        private void Eintragen(params (string titel, SubMenuEvents befehl)[] eintraege)
        {
            foreach (var (titel, befehl) in eintraege)
            {
                SubMenuItem item = new SubMenuItem(titel, befehl);
                item.OnSelectChanged += OnSubMenuEvent;
                SubMenuItems.Add(item);
            }
        }

        /// <summary>
        /// Makes the module the current one. Loading a module calls OnMenuEvent again, so false
        /// tells the caller that this call has been answered by that one.
        /// </summary>
        private bool ModulGeladen(AnzeigeModi modus)
        {
            // Loaded means the requested mode is current, that mode's view model exists, and no
            // ucMandantenContainer is in the content panel; with no MainWindow the last test gives
            // null, which passes != true. Example: mode Lagerverwaltung with VmLager null gives
            // false and forces the switch.
            bool geladen = parent.AnzeigeModus == modus && (modus != AnzeigeModi.Schlagkarte || parent.VmSchlag != null)
                && (modus != AnzeigeModi.Lagerverwaltung || parent.VmLager != null) && (modus != AnzeigeModi.BiogasAnlage || parent.VmBiogas != null)
                && parent.MainWindow?.panContent.Children.OfType<ucMandantenContainer>().Any() != true;
            if (geladen) return true;
            // Remembers the wanted event and sets the mode; if that assignment leads to another
            // OnMenuEvent, AktuellesEvent differs, and the wanted event runs again, now meeting
            // the loaded module.
            MenuEvents gewuenscht = AktuellesEvent;
            parent.AnzeigeModus = modus;
            if (gewuenscht != AktuellesEvent) OnMenuEvent(gewuenscht);
            // Always false after a switch, even when nothing ran again; the caller then stops
            // without filling the menu.
            return false;
        }

        /// <summary>The field view's menu commands (they need the field view).</summary>
        private void Befehl(MenuSchlagCommand befehl)
        {
            // Without a field view, SchlagModus is set to true first; the command is passed on
            // only if VmSchlag is non-null after that assignment, otherwise nothing runs.
            if (parent.VmSchlag == null) parent.SchlagModus = true;
            parent.VmSchlag?.MenuCommands.OnMenuExecute(befehl);
        }

        private void Betriebsmittel(DatenVerwaltung.Betriebsmittel.BetriebsmittelModus modus, string titel, SubMenuEvents e)
        {
            var view = new DatenVerwaltung.Betriebsmittel.BetriebsmittelVW();
            // The control comes from GetControl(modus), so Zeigen shows the mode-specific control
            // instead of the view's default one.
            Zeigen(view, titel, e, view.GetControl(modus));
            DruckCommands.Add(new PrintMenuItem("Kontenblatt", AusgabeEvents.AktuellesMittelAusbringung));
            DruckCommands.Add(new PrintMenuItem("Kontenblatt mit Details", AusgabeEvents.AktuellesMittelAusDetail));
            DruckCommands.Add(new PrintMenuItem("Bestand fortschreiben", AusgabeEvents.BestandFortschreiben));
            // OnSubMenuEvent does not raise HatDruckOption itself, so this helper raises it after
            // adding the three entries.
            OnPropertyChanged("HatDruckOption");
        }

        /// <summary>
        /// Shows a data view in place and keeps it as datenView, so switching asks about unsaved
        /// changes, a save reaches the status bar and a reload opens the same entry again.
        /// </summary>
        private void Zeigen(DatenViewMaster view, string titel, SubMenuEvents e, UserControl control = null)
        {
            // datenView, ReLoadType and both handlers are set before Anzeigen, which blocks in
            // ShowDialog when no module container exists.
            datenView = view;
            view.ReLoadType = e;
            view.ChangesSaved += DatenView_ChangesSaved;
            view.Reload += DatenView_Reload;
            Anzeigen(control ?? view.GetControl());
            HeaderText = titel;
        }

        /// <summary>
        /// The shown module's menu container holds the view over the module; null clears it. Without
        /// a module the view opens in a window of its own.
        /// </summary>
        internal void Anzeigen(UIElement element)
        {
            // The module is the first FrameworkElement in the main window's content panel; with no
            // main window both the module and the container are null.
            FrameworkElement modul = parent.MainWindow?.panContent.Children.OfType<FrameworkElement>().FirstOrDefault();
            // Only these four module controls have a menu container; any other content sends the
            // element to a window.
            ucMenuItemContainer container = modul switch
            {
                ucSchlagansicht s => s.menuConatainer,
                ucLager l => l.menuConatainer,
                ucBiogas b => b.menuConatainer,
                ucMandantenContainer m => m.menuConatainer,
                _ => null,
            };
            if (container == null)
            {
                // With nothing to show and no container, there is nothing to clear.
                if (element == null) return;
                // The window is modal and owned by the main window, so this call returns only
                // after it is closed; its title is the current HeaderText.
                fwpLeerWindow fenster = new fwpLeerWindow { Owner = parent.MainWindow, Title = HeaderText };
                fenster.panContent.Children.Add(element);
                fenster.ShowDialog();
                return;
            }
            // The container holds one element at a time: the old one is removed first, and the
            // background is the window brush only while something is shown, and null when empty.
            container.ChildContainer.Children.Clear();
            container.ChildContainer.Background = element == null ? null : SystemColors.WindowBrush;
            if (element != null) container.ChildContainer.Children.Add(element);
        }
    }
}
