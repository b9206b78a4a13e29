/*
 * Startup window that shows loading progress, prepares the data model and then hands over to the
 * main window. Window_Loaded binds a vmProgrammStart to the window and starts it. DatenLaden
 * configures DModel and then takes one of two paths, chosen by IstMandantenVersion: a
 * version-checked Init on a worker thread, or a direct InitMandant. Data model events reach the
 * window through the handlers attached when DModel is assigned, so DModel must be set before
 * DatenLaden runs. The window closes once the main window reports HauptfensterBereit, or when the
 * version check fails.
 */
using Microsoft.VisualBasic;
using Datenmodel;
using Datenmodel.Stuff;
using System;
using System.IO;
using System.Net.Sockets;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using System.Windows.Media;

namespace BraroRel.Start
{
    /// <summary>
    /// Interaktionslogik für fwpStart.xaml
    /// </summary>
    public partial class fwpStart : System.Windows.Window
    {
        /// <summary>
        /// Backing field for DModel; its setter also attaches this window's event handlers.
        /// </summary>
        private Datenmodel.Daten _DModel;
        private vmProgrammStart progmStart;
        private VmMainwindow vmMainwindow;
        /// <summary>
        /// Latest value from the data model's OberflaecheSperren event; after a failed version
        /// check it decides which message is shown.
        /// </summary>
        private bool Gesperrt;

        public fwpStart()
        {
            InitializeComponent();
        }

        internal Datenmodel.Daten DModel
        {
            get { return _DModel; }

            set
            {
                _DModel = value;
                // Handlers are attached to each assigned instance, so its progress and lock events
                // reach this window.
                _DModel.DatenEvent += new Datenmodel.Daten.DatenEventEventHandler(DModel_DatenEvent);
                _DModel.OberflaecheSperren += new Datenmodel.Daten.OberflaecheSperrenEventHandler(DModel_OberflaecheSperren);
            }
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            // Makes WPF format bound values with the current culture instead of the default en-US;
            // a second override for the same type throws, so this may run only once per process.
            System.Windows.FrameworkElement.LanguageProperty.OverrideMetadata(typeof(System.Windows.FrameworkElement), new FrameworkPropertyMetadata(System.Windows.Markup.XmlLanguage.GetLanguage(System.Globalization.CultureInfo.CurrentCulture.IetfLanguageTag)));
            ShowActivated = true;

            progmStart = new vmProgrammStart(this);
            // DataContext is set before Starten so bindings already see any progress it reports.
            DataContext = progmStart;
            progmStart.Starten();

        }

        /// <summary>
        /// Callback for DModel.Init, which runs on a worker thread; it re-invokes itself
        /// synchronously on the UI thread, so the worker waits until vmMainwindow.ProfilErfragen
        /// has finished there; the result is always true.
        /// </summary>
        private bool ProfilErfragen()
        {
            if (Dispatcher == null || Dispatcher.CheckAccess())
            {
                vmMainwindow.ProfilErfragen();

            }
            else
            {
                Dispatcher.Invoke(new Action(() =>  this.ProfilErfragen()));
            }

            return true;
            
        }

        /// <summary>
        /// May be raised from the worker thread and marshals itself to the UI thread; events
        /// arriving before Window_Loaded created progmStart are dropped.
        /// </summary>
        private void DModel_DatenEvent(DatenEventParameter arg)
        {
            if (Dispatcher == null || Dispatcher.CheckAccess())
            {
                if (progmStart != null)
                {
                    progmStart.Info.Progress = arg.Text;
                    // Fehler colours the info red, Ladefortschritt yellow and shows the progress
                    // bar; other event types keep the previous colour.
                    if (arg.EventTyp == DatenEventTyp.Fehler) progmStart.Info.BackColor = new SolidColorBrush(Colors.Red);
                    if (arg.EventTyp == DatenEventTyp.Ladefortschritt) 
                    {
                        progmStart.Info.BackColor = new SolidColorBrush(Colors.Yellow);
                        progmStart.ShowProgress = true;
                        progmStart.OnPropertyChanged("ShowProgress");
                    }
                    // Info is changed in place, so the notification is raised by hand for bindings
                    // to re-read it.
                    progmStart.OnPropertyChanged("Info");
                }
            }
            else
            {
                Dispatcher.Invoke(new Action(() => DModel_DatenEvent(arg)));
            }
        }

        private void DModel_OberflaecheSperren(bool sperre)
        {
            if (Gesperrt != sperre) Gesperrt = sperre;

        }

        /// <summary>
        /// Returns the folder that contains the DataBase subfolder; DatenLaden appends the rest of
        /// the path.
        /// </summary>
        private string DatenPfad()
        {
            string p = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "FENNETO-Solutions", "ProFlura", "Pfad.txt");
            // A pointer file under the machine-wide CommonApplicationData folder takes precedence,
            // and its first line is returned unchecked.
            if (File.Exists(p))
            {
                using (System.IO.StreamReader reader = new System.IO.StreamReader(p))
                {
                    return reader.ReadLine();
                }
            }
            else
            {
                // Without the pointer file, the folder under the user's roaming ApplicationData is
                // used.
                string ProFluraDB = System.IO.Path.Combine([Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "FENNETO-Solutions", "ProFlura", "Database", "ProFlura.mdb"]);
                
                if ( File.Exists( ProFluraDB))
                {
                    return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "FENNETO-Solutions", "ProFlura");
                }
                else
                {
                    return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\\FENNETO-Solutions\\ProFlura";
                }
                
                
            }


        }

        /// <summary>
        /// Requires DModel to be assigned first; everything after the awaits runs on the UI thread
        /// again, so Close and MsgBox are safe to call there.
        /// </summary>
        internal async void DatenLaden(Datenmodel.ProFluraConfiguration config)
        {
            // The flag must match "-log" exactly; the first element is the program path and never
            // matches.
            foreach(var para in System.Environment.GetCommandLineArgs())
            {
                if(para == "-log") DModel.LogErweitert = true;
            }

            DModel.Mysql.betrieb = config.Betrieb;
            DModel.Dispatcher = this.Dispatcher;

            DModel.ProgammVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();

            string sDBName = "Proflura.mdb";
            // Jet OLE DB connection string for DatenPfad()\DataBase\Proflura.mdb in shared mode;
            // only InitMandant uses it.
            string sCS = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + DatenPfad() + "\\DataBase\\" + sDBName + ";Mode=Share Deny None;Jet OLEDB:Database Locking Mode=1;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER; OLE DB Services=-4";

            if (!DModel.IstMandantenVersion)
            {
                // The view model exists before Init starts because Init may call ProfilErfragen,
                // which uses vmMainwindow.
                this.vmMainwindow = new VmMainwindow();
                this.vmMainwindow.HauptfensterBereit += HauptfensterBereit;

                // The tri-state result drives what follows: null closes silently, false shows a
                // message and closes, true continues the setup.
                bool? VersionOK = await Task.Run<bool?>(() => DModel.Init(x => this.ProfilErfragen(), config.Betrieb, false, false));
                if (DModel.LogErweitert) Datenmodel.Print.LogLokal("ProFlura -> fwpStart -> DatenLaden: VersionOK " + VersionOK.ToString());

                if (VersionOK == null)
                {
                    this.Close();
                    return;
                }
                else
                {
                    if (VersionOK == false)
                    {
                        // Gesperrt was set by the lock event during Init and tells a maintenance
                        // lock apart from an outdated database.
                        if (this.Gesperrt)
                        {
                            Interaction.MsgBox("Die Datenbank ist kurzfristig für Wartungszwecke gesperrt.\r\n\r\nBitte warte mindestens 30 Sekunden und starte dann das Programm erneut.\r\n\r\nFalls es wiederholt auftritt, bitte Support kontaktieren.");
                        }
                        else
                        {
                            Interaction.MsgBox("Die Datenbank ist nicht auf dem erforderlichen Stand, um ein Update auf die neue Version von ProFlura durchzuführen.\r\n\r\nBitte im alten ProFlura-Programm das Update auf die neueste Programmversion ausführen.", MsgBoxStyle.Critical, "ProFlura");
                        }

                        this.Close();
                        return;
                    }
                }

                vmMainwindow.init();
                DModel.BetriebGeladen = true;
                vmMainwindow.Einrichten();
                DModel.OnTimerStart();

                
            }
            else
            {
                // This path runs synchronously on the UI thread and has no version check.
                DModel.InitMandant(sCS);
                vmMainwindow = new VmMainwindow();
                this.vmMainwindow.HauptfensterBereit += HauptfensterBereit;
            }
            if (DModel.LogErweitert) DModel.OnPrint("ProFlura -> DatenLaden - Dispatcher zuweisen", Daten.MsgTyps.LogLokal);

            // Checked after both paths; on a load error the main window is not shown and this
            // window is not closed here.
            if (DModel.Mysql.LadeFehler)
            {
                string sMsg = "Beim Programmstart ist es zu einem Fehler gekommen.\r\n\r\nStellen Sie sicher, dass die Internetverbindung in Ordnung ist und starten erneut!\r\n\r\nSollte der Fehler mehrfacht auftreten, nehmen Sie Konatkt mit dem Suport auf.";
                Interaction.MsgBox(sMsg, MsgBoxStyle.Critical, "ProFlura");
            }
            else
            {
                // The start window closes when the main window raises HauptfensterBereit, handled
                // below.
                vmMainwindow.ShowMainWindow();
            }
        }
        
        /// <summary>
        /// Subscribed in both startup paths.
        /// </summary>
        private void HauptfensterBereit(object sender, EventArgs e)
        {
            this.Close();
        }
    }
}
