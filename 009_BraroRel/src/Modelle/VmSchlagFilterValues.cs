/*
 * Holds the filter settings for a list of Schläge and passes every change to the owning
 * VmSchlagMain, which re-runs its filter through OnFilterChanged, either directly or via
 * OnFilterAnwenden. Culture filtering has three exclusive modes, kept as the flags ModusKeine,
 * ModusGruppe and ModusKultur and mirrored in FilterModus. In Kultur mode a detail list of Sorten
 * or preceding culture groups is built from DModell.Grunddaten.Schlaege for the current year and
 * Betrieb. Further settings cover Fläche, BuchungsZahl, ZählModus with its date, WSG, Nmin,
 * Ansaatjahr and the chosen Betriebe. Display flags arrive from SchlagAnzeigeOptionen through its
 * FilterÄnderung event, and ResetFilter restores the defaults.
 */
using DatenErfassen;
using Datenmodel;
using static Datenmodel.Betriebsmittel.Sorten;
using Datenmodel.GrundDaten;
using static Datenmodel.GrundDaten.Betriebe;
using static Datenmodel.GrundDaten.KulturGruppen;
using static Datenmodel.GrundDaten.Kulturen;
using static Datenmodel.GrundDaten.Saetze;
using static Datenmodel.GrundDaten.Schlaege;
using static Datenmodel.Stammdaten.KulturKategorien;
using Microsoft.VisualBasic;
using BraroRel.Ansichten.Schlag;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;

namespace BraroRel.Modelle
{
    class VmSchlagFilterValues:ViewModelMaster
    {
        /// <summary>
        /// Owning view model; most setters below end in Parent.OnFilterChanged, so Parent has to be
        /// set before any filter property is assigned, which the constructor does.
        /// </summary>
        VmSchlagMain Parent;
        /// <summary>
        /// Copied from the display options in _AzOpt_FilterÄnderung; as public fields, writing them
        /// directly does not trigger a refilter.
        /// </summary>
        public bool XSchläge = false;
        public bool OhneAnbau = false;
        public delegate void ZeitraumGeändertEventHandler(DateTime? Datum);
        public event ZeitraumGeändertEventHandler ZeitraumGeändert;

        /// <summary>
        /// Stores the map state, tells bindings to reread ZeigeBetriebe and asks the parent to
        /// filter again.
        /// </summary>
        public void IstMapsAktiv(Boolean value)
        {
            _istMapsAktiv= value;

            OnPropertyChanged("ZeigeBetriebe");
            Parent.OnFilterChanged();
        }
        private Boolean _istMapsAktiv;
        /// <summary>
        /// Betriebe currently ticked; in multi-Betrieb mode it starts with every offered Betrieb
        /// and is kept in step with BetriebsListe by BetriebswahlGeaendert.
        /// </summary>
        public ObservableCollection<Betrieb> AktuelleBetriebe { get; set; } = new ObservableCollection<Betrieb> { };
        public ObservableCollection<VmBetriebsWahl> BetriebsListe { get; set; } = new ObservableCollection<VmBetriebsWahl> { };
        public Boolean ZeigeBetriebe
        {
            get
            {
                // The Betrieb choice shows only when the configuration allows several Betriebe and
                // the parent's parent is set to show all of them.
                if (DModell.ProgrammConfig.Mutibetrieb && Parent.parent.AlleBetriebe)
                {
                    return true;
                }
                return false;
            }
        }

        private Boolean _FilterAktiv;
        public Boolean FilterAktiv
        {
            get { return _FilterAktiv; }

            set
            {
                _FilterAktiv = value;
                // Switching the filter off resets every filter setting; switching it on keeps the
                // current values.
                if (value == false)
                    ResetFilter();
                OnPropertyChanged("FilterAktiv");
            }
        }
        public Sorte Sorte { get; set; }
        /// <summary>
        /// Setting the year refilters at once but raises no change notification.
        /// </summary>
        public int AktuellesAnsaatjahr 
        { 
            get { return _AktAnsaatjahr;}
            set
            {

                _AktAnsaatjahr = value;
                Parent.OnFilterChanged();
            }
        }
        public bool HatAnsaatjahr
        {
            get 
            {
                // A single year offers no choice, so this is true only with two or more entries.
                if (AnsaatjahrListe.Count > 1)
                {
                    return true;
                }
                return false;
            }
        }
        public ObservableCollection<int> AnsaatjahrListe { get; set; } = new ObservableCollection<int> { };
        private int _AktAnsaatjahr;
        private bool _AnsaatFilter;
        public bool AnsaatFilter 
        { get { return _AnsaatFilter; } 
            set {  _AnsaatFilter = value;
                Parent.OnFilterChanged();
            } 
        }
        /// <summary>
        /// Common path most setters use to ask the parent to re-run the filter.
        /// </summary>
        public void OnFilterAnwenden()
        {         
            Parent.OnFilterChanged();   
        }
        /// <summary>
        /// Many settings are written to their backing fields so they don't each refilter, and the
        /// notifications follow at the end. Some assignments still run setters that refilter
        /// (ModusKeine, KulturDetailItem, UseWSGfilter, UseNminFilter, BuchungsZahl), so one reset
        /// asks the parent to filter several times. Kultur, Gruppe, the Ansaatjahr settings and the
        /// Betrieb choice are left unchanged.
        /// </summary>
        public void ResetFilter()
        {
            ModusKeine = true;
            _Fläche = null;
            _FDatum = null;
            Anzahl = null;
            _AnzahlFiltern = false;
            KulturDetailItem = null;
            _AnzahlVergleichsModus = AnzahlVergleichsModi.Gleich;
            _FlächenFilterModus = VergleichsModi.Gleich;

            _KulturDetailModus = KulturDetailModi.Alle;
            _WSGFilterModus = WSGAnzeigeModi.Alles;
            _ZModus = ZählModi.KulturBeginn;
            UseFlächenFilter = false;
            UseWSGfilter = false;
            UseNminFilter = false;
            // -1 is cast and written straight to the field, bypassing the FilterBereich setter and
            // its refilter.
            FBereich = (Bereich)(-1);
            _AktuelleSorte = null;
            _NminFilterModus = NminModi.Alle;
            // Clearing the list also empties KulturDetailView, since that view wraps this same
            // collection.
            KulturDetailListe.Clear();
            BuchungsZahl = "";

            OnPropertyChanged("Fläche");
            OnPropertyChanged("FilterDatum");
            OnPropertyChanged("BuchungsZahl");
            OnPropertyChanged("AnzahlFiltern");
            OnPropertyChanged("AnzahlVergleichsModus");
            OnPropertyChanged("FlächenFilterModus");
            OnPropertyChanged("KulturDetailModus");
            OnPropertyChanged("WSGFilterModus");
            OnPropertyChanged("ZählModus");
            OnPropertyChanged("UseFlächenFilter");
            OnPropertyChanged("UseWSGfilter");
            OnPropertyChanged("FilterBereich");
        }
        private int _KulturFilerValue;

        public int KulturFilerValue
        {
            get { return _KulturFilerValue; }
            // Refilters immediately; KulturDetailModus puts it back to 0 whenever the detail mode
            // changes.
            set {
                
                _KulturFilerValue = value;
                OnFilterAnwenden();
            }
        }
        public List<int> FilterValueList { get; set; }
        /// <summary>
        /// Keeps the caller's list object itself, then refilters; KulturDetailModus later clears
        /// that same list in place.
        /// </summary>
        public void OnKulturFilterVal(List<int> Werte)
        {
            FilterValueList = Werte;

            Parent.OnFilterChanged();
        }
        public ObservableCollection<KulturKategorie> KulturGruppenListe { get; set; } = new ObservableCollection<KulturKategorie> { };
        public ObservableCollection<Kultur> KulturListe { get; set; } = new ObservableCollection<Kultur>();
        /// <summary>
        /// Holds Sorte objects in NachSorte mode and Kulturgruppe keys in NachVorfrucht mode; the
        /// shared base type DatenElemetMaster lets both fit.
        /// </summary>
        public ObservableCollection<DatenElemetMaster> KulturDetailListe { get; set; } = new ObservableCollection<DatenElemetMaster> { };
        public List<System.Windows.Documents.ListItem> KulturDetailModusListe { get; set; } = new List<ListItem> { };

        public SelectionMode SelModus { get; set; }
        public ListCollectionView KulturDetailView { get; set; }
        private DatenElemetMaster _KuDet;
        public DatenElemetMaster KulturDetailItem
        {
            get { return _KuDet; }
            set
            {
                // Clearing AktuelleSorte first refilters through its own setter, so a detail
                // change filters twice: once with the old item and no Sorte, then again with the
                // new item.
                AktuelleSorte = null;
                _KuDet = value;
                OnPropertyChanged("KulturDetailItem");
                OnFilterAnwenden();
            }
        }

        public Boolean ZeigeSorten {get; set;}
        /// <summary>
        /// Only a Kultur whose category key is "O" gets a Sorte list. It scans Schläge of
        /// DModell.AktuellesJahr and DModell.AktuellerBetrieb whose Hauptkultur is the chosen
        /// Kultur or has AltId 398, and collects each distinct Sorte from Sätze of exactly the
        /// chosen Kultur.
        /// </summary>
        private void SortenListeFüllen()
        {
            SortenListe.Clear();
            Kultur Kult =_Kultur;
            if (Kult != null)
            {
                if (Kult.Kulturgruppe.KulturKategorie.Key == "O")
                {
                    // The ?. lets a Schlag without a Hauptkultur simply fail the comparison
                    // instead of throwing.
                    IEnumerable<Schlag> Schlaege = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(S=>(S.Erntejahr==DModell.AktuellesJahr && S.Betrieb ==DModell.AktuellerBetrieb && (S.Hauptkultur == Kult || S.Hauptkultur?.AltId == 398)) & S.SatzListe !=null);
                    foreach (Schlag S in Schlaege)
                    {
                        foreach(Satz St in S.SatzListe)
                        { 
                            if (St.Kultur == Kult)
                            {
                                if(!SortenListe.Contains(St.Sorte))
                                    SortenListe.Add(St.Sorte);
                            }
                        }
                    }
                }
            }
            // ZeigeSorten is a plain auto property, so only the explicit notification below makes
            // bound controls show or hide.
            if(SortenListe.Count>0)
            {
                ZeigeSorten = true;
            }
            else
            {
                ZeigeSorten = false;
            }
            OnPropertyChanged("ZeigeSorten");
        }
        public ObservableCollection<Sorte> SortenListe { get; set; } = new ObservableCollection<Sorte>() { };

        private Sorte _AktuelleSorte;
        public Sorte AktuelleSorte
        {
            get { return _AktuelleSorte; }
            // Every change of KulturDetailItem sets this back to null, so choosing a new detail
            // always drops the Sorte choice.
            set
            {
                _AktuelleSorte = value;
                OnFilterAnwenden();               
            }
        }


        public Boolean ZeigeKulturDetail
        {
            get
            {
                // Detail controls show only in Kultur mode with a detail mode other than Alle.
                if (FilterModus == FilterModusKultur.Kultur && _KulturDetailModus != KulturDetailModi.Alle)
                {
                    return true;
                }
                return false;
            }
        }

        private KulturDetailModi _KulturDetailModus = KulturDetailModi.Alle;
        public KulturDetailModi KulturDetailModus
        {
            get { return _KulturDetailModus; }
            // A new detail mode invalidates earlier detail picks: KulturFilerValue goes to 0,
            // which itself refilters, and FilterValueList is cleared in place. NachVorfrucht
            // allows Extended selection, so several preceding culture groups can be picked, and
            // every other mode uses Single. The enum's numeric value becomes KuFilter.Bereich
            // before DetailAnlegen rebuilds the list.
            set
            {
                _KulturDetailModus = value;
                OnPropertyChanged("ZeigeKulturDetail");
                KulturFilerValue = 0;
                if (FilterValueList != null) FilterValueList.Clear();
                if (value == KulturDetailModi.NachVorfrucht)
                {
                    SelModus = SelectionMode.Extended; 
                }
                else
                {
                    SelModus = SelectionMode.Single;
                }
                OnPropertyChanged("SelModus");
                OnPropertyChanged("KulturFilerValue");
                KuFilter.Bereich = (Int32)value;
                DetailAnlegen();
            }
        }

        KulturDetailFilter KuFilter = new KulturDetailFilter();

        /// <summary>
        /// Filter accepts an item only if it is a Kultur whose category key is "0" or equals
        /// Bereich as text, so Bereich 2 accepts key "2"; anything that is not a Kultur is
        /// rejected.
        /// </summary>
        public class KulturDetailFilter
        {
            public int Bereich { get; set; }
            public Kultur Kultur { get; set; }
            public Boolean Filter(Object item)
            {
                Kultur Kult = item as Kultur;
                Interaction.MsgBox("Bereic überprüfen", MsgBoxStyle.ApplicationModal);
                if (Kult != null)
                {
                    if (Kult.Kulturgruppe.KulturKategorie.Key == "0")
                    { return true; }
                    else if (Kult.Kulturgruppe.KulturKategorie.Key == Bereich.ToString())
                    { return true; }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Does nothing while Kultur is null and leaves the old list in place. Otherwise it clears
        /// the list and refills it from Schläge of Parent.AktuellesJahr and
        /// DModell.AktuellerBetrieb whose Hauptkultur is the current Kultur.
        /// </summary>
        private void DetailAnlegen()
        {
            if (Kultur != null)
            {


                KulturDetailListe.Clear();
                if (_KulturDetailModus == KulturDetailModi.Alle)
                {
                    // Alle mode has no detail, so the selection is dropped; this also clears
                    // AktuelleSorte and refilters.
                    KulturDetailItem = null;
                }
                else if (_KulturDetailModus == KulturDetailModi.NachSorte)
                {
                    // One group forms per distinct Sorten key; the loop flattens the keys, and the
                    // Contains check keeps each Sorte once. For example, Schläge with {A,B} and
                    // {B,C} yield A, B, C.
                    var GSorten = DModell.Grunddaten.Schlaege.SchlagListe.Values
                        .Where(So => So.Erntejahr == Parent.AktuellesJahr)
                        .Where(So => So.Betrieb == DModell.AktuellerBetrieb)
                        .Where(So => So.Hauptkultur == Kultur)

                        .GroupBy(So => So.Sorten);
                    foreach (var gr in GSorten)
                    {
                        foreach (Sorte S in gr.Key)
                        {
                            if (!KulturDetailListe.Contains(S))
                            {
                                KulturDetailListe.Add(S);
                            }
                        }
                    }
                }
                else if (_KulturDetailModus == KulturDetailModi.NachVorfrucht)
                {
                    // Schläge without a Vorkultur are dropped before grouping because the key
                    // reads Vorkultur.Kulturgruppe; each distinct Kulturgruppe is added once.
                    var GVorfrüchte = DModell.Grunddaten.Schlaege.SchlagListe.Values
                        .Where(So => So.Erntejahr == Parent.AktuellesJahr)
                        .Where(So => So.Betrieb == DModell.AktuellerBetrieb)
                        .Where(So => So.Hauptkultur == Kultur)
                        .Where(So => So.Vorkultur != null)
                        .GroupBy(So => So.Vorkultur.Kulturgruppe);

                    foreach (var gr in GVorfrüchte)
                    {
                        KulturDetailListe.Add(gr.Key);
                    }
                }
            }
        }


        #region "Objekt- Variablen"
        /// <summary>
        /// The Modus setters keep exactly one of these three flags true and matching _FilterModus.
        /// </summary>
        bool _ModusKeine = true;
        bool _ModusGruppe = false;
        bool _ModusKultur = false;
        private FilterModusKultur _FilterModus = FilterModusKultur.Keine;
        private AnzahlVergleichsModi _AnzahlVergleichsModus;
        private KulturKategorie _Gruppe;
        private Kultur _Kultur;
        private string _Fläche;
        private Boolean _AnzahlFiltern = false;
        private DateTime? _FDatum;
        private ZählModi _ZModus = ZählModi.KulturBeginn;
        private VergleichsModi _FlächenFilterModus = VergleichsModi.Gleich;
        private Boolean _UseAnsaatjahr;
        private Boolean _UseNminFilter;
        private Boolean _UseWSGfilter;
        private WSGAnzeigeModi _WSGFilterModus = WSGAnzeigeModi.Alles;
        private Bereich FBereich;
        private NminModi _NminFilterModus = NminModi.Alle;
        #endregion

        #region "Properties"

        public Bereich FilterBereich
        {
            get { return FBereich; }
            set
            {
                FBereich = value;

                OnPropertyChanged("FilterBereich");
                OnFilterAnwenden();
            }
        }

        public bool ModusKeine
        {
            get { return _ModusKeine; }
            set
            {
                // Only true is acted on and false is ignored, so the three flags behave like a
                // radio group: a mode is left only by selecting another.
                if (value)
                {
                    _ModusKeine = value;
                    _ModusGruppe = false;
                    _ModusKultur = false;
                    // Goes through the FilterModus setter, which refilters before ModusWechsel
                    // raises the flag notifications.
                    FilterModus = FilterModusKultur.Keine;
                    ModusWechsel();
                }
            }
        }

        public bool ModusGruppe
        {
            get { return _ModusGruppe; }
            set
            {
                if (value)
                {
                    _ModusGruppe = value;
                    _ModusKeine = false;
                    _ModusKultur = false;
                    FilterModus = FilterModusKultur.Gruppe;
                    ModusWechsel();
                }
            }
        }
        public bool ModusKultur
        {
            get { return _ModusKultur; }
            set
            {
                if (value)
                {
                    _ModusKeine = false;
                    _ModusGruppe = false;
                    _ModusKultur = value;
                    FilterModus = FilterModusKultur.Kultur;

                    ModusWechsel();

                }
            }
        }
        /// <summary>
        /// All three are raised because selecting one mode changes the other two flags as well.
        /// </summary>
        private void ModusWechsel()
        {
            OnPropertyChanged("ModusKeine");
            OnPropertyChanged("ModusGruppe");
            OnPropertyChanged("ModusKultur");
       
        }
        public FilterModusKultur FilterModus
        {
            get
            {
                return _FilterModus;
            }
            set
            {
                _FilterModus = value;
                OnFilterAnwenden();
                OnPropertyChanged("FilterModus");
            }
        }
        public AnzahlVergleichsModi AnzahlVergleichsModus
        {
            get { return _AnzahlVergleichsModus; }
            set { _AnzahlVergleichsModus = value; OnFilterAnwenden(); }
        }
        public Datenmodel.Stammdaten.KulturKategorien.KulturKategorie Gruppe
        {
            get { return _Gruppe; }
            set { _Gruppe = value; OnFilterAnwenden(); }
        }
        public Datenmodel.GrundDaten.Kulturen.Kultur Kultur
        {
            get { return _Kultur; }
            set 
            { 
                _Kultur = value;
                KuFilter.Kultur = _Kultur;
                DetailAnlegen();
                SortenListeFüllen();
                OnFilterAnwenden(); 
            }
        }
        public string Fläche
        {
            get { return _Fläche; }
            // Stored as unparsed text; the setter only triggers a refilter.
            set { _Fläche = value; OnFilterAnwenden(); }
        }
        public string BuchungsZahl
        {
            get
            {
                if (Anzahl != null)
                    return Anzahl.ToString();
                else
                    return "";
            }
            set
            {
                // Null or empty text clears Anzahl, and "5" sets it to 5. int.Parse throws
                // FormatException for text such as "12a" and OverflowException beyond the int
                // range, leaving Anzahl as it was and skipping the refilter.
                if (string.IsNullOrEmpty(value))
                {
                    Anzahl = null;
                }
                else
                {
                    Anzahl = int.Parse(value);
                }
                OnFilterAnwenden();
            }
        }
        /// <summary>
        /// Auto property without notification; BuchungsZahl is its text form for binding.
        /// </summary>
        public int? Anzahl { get; set; }
        public Boolean AnzahlFiltern
        {
            get { return _AnzahlFiltern; }
            set { _AnzahlFiltern = value; OnPropertyChanged("AnzahlFiltern"); OnFilterAnwenden(); }
        }
        public DateTime? FilterDatum
        {
            get { return _FDatum; }
            set
            {
                _FDatum = value;
                // The date only matters in AbZeitpunkt mode, so in other modes it is stored
                // without a refilter.
                if (_ZModus == ZählModi.AbZeitpunkt)
                    OnFilterAnwenden();
            }
        }
        public ZählModi ZählModus
        {
            get { return _ZModus; }
            set
            {
                // Leaving another mode for KulturBeginn clears the date first; that assignment
                // still sees the old mode, so coming from AbZeitpunkt it refilters once before the
                // refilter below.
                if (_ZModus != value && value == ZählModi.KulturBeginn)
                    FilterDatum = null;
                _ZModus = value;
                if (_ZModus == ZählModi.KulturBeginn)
                    ShowZählDatum = false;
                else
                    ShowZählDatum = true;
                OnFilterAnwenden();
                OnPropertyChanged("ShowZählDatum");
            }
        }
        /// <summary>
        /// Set only by ZählModus: the date input shows for every mode except KulturBeginn.
        /// </summary>
        public Boolean ShowZählDatum { get; set; }

        /// <summary>
        /// Plain auto property, so toggling it does not refilter by itself.
        /// </summary>
        public Boolean UseFlächenFilter { get; set; }

        public VergleichsModi FlächenFilterModus
        {
            get { return _FlächenFilterModus; }
            set { _FlächenFilterModus = value; OnFilterAnwenden(); }
        }

        public Boolean UseAnsaatjahr
        {
            get { return _UseAnsaatjahr; }
            // Stored without a refilter or notification.
            set { _UseAnsaatjahr = value; }
        }

        public Boolean UseNminFilter
        {
            get { return _UseNminFilter; }
            // Switching off resets the mode to Alle, which refilters, and then refilters once
            // more.
            set { _UseNminFilter = value; if (!value)NminFilterModus = NminModi.Alle; OnFilterAnwenden(); }
        }

        public Boolean UseWSGfilter
        {
            get { return _UseWSGfilter; }
            set
            {
                _UseWSGfilter = value;
                // Switching off resets the mode through WSGFilterModus, which refilters; switching
                // on alone does not refilter until a mode is chosen.
                if (!value) WSGFilterModus = WSGAnzeigeModi.Alles;
            }
        }

        public WSGAnzeigeModi WSGFilterModus
        {
            get { return _WSGFilterModus; }
            set
            {
                _WSGFilterModus = value;
                OnFilterAnwenden();
            }
        }


        public NminModi NminFilterModus
        {
            get { return _NminFilterModus; }
            set
            {
                _NminFilterModus = value;
                OnFilterAnwenden(); 
            }
        }


        #endregion
        /// <summary>
        /// Backing field of _AzOpt, whose setter moves the event subscription.
        /// </summary>
        SchlagAnzeigeOptionen __AzOpt;

        private  SchlagAnzeigeOptionen _AzOpt { 
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] 
            get { return this.__AzOpt; }
            // Synchronized accessors lock on this instance. The setter detaches FilterÄnderung
            // from the old options object and attaches it to the new one, so events from a
            // replaced object no longer reach this view model.
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)] 
            set
            {
                SchlagAnzeigeOptionen _AzOpt = this.__AzOpt;
                if (_AzOpt != null)
                {
                    _AzOpt.FilterÄnderung -= new SchlagAnzeigeOptionen.FilterÄnderungEventHandler(this._AzOpt_FilterÄnderung);
                }
                this.__AzOpt = value;
                _AzOpt = this.__AzOpt;
                if (_AzOpt != null)
                {
                    _AzOpt.FilterÄnderung += new SchlagAnzeigeOptionen.FilterÄnderungEventHandler(this._AzOpt_FilterÄnderung);
                }
             }
         }

        private void _AzOpt_FilterÄnderung()
        {
            // The two display flags are copied before the refilter so the parent's filter sees the
            // new values.
            XSchläge = _AzOpt.XSchläge;
            OhneAnbau = _AzOpt.OhneAnbau;
            OnFilterAnwenden();
        }

        private bool _NurAktive;

        public bool NurAktive
        {
            // Kept in the shared settings rather than in this object; each change is saved at once
            // through Speichern before the refilter.
            get { return DModell.AktuelleSettings.NurAktiveSchlaege; }
            set { DModell.AktuelleSettings.NurAktiveSchlaege = value;
                DModell.AktuelleSettings.Speichern(true, true, null);
                OnFilterAnwenden();
            }
        }
        /// <summary>
        /// Assigning AZOPT goes through _AzOpt, so the event subscription follows the new object.
        /// </summary>
        public SchlagAnzeigeOptionen AZOPT { get { return _AzOpt; } set { _AzOpt = value; } }
    
        public VmSchlagFilterValues(VmSchlagMain P)
        {
            // Attaching the shared display options subscribes to their FilterÄnderung event right
            // away.
            _AzOpt = DModell.Grunddaten.SchlagAnzeigeOptionen;
            Parent = P;
            // The view wraps KulturDetailListe itself, so the Clear and Add calls in DetailAnlegen
            // show up in it.
            KulturDetailView = new ListCollectionView(KulturDetailListe);
            if (DModell.ProgrammConfig.Mutibetrieb)
            {
                // Offers only Betriebe marked for display that are not partners and whose
                // BetriebsTyp Id is not 10; a null BetriebsTyp passes, since null?.Id != 10 is
                // true.
                var Bs = DModell.Grunddaten.Betriebe.BetriebsListe.Values.Where(B => B.Anzeigen == true && B.IstPartner == false && B.BetriebsTyp?.Id != 10);
                foreach (Betrieb B in Bs)
                {
                    // Each entry starts ticked and is also added to AktuelleBetriebe, so at first
                    // every offered Betrieb is in the filter.
                    VmBetriebsWahl BW = new VmBetriebsWahl() { Betrieb = B, Gewaehlt = true };
                    AktuelleBetriebe.Add(B);
                    BW.WahlGeaendert += BetriebswahlGeaendert;
                    BetriebsListe.Add(BW);
                }
            }
        }

        private void BetriebswahlGeaendert(VmBetriebsWahl value)
        {
            // Adds or removes the Betrieb to match the tick, then refilters; removing a Betrieb
            // not in the list does nothing.
            if (value.Gewaehlt)
            {
                AktuelleBetriebe.Add(value.Betrieb);
            }
            else
            {
                AktuelleBetriebe.Remove(value.Betrieb);
            }
            Parent.OnFilterChanged();
        }

    }
}
