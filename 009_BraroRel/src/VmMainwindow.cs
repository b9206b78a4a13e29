/*
 * The main window's view model: it subscribes to the shared data model DModell (loading progress,
 * settings requests, the periodic timer, restart, errors, tenant switches and external calls) and
 * turns those events into dialogs, status text, module switches and background jobs.
 * ShowMainWindow creates the window and hands its Dispatcher to DModell, and the handlers that
 * marshal through DModell.Dispatcher need that to have run. The content panel panContent holds one
 * module at a time. ModulLaden swaps in the Schlagkarte, Lagerverwaltung or BiogasAnlage view and
 * keeps only that module's view model, while AnzeigeModus and the three mode flags drive the
 * switch. In the tenant version the window starts on the tenant list and loads a module only once
 * DModell reports a tenant loaded. Status messages sit in a list that a two-second timer prunes.
 */
using Datenmodel;
using Datenmodel.GrundDaten;
using static Datenmodel.Daten;
using static Datenmodel.GrundDaten.Betriebe;
using static Datenmodel.GrundDaten.Terminals;
using static Datenmodel.GrundDaten.UserSettings;
using DatenVerwaltung;
using ImExport;
using ImExport.Valnonia;
using ImExport.LiviningLogic;
using ImExport.Pflanzenschutz;
using BraroRel.Ansichten.Biogas;
using BraroRel.Ansichten.Lager;
using BraroRel.Ansichten.Schlag;
using BraroRel.Formulare;
using BraroRel.Formulare.Mandanten;
using BraroRel.Menu;
using BraroRel.Modelle;
using BraroRel.Update;
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Threading;


namespace BraroRel
{
    /// <summary>
    /// One instance is the DataContext of the main window and also of the backup and tenant-loading
    /// wait dialogs, which read LadeSchritt and PunkteProgress from it.
    /// </summary>
    public class VmMainwindow : ViewModelMaster
    {
        /// <summary>
        /// Creates the client on first use and returns the same one afterwards, so the Buchen
        /// handler is attached only once however often this is called.
        /// </summary>
        internal AgriRouterClient AgriRouter()
        {
            if (agriRouter == null)
            {
                agriRouter = new AgriRouterClient();
                // A received file's bookings go to the booking code as the Smart menu's ISOXML import's do.
                agriRouter.Buchen += (List<Datenmodel.Buchen.Sammelbuchung> liste, ref bool ausgefuehrt) => ausgefuehrt = VmSchlag.Buchen.OnSammelBuchungsListe(liste);
            }

            return agriRouter;
        }

        /// <summary>
        /// Handles DModell's requests for work done outside the data model: each known case creates
        /// a fresh PSautoUpdate or DateienZentralAblage and runs one method on it, and any other
        /// value only shows a message box naming it.
        /// </summary>
        private void DModell_CallExtern(ExternCall value)
        {
            switch (value)
            {
                case ExternCall.Pflanzenschutzmittel:
                    PSautoUpdate p = new PSautoUpdate();
                    p.UpdateStarten(true);
                    break;

                case ExternCall.WirkstoffeNachpflegen:
                    PSautoUpdate t = new PSautoUpdate();
                    t.WirkstoffeNachpflegen();
                    break;

                case ExternCall.DatenZentralAblageCheck:
                    DateienZentralAblage d = new DateienZentralAblage();
                    d.Check2025();
                    break;

                case ExternCall.AbgelaufenePSMittel:
                    PSautoUpdate ps= new PSautoUpdate();
                    ps.AbgelaufeneIndikationen();
                    break;

                case ExternCall.IndikationenRecall:
                    PSautoUpdate psr = new PSautoUpdate();
                    psr.IndikationenRecall();
                    break;
                   
                default:
                    MessageBox.Show($"DModell_CallExtern -> Nicht angelegt: {value}");
                    break;
            }
        }

        /// <summary>
        /// Both start at DateTime.MinValue, so the first timer tick runs the Valnonia import (when
        /// it applies) and the plant-protection update at once; they live only in this instance and
        /// are not stored anywhere.
        /// </summary>
        private DateTime lastValnoniaRun = DateTime.MinValue;
        private DateTime lastPsmRun = DateTime.MinValue;

        /// <summary>
        /// Runs on every tick of DModell's timer, which OnErsteAktivierung starts outside the
        /// tenant version. Only the Valnonia import and the database update have their own time
        /// limits. The MoPad read runs on every tick for which its condition holds.
        /// </summary>
        private void DModell_TimerEvent()
        {         
            // alle 30 min Bolapfrage
            if (DModell.Grunddaten.Betriebe.BetriebsListe.Values.Where(b => b.IstValnoniaKunde && b.Anzeigen).Count() > 0)
            {
                // The import runs at most once every 30 minutes, and only while at least one
                // visible company is a Valnonia customer; the time is stored before the import
                // starts, so a failing import is not retried on the next tick.
                if ((DateTime.Now - lastValnoniaRun).TotalMinutes > 30)
                { 
                    lastValnoniaRun = DateTime.Now;
                    ValnoniaAutoImport autoImport = new ValnoniaAutoImport();
                    autoImport.Import(); 
                }
            }

            // Reads MoPad data only when AutoDoku is on in the program config and at least one
            // visible terminal has device type MoPad.
            if (DModell.ProgrammConfig.AutoDoku && DModell.Grunddaten.Terminal.TerminalListe.Values.Where(t=> t.Anzeigen && t.GeraeteTyp== GeraeteTypen.MoPad).Count()>0)
            {
                MoPadFuehrung mopad = new MoPadFuehrung();
                mopad.DatenLesenAsync();
            }


            // alle 5 Stunden die Pflanzenschutzmittel Datenbank aktualisieren
            if ((DateTime.Now - lastPsmRun).TotalMinutes > 300)
            {
                // The time is stored before the update starts, so a long or failing update is not
                // restarted on the next ticks. Example: lastPsmRun 08:00, a tick at 12:59 gives
                // 299 minutes and is skipped, and a tick at 13:01 gives 301 and runs.
                lastPsmRun = DateTime.Now;
                PSautoUpdate autoUpdate = new PSautoUpdate();
                autoUpdate.UpdateStartenAsync(false);
            }
        }

        /// <summary>
        /// Only a lock request (true) has an effect: it opens the modal fwpGesperrt owned by the
        /// main window and blocks until that window closes. A false value does nothing, and neither
        /// does any request that arrives before ShowMainWindow has set MainWindow.
        /// </summary>
        private void DModell_OberflaecheSperren(bool sperre)
        {
            if ((object)MainWindow != null && sperre)
            {
                fwpGesperrt f = new fwpGesperrt();
                f.Owner = MainWindow;
                f.ShowDialog();
            }
        }


        /// <summary>
        /// Raised from OnErsteAktivierung, before the timer start and the update check.
        /// </summary>
        public event EventHandler HauptfensterBereit;

        /// <summary>
        /// Starts true. The constructor sets it to false only for a restricted program whose
        /// Ablaufdatum has passed.
        /// </summary>
        public bool Aktiv { get; set; } = true;

        /// <summary>
        /// Replaceable delegate used by SettingsAbfragen when no current settings exist. The
        /// default opens the profile question through VmSettings and always returns true.
        /// SettingsAbfragen ignores the result.
        /// </summary>
        internal Func<bool> ProfilErfragen = () =>
        {
            VmSettings vmSettings = new VmSettings();
            vmSettings.ShowProfilfrage();
            return true;
        };


        private VmProgrammStatus ProgrammStatus { get; set; }

        /// <summary>
        /// Set by the constructor for a terminated, locked, demo or school config, and read by
        /// ShowMainWindow to add the status hint.
        /// </summary>
        private bool HatRestrikition = false;

        /// <summary>
        /// Enabled by StatusMeldungAdd and switched off by its own tick once the status list is
        /// empty, so it does not tick while there is nothing to prune.
        /// </summary>
        internal DispatcherTimer StatusTimer = new DispatcherTimer();


        /// <summary>
        /// Walks the list backwards so that removing an entry does not shift the entries still to
        /// be visited. With the two-second interval, a timed entry stays about 10 to 12 seconds: at
        /// 10 s since ZeitStempel the check is not yet true, and the next tick removes it. Entries
        /// without IsTimerRemove are never removed here and keep the timer running.
        /// </summary>
        private void StatusTimer_Tick(object? sender, EventArgs e)
        {
            for (int i = Statusbar.StatusListe.Count - 1; i >= 0; i--)
            {
                VmStatusValue? sw = Statusbar.StatusListe[i];

                if (sw.IsTimerRemove && (DateTime.Now - sw.ZeitStempel).TotalSeconds > 10)
                {
                    Statusbar.StatusListe.Remove(sw);
                }
            }

            if (Statusbar.StatusListe.Count == 0)
            {
                StatusTimer.IsEnabled = false;
            }
        }


        /// <summary>
        /// Every message added here is marked for timed removal, and the timer is switched on if it
        /// was idle.
        /// </summary>
        internal void StatusMeldungAdd(object sender, string text)
        {
            VmStatusValue sw = new VmStatusValue { StatusText = text, IsTimerRemove = true };
            Statusbar.StatusListe.Add(sw);

            if (!StatusTimer.IsEnabled) StatusTimer.IsEnabled = true;
        }



        /// <summary>
        /// Subscribes the handlers to DModell and picks the start menu. In the tenant version that
        /// is Mandanten with no company loaded, and the tenant events are wired. Otherwise it is
        /// Schlagkarte with the company counted as loaded. MainWindow does not exist yet, so
        /// nothing here touches the window.
        /// </summary>
        public VmMainwindow()
        {
            MenuHandler = new MenuSchlagHandler(this);
            MenuAusgabeHandler = new MenuAusgabeHandler(this);

            DModell.SettingsAbfragen += new Daten.SettingsAbfragenEventHandler(SettingsAbfragen);
            DModell.DatenEvent += new Daten.DatenEventEventHandler(DModell_DatenEvent);
            DModell.SettingsAbfragen += new Daten.SettingsAbfragenEventHandler(DModell_SettingsAbfragen);
            DModell.OberflaecheSperren += new Daten.OberflaecheSperrenEventHandler(DModell_OberflaecheSperren);
            DModell.TimerEvent += new Daten.TimerEventEventHandler(DModell_TimerEvent);
            DModell.Restart += new Daten.RestartEventHandler(DModell_Restart);

            DModell.CallExtern += new Daten.CallExternEventHandler(DModell_CallExtern);
            DModell.RaisError += new Daten.RaisErrorEventHandler(DModell_RaisError);

            if (DModell.IstMandantenVersion)
            {
                DModell.MandantWechsel += new Daten.MandantWechselEventHandler(DModell_MandantWechsel);
                DModell.MandantGeladen += new Daten.MandantGeladenEventHandler(DModell_MandantGeladen);
                Mandanten = new VmMandanten(this);
                BetriebGeladen = false;

                MainWahl = MainMeunModi.Mandanten;
            }
            else
            {             
                MainWahl = MainMeunModi.Schlagkarte;
                BetriebGeladen = true;
            }

            // A null config means no restriction. When several flags are set, the status is chosen
            // in the order Gekündigt, Gesperrt, Schulversion, Demoversion. For example, a config
            // with both Demoversion and Schulversion shows Schulversion.
            if ((object)DModell.ProgrammConfig!=null && (DModell.ProgrammConfig.Gekündigt || DModell.ProgrammConfig.Gesperrt || DModell.ProgrammConfig.Demoversion || DModell.ProgrammConfig.Schulversion))
            {
                HatRestrikition = true;
                ProgrammStatus = new VmProgrammStatus();
                ProgrammStatus.OnlineID = DModell.BetriebsId;
                ProgrammStatus.EndDatum = DModell.ProgrammConfig.Ablaufdatum;

                if (DateTime.Now> DModell.ProgrammConfig.Ablaufdatum) Aktiv = false;

                if (DModell.ProgrammConfig.Gekündigt) ProgrammStatus.Status = StatusWerte.GekündigtJahresende;
                else if (DModell.ProgrammConfig.Gesperrt) ProgrammStatus.Status = StatusWerte.VorübergehenedGesperrt;
                else if (DModell.ProgrammConfig.Schulversion) ProgrammStatus.Status = StatusWerte.Schulversion;
                else if (DModell.ProgrammConfig.Demoversion) ProgrammStatus.Status = StatusWerte.ErweiterteTestversion;
            }


            // The timer is set up here but stays off until the first status message arrives.
            StatusTimer.Tick += StatusTimer_Tick;
            StatusTimer.Interval = TimeSpan.FromSeconds(2);
            StatusTimer.IsEnabled = false;


        }

        /// <summary>
        /// A plain auto-property, so DatenEventEintragen announces its changes itself.
        /// </summary>
        public string? LadeSchritt { get; set; }

        public string? PunkteProgress { get; set; }

        /// <summary>
        /// Runs on the UI thread through DModell_DatenEvent. StartBackup opens the non-modal backup
        /// dialog, and its own text then becomes LadeSchritt in the IsBackup branch just below.
        /// During a backup, LadenKomplett closes the dialog and TrackingPunkte only updates
        /// PunkteProgress. Outside a backup, only the tenant version shows fwpMandantLaden: it
        /// opens on the first event and closes on LadenKomplett. In the single-company version
        /// without a backup, only the notification at the end is raised.
        /// </summary>
        private void DatenEventEintragen(DatenEventParameter arg)
        {
            if (arg.EventTyp == DatenEventTyp.StartBackup)
            {
                IsBackup = true;
                fBackup = new fwpWaitBackup();
                fBackup.Owner = DModell.MainWindow;
                fBackup.DataContext = this;
                fBackup.Show();
            }

            if (IsBackup)
            {
                // Änderung Events nicht schießen, aber Wartedialog schließen
                if (arg.EventTyp == DatenEventTyp.LadenKomplett)
                {
                    fBackup.Close();
                    fBackup = null;
                    LadeSchritt = "";
                    IsBackup = false;
                }
                else if (arg.EventTyp== DatenEventTyp.TrackingPunkte)
                {
                    // A Gesamt of -1 clears the text. Otherwise, for example, Aktuell 150 and
                    // Gesamt 4000 give "Trackingpunkte: 150 von 4000".
                    if (arg.Gesamt == -1) PunkteProgress = "";
                    else PunkteProgress = $"Trackingpunkte: {arg.Aktuell} von {arg.Gesamt}";
                    OnPropertyChanged("PunkteProgress");
                }
                else LadeSchritt = arg.Text;

            }
            else
            {
                if (DModell.IstMandantenVersion)
                {
                    if (fMandantLaden == null)
                    {
                        fMandantLaden = new fwpMandantLaden();
                        fMandantLaden.Owner = DModell.MainWindow;
                        fMandantLaden.DataContext = this;
                        fMandantLaden.Show();
                    }

                    if (arg.EventTyp == DatenEventTyp.LadenKomplett)
                    {
                        fMandantLaden.Close();
                        fMandantLaden = null;
                        LadeSchritt = "";
                    }
                    else
                        LadeSchritt = arg.Text;
                }
            }

            OnPropertyChanged("LadeSchritt");
        }



        private void DModell_SettingsAbfragen()
        {
            BiogasCheck();
        }

        /// <summary>
        /// Makes sure the switch to Schlagkarte happens only once while the current company is not
        /// one with BetriebsTyp Id 10. The flag is reset whenever such a company is current.
        /// </summary>
        private bool istSchlagmodusEingetragen = false;

        /// <summary>
        /// For a company whose BetriebsTyp Id is 10, it always sets BiogasModus, which rebuilds the
        /// biogas module on every call because the AnzeigeModus setter reloads even an unchanged
        /// mode. For any other company, the BioGas setting gives HatBiogasAnlage. A biogas view
        /// already shown with that setting on is left alone, and any other case switches once to
        /// Schlagkarte. A mode switch loads into MainWindow.panContent, so the main window must
        /// exist by then.
        /// </summary>
        internal void BiogasCheck()
        {
            if (DModell.AktuellerBetrieb.BetriebsTyp?.Id ==10)
            {
                IstBiogasAnlage = true;
                HatBiogasAnlage = true;
                BiogasModus = true;
                istSchlagmodusEingetragen = false;
            }
            else
            {
                IstBiogasAnlage = false;
                HatBiogasAnlage = DModell.AktuelleSettings.BioGas;

                if (HatBiogasAnlage && AnzeigeModus == AnzeigeModi.BiogasAnlage)
                { 
                
                }
                else
                {
                    if (!istSchlagmodusEingetragen)
                    {
                        SchlagModus = true;
                        istSchlagmodusEingetragen = true;
                    }
                }
            }

            // Both flags are plain auto-properties, so their changes are announced here together
            // with the mode.
            OnPropertyChanged("IstBiogasAnlage");
            OnPropertyChanged("HatBiogasAnlage");
            OnPropertyChanged("AnzeigeModus");
        }
        public bool IstBiogasAnlage { get; set; }

        public bool HatBiogasAnlage { get; set; }


        #region Events

        /// <summary>
        /// Invoke is synchronous: the thread that raised the event waits until the UI thread has
        /// handled it. It needs DModell.Dispatcher, which ShowMainWindow sets.
        /// </summary>
        private void DModell_DatenEvent(DatenEventParameter arg)
        {
            DModell.Dispatcher.Invoke(()=> DatenEventEintragen(arg));
        }

        /// <summary>
        /// Order matters here. The current company is cleared before ModulLaden, so the new
        /// VmSchlag gets no company. Einrichten then rebuilds the status bar and company list, and
        /// it may set DModell.AktuellerBetrieb to the start company. That write bypasses the
        /// AktuellerBetrieb property, so the module view models are not told of it.
        /// </summary>
        private void DModell_MandantGeladen()
        {
            MainWahl = MainMeunModi.Schlagkarte;
            BetriebGeladen = true;
            DModell.AktuellerBetrieb = null;
            ModulLaden(AnzeigeModi.Schlagkarte);
            Einrichten();
            MainWindow.mneuLeft.rbSchlag.IsChecked = true;
            MenuHandler.OnMenuEvent(MenuEvents.Schlagkartei);
        }

        /// <summary>
        /// With both flags false, Setting returns null until DModell_MandantGeladen marks a company
        /// as loaded again.
        /// </summary>
        private void DModell_MandantWechsel()
        {
            DModell.BetriebGeladen = false;
            BetriebGeladen = false;
        }

        /// <summary>
        /// Raised on the loading thread during Init, while only the start window is up, when a
        /// newer program version wrote the data, and by the maintenance lock window when a restart
        /// is requested: the user is told to restart and the program ends.
        /// </summary>
        private void DModell_Restart()
        {
            DModell.Dispatcher.Invoke(() =>
            {
                MessageBox.Show("Bitte das Programm jetzt neu starten.", "ProFlura");
                Environment.Exit(0);
            });
        }

        /// <summary>The error window of Print.FehlerWindow: the error's message and its call path.</summary>
        private void DModell_RaisError(Exception ex, string Aufrufhierachie, int Relefanz)
        {
            DModell.Dispatcher.Invoke(() => MessageBox.Show(ex.Message + Environment.NewLine + Aufrufhierachie, "ProFlura"));
        }

        #endregion

        /// <summary>
        /// Null while no company is loaded. Otherwise it reads DModell.AktuelleSettings fresh on
        /// each get, asks for a profile through VmProfilAbfrage if none exists, and copies
        /// AnzeigeWert into SchlagAnzeigeOptionen as a side effect of reading.
        /// </summary>
        private UserSetting? Setting
        {
            get
            {
                if (BetriebGeladen)
                {
                    UserSetting setting = DModell.AktuelleSettings;  // immer den letzten Stand holen!!
                    if (setting == null)
                    {
                        VmProfilAbfrage p = new VmProfilAbfrage();
                        setting = p.ProfilAbfragen();
                    }

                    if (DModell.Grunddaten.SchlagAnzeigeOptionen != null) DModell.Grunddaten.SchlagAnzeigeOptionen.Anzeigewert = setting.AnzeigeWert;

                    return setting;
                }
                else return null;
            }
        }

        #region Felder

        private ImExport.AgriRouterClient agriRouter;
        /// <summary>
        /// The open backup wait dialog, which is null whenever none is showing.
        /// </summary>
        private fwpWaitBackup fBackup;
        /// <summary>
        /// The open tenant-loading dialog. DatenEventEintragen creates it on the first load event
        /// and sets it back to null on LadenKomplett.
        /// </summary>
        private fwpMandantLaden fMandantLaden;
        private MainMeunModi mainMenu;
        private MainWindow _mainWindow;
        private AnzeigeModi anzeigeModus;
        private VmSchlagMain vmSchlag;
        private MandantenVW _vmMandaten;
        private double innerWidth;
        private double innerHeight;
        private bool _betriebGeladen;
        /// <summary>
        /// True from StartBackup until LadenKomplett. While it is set, load events go to the backup
        /// dialog instead of the tenant-loading dialog.
        /// </summary>
        private bool IsBackup = false;
        private ucExterneDaten ucExtern;
        VmLogDaten vmLog;
        #endregion

        /// <summary>
        /// Filter for BetriebeView: it shows visible companies that are not partners and whose Id
        /// is not Guid.Empty, and it hides any item that is not a Betrieb.
        /// </summary>
        private class BetriebeFilter
        {
            public bool Filter(object item)
            {
                if (item is Betrieb betrieb)
                    return (betrieb.Anzeigen && !betrieb.IstPartner && betrieb.Id != Guid.Empty);
                else return false;
            }
        }

        public VmMandanten Mandanten { get; set; }

        /// <summary>
        /// The profile is asked for only when no current settings exist, and the settings are
        /// reloaded in every case.
        /// </summary>
        internal void SettingsAbfragen()
        {
            if (!DModell.HasAktuelleSettings) ProfilErfragen.Invoke();

            DModell.ReloadSettings();
        }

        /// <summary>
        /// Replaces the status bar, which drops all pending status messages, and builds a view over
        /// the company list sorted by Name and filtered by BetriebeFilter. In the tenant version
        /// with more than one company passing the filter, the start company from the settings
        /// becomes the current company.
        /// </summary>
        internal void Einrichten()
        {
            Statusbar = new VmStatusbarMain(this);
            OnPropertyChanged("Statusbar");

            BetriebeView = new ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection);
            BetriebeView.SortDescriptions.Add(new System.ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending));

            BetriebeFilter filter = new BetriebeFilter();
            BetriebeView.Filter = new Predicate<Object>(filter.Filter);
            BetriebeView.Refresh();
            OnPropertyChanged("BetriebeView");

            if (DModell.IstMandantenVersion && BetriebeView.Count > 1)
            {
                DModell.AktuellerBetrieb = DModell.AktuelleSettings.Startbetrieb;
            }
        }

        public MenuSchlagHandler MenuHandler { get; set; }

        public MenuAusgabeHandler MenuAusgabeHandler { get; set; }

        /// <summary>
        /// ZeigeMehrereBetriebe is computed, so callers that change one of its inputs call this to
        /// raise its notification.
        /// </summary>
        internal void OnBetriebe()
        {
            OnPropertyChanged("ZeigeMehrereBetriebe");
        }

        public bool ZeigeMehrereBetriebe
        {

            // True only when the config allows several companies, the Schlagkarte mode is active,
            // a VmSchlag exists and its layout is the field view.
            get { return DModell.ProgrammConfig.Mutibetrieb && AnzeigeModus == AnzeigeModi.Schlagkarte && VmSchlag != null && VmSchlag.Layout.IsSchlagAnsicht; }
        }


        public MainMeunModi MainWahl { get => mainMenu; set { mainMenu = value; OnPropertyChanged("MainWahl"); } }



        public MainWindow MainWindow { get => _mainWindow; set => _mainWindow = value; }

        /// <summary>
        /// Notifies all three mode flags and reloads the matching module on every set, even when
        /// the value is unchanged. A value outside the three modes only notifies.
        /// </summary>
        public AnzeigeModi AnzeigeModus { get => anzeigeModus; set { anzeigeModus = value; NotifyPropertyChanged("AnzeigeModus");
                NotifyPropertyChanged("SchlagModus"); NotifyPropertyChanged("LagerModus"); NotifyPropertyChanged("BiogasModus");
                if (anzeigeModus == AnzeigeModi.Schlagkarte) ModulLaden(AnzeigeModi.Schlagkarte);
                else if (anzeigeModus == AnzeigeModi.Lagerverwaltung) ModulLaden(AnzeigeModi.Lagerverwaltung);
                else if (anzeigeModus == AnzeigeModi.BiogasAnlage) ModulLaden(AnzeigeModi.BiogasAnlage);
            } }

        /// <summary>
        /// Binding target for a mode selector: setting false is ignored, and only true switches the
        /// mode. The same holds for BiogasModus and LagerModus.
        /// </summary>
        public bool SchlagModus
        {
            get { return AnzeigeModus == AnzeigeModi.Schlagkarte; }
            set
            {
                if (value)
                    AnzeigeModus = AnzeigeModi.Schlagkarte;
                NotifyPropertyChanged("SchlagModus");
            }
        }

        public bool BiogasModus
        {
            get { return AnzeigeModus == AnzeigeModi.BiogasAnlage; }
            set
            {
                if (value)
                    AnzeigeModus = AnzeigeModi.BiogasAnlage;
                NotifyPropertyChanged("BiogasModus");
            }
        }

        public bool LagerModus
        {
            get { return AnzeigeModus == AnzeigeModi.Lagerverwaltung; }
            set
            {
                if (value)
                    AnzeigeModus = AnzeigeModi.Lagerverwaltung;
                NotifyPropertyChanged("LagerModus");
            }
        }

        internal VmSchlagMain VmSchlag
        {
            get { return vmSchlag; }
            set { vmSchlag = value; NotifyPropertyChanged("VmSchlag"); }
        }

        internal VmBiogasMain VmBiogas { get; set; }

        internal VmLagerMain VmLager { get; set; }

        /// <summary>
        /// Created on first access and kept for later calls.
        /// </summary>
        internal MandantenVW VmMandaten
        {
            get
            {
                if (_vmMandaten == null) _vmMandaten = new MandantenVW(this);
                return _vmMandaten;
            }
        }

        public ListCollectionView BetriebeView { get; set; }

        /// <summary>
        /// Writes the company to DModell and forwards it to whichever module view model exists.
        /// After ModulLaden that is only one of them. BiogasCheck then runs, and it may switch the
        /// module for the new company.
        /// </summary>
        public Betrieb AktuellerBetrieb
        {
            get => DModell.AktuellerBetrieb;
            set
            {
                DModell.AktuellerBetrieb = value;
                if (VmLager != null)
                {
                    VmLager.AktuellerBetrieb(value);
                }
                if(VmBiogas!= null)
                {
                    VmBiogas.AktuellerBetrieb(value);
                }
                if (VmSchlag != null)
                {
                    VmSchlag.AktuellerBetrieb(value);
                }

                BiogasCheck();
            }
        }

        public double InnerWidth { get => innerWidth; set { innerWidth = value; NotifyPropertyChanged("InnerWidth"); } }

        public double InnerHeight { get => innerHeight; set { innerHeight = value; NotifyPropertyChanged("InnerHeight"); } }

        /// <summary>
        /// Stored in the current settings and forwarded only to VmSchlag. ModulLaden passes it on
        /// when it creates a new Schlagkarte module.
        /// </summary>
        public bool AlleBetriebe
        {
            get { return DModell.AktuelleSettings.AlleBetriebe; }
            set
            {
                DModell.AktuelleSettings.AlleBetriebe = value;

                if (VmSchlag != null)
                {
                    VmSchlag.AlleBetriebe(value);
                }
            }
        }

        public bool BetriebGeladen { get => _betriebGeladen; set { _betriebGeladen = value; NotifyPropertyChanged("BetriebGeladen"); } }

        /// <summary>
        /// Clears the content panel and drops the other modules' view models before building the
        /// new control and view model. Then it marks the left menu button, sets MainWahl, fires the
        /// menu event and refreshes ZeigeMehrereBetriebe. The BiogasAnlage and Lagerverwaltung
        /// cases both mark rbLager. A mode outside the three leaves the panel empty.
        /// </summary>
        public void ModulLaden(AnzeigeModi Modus)
        {
        
            MainWindow.panContent.Children.Clear();
            switch (Modus)
            {
                case AnzeigeModi.Schlagkarte:
                    VmLager = null;
                    VmBiogas = null;
                    ucSchlagansicht schlagansicht = new ucSchlagansicht();
                    VmSchlag = new VmSchlagMain(this);
                    VmSchlag.AlleBetriebe(AlleBetriebe);
                    // Only this case checks for a current company. The other two pass
                    // AktuellerBetrieb on even when it is null.
                    if (AktuellerBetrieb != null) VmSchlag.AktuellerBetrieb(AktuellerBetrieb);
                    VmSchlag.ucSchlagansicht = schlagansicht;
                    schlagansicht.DataContext = VmSchlag;
                    MainWindow.panContent.Children.Add(schlagansicht);
                    MainWindow.mneuLeft.rbSchlag.IsChecked = true;
                    MainWahl = MainMeunModi.Schlagkarte;
                    MenuHandler.OnMenuEvent(MenuEvents.Schlagkartei);
                    break;

                case AnzeigeModi.BiogasAnlage:
                    VmSchlag = null;
                    VmLager = null;
                    ucBiogas ucBio = new ucBiogas();
                    VmBiogas = new VmBiogasMain(this);
                    VmBiogas.ucBiogas = ucBio;
                    VmBiogas.AktuellerBetrieb(AktuellerBetrieb);
                    ucBio.DataContext = VmBiogas;
                    MainWindow.panContent.Children.Add(ucBio);
                    MainWindow.mneuLeft.rbLager.IsChecked = true;
                    MainWahl = MainMeunModi.BiogasAnlage;
                    MenuHandler.OnMenuEvent(MenuEvents.BiogasAnlage);
                    break;

                case AnzeigeModi.Lagerverwaltung:
                    VmSchlag = null;
                    VmBiogas = null;
                    ucLager ucLager = new ucLager();
                    VmLager = new VmLagerMain(this);
                    VmLager.ucLager = ucLager;
                    VmLager.AktuellerBetrieb(AktuellerBetrieb);
                    ucLager.DataContext = VmLager;


                    MainWindow.panContent.Children.Add(ucLager);
                    MainWindow.mneuLeft.rbLager.IsChecked = true;
                    MainWahl = MainMeunModi.Lagerverwaltung;
                    MenuHandler.OnMenuEvent(MenuEvents.LagerVerwaltung);
                    break;
                default:
                    break;
            }

            OnBetriebe();
        }

        /// <summary>
        /// Returns early when the tenant container is already the first child, so the tenant view
        /// is not rebuilt. Otherwise it replaces the content with the tenant control bound to this
        /// view model.
        /// </summary>
        internal void LadeMandant()
        {
            if (MainWindow.panContent.Children.Count > 0 && MainWindow.panContent.Children[0] is ucMandantenContainer) return;

                MainWindow.panContent.Children.Clear();                
                VmMandaten.ucMandanten.DataContext = this;
                MainWindow.panContent.Children.Add(VmMandaten.ucMandanten);
        }

        /// <summary>
        /// Only writes a log line, and only when extended logging is on.
        /// </summary>
        internal void init()
        {
            if (DModell.LogErweitert)
            {
                Print.LogLokal($"ProFlura -> VmMainwindow -> init: Datenmodell initialisiert.");
            }
        }

        /// <summary>
        /// Reads Setting first, which may ask for a profile and sets the display value, so the
        /// theme and font size read from AktuelleSettings afterwards have a current source.
        /// Registering the window and its Dispatcher with DModell lets the handlers above marshal
        /// to the UI thread. Show is non-modal, so this returns right away.
        /// </summary>
        internal void ShowMainWindow() 
        {
            if(DModell.LogErweitert) DModell.OnPrint("ProFlura -> vmMainwindow -> ShowMainWindow start", Daten.MsgTyps.LogLokal);

            UserSetting? setting = Setting;
            ProFluraRes.ThemesController.SetTheme((ProFluraRes.ThemeTypes)DModell.AktuelleSettings.FarbModell);
            OnFontSize(DModell.AktuelleSettings.FontSize);


            MainWindow = new MainWindow();
            DModell.MainWindow = MainWindow;
            DModell.Dispatcher = MainWindow.Dispatcher;
            MainWindow.DataContext = this;

            if (DModell.IstMandantenVersion) MenuHandler.OnMenuEvent(MenuEvents.Mandanten);

            if (HatRestrikition)
            {
                ucStatusHinweis ucStatus = new ucStatusHinweis();
                ucStatus.DataContext = ProgrammStatus;
                MainWindow.panRestiktionen.Children.Add(ucStatus);
            }

            MainWindow.Show();
            if (DModell.LogErweitert) DModell.OnPrint("ProFlura -> vmMainwindow -> ShowMainWindow end", Daten.MsgTyps.LogLokal);
        }



        /// <summary>
        /// Sets the global size and two smaller variants. For example, 12 gives 12, 10.8 and 9.6.
        /// </summary>
        internal void OnFontSize(double value)
        {
            Application.Current.Resources["GlobalFontSize"] = value;
            Application.Current.Resources["GlobalFontSize9"] = value * .9;
            Application.Current.Resources["GlobalFontSize8"] = value * .8;
        }

        /// <summary>
        /// Keeps the web control and points it at a fixed address.
        /// </summary>
        internal void BrowserGeladen(ucExterneDaten webView)
        {
            ucExtern = webView;
            ucExtern.webViewer.Source = new Uri("https://www.hersteller-blog.example/blog/index.php");
        }








        /// <summary>
        /// Runs the start-up steps in order: it raises HauptfensterBereit, starts DModell's timer
        /// (only outside the tenant version, which never starts it here), runs BiogasCheck when a
        /// company is loaded, and ends with an update check.
        /// </summary>
        internal void OnErsteAktivierung()
        {
            if(DModell.LogErweitert) DModell.OnPrint("ProFlura -> vmMainwindow -> OnErsteAktivierung start", Daten.MsgTyps.LogLokal);
            if (HauptfensterBereit != null)
            {
                HauptfensterBereit(this, new EventArgs());
            }
            if(DModell.LogErweitert) DModell.OnPrint("ProFlura -> vmMainwindow -> OnErsteAktivierung Event gefeuert Haupfensterbereit", Daten.MsgTyps.LogLokal);

            if (!DModell.IstMandantenVersion)
            {
                if (DModell.LogErweitert) DModell.OnPrint("ProFlura -> vmMainwindow -> Timer starten", Daten.MsgTyps.LogLokal);
                DModell.OnTimerStart();
            }

            if (BetriebGeladen) BiogasCheck();

            UpdateController update = new UpdateController(this);
            update.CheckForUpdate();

        }

        public VmStatusbarMain Statusbar { get; set; }

        /// <summary>
        /// Only activation (true) is reported to DModell as UI activity, and deactivation does
        /// nothing.
        /// </summary>
        internal void OnMainWindowAktiv(bool value)
        {
            if (value) DModell.OnLastUIAktivity();
        }

        /// <summary>
        /// The tenant version adds a subfolder per BetriebsId:
        /// Documents\ProFlura\&lt;BetriebsId&gt;\Düngebedarf. Otherwise the path is
        /// Documents\ProFlura\Düngebedarf.
        /// </summary>
        internal string DungePfad()
        {
            if (DModell.IstMandantenVersion)
                return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ProFlura",DModell.BetriebsId.ToString(),"Düngebedarf");
            else return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "ProFlura", "Düngebedarf");
        }

        /// <summary>
        /// Creates the log view model on first use and reuses it for later calls.
        /// </summary>
        internal void OnShowLog()
        {
            if(vmLog==null) vmLog = new VmLogDaten();
            vmLog.ShowLog();
        }
    }

}
