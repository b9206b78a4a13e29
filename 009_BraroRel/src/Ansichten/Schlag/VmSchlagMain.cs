using BraroRel.Ansichten.Schlag.Timeline;
using BraroRel.Menu;
using BraroRel.Modelle;
using DatenErfassen;
using Datenmodel.Buchen;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Data;
using static Datenmodel.GrundDaten.Betriebe;
using static Datenmodel.GrundDaten.Saetze;

namespace BraroRel.Ansichten.Schlag
{
    using Schlag = Datenmodel.GrundDaten.Schlaege.Schlag;

    /// <summary>
    /// View model of the field view (ucSchlagansicht): field list, filter, current field and
    /// planting, bookings, fertiliser need, multi-selection, map, diary and timeline. The field
    /// records work itself, including the five-field demo rule, is done by the data-entry part's
    /// SchlagBuchungen, which this class holds and forwards to.
    /// </summary>
    public class VmSchlagMain : ViewModelMaster
    {
        private readonly SchlagBuchungen sb;
        private VmMultiwahl multiwahl;
        private VmTagebuch tagebuch;
        private VmTimeline timeline;
        private MapViewer.ucMapForm mapSchlagwahl;
        private AnzeigeModi schlagAnzeigemodus = AnzeigeModi.Schlagkarte;
        private bool? showFilter;

        public VmSchlagMain(VmMainwindow p)
        {
            parent = p;
            sb = new SchlagBuchungen();
            // Names of SchlagBuchungen's properties are the same here, so their change notices
            // refresh the bindings on this view model too.
            sb.PropertyChanged += (s, e) => OnPropertyChanged(e.PropertyName);
            // The booking and need lists are the field header's; its change notices name them too.
            sb.SchlagKopf.PropertyChanged += (s, e) => OnPropertyChanged(e.PropertyName);
            sb.SchlagKarteDrucken += () => parent.MenuAusgabeHandler.OnMenuEvent(AusgabeEvents.Schlagkarte);
            sb.SchlagListeToExcel += liste => parent.MenuAusgabeHandler.OnMenuEvent(AusgabeEvents.ExcelSchlagListe);
            sb.ExakteKosten += () => parent.MenuAusgabeHandler.OnMenuEvent(AusgabeEvents.ExcelExakteKosten);
            sb.AuftragPDF += buchung => parent.MenuAusgabeHandler.OnMenuEvent(AusgabeEvents.PrintAuftragPDF, null, buchung);
            // Fertiliser need: the Nmin value is entered as a booking, uncategorised manures in
            // their supplies view, the calculation's progress goes to the status bar.
            sb.NminErfassen += schlag => OnNewBuchung(BuchungsBereich.NminWert, new ObservableCollection<Schlag> { schlag });
            sb.DuengerdatenUnvollstaendig += liste => parent.MenuHandler.OnSubMenuEvent(SubMenuEvents.BetreiebsmittelWD);
            sb.Fortschritt += (meldung, aktuell, gesamt) => parent.MenuAusgabeHandler._excel_AusgabeFortschritt(sb, aktuell, gesamt, meldung);
            Layout = new LayoutMainwindow(this);
            FilterWerte = new VmSchlagFilterValues(this);
            SchlagContextMenu = new SchlagContextMenu(this);
            MenuCommands = new MenuCommandsSchlag(this);
            // The booking dialog asks for the supplies or manual work operations of an area.
            sb.DatenVerwalten += bereich =>
            {
                switch (bereich)
                {
                    case BuchungsBereich.Pflanzenschutz: MenuCommands.OnMenuExecute(MenuSchlagCommand.DatenPS); break;
                    case BuchungsBereich.Mineraldüngung: MenuCommands.OnMenuExecute(MenuSchlagCommand.DatenMD); break;
                    case BuchungsBereich.Wirtschaftsdünger: MenuCommands.OnMenuExecute(MenuSchlagCommand.DatenWD); break;
                    case BuchungsBereich.Bestellung: MenuCommands.OnMenuExecute(MenuSchlagCommand.DatenSorten); break;
                    case BuchungsBereich.Zwischenfrucht: MenuCommands.OnMenuExecute(MenuSchlagCommand.DatenZF); break;
                    case BuchungsBereich.Wassergabe: MenuCommands.OnMenuExecute(MenuSchlagCommand.DatenWasser); break;
                }
            };
            sb.Buchen.ShowArbeitsgang += () => MenuCommands.OnMenuExecute(MenuSchlagCommand.DatenHandarbeit);
            // Unbooked task data listed when the field view opens, and a task file whose booking was
            // saved in the booking dialog, are read in the ISOXML import.
            sb.ISOxmlVerarbeiten += datei => TaskDataLesen(datei);
            sb.IsoXMLGebucht += datei => TaskDataLesen(datei);
            sb.UngebuchteTSK.PrüfeAnzeigen();
            // An order for a cloud terminal goes through the exchange portal; a plant-protection
            // order with spray programmes to the sprayer cloud, with the login of the settings.
            sb.Buchen.SendToAgriRouter += (id, pfad) => parent.AgriRouter().Senden(id, pfad);
            sb.Buchen.SendToCeres += job =>
            {
                var client = new ImExport.TorveTra.SmartSprayClient { UserName = DModell.AktuelleSettings.CeresUser, PassWord = DModell.AktuelleSettings.CeresPWD };
                try { client.WriteJob(new Inovel.SprayTools.Web.Model.Job { Id = job.ID, Name = job.Name }, false); }
                catch (Exception ex) { Datenmodel.Print.FehlerWindow(ex, "BraroRel -> VmSchlagMain -> SendToCeres", 0); }
            };
        }

        public VmMainwindow parent { get; set; }

        internal MainWindow MainWindow => parent.MainWindow;

        internal ucSchlagansicht ucSchlagansicht { get; set; }

        internal ucSchlagListe UCSchlag { get; private set; }

        internal LayoutMainwindow Layout { get; }

        internal VmSchlagFilterValues FilterWerte { get; }

        /// <summary>The filter values the field list is filtered by (filter popup).</summary>
        public SchlagFilterWerte ExtendedSchlagFilter => sb.ExtendedSchlagFilter;

        internal SchlagContextMenu SchlagContextMenu { get; }

        internal MenuCommandsSchlag MenuCommands { get; }

        /// <summary>The data-entry part's field records, for the views of that part (orders).</summary>
        internal SchlagBuchungen GetSchlagBuchungen() => sb;

        #region Betrieb, Jahr, Schläge

        internal void AktuellerBetrieb(Betrieb value)
        {
            sb.AktuellerBetrieb = value;
            OnPropertyChanged("SchlagView");
        }

        /// <summary>
        /// With all farms the field list is not limited to the current farm's fields; the
        /// filter of the data-entry part reads the setting itself.
        /// </summary>
        internal void AlleBetriebe(bool value)
        {
            OnFilterChanged();
            FilterWerte.OnPropertyChanged("ZeigeBetriebe");
        }

        public int AktuellesJahr
        {
            get => sb.AktuellesJahr;
            set
            {
                sb.AktuellesJahr = value;
                if (timeline != null) timeline.SetSchlag(SchlagView);
            }
        }

        public ObservableCollection<int> JahresListe => sb.JahresListe;

        /// <summary>
        /// Called after the crop plan was left, since planning may have added years.
        /// </summary>
        internal void JahreErmitteln() => sb.OnJahreslistePruefen();

        public ListCollectionView SchlagView => sb.SchlagView;

        public Schlag AktuellerSchlag
        {
            get => sb.AktuellerSchlag;
            set => sb.AktuellerSchlag = value;
        }

        public Satz AktuellerSatz
        {
            get => sb.AktuellerSatz;
            set => sb.AktuellerSatz = value;
        }

        public ListCollectionView BuchungsView => sb.SchlagKopf.BuchungsView;

        public ListCollectionView BedarfsView => sb.SchlagKopf.BedarfsView;

        public ListCollectionView SatzView => sb.SatzView;

        public ListCollectionView VerschiebeBetriebeView => sb.VerschiebeBetriebeView;

        public string Jahreskommentar
        {
            get => sb.Jahreskommentar;
            set => sb.Jahreskommentar = value;
        }

        /// <summary>Documents of the field (ucDokumente).</summary>
        public VmDokumente Dokumente => sb.Dokumente;

        public string DauerKommentar
        {
            get => sb.DauerKommentar;
            set => sb.DauerKommentar = value;
        }

        public bool FilterAktiv
        {
            get => sb.FilterAktiv;
            set => sb.FilterAktiv = value;
        }

        public string FilterText
        {
            get => sb.FilterText;
            set => sb.FilterText = value;
        }

        public bool? ShowFilter
        {
            get => showFilter;
            set
            {
                showFilter = value;
                sb.ShowFilter = value == true;
                NotifyPropertyChanged();
            }
        }

        internal void OnClearSuchbegriff() => FilterText = string.Empty;

        public SchlagSortierung SortierModus
        {
            get => sb.SortierModus;
            set => sb.SortierModus = value;
        }

        public bool SortiereAufAb
        {
            get => sb.SortiereAufAb;
            set => sb.SortiereAufAb = value;
        }

        internal void OnFilterChanged()
        {
            sb.OnFilterChanged();
            // With all farms (multi-farm licence) the list shows the year's fields of every
            // farm chosen in the filter; in demo mode still only the demo fields.
            bool demo = DModell.ProgrammStatus == Datenmodel.ProgrammStatusValues.DemoModus || DModell.ProgrammStatus == Datenmodel.ProgrammStatusValues.TrialOverTime;
            if (FilterWerte.ZeigeBetriebe)
                SchlagView.Filter = o => o is Schlag s && s.Id != Guid.Empty && s.Anzeigen && s.Erntejahr == AktuellesJahr && FilterWerte.AktuelleBetriebe.Contains(s.Betrieb) && (!demo || s.DemoSchlag);
            FlaechenAuswerten();
        }

        /// <summary>Count and area of the listed fields, first and further uses (ucAuswahlInfo).</summary>
        public AuswahlInfoS AuswahlInfo => sb.AuswahlInfo;

        /// <summary>[0] first uses, [1] further uses of the listed fields, [2] the multi-selection.</summary>
        internal FlaechenWert[] FlaechenInfo { get; } = { new FlaechenWert(), new FlaechenWert(), new FlaechenWert() };

        private void FlaechenAuswerten()
        {
            var liste = SchlagView.Cast<Schlag>().ToList();
            FlaechenInfo[0].Flaeche = liste.Where(s => s.NutzNummer == 0).Sum(s => s.Flaeche);
            FlaechenInfo[0].Anzahl = liste.Count(s => s.NutzNummer == 0);
            FlaechenInfo[1].Flaeche = liste.Where(s => s.NutzNummer != 0).Sum(s => s.Flaeche);
            FlaechenInfo[1].Anzahl = liste.Count(s => s.NutzNummer != 0);
            FlaechenInfo[0].OnAktuall();
            FlaechenInfo[1].OnAktuall();
        }

        internal void OnSchlagVerschieben(Betrieb ziel) => sb.OnSchlagVerschieben(ziel.Id.Value);

        internal void OnControlAnmelden(ucSchlagListe liste)
        {
            UCSchlag = liste;
            sb.OnListeAnmelden(liste.lstSchlaege);
        }

        #endregion

        #region Mehrfachwahl

        internal AnzeigeModi SchlagAnzeigemodus
        {
            get => schlagAnzeigemodus;
            set { schlagAnzeigemodus = value; NotifyPropertyChanged(); }
        }

        /// <summary>
        /// Created when fields are selected; the field list sets it to null when one or none is
        /// selected.
        /// </summary>
        public VmMultiwahl Multiwahl
        {
            get => multiwahl ??= new VmMultiwahl(this);
            set
            {
                multiwahl = value;
                if (value == null && SchlagAnzeigemodus == AnzeigeModi.Multiwaahl) SchlagAnzeigemodus = AnzeigeModi.Schlagkarte;
                NotifyPropertyChanged();
            }
        }

        /// <summary>The selected fields as the data-entry part's field records hold them.</summary>
        internal ObservableCollection<Schlag> MWahl => sb.GewaehlteSchlaege;

        /// <summary>
        /// Hands the multi-selection to the data-entry part before one of its collective jobs runs.
        /// </summary>
        internal void AuswahlUebertragen()
        {
            var gewaehlt = multiwahl?.SchlagListe ?? new List<Schlag>();
            foreach (var s in MWahl.Where(s => !gewaehlt.Contains(s)).ToList()) MWahl.Remove(s);
            foreach (var s in gewaehlt.Where(s => !MWahl.Contains(s)).ToList()) MWahl.Add(s);
            sb.MultiSelection = gewaehlt.Count > 1;
        }

        /// <summary>Exact costs are only offered for a single field.</summary>
        internal void OnRemoveOptExakteKosten() => sb.ExportOptionenListe.Where(o => o.EventTyp == SchlagEventTyp.ExakteKosten).ToList().ForEach(o => sb.ExportOptionenListe.Remove(o));

        #endregion

        #region Karten

        /// <summary>The overview map of the fields, on which several fields can be chosen.</summary>
        internal MapViewer.ucMapForm MapViewSchlagwahl => mapSchlagwahl ??= new MapViewer.ucMapForm();

        /// <summary>With the map's "Wählen" box on, clicks choose several fields.</summary>
        private bool kartenWahl;

        /// <summary>
        /// While the map is shown it follows the list, whose view is refreshed on every year,
        /// farm and filter change.
        /// </summary>
        internal void AddMAPSchlag(Panel panel)
        {
            if (MapViewSchlagwahl.Parent != null) return;
            MapViewSchlagwahl.SetZoom(14);
            MapViewSchlagwahl.SchlagClick += SchlagMAP_SchlagClick;
            MapViewSchlagwahl.MultiWahl += wahl =>
            {
                kartenWahl = wahl;
                SchlagAnzeigemodus = wahl ? AnzeigeModi.Multiwaahl : AnzeigeModi.Schlagkarte;
            };
            ((System.Collections.Specialized.INotifyCollectionChanged)SchlagView).CollectionChanged += (s, e) => { if (Layout.SchlagAnsicht == SchlagAnsichten.SchlagMap) SchlagToMAP(); };
            panel.Children.Add(MapViewSchlagwahl);
            SchlagToMAP();
        }

        /// <summary>
        /// In the map's multi-selection a click adds the field to the selection or takes it out
        /// again; otherwise it makes the field the current one.
        /// </summary>
        private void SchlagMAP_SchlagClick(Schlag schlag)
        {
            if (!kartenWahl)
            {
                AktuellerSchlag = schlag;
                return;
            }
            var liste = new ObservableCollection<Schlag>(Multiwahl.SchlagListe);
            bool neu = !liste.Remove(schlag);
            if (neu) liste.Add(schlag);
            MapViewSchlagwahl.AddRemoveSchlag(schlag, neu, false);
            Multiwahl.SetSchlagListe(liste);
        }

        /// <summary>
        /// Reads a task file (the user picks one when datei is null) in the ISOXML import, whose
        /// recognised bookings are confirmed and saved by the booking part.
        /// </summary>
        internal void TaskDataLesen(string datei = null)
        {
            var analyse = new ImExport.ISOXML.Lesen.TaskDataAnalyse { TaskDataPfad = datei };
            analyse.Buchen += (List<Sammelbuchung> liste, ref bool ausgefuehrt) => ausgefuehrt = Buchen.OnSammelBuchungsListe(liste);
            analyse.ShowAuslesen();
        }

        /// <summary>The sketch of the current field in the field header.</summary>
        internal void addMAP(Panel panel) => sb.OnAddSchlagView(panel);

        /// <summary>Shows exactly the fields of the list on the overview map.</summary>
        internal void SchlagToMAP() => MapViewSchlagwahl.AddAlleSchläge(SchlagView.Cast<Schlag>().ToList(), true, true);

        #endregion

        #region Buchungen

        internal MassnahmenBuchen Buchen => sb.Buchen;

        /// <summary>
        /// Starts a new booking of an area for the selected fields, else for the given or the
        /// current field.
        /// </summary>
        internal void OnNewBuchung(BuchungsBereich bereich, ObservableCollection<Schlag> schlaege = null)
        {
            // Grazing and species count have their own dialogs, which the field's context menu opens.
            if (bereich == BuchungsBereich.Weide || bereich == BuchungsBereich.ArtenReichtum)
            {
                sb.OnContexMenu(bereich == BuchungsBereich.Weide ? SchlagEventTyp.BuchenWeide : SchlagEventTyp.BuchenArtenreich);
                return;
            }
            if (schlaege == null && multiwahl != null && multiwahl.SchlagListe.Count > 1)
                schlaege = new ObservableCollection<Schlag>(multiwahl.SchlagListe);
            if (schlaege == null && AktuellerSchlag != null)
                schlaege = new ObservableCollection<Schlag> { AktuellerSchlag };
            Buchen.Jahr = AktuellesJahr;
            Buchen.OnBuchungEdit(null, bereich, schlaege, null, null, null, null);
        }

        /// <summary>
        /// The id is that of a field's booking entry or of a collective booking; a collective
        /// booking is opened through its entry on the current field, else its first entry.
        /// </summary>
        private BuchungsZuordnung Zuordnung(Guid id)
        {
            var z = DModell.Buchungen.BuchungsZuordnungen.BuchungsZuordnungsListe[id];
            if (z != null) return z;
            var sammel = DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe[id];
            if (sammel == null) return null;
            var sichtbar = sammel.Zuordnungen.Where(b => !b.geloescht).ToList();
            return sichtbar.FirstOrDefault(b => b.Schlag == AktuellerSchlag) ?? sichtbar.FirstOrDefault();
        }

        internal void OnBuchungEdit(object sender, Guid id)
        {
            sb.AktuelleBuchung = Zuordnung(id);
            sb.OnEdit();
        }

        /// <summary>
        /// A booking on several fields opens the dialog that checks this field's entry out of it,
        /// deletes the entry or the whole booking.
        /// </summary>
        internal void OnBuchungDelete(Guid id)
        {
            sb.AktuelleBuchung = Zuordnung(id);
            if (sb.AktuelleBuchung != null && sb.AktuelleBuchung.Sammelbuchung.Zuordnungen.Count(z => z.Anzeigen) != 1)
                new fwpBuchungLoeschen { Owner = MainWindow, DataContext = this }.ShowDialog();
            else
                sb.OnDelete();
        }

        internal void OnBuchungSpur(Guid id)
        {
            sb.AktuelleBuchung = Zuordnung(id);
            sb.OnShowSpur();
        }

        /// <summary>Buttons of the delete dialog, whose DataContext is this view model.</summary>
        internal void OnCheckOut() => sb.OnCheckOut();

        internal void OnDeleteAll() => sb.OnDeleteSammel();

        internal void OnDelelteSingle() => sb.OnDeleteEinzel();

        /// <summary>Shows the report PDF stored with an Nmin booking.</summary>
        internal void OnNminPdfShow(Sammelbuchung buchung)
        {
            sb.AktuelleBuchung = buchung.Zuordnungen.FirstOrDefault(b => !b.geloescht);
            sb.OnNminDateiAnzeigen();
        }

        public bool ZeigeGebucht { get => zeigeGebucht; set { zeigeGebucht = value; timeline?.FiltereBuchungen(); } }
        public bool ZeigeAuftrag { get => zeigeAuftrag; set { zeigeAuftrag = value; timeline?.FiltereBuchungen(); } }
        public bool ZeigeVorlaeufig { get => zeigeVorlaeufig; set { zeigeVorlaeufig = value; timeline?.FiltereBuchungen(); } }
        public bool ZeigeAutoDok { get => zeigeAutoDok; set { zeigeAutoDok = value; timeline?.FiltereBuchungen(); } }
        public bool ZeigePanung { get => zeigePanung; set { zeigePanung = value; timeline?.FiltereBuchungen(); } }
        private bool zeigeGebucht = true, zeigeAuftrag, zeigeVorlaeufig, zeigeAutoDok, zeigePanung;

        #endregion

        #region Sätze

        internal void OnNeuSatzAnbau(Schlag schlag) => sb.OnNeuSatzAnbau(schlag);

        internal void OnSatzEdit(bool neu, Schlag schlag) => sb.OnSatzEdit(neu, schlag);

        #endregion

        #region Düngebedarf

        internal void OnEinzelBedarfRechnen() => sb.OnEinzelDungBedarf();

        /// <summary>For the selected fields, else for all fields of the year.</summary>
        internal void OnSammelBedarfRechnen()
        {
            if (multiwahl != null && multiwahl.SchlagListe.Count > 1) sb.OnSammelDungebedarf(multiwahl.SchlagListe.ToList());
            else sb.OnSammelDungebedarf();
        }

        internal void OnPdfOpenN(Guid id) => sb.OnPdfN(id);

        internal void OnPdfOpenPK(Guid id) => sb.OnPdfPK(id);

        internal void OnDungBedDelete(Guid id) => sb.OnDungbedarfDelete(id);

        internal void OnDateEdit(Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf bedarf)
        {
            sb.AkutelleBedarf = bedarf;
            sb.OnDungBedarfEdit();
        }

        #endregion

        #region Tagebuch und Zeitstrahl

        public VmTagebuch TageBuch => tagebuch ??= new VmTagebuch(this);

        public VmTimeline Timeline
        {
            get
            {
                if (timeline == null)
                {
                    timeline = new VmTimeline(this);
                    timeline.SetSchlag(SchlagView);
                }
                return timeline;
            }
        }

        #endregion

        /// <summary>Count and area of a group of fields, shown in the field view.</summary>
        internal class FlaechenWert : ViewModelMaster
        {
            public double Flaeche { get; set; }
            public int Anzahl { get; set; }

            public void OnAktuall()
            {
                OnPropertyChanged("Flaeche");
                OnPropertyChanged("Anzahl");
            }
        }
    }
}
