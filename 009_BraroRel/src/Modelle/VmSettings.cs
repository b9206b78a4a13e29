/*
 * Backs a modal settings dialog that edits a clone of the current user settings and writes it back
 * on save. ShowWindow hosts the control from GetControl in an fwpLeerWindow. GetControl creates
 * BetriebsView before einrichten runs, because einrichten sets the filters on that view and on the
 * fertiliser-model view. Speichern saves the clone, notifies DModell and closes the window, which
 * is the only way ShowWindow returns true. The class also links advisors through DModell.Mandanten
 * and builds a new profile for a user:machine pair when none exists.
 */
using Datenmodel;
using static Datenmodel.GrundDaten.Betriebe;
using static Datenmodel.GrundDaten.UserSettings;
using Datenmodel.Stammdaten;
using static Datenmodel.Stammdaten.DuengeModelle;
using BraroRel.Formulare;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace BraroRel.Modelle
{
    internal class VmSettings : DatenViewMaster
    {
        /// <summary>
        /// Window of the open dialog; it is null before ShowWindow and again after Close.
        /// </summary>
        fwpLeerWindow fwpLeerWindow;
        VmMainwindow Parent;
        private SettingModus modus = SettingModus.Verhalten;

        public System.Collections.Generic.Dictionary<int, string> ModusMAP { get; set; } = new System.Collections.Generic.Dictionary<int, string>();
        public System.Collections.Generic.Dictionary<int, string> AutoDokZeitMAP { get; set; } = new System.Collections.Generic.Dictionary<int, string>();

        public List<string> ISOXMLVersionen { get; set; } = new List<string>() { "3.3", "4.2" };

        public SettingModus Modus
        {
            get { return modus; }
            set { modus = value; OnPropertyChanged("Modus"); }
        }

        /// <summary>
        /// Set to true only by Speichern and never reset, so later ShowWindow calls on the same
        /// instance also return true.
        /// </summary>
        bool result = false;
        /// <summary>
        /// Reset by GetControl, so SpeichernAbfragen saves at most once per dialog session.
        /// </summary>
        bool istGespeichert = false;
        public VmSettings()
        {
        }

        public VmSettings(VmMainwindow p)
        {
            Parent = p;
        }

        /// <summary>
        /// Einstellungsfenster öffnen
        /// </summary>
        internal bool? ShowWindow()
        {
            // ShowDialog blocks until the window closes, so the value returned below reflects
            // whether Speichern ran in the meantime.
            fwpLeerWindow = new fwpLeerWindow();
            fwpLeerWindow.Title = "Einstellungen";
            fwpLeerWindow.Content = GetControl();
            fwpLeerWindow.Owner = DModell.MainWindow;
            fwpLeerWindow.ShowDialog();
            return result;
        }
        /// <summary>
        /// Setting speichern
        /// </summary>
        public override void Speichern()
        {
            // The flag is set before saving, so a SpeichernAbfragen query raised while the window
            // closes does not call Speichern a second time.
            istGespeichert = true;
            AktuellesProfil.Speichern();
            DModell.OnAktuelleSettingChanged();
            Close();
            result = true;
        }
        /// <summary>
        /// Speichern abfragen
        /// </summary>
        public override bool SpeichernAbfragen
        {
            get
            {
                // Reading this property saves the settings as a side effect. It then always
                // answers false, so the caller never asks the user.
                if (!istGespeichert)
                    Speichern();
                return false;
            }

            set => base.SpeichernAbfragen = value;
        }
        /// <summary>
        /// Setting schließen
        /// </summary>
        internal void Close()
        {
            // The null check lets Close run from both Speichern and other callers without closing
            // an already released window.
            if (fwpLeerWindow is not null)
            {
                fwpLeerWindow.Close();
                fwpLeerWindow = null;
            }
        }
        /// <summary>
        /// UserControl erstellen
        /// </summary>

        public override UserControl GetControl()
        {
            istGespeichert = false;
            // This view has to exist before einrichten, which assigns BetriebsView.Filter.
            BetriebsView = new ListCollectionView(DModell.BetriebsCollection);
            var _NeuesControl = new ucSettings();
            _NeuesControl.DataContext = this;
            // einrichten fills ModusMAP and AutoDokZeitMAP with Dictionary.Add, which throws on a
            // key that already exists, so GetControl can run only once per instance.
            einrichten();
            return _NeuesControl;
        }


        UserSetting _AktuellesProfil;
        /// <summary>
        /// aktuelles Profil
        /// </summary>
        public UserSetting AktuellesProfil
        {
            get
            {
                return _AktuellesProfil;
            }
            set
            {
                _AktuellesProfil = value;
                OnPropertyChanged("AktuellesProfil");
            }
        }
        /// <summary>
        /// Gesetzte Fontsize
        /// </summary>
        public double FontSize
        {
            get
            {
                // The value is read from the application resource, not from the profile, so it
                // shows the font size actually in effect.
                return (double)Application.Current.Resources["GlobalFontSize"];
            }
            set
            {
                // This needs Parent, which only the VmMainwindow constructor sets. Parent applies
                // the size first, and the profile keeps it for saving.
                Parent.OnFontSize(value);
                _AktuellesProfil.FontSize = value;
                OnPropertyChanged("FontSize");
            }
        }

        public StammdatenMaster.StammdatenElement StartJahr
        {
            get { return AktuellesProfil.OptionStartJahr; }
            set
            {
                AktuellesProfil.OptionStartJahr = value;
                // The year box is shown only when the chosen element has Id 3. Only JahrBoxZeigen
                // raises a change, not StartJahr itself.
                JahrBoxZeigen = value.Id == 3;
                OnPropertyChanged("JahrBoxZeigen");
            }
        }
        /// <summary>
        /// können wir nicht wg. Mandatenberaterdruck 
        /// </summary>
        public bool LightVersion
        {
            get
            {
                return _AktuellesProfil.LightVersion;
            }
            set
            {
                _AktuellesProfil.LightVersion = value;
                OnPropertyChanged("LightVersion");
                // Turning LightVersion on clears the cost, time, interest and parcel options.
                // Turning it off leaves them cleared.
                if (value == true)
                {
                    _AktuellesProfil.KostenErfassen = false;
                    _AktuellesProfil.ZeitErfassen = false;
                    _AktuellesProfil.ZinsErfassen = false;
                    _AktuellesProfil.FlurStueckeVerwenden = false;
                }
            }
        }
        public bool JahrBoxZeigen { get; set; }
        /// <summary>
        /// Neuer Anwenderstart evtl. mit Profilabfrage
        /// </summary>
        public UserSetting ShowProfilfrage()
        {
            fwpUserProfil _frmQuestion = new fwpUserProfil();
            _frmQuestion.DataContext = this;
            UserSetting neu;
            // If the dialog is confirmed, a fresh profile is created and both Name and Zuordnungen
            // are set to the user and machine name, e.g. "user1:pc1". Otherwise the current
            // profile is cloned and "§user1:pc1" is appended to its Zuordnungen, so one profile
            // can be assigned to several user:machine pairs.
            if (_frmQuestion.ShowDialog() == true)
            {
                neu = new UserSetting(DModell.Grunddaten.UserSettings);
                neu.Name = System.Environment.UserName + ":" + System.Environment.MachineName;
                neu.Zuordnungen = System.Environment.UserName + ":" + System.Environment.MachineName;
            }
            else
            {
                neu = (UserSetting)_AktuellesProfil.Clone();
                neu.Zuordnungen += "§" + System.Environment.UserName + ":" + System.Environment.MachineName;
            }
            // Both branches save the new profile before returning it.
            neu.Speichern();
            return neu;
        }
        public ListCollectionView BetriebsView { get; set; }



        /// <summary>
        /// Aktuelle Karte
        /// </summary>
        public int AktuelleKarte { get; set; }
        /// <summary>
        /// True only when both the multi-farm flag and the WDüVO flag of the program configuration
        /// are set.
        /// </summary>
        public bool AllowBioGas { get { return DModell.ProgrammConfig.Mutibetrieb && DModell.ProgrammConfig.WDüVO; } }

        /// <summary>
        /// comboboxen einrichten
        /// </summary>
        private void einrichten()
        {
            ModusMAP.Add(0, "Maßnahme dokumentieren");
            ModusMAP.Add(1, "Auftrag erstellen");
            ModusMAP.Add(20, "Planung, ansonsten Maßnahme dokumentieren");
            ModusMAP.Add(21, "Planung, ansonsten Auftrag erstellen");
            AutoDokZeitMAP.Add(1, "Zeit auf Schlag - Rest anteilig");
            AutoDokZeitMAP.Add(2, "Zeit auf Schlag - Rest durch Schlagzahl");
            AutoDokZeitMAP.Add(3, "Nur Zeiten auf Schlag");
            AutoDokZeitMAP.Add(4, "Gesamte Zeit gleichteilig");

            // AktuellesProfil is a clone, so the dialog's edits do not reach
            // DModell.AktuelleSettings through this assignment. They are only persisted when
            // Speichern calls AktuellesProfil.Speichern.
            AktuelleKarte = 0;
            AktuellesProfil = (UserSetting)DModell.AktuelleSettings.Clone();

            DungeModellView = new ListCollectionView(DModell.Stammdaten.DuengeModell.GetList);
            DüngeModellFilter rd = new DüngeModellFilter();
            DungeModellView.Filter = rd.Filter;

            BetriebeFilter bf = new BetriebeFilter();
            BetriebsView.Filter = bf.Filter;

            // The proxy-login box starts checked whenever a non-blank proxy user is already
            // stored.
            if (!String.IsNullOrWhiteSpace(AktuellesProfil.ProxyUser))
            {
                ProxyAnmeldung = true;
            }
            else
                ProxyAnmeldung = false;
        }

        //Filter für Lohnunternehmer
        class BetriebeFilter
        {
            public bool Filter(object item)
            {
                // Only Betrieb items with IstPartner false stay in BetriebsView. Any other item
                // type is hidden.
                if (item is Betrieb _revier)
                    return _revier.IstPartner == false;
                return false;
            }
        }

        public void OnMandClientAnfragen()
        {
            // The input must be numeric and greater than 1000. "1000" is rejected. "1500.7" passes
            // and is rounded by Convert.ToInt32 to 1501.
            if (Microsoft.VisualBasic.Information.IsNumeric(NeuMandantenId) && Convert.ToDouble(NeuMandantenId) > 1000)
            {
                // The client is created on demand here and also in BeraterListe, whichever runs
                // first.
                if (DModell.Mandanten is null)
                    DModell.Mandanten = new MandatenClient(true);
                DModell.Mandanten.MitMandantenverwaltungVerbinden(Convert.ToInt32(Convert.ToDouble(NeuMandantenId)));
                OnPropertyChanged("BeraterListe");
            }
        }

        public MandantenClient AktuellerBerater { get; set; }

        public void OnBeraterVerknuepfung(bool value)
        {

            // AktuellerBerater must be selected. false builds the revoke-access question and true
            // the restore-access question.
            var b = AktuellerBerater;
            var dtxt = (value == false)
                    ? "Berater " + b.Name + " " + b.Vorname + " Zugriff entziehen."
                    : "Berater " + b.Name + " " + b.Vorname + " Zugriff wieder erlauben.";

            Microsoft.VisualBasic.MsgBoxResult mbres = Microsoft.VisualBasic.Interaction.MsgBox(dtxt, Microsoft.VisualBasic.MsgBoxStyle.Question | Microsoft.VisualBasic.MsgBoxStyle.YesNo, "ProFlura");
            // Answering No leaves the link unchanged. Yes forwards the change, and the list is
            // refreshed so the binding picks up the new state.
            if (mbres == Microsoft.VisualBasic.MsgBoxResult.No) return;

            DModell.Mandanten.OnBeraterVerknuepfung(value, AktuellerBerater);
            OnPropertyChanged("BeraterListe");
        }
        /// <summary>
        /// Liste der Berater
        /// </summary>
        public ObservableCollection<MandantenClient> BeraterListe
        {
            get
            {
                if (DModell.Mandanten == null) DModell.Mandanten = new MandatenClient(true);
                return DModell.Mandanten.BeraterListe;
            }

        }
        public string NeuMandantenId { get; set; }

        /// <summary>
        /// Auswahl des Startmonat für Düngejahr für Nährstoffgrenzwertprüfung.
        /// </summary>
        public IEnumerable<StartMonatDuengeJahr> StartMonatListe { get { return Enum.GetValues(typeof(StartMonatDuengeJahr)).Cast<StartMonatDuengeJahr>(); } }
        public StartMonatDuengeJahr StartMonat
        {
            // The profile stores the month as an int, which is cast to the enum and back.
            get { return (StartMonatDuengeJahr)AktuellesProfil.StartmonatDuengejahr; }
            set { AktuellesProfil.StartmonatDuengejahr = (int)value; }
        }

        public IEnumerable<MenuAnzeigePositionen> MenuAnzeigePositionen
        {
            get { return Enum.GetValues(typeof(MenuAnzeigePositionen)).Cast<MenuAnzeigePositionen>(); }
        }
        /// <summary>
        /// Startmonat nur bei DüVo Sachsen - Anhalt zeigen.
        /// </summary>
        public bool ZeigeStartmonat { get { return DModell.AktuellerBetrieb.BLand < 5; } }

        public bool ProxyAnmeldung { get; set; } = false;

        public ListCollectionView DungeModellView { get; set; }  
        class DüngeModellFilter
        {
            public bool Filter(object item)
            {
                // Only active models with an Id other than 0 are offered.
                if (item is DuengeModell dm)
                    return dm.Aktiv && dm.Id != 0;

                return false;
            }
        }

    }
}
