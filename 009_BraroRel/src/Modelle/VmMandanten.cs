/*
 * Backs the client (Mandanten) management view. It binds a view over the shared DModell.Mandanten
 * list, confirms and links pending requests, and runs dialogs for creating or editing a client.
 * Form fields live on this object and are checked through IDataErrorInfo: each check sets a
 * private flag, and the DatenOK and DatenOK2 properties combine those flags to enable dialog
 * actions. After a confirmed dialog, the fields are copied into a MandantenClient and sent with
 * its configuration through OnItemToServer. For a new client with a positive result, a database is
 * also requested over HTTP.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Data;
using Datenmodel;
using Datenmodel.Stuff;
using DatenVerwaltung;
using BraroRel.Formulare.Mandanten;

namespace BraroRel.Modelle
{
    public class VmMandanten : DatenViewMaster, IDataErrorInfo
    {
        private VmMainwindow Parent;
        public List<string> AnredeListe { get; set; } = new List<string> { "", "Herr", "Frau", "Firma" };
        public bool ConfigEditable { get; set; } = false;
        public bool AllowApplogin { get; set; } = false;
        public VmMandanten(VmMainwindow P)
        {
            Parent = P;
            // Creates the shared client list on first use, so every later instance works on the
            // same list.
            if (DModell.Mandanten == null) DModell.Mandanten = new MandatenClient(true);
            MandantenView2 = new ListCollectionView(DModell.Mandanten.MandantenListe);

        }

        public override System.Windows.Controls.UserControl GetControl()
        {
            return new ucMandantenVW() { DataContext = this };
        }
        public ListCollectionView MandantenView2 { get; private set; }
        public MandantenClient AktuelleAnfrage { get; set; }
        public void OnAnfrageAnnehmen()
        {
            if (AktuelleAnfrage != null)
            {
                // Asks for confirmation with the requester's name and place before linking the
                // request.
                if (MessageBox.Show("Anfrage von \r\n" + AktuelleAnfrage.Name + "\r\n" + AktuelleAnfrage.Ort + "\r\nannehmen?", "ProFlura", MessageBoxButton.YesNo) == MessageBoxResult.Yes)
                {
                    DModell.Mandanten.OnClientVerknuepfen(true, AktuelleAnfrage);
                }
            }
        }
        public MandantenClient NeuMandant { get; set; }
        /// <summary>
        /// An Id of 0 starts a new client. Any other value must be the BetriebsId of an entry in
        /// MandantenListe, otherwise M is null and reading its fields throws.
        /// </summary>
        public void OnEdit(int Id)
        {
            NeuMandant = new MandantenClient();
            if (Id == 0)
            {
                // Resets every form field so nothing from an earlier dialog shows in the
                // new-client form.
                Ort = null;
                Vorname = null;
                Name = null;
                Bestaetigt = true;
                PLZ = 0;
                Anrede = "";
                Strasse = null;
                Telefon = null;
                Firma = null;
                Email = null;
                // A new client starts with web access and all-data-server enabled. The rights
                // below may add further modules.
                Konfig = new ProFluraConfiguration();
                Konfig.HatWeb = true;
                Konfig.AlleDatenServer = true;
                // ConfigEditable and AllowApplogin change only when rights are present, otherwise
                // they keep their previous values.
                if (DModell.Mandanten.NeuMandantenRechte != null)
                {
                    var C = DModell.Mandanten.NeuMandantenRechte;
                    ConfigEditable = C.NeuMitProfil;
                    AllowApplogin = C.AppLogin;
                    Konfig.Mutibetrieb = C.Multibetrieb;
                    // The Betrieb count applies only when multi-Betrieb is granted.
                    if (Konfig.Mutibetrieb) Konfig.BetriebeMultibetrieb = (short)C.Betriebsanzahl;
                    Konfig.OGS = C.OGS;
                    Konfig.WDüVO = C.WDVO;
                }
                fwpNeuMandant W = new fwpNeuMandant();
                W.DataContext = this;
                if (W.ShowDialog() == true)
                {
                    NeuMandant.Anrede = Anrede;
                    NeuMandant.Vorname = Vorname;
                    NeuMandant.Name = Name;
                    NeuMandant.Firma = Firma;
                    NeuMandant.Strasse = Strasse;
                    // The numeric postcode is stored as text, so an untouched PLZ of 0 becomes
                    // "0".
                    NeuMandant.PLZ = PLZ.ToString();
                    NeuMandant.Ort = Ort;
                    NeuMandant.Telefon = Telefon;
                    NeuMandant.Email = Email;
                    // A positive return value is used as the new client's Betrieb id for the
                    // database creation request.
                    int v = DModell.Mandanten.OnItemToServer(NeuMandant, Konfig);
                    if (v > 0)
                    {

                        var pm = new Datenmodel.Dictionary<string, string>();
                        pm["betriebid"] = v.ToString();
                        Http.getHttp("DB/CreateDatabase", pm);
                    }
                }
            }
            else
            {
                var M = DModell.Mandanten.MandantenListe.FirstOrDefault(m => m.BetriebsId == Id);
                NeuMandant.BetriebsId = M.BetriebsId;
                NeuMandant.Bestaetigt = M.Bestaetigt;
                NeuMandant.Id = M.Id;
                NeuMandant.Geloescht = M.Geloescht;
                Bestaetigt = M.Bestaetigt;
                // The stored name holds surname and first name separated by a comma. "X, Y" gives
                // Name "X" and Vorname "Y", while "X" alone gives Vorname null. Text after a
                // second comma is dropped.
                string[] names = M.Name.Split(',');
                if (names.Length > 1)
                {
                    Name = names[0].Trim();
                    Vorname = names[1].Trim();
                }
                else
                {
                    Name = M.Name;
                    Vorname = null;
                }
                Ort = M.Ort;
                Konfig = DModell.Mandanten.ClientConfigLesen(Id);
                fwpMandantenEdit W = new fwpMandantenEdit();
                W.DataContext = this;
                W.Owner = DModell.MainWindow;
                if (W.ShowDialog() == true)
                {
                    // A web-enabled configuration gets at least one app channel, so 0 becomes 1
                    // and higher values stay.
                    if (Konfig.HatWeb && Konfig.AppKanäle == 0) Konfig.AppKanäle = 1;
                    // Only Ort and the name are copied back. Id, BetriebsId, Bestaetigt and
                    // Geloescht were taken over from the existing entry before the dialog.
                    NeuMandant.Ort = Ort;
                    NeuMandant.Name = Name;
                    if (!string.IsNullOrWhiteSpace(Vorname))
                    {
                        // Rebuilds the "Name, Vorname" form, so a split and rejoin round-trips
                        // when a first name exists.
                        NeuMandant.Name += ", " + Vorname;
                    }
                    DModell.Mandanten.OnItemToServer(NeuMandant, Konfig);
                    if (Id != 0)
                        DModell.Mandanten.MandantenListe.Remove(M);
                }
            }


        }
        public void OnEinladen()
        {
        }

        public string Name { get; set; }
        public string Vorname { get; set; }
        public string Ort { get; set; }
        public int PLZ { get; set; }
        public string Firma { get; set; }
        public string Strasse { get; set; }
        public string Telefon { get; set; }
        public string Email { get; set; }
        public string Anrede { get; set; }
        public bool Bestaetigt { get; set; }
        /// <summary>
        /// Validation flags start false and become true only after the binding has validated that
        /// column.
        /// </summary>
        private bool bName { get; set; }
        private bool bOrt { get; set; }
        private bool bPLZ { get; set; }
        private bool bStrase { get; set; }
        private bool bEmail { get; set; }
        private bool bFon { get; set; }

        public bool DatenOK
        {
            get
            {
                // Enough for the edit dialog: name and place only.
                return bName && bOrt;
            }
        }
        public bool DatenOK2
        {
            get
            {
                // Needed for a complete new client: all six checked fields must have passed.
                return bName && bOrt && bStrase && bPLZ && bEmail && bFon;
            }
        }

        /// <summary>
        /// Called by WPF binding for each validated property. It refreshes that property's flag,
        /// returns the message text with an empty string meaning valid, and raises change
        /// notifications for both DatenOK properties so bound controls re-evaluate.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                string error = "";
                switch (columnName)
                {
                    case "Name":
                        bName = DatenVerwaltung.Prüfen.WertCheck(Name, ref error, 3, false,false, null, 0,false);
                        break;
                    case "Ort":
                        bOrt = DatenVerwaltung.Prüfen.WertCheck(Ort, ref error, 3, false, false, null, 0, false);
                        break;
                    case "PLZ":
                        bPLZ = DatenVerwaltung.Prüfen.WertCheck(PLZ, ref error, 5, false, false, null, 0, false);
                        break;
                    case "Strasse":
                        bStrase = DatenVerwaltung.Prüfen.WertCheck(Strasse, ref error, 3, false, false, null, 0, false);
                        break;
                    case "Email":
                        if (string.IsNullOrWhiteSpace(Email))
                        {
                            bEmail = true;
                            // An empty email is accepted. Like a filled one, it then falls through
                            // to the Telefon check, so validating Email also refreshes bFon.
                            goto case "Telefon";
                        }
                        bEmail = Regex.IsMatch(Email, @"^[^@\s]+@[^@\s]+\.[^@\s]+$", RegexOptions.IgnoreCase, TimeSpan.FromMilliseconds(250));
                        if (!bEmail) error = "Email ungültig";
                        goto case "Telefon";
                    case "Telefon":
                        bFon = DatenVerwaltung.Prüfen.WertCheck(Telefon, ref error, 5, false, false, null,0,false);
                        break;
                }
                OnPropertyChanged("DatenOK");
                OnPropertyChanged("DatenOK2");
                return error;
            }
        }

        public ProFluraConfiguration Konfig { get; set; }

        /// <summary>
        /// No object-level error is reported, only per-column messages through the indexer.
        /// </summary>
        public string Error
        {
            get
            {
                return "";
            }


        }
    }
}
