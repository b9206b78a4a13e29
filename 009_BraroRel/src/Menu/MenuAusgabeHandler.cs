/*
 * Turns output menu commands into printed PDFs, Excel exports, tool launches and dialogs for the
 * main window. OnMenuEvent switches on the AusgabeEvents value. It gathers the input each command
 * needs from the parent view model's field selection, the current data view or a small selection
 * dialog. It then either builds a PDF and opens it through StartProcess, or hands the data to the
 * ExportToExcel object that the Excel property creates on first use. That exporter reports
 * progress through an event, which this class moves onto the UI dispatcher and shows as entries in
 * the parent's status bar, matched by the sender's hash code. Commands whose selection dialog is
 * cancelled end without output.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Threading;
using System.Xml.Linq;
using DatenVerwaltung;
using DatenVerwaltung.Anbauplan;
using DatenVerwaltung.Betriebsmittel;
using Datenmodel;
using Datenmodel.Buchen;
using static Datenmodel.GrundDaten.Betriebe;
using static Datenmodel.GrundDaten.Kulturen;
using static Datenmodel.GrundDaten.Mitarbeitende;
using static Datenmodel.GrundDaten.Saetze;
using static Datenmodel.GrundDaten.Schlaege;
using static Datenmodel.GrundDaten.Tierbestandsdaten;
using DatenVerwaltung.Duengebedarf.ENNI;
using DatenVerwaltung.Duengebedarf.EndoSH;
using DatenVerwaltung.Planung;
using ImExport.Export;
using ImExport;
using ImExport.ExportExcel;
using BraroRel.Formulare;
using BraroRel.Modelle;
using ProFluraPrint;
using static BraroRel.Menu.MenuHandler;
using DatenErfassen;
using Tierbestand = Datenmodel.GrundDaten.Tierbestandsdaten.Tierbestand;

namespace BraroRel.Menu
{
    /// <summary>
    /// Datenausgabe für das Menü (Druck und Excel-Export)
    /// </summary>
    public class MenuAusgabeHandler : ViewModelMaster
    {
        /// <summary>
        /// Created on first use by the Excel property, which also attaches the progress handler, so
        /// read it only through that property.
        /// </summary>
        private ExportToExcel _excel = null;
        /// <summary>
        /// Main window view model; it supplies the field selection, the current data view, the menu
        /// handler and the status bar used below.
        /// </summary>
        public VmMainwindow Parent { get; set; }
        // The help button and the help panel both bind to it, so a change is announced.
        public bool HelpChecked { get => helpChecked; set { helpChecked = value; OnPropertyChanged("HelpChecked"); } }
        private bool helpChecked = false;
        /// <summary>
        /// Parent must be set to a live view model, since most command branches and the status
        /// updates dereference it without a check.
        /// </summary>
        public MenuAusgabeHandler(VmMainwindow P)
        {
            Parent = P;
        }
        /// <summary>
        /// Entry point for every output command. arg is used only by HelpCallURL as the target to
        /// open. parameter carries the command-specific object for Betriebsmittel, PrintAuftragPDF
        /// and AusgabePachtvertrag. A value without a case shows a message instead of throwing.
        /// </summary>
        public void OnMenuEvent(AusgabeEvents e,string arg=null,object parameter=null)
        {
            // Any output command closes the help panel first.
            HelpChecked=false;
            OnPropertyChanged("HelpChecked");
            switch (e)
            {
                case AusgabeEvents.Schlagkarte:
                    #region Schlagkarte
                    // Scope order: a multi-selection of fields wins, then the current set (Satz),
                    // then the current field, and with none of them nothing is printed. For
                    // example, two fields in Multiwahl plus a current set give a field list of two
                    // and no set list.
                    vmDruckUmfang Schlagkartenumfang = new vmDruckUmfang();
                    if (Parent.VmSchlag.Multiwahl != null && Parent.VmSchlag.Multiwahl.SchlagListe.Count() > 0)
                    {
                        Schlagkartenumfang.DruckUmfang.Schlagliste = new List<Schlag>();
                        Schlagkartenumfang.DruckUmfang.Schlagliste.AddRange(Parent.VmSchlag.Multiwahl.SchlagListe);
                    }
                    else if (Parent.VmSchlag.AktuellerSatz != null)
                    {
                        Schlagkartenumfang.DruckUmfang.Satzliste = new List<Satz>();
                        Schlagkartenumfang.DruckUmfang.Satzliste.Add(Parent.VmSchlag.AktuellerSatz);
                    }
                    else if (Parent.VmSchlag.AktuellerSchlag != null)
                    {
                        Schlagkartenumfang.DruckUmfang.Schlagliste = new List<Schlag>();
                        Schlagkartenumfang.DruckUmfang.Schlagliste.Add(Parent.VmSchlag.AktuellerSchlag);
                    }
                    else
                    {
                        //keine Auswahl getroffen
                        break;
                    }
                    // The scope dialog lets the user adjust the selection. The PDF is built and
                    // opened only if the dialog is confirmed.
                    if (Schlagkartenumfang.ShowDruckumfangFestlegen())
                    { 
                        // Print Schlagkarte
                        Schlagkarte Karte = new Schlagkarte("Schlagkarte.pdf");
                        // create returns the file name that StartProcess hands to the shell, which
                        // opens it in the registered viewer.
                        StartProcess(Karte.create(Schlagkartenumfang.DruckUmfang));
                    }
                    #endregion
                    break;
                case AusgabeEvents.SchlagkarteAlle:
                    #region alle Schlagkarten
                    vmDruckUmfang AlleSchlagkartenumfang = new vmDruckUmfang();
                    // Starts from every field in the current field view, not only from the
                    // selection as the single-card command does.
                    AlleSchlagkartenumfang.DruckUmfang.Schlagliste = GetSchlaege();
                    if (AlleSchlagkartenumfang.ShowDruckumfangFestlegen())
                    {
                        // Print Schlagkarte
                        Schlagkarte Karte = new Schlagkarte("Schlagkarte.pdf");
                        StartProcess(Karte.create(AlleSchlagkartenumfang.DruckUmfang));
                    }
                    #endregion
                    break;
                case AusgabeEvents.HelpAnydesk:
                    {
                        // Tool executables are resolved against the process working directory. If
                        // the program is started from another directory the path misses, and
                        // StartProcess shows its error message.
                        string anyPath = Path.Combine(Environment.CurrentDirectory, "Tools", "AnyDesk.exe");
                        StartProcess(anyPath);
                    }
                    break;
                case AusgabeEvents.HelpTeamviewer:
                    {
                        // Same Tools-folder lookup as the previous case.
                        string tvPath = Path.Combine(Environment.CurrentDirectory, "Tools", "TeamViewerQS_de-idMODULE_ID_PLACEHOLDER.exe");
                        StartProcess(tvPath);
                    }
                    break;
                case AusgabeEvents.HelpDB2Support:
                    {
                        vmDB2Support DB2 = new vmDB2Support();
                        DB2.ShowDB2Support();
                    }
                    break;
                case AusgabeEvents.About:
                    {
                        // The About dialog is modal and owned by the main window, so it stays in
                        // front of that window and blocks it until closed.
                        VmProgInfo info = new VmProgInfo();
                        fwpAbout about = new fwpAbout();
                        about.DataContext = info;
                        about.Owner = DModell.MainWindow;
                        about.ShowDialog();
                    }
                    break;
                case AusgabeEvents.HelpCallURL:
                    // Without an arg there is nothing to open, so the command is ignored.
                    if (arg != null)
                        StartProcess(arg);
                    break;
                case AusgabeEvents.ExcelExakteKosten:
                    {
                        // Uses only the current field, not the multi-selection or the field view.
                        Excel.Exportieren(ExportModus.ExaktKosten, ExportUmfang.keiner, Parent.VmSchlag.AktuellerSchlag);
                    }
                    break;
                case AusgabeEvents.ExcelSchlagListe:
                    {
                        Excel.Exportieren(ExportModus.SchlagDetail, ExportUmfang.keiner, GetSchlaege());
                    }
                    break;
                case AusgabeEvents.DungAlleKulturen:
                    {
                        Excel.Exportieren(ExportModus.DungFruchtEinzel, ExportUmfang.keiner, GetSchlaege());
                    }
                    break;
                case AusgabeEvents.DungKulturWaehlen:
                    {
                        vmKulturwahl wahl = new vmKulturwahl();
                        Kultur k = wahl.ShowWahl();
                        if (k != null)
                        {
                            Excel.Exportieren(ExportModus.DungFruchtEinzel, ExportUmfang.keiner, k);
                        }
                    }
                    break;
                case AusgabeEvents.ExcelSchlagKosten:
                    {
                        // The two cost exports differ only in this flag and list. This one passes
                        // true with the visible fields; the crop-cost variant below passes false
                        // and null.
                        Excel.Exportieren(ExportModus.kosten, ExportUmfang.keiner,true, GetSchlaege());
                    }
                    break;
                case AusgabeEvents.ExcelKulturKosten:
                    {
                        Excel.Exportieren(ExportModus.kosten, ExportUmfang.keiner, false, null);
                    }
                    break;
                case AusgabeEvents.DungAnlage5:
                    // A year of 0 or less means the year dialog was cancelled. The red-area
                    // restriction is read from the same dialog afterwards.
                    VmJahrWahl wahlJahr = new VmJahrWahl();
                    int jahr = wahlJahr.ShowJahrWaehlen();
                    if (jahr > 0)
                    {
                        bool roteGebiete = wahlJahr.NurRotesGebiet;
                        Excel.Exportieren(ExportModus.FoerderProtokoll, ExportUmfang.keiner, jahr, roteGebiete);
                    }
                    break;
                case AusgabeEvents.DungEnni:
                    {
                        EnniMeldung Enni = new EnniMeldung();
                        Enni.EnniExport();
                    }
                    break;
                case AusgabeEvents.DungEndo:
                    EndoSHmelden endo = new EndoSHmelden();
                    endo.EndoExport();
                    break;
                case AusgabeEvents.Mitarbeiter:
                    // Only employees not marked deleted are offered, and the dialog preselects the
                    // first. A null result (cancelled, or confirmed without a chosen employee)
                    // skips the export.
                    ZeitModell zeitModellMitarbeiter = GetZeitraum(DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.Values.Where(M => M.geloescht == false).ToList<DatenElemetMaster>());
                    if (zeitModellMitarbeiter != null)
                    {
                        Excel.Exportieren(ExportModus.EinzelMitarbeiter, zeitModellMitarbeiter);
                    }
                    break;
                case AusgabeEvents.MaschinenListe:
                    Excel.Exportieren(ExportModus.MaschinenListe, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.MaschinenEinsatz:
                    // Called without a list, so the dialog asks only for a time range.
                    ZeitModell zeitModellMaschine = GetZeitraum();
                    if (zeitModellMaschine != null) Excel.Exportieren(ExportModus.MaschinenEinsatz, zeitModellMaschine);
                    break;
                case AusgabeEvents.Flurstueck_mit_Schlag:
                    Excel.Exportieren(ExportModus.FlurstueckSchlag, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.Schlag_mit_FlurstueckAlle:
                    Excel.Exportieren(ExportModus.SchlagFlurstueckJahr, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.Schlag_mit_FlurstueckKultur:
                    {
                        vmKulturwahl wahlFS = new vmKulturwahl();
                        Kultur k = wahlFS.ShowWahl();
                        if (k != null) Excel.Exportieren(ExportModus.SchlagFlurstueckJahr, ExportUmfang.keiner, k);
                    }
                    break;
                case AusgabeEvents.EigentuemerFlurstueck:
                    Excel.Exportieren(ExportModus.FlurstueckIndex, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.BilanzenDung:
                    // The nutrient balance is made through the state portal in the balance view.
                    Parent.MenuHandler.OnSubMenuEvent(SubMenuEvents.DungBilanzErstellen);
                    break;
                case AusgabeEvents.SymedexPflanzmelgung:
                    {
                        SymeDexMelden Melden = new SymeDexMelden();
                        Melden.ShowSymedex();
                    }
                    break;
                case AusgabeEvents.Weidetagebuch:
                    Excel.Exportieren(ExportModus.Weidetagebuch, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.Betriebsmittel:
                    ZeitModell zeitModellMitel; 
                    // Without a parameter the user picks a time range; with one (the fields chosen in
                    // the field menu), the export covers only those and no dialog is shown.
                    if (parameter == null) zeitModellMitel = GetZeitraum();
                    else
                    {
                        zeitModellMitel = new ZeitModell()
                        {
                            Umfang = ExportUmfang.AktuellesMittel
                        };
                    }
                    // A null time model means the range dialog was cancelled, so no export runs.
                    if (zeitModellMitel != null) Excel.Exportieren(ExportModus.Mittel, zeitModellMitel, parameter);
                    break;
                case AusgabeEvents.OrgDungJahr:
                    {
                        // Eintragen fills the yearly organic fertilizer plan, and only after that
                        // is its JahresWert handed to the printer.
                        OrgDungJahr printer = new OrgDungJahr("OrganischeDüngung.pdf");
                        PlanungOrganischJahr PlanungsJahr = new PlanungOrganischJahr();
                        PlanungsJahr.Eintragen();
                        StartProcess(printer.Create(PlanungsJahr.JahresWert));
                    }
                    break;
                case AusgabeEvents.MonatsBestandPS:
                    {
                        // Monthly stock is always for the current year; the two stock cases differ
                        // only in the product type.
                        MonatsBestandsParameter param = new MonatsBestandsParameter() { Jahr = DModell.AktuellesJahr, MittelTyp = MonatsBestandsParameter.MittelTypen.PSMittel };
                        Excel.Exportieren(ExportModus.MonatsBestand, ExportUmfang.keiner, param);
                    }
                    break;
                case AusgabeEvents.MonatsBestandMD:
                    {
                        MonatsBestandsParameter param = new MonatsBestandsParameter() { Jahr = DModell.AktuellesJahr, MittelTyp = MonatsBestandsParameter.MittelTypen.Mineraldünger };
                        Excel.Exportieren(ExportModus.MonatsBestand, ExportUmfang.keiner, param);
                    }
                    break;
                case AusgabeEvents.WasserJahr:
                    {
                        Excel.Exportieren(ExportModus.WasserJahr, ExportUmfang.keiner);
                    }
                    break;
                case AusgabeEvents.AussaatListe:
                    Excel.Exportieren(ExportModus.AussaatListe, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.ErnteListe:
                    Excel.Exportieren(ExportModus.Erntelist, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.Erfassungsblatt:
                    vmKulturwahl wahlerfassung = new vmKulturwahl();
                    Kultur k1 = wahlerfassung.ShowWahl();
                    if (k1 != null) Excel.Exportieren(ExportModus.Erfassungsformular, ExportUmfang.keiner, k1);
                    break;
                case AusgabeEvents.Anbauplanung:
                    {
                        Excel.Exportieren(ExportModus.Anbauplan, ExportUmfang.keiner,Parent.VmSchlag.SchlagView);
                    }
                    break;
                case AusgabeEvents.Tierbestand:
                    List<Tierbestand> LTb = new List<Tierbestand>();
                    // Only livestock records of the current farm and year that are not deleted are
                    // included. With none, no PDF is made.
                    LTb = DModell.Grunddaten.Tierbestand.Tierbestandsliste.Values.Where(T => T.Betrieb == DModell.AktuellerBetrieb && T.Jahr == DModell.AktuellesJahr && T.geloescht == false).ToList<Tierbestand>();
                    if (LTb.Count > 0)
                    {
                        ProFluraPrint.Tierbestand Tb = new ProFluraPrint.Tierbestand("Jahrestierbestand.pdf");
                        StartProcess(Tb.Create(LTb));
                    }
                    break;
                case AusgabeEvents.GemueseSortiment:
                    Excel.Exportieren(ExportModus.GemueseSortiment, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.GemueseSatzdaten:
                    Excel.Exportieren(ExportModus.GemueseSatzdaten, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.GemueseFruchtfolge:
                    Excel.Exportieren(ExportModus.GemueseFruchtfolge, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.GemueseSorten:
                    Excel.Exportieren(ExportModus.GemueseSorten, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.GemuesePfanzdaten:
                    Excel.Exportieren(ExportModus.GemuesePflanzdaten, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.ObstAnbau:
                    Excel.Exportieren(ExportModus.ObstAnbau, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.ObstAnbauGrafik:
                    Excel.Exportieren(ExportModus.ObstAnbauGrafik, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.ObstSortiment:
                    Excel.Exportieren(ExportModus.obstSortiment, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.ObstErnteSchlag:
                    Excel.Exportieren(ExportModus.ObstErnteSchlaege, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.ObstErnteSorten:
                    Excel.Exportieren(ExportModus.ObstErnteSorten, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.ObstPsSorten:
                    ZeitModell zeitModellObstPS = GetZeitraum();
                    if (zeitModellObstPS != null) Excel.Exportieren(ExportModus.ObstPflanzschutzSorten, zeitModellObstPS);
                    break;
                case AusgabeEvents.GemueseAberntung:
                    Excel.Exportieren(ExportModus.GemueseAberntung, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.AktuellesMittelAusbringung:
                    // false and true select the plain or the detailed account sheet for the
                    // selected product; see AusgabeBetriebsMittel.
                    AusgabeBetriebsMittel(false);
                    break;
                case AusgabeEvents.AktuellesMittelAusDetail:
                    AusgabeBetriebsMittel(true);
                    break;
                case AusgabeEvents.BestandFortschreiben:
                    // Works only while the product view is open and has a detail part; otherwise
                    // the command does nothing.
                    if (Parent.MenuHandler?.datenView is BetriebsmittelVW BVW && BVW.Detail is not null)
                    {
                        BVW.Detail.OnBestandFortschreiben();
                    }
                    break;
                case AusgabeEvents.DatabaseSave:
                    DModell.DatenBankSichern.DatenbankSichern("");
                    break;
                case AusgabeEvents.DatabaseRestore:
                    DModell.DatenBankSichern.DatenbankWiederherstellen();
                    break;
                case AusgabeEvents.AnbauListe:
                    VmBetriebswahl vmbetriebswahl = new VmBetriebswahl();
                    // A null list means the farm dialog was cancelled.
                    List<Betrieb> ListBetriebe = vmbetriebswahl.ShowWahl();
                    if(ListBetriebe!=null) Excel.Exportieren(ExportModus.Anabuliste, ExportUmfang.keiner, ListBetriebe);
                    break;
                case AusgabeEvents.PrintAuftragPDF:
                    AuftragsBlatt aufsatz = new AuftragsBlatt("Arbeitsauftrag.pdf");
                    // parameter must be a Sammelbuchung here. A non-null object of another type
                    // makes the cast throw before StartProcess is reached, so its try block does
                    // not catch that exception.
                    StartProcess(aufsatz.create((Sammelbuchung)parameter));
                    break;
                case AusgabeEvents.AusgabePachtvertrag:
                    // parameter is handed on unchanged as the data for the export.
                    Excel.Exportieren(ExportModus.PachtExcel, ExportUmfang.keiner, parameter);
                    break;
                case AusgabeEvents.AusgabePachtUebersicht:
                    Excel.Exportieren(ExportModus.Pacht, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.BodenUntersuchungAlleWert:
                    Excel.Exportieren(ExportModus.BodenuntersuchungAlle, ExportUmfang.keiner);
                    break;
                case AusgabeEvents.BodenUntersuchungOhnegueltige:
                    Excel.Exportieren(ExportModus.BodenuntersuchungGueltig, ExportUmfang.keiner);
                    break;
                default:
                    // Unknown commands are reported to the user rather than silently ignored.
                    MessageBox.Show($"Command {e} is not implemented.");
                    break;
            }
        }
        /// <summary>
        /// Shows the output-range dialog and returns its ZeitModell, or null on cancel. With a
        /// non-empty list the first element is preselected, and a confirmed dialog still returns
        /// null if no element ends up chosen. Without a list only the time range matters.
        /// </summary>
        private ZeitModell GetZeitraum(List<DatenElemetMaster> liste = null)
        {
            VmAusgabeUmfang Vmd = new VmAusgabeUmfang();
            Vmd.ElementListe = liste;
            if(Vmd.ElementListe!=null && Vmd.ElementListe.Count > 0)Vmd.Elemet = Vmd.ElementListe[0];
            if (Vmd.ShowAbfrage(null))
            {
                if (liste != null && Vmd.Elemet == null) return null; //Wenn die Liste mit elementen gefüllt ist, muss aber ein Element ausgewählt sein, hier nicht bei den Zeiträumen). Wahl abgebrochen.
                else return Vmd.Data;
            }
            else return null;
        }
        /// <summary>
        /// Copies the field view into a new list in the order the view enumerates its fields. Later
        /// changes to the view therefore do not alter a list already handed to an export.
        /// </summary>
        private List<Schlag> GetSchlaege()
        {
            List<Schlag> Liste = new List<Schlag>();
            foreach (Schlag S in Parent.VmSchlag.SchlagView)
            {
                Liste.Add(S);
            }
            return Liste;
        }
        /// <summary>
        /// Opens the account sheet of the product selected in the product view, with Details
        /// choosing the detailed application listing. Outside that view nothing happens; with no
        /// selected product an error box is shown.
        /// </summary>
        private void AusgabeBetriebsMittel(bool Details)
        {
            if (Parent.MenuHandler?.datenView is BetriebsmittelVW BVW)
            {
                if (BVW.Detail?.AktuellesMittel == null) MessageBox.Show("Kein Betriebsmittel gewählt.", "ProFlura", MessageBoxButton.OK, MessageBoxImage.Error);
                else
                {
                    // The flag is set first because OnKontenblatt, the call that produces the
                    // sheet, runs right after it.
                    BVW.Detail.AusbringDetails = Details;
                    BVW.Detail.OnKontenblatt();
                }
            }
        }
        #region AusagebeFortschritt
        /// <summary>
        /// Objekt für den Expport nach Excel
        /// </summary>
        internal ExportToExcel Excel
        {
            // Creates one exporter for the lifetime of this handler and subscribes to its progress
            // event once. Each progress report therefore reaches AusgabeToStatus a single time.
            get
            {
                if (_excel == null)
                {
                    _excel = new ExportToExcel();
                    _excel.AusgabeFortschritt += _excel_AusgabeFortschritt;
                }
                return _excel;
            }
        }
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Style", "IDE1006:Benennungsstile", Justification = "Event wurde so im Programm verwendet.")]
        internal void _excel_AusgabeFortschritt(object sender, int Akutell, int Gesamt, string Name)
        {
            // Invoke runs the status update synchronously on the application dispatcher. The
            // status list, which the UI binds to, is then changed on the dispatcher thread
            // whatever thread raised the event.
            Dispatcher dispatcher = DModell.Dispatcher;
            dispatcher.Invoke(new Action(() => AusgabeToStatus(sender, Akutell, Gesamt, Name)));
        }
        /// <summary>
        /// Progress signals: (-1, -1) adds a status entry with Name as its text, (0, 0) removes it,
        /// and any other pair updates the text and counts of the existing entry. For example, (-1,
        /// -1), then (3, 10), then (0, 0) shows an entry, updates it to 3 of 10, and removes it.
        /// </summary>
        private void AusgabeToStatus(object sender, int Akutell, int Gesamt, string Name)
        {
            if (Akutell == -1 && Gesamt == -1)
            {
                //Neuer Eintrag
                VmStatusValue stat = new VmStatusValue();
                stat.Id = sender.GetHashCode();
                stat.StatusText = Name;
                Parent.Statusbar.StatusListe.Add(stat);
            }
            else if (Akutell == 0 && Gesamt == 0)
            {
                //Eintrag Entfernen
                int id = sender.GetHashCode();
                // Removes the first entry with the sender's id; a removal or an update for a
                // sender without an entry is ignored.
                VmStatusValue stat = Parent.Statusbar.StatusListe.FirstOrDefault(s => s.Id == id);
                if (stat != null) { Parent.Statusbar.StatusListe.Remove(stat); }
            }
            else
            {
                int id = sender.GetHashCode();
                VmStatusValue stat = Parent.Statusbar.StatusListe.FirstOrDefault(s => s.Id == id);
                if (stat != null)
                {
                    stat.StatusText = Name;
                    stat.Gesamt = Gesamt;
                    stat.Aktuell = Akutell;
                    // Raised on the status bar so views bound to StatusListe re-read it after the
                    // counts change.
                    Parent.Statusbar.OnPropertyChanged("StatusListe");
                }
            }
        }
        #endregion
        /// <summary>
        /// Opens a file, program or URL through the shell, so documents open in their registered
        /// application. Any failure, such as a missing file, is shown as a message instead of
        /// propagating.
        /// </summary>
        private void StartProcess(string file)
        {
            try
            {
                ProcessStartInfo psi = new ProcessStartInfo
                {
                    FileName = file,
                    UseShellExecute = true
                };
                Process.Start(psi);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Fehler beim Öffnen: " + ex.Message);
            }
        }
    }
}
