/*
 * Shows storage cells together with their current use, and routes edits, deletions and prints of
 * uses and their actions to a LagerVerwaltung. init builds one list entry per non-deleted cell and
 * wraps the list in LagerView, which is sorted by Sortierung and LagerAufAb and filtered by farm.
 * Setting AktiveNutzung keeps LV in step, refills the action view, moves the PropertyChanged
 * subscription to the new use and refilters the view of earlier uses for that cell.
 * VorherigeNutzung switches the action view to an archived use, and OnCloseArchiv switches it
 * back. Changes to cells arrive through MapObjectChanged and add or remove list entries.
 */
using Datenmodel;
using static Datenmodel.GrundDaten.Betriebe;
using static Datenmodel.GrundDaten.KulturGruppen;
using Datenmodel.Lagerung;
using static Datenmodel.Lagerung.LagerNutzungen;
using static Datenmodel.Lagerung.LagerZellen;
using DatenVerwaltung.LagerVerwaltung;
using MapControl;
using BraroRel;
using BraroRel.Ansichten;
using BraroRel.Controls;
using BraroRel.Menu;
using ProFluraRes;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Windows.Data;
using System.Windows.Forms;
using static Datenmodel.Lagerung.LagerNutzungen.LagerNutzung;
using static DatenVerwaltung.LagerVerwaltung.LagerVerwaltung;
using static BraroRel.Ansichten.Lager.VmLagerMain;

namespace BraroRel.Ansichten.Lager
{
    internal class VmLagerMain : INotifyPropertyChanged
    {
        private LagerZellen LagerZellen;
        /// <summary>
        /// The use whose PropertyChanged event is currently subscribed; it is kept so the handler
        /// can be detached when the selection changes.
        /// </summary>
        private LagerNutzung LagerNutzung;
        private Daten _DModell;
		private VmLagerMitNutzung aktiveNutzung;
        private LagerVerwaltung _lv;
        private ObservableCollection<VmLagerMitNutzung> LagerNutzListe = new ObservableCollection<VmLagerMitNutzung>();
        /// <summary>
        /// One filter object is reused, and only its Zelle changes when a different cell is
        /// selected.
        /// </summary>
        private VornutzungFilter VNFilter = new VornutzungFilter();
        /// <summary>
        /// True while an earlier use, rather than the current one, fills the action view.
        /// </summary>
        public bool IstArchivAnsicht { get; set; } = false;
        private LagerSortierungen sortierung = new();
        private LagerAktionFilter lagerAktionFilter = new();
        public VmLagerMain(VmMainwindow main)
        {
            // DModell must be set before init runs, because init reads the cells and uses from it.
            parent = main;
            MainWindow = main.MainWindow;
            this.DModell = main.DModell;

            init();
            LagerZellen = DModell.Lagerung.LagerZellen;
            // The subscription is made after init, so the first load does not pass through the
            // change handler.
            LagerZellen.MapObjectChanged += LagerZellen_MapObjectChanged;
        }

        public ucLager ucLager { get; set; }

        public VmMainwindow parent { get; set; }

        public event PropertyChangedEventHandler? PropertyChanged;



		public void OnPropertyChanged(string value)
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(value));

		}
		private void NotifyPropertyChanged([CallerMemberName] String propertyName = "")
		{
			PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
		}
        public Daten DModell
        {
            get
            {
                return _DModell;
            }
            set
            {
                _DModell = value;
                NotifyPropertyChanged("DModell");
            }
        }

        /// <summary>
        /// A null farm shows every cell, and entries whose cell, store or farm is missing stay
        /// visible, because the pattern 'is not Betrieb b' matches null.
        /// </summary>
        public void AktuellerBetrieb(Betrieb betrieb)
        {
            // Cells of stores of another farm are hidden.
            LagerView.Filter = o => betrieb == null || (o as VmLagerMitNutzung)?.Lagerzelle?.Lager?.Betrieb is not Betrieb b || b == betrieb;
        }
        public MainWindow MainWindow { get; set; }

        public ListCollectionView LagerView { get; set; }

        

        public VmLagerMitNutzung AktiveNutzung
        {
            
            get
            {

                return aktiveNutzung;
            }    
            set 
            {
                // LV is updated first, so that it already works on the new selection when the
                // property notification arrives.
                LV.AktiveNutzung = value;
                aktiveNutzung = value;
                OnPropertyChanged("AktiveNutzung");
                // With no use, the action view is cleared; otherwise it is rebuilt from the use's
                // own action list.
                if (aktiveNutzung?.Nutzung == null)
                {
                    LagerAktionsView = null;
                    OnPropertyChanged("LagerAktionsView");
                }
                else
                {
                    aktionsListeFuellen(aktiveNutzung.Nutzung.LagerAktionsListe);
                }


                if (LagerNutzung != null)
                {
                    // The old use is detached first; otherwise changes on it would keep
                    // refiltering the new action view.
                    LagerNutzung.PropertyChanged -= LagerNutzung_PropertyChanged;
                }  
                LagerNutzung = aktiveNutzung?.Nutzung;
                if (LagerNutzung != null)
                {
                    LagerNutzung.PropertyChanged += LagerNutzung_PropertyChanged;
                }
                


                
                VNFilter.Zelle = aktiveNutzung?.Lagerzelle;
                
                // Reassigning the filter makes the view evaluate every use again, which is needed
                // because only the Zelle inside the filter object changed.
                VornutzungsView.Filter = VNFilter.Filter;
                OnPropertyChanged("HatVornutzung");
                // Leaving archive mode here resets IstArchivAnsicht whenever another cell is
                // chosen.
                VorherigeNutzung = null;
            }
        }
        /// <summary>
        /// Das Ereignis aus Lagernutzung ween der Lageraktionsfilter ungültig ist
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void LagerNutzung_PropertyChanged(object? sender, PropertyChangedEventArgs e)
        {
            
                // Any property change on the active use reapplies the action filter, so actions
                // whose Anzeigen flag changed appear or disappear.
                FiltereLageraktion();
          
           
        }

        public bool HatVornutzung
        {
            get
            {
                 // A null view gives false, because the lifted comparison of null with 0 is false.
                 return VornutzungsView?.Count > 0;
               
            }
        }

        /// <summary>
        /// Takes the default view of the collection, sorts it by Datum with the newest action
        /// first, notifies the binding, and then hides actions whose Anzeigen flag is not set.
        /// </summary>
        private void aktionsListeFuellen(ObservableCollection<LagerAktionMaster> werte)
        {
            LagerAktionsView = (ListCollectionView)CollectionViewSource  .GetDefaultView(werte);
           LagerAktionsView.SortDescriptions.Add(new SortDescription("Datum", ListSortDirection.Descending));
            OnPropertyChanged("LagerAktionsView");
            FiltereLageraktion();
        }

        private void FiltereLageraktion()
        {
            

            // Setting Filter again, even to the same method, makes the view re-evaluate all items.
            LagerAktionsView.Filter = lagerAktionFilter.Filter;
        }
        
        public ListCollectionView LagerAktionsView { get; set; }
            
           

        /// <summary>
        /// Lädt die vorhandenen Lagerzellen in die CollectionView. Ownus,Vornutzung, aktuelle Nutzung
        /// </summary>
        private void init()
        {
            //jede LagerZelle
            foreach (var Zelle in DModell.Lagerung.LagerZellen.ZellenListe.Values)
            {
                // Deleted cells get no entry.
                if (Zelle.geloescht) continue;
                VmLagerMitNutzung Lagp = new VmLagerMitNutzung();
                Lagp.Lagerzelle = Zelle;
                // The current use is the one for this cell that has no follow-up use; if none
                // exists, FirstOrDefault leaves Nutzung null.
                Lagp.Nutzung = DModell.Lagerung.Lagernutzungen.NutzungsListe.Values.Where(n => n.LagerZelle.Id == Zelle.Id && n.FolgeNutzungsID == null).FirstOrDefault();
                // The fill level is only computed when a use exists.
                if (Lagp.Nutzung != null)
                    Lagp.FuellStandBerechnen();

                LagerNutzListe.Add(Lagp);
            }

            LagerView = (ListCollectionView)System.Windows.Data.CollectionViewSource .GetDefaultView(LagerNutzListe);
            // LagerView must already be assigned at this point, because the Sortierung setter
            // sorts it at once.
            Sortierung = LagerSortierungen.Name;
            // A separate view over all uses, so that filtering earlier uses does not affect other
            // views of the same collection.
            VornutzungsView = new ListCollectionView(DModell.Lagerung.Lagernutzungen.NutzungsListe.DataCollection);
        }
        /// <summary>
        /// reagiert auf das Ereignis wenn ein LagerZelle verändert oder gelöscht wurde
        /// </summary>
        /// <param name="ID">Die ID der LagerZelle</param>
        private void LagerZellen_MapObjectChanged(Guid ID)
        {
            // A known cell that was not deleted needs no action, since its entry already refers to
            // the cell.
            bool gefunden = false;
            //in der Liste wird gesucht ob die ID vorhanden ist
            foreach (VmLagerMitNutzung item in LagerNutzListe)
            {
                if (item.Lagerzelle.Id == ID)
                {
                    gefunden = true;

                    //es wurde gelöscht
                    if (DModell.Lagerung.LagerZellen.get_GetElement(ID).geloescht)
                    {
                        // Returning right after Remove keeps the foreach from continuing over the
                        // changed collection, which would throw.
                        LagerNutzListe.Remove(item);
                        return;
                    }
                }
            }

            if (!gefunden)
            {
                // A new cell is added without a use, so its fill level is not computed.
                DatenElemetMaster LZelle = DModell.Lagerung.LagerZellen.get_GetElement(ID);
                if (LZelle != null && !LZelle.geloescht)
                {
                    VmLagerMitNutzung LaVM = new VmLagerMitNutzung();
                    LaVM.Lagerzelle = (LagerZelle)LZelle;
                    LagerNutzListe.Add(LaVM);
                }
            }
        }
        private LagerNutzung vorherigeNutzung = null ;
        /// <summary>
        /// Es wird die vorherige Nutzung eines Lagers angeziegt
        /// </summary>
        public LagerNutzung VorherigeNutzung
        {
            get 
            { 
                return vorherigeNutzung;
            }
            set 
            { 
                // Setting null only clears the archive flag; restoring the current actions is left
                // to OnCloseArchiv.
                vorherigeNutzung = value; 
                OnPropertyChanged("VorherigeNutzung");
               if(vorherigeNutzung != null)
                {
                    IstArchivAnsicht = true;  
                    aktionsListeFuellen(vorherigeNutzung.LagerAktionsListe);
                }
                else IstArchivAnsicht=false;
 
                OnPropertyChanged("IstArchivAnsicht");
            }
        }

        internal void OnCloseArchiv()
        {
            VorherigeNutzung = null;
            // The property is cleared first, and then the current use's actions are shown again.
            aktionsListeFuellen(aktiveNutzung.Nutzung.LagerAktionsListe);
        }
        internal void OnLagerEdit(object sender, VmLagerMitNutzung e)
        {
            // LV receives the entry before OnNeueNutzung, so the new use is created for this cell.
            LV.AktiveNutzung = e;
            LV.OnNeueNutzung();
            // A new use has its own (empty) action list.
            AktiveNutzung = e;
        }

        internal void OnAktionEdit(object sender, LagerAktionMaster e)
        {
            LV.OnLagerAktion(e.AktionsTyp, e);
        }
        internal void OnAktionDelete(object sender, LagerAktionMaster e)
        {
            // LV deletes its current action, so that action is set first.
            LV.AktuelleLagerAktion = e;
            
            LV.OnLagerAktionLöschen();
        }
        public LagerVerwaltung LV
        {
            get
            {

                // Created on first access and given this view model's LagerNutzListe.
                if (_lv == null)
                    _lv = new LagerVerwaltung { LagerNutzListe = LagerNutzListe };
                return _lv;


            }
        }

        public void OnTrasportDruck(object sender, LagerAktionMaster e)
        {
            LV.AktuelleLagerAktion = e;
            LV.OnPrintTransportDokument();
        }

        public void OnDokuDruck()
        {
            // Does nothing when no entry is selected.
            if (AktiveNutzung != null)
            {
                        LV.AktiveNutzung = AktiveNutzung;
                        LV.OnPrintLagerDokumentation();
            }
        }

        public ListCollectionView VornutzungsView { get; set; }
        private KulturGruppe aktiveKulturGruppe;

		public KulturGruppe AktiveKulturGruppe
		{
			get { return aktiveKulturGruppe; }
			set 
			{
                
                aktiveKulturGruppe = value;
				OnPropertyChanged("AktiveKulturGruppe");
                // The chosen culture group becomes LV's current storage product.
                LV.AktuellesLagerprodukt = value;
			}
		}

        internal void OnAktionNeu(object sender)
        {
            // The sender must be a BereichErfassenButton; any other sender makes the cast throw.
            BereichErfassenButton Button = (BereichErfassenButton)sender;  
            if (AktiveNutzung?.Nutzung == null)
            {
                if(System.Windows.Forms.MessageBox.Show("Für dieses Lager wurde noch keine Nutzung festgeleget. Soll jetzt eine Lagernutzung angelegt werden?", "ProFlura", MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    LV.OnNeueNutzung();
                    // Assigning the property to itself runs the setter again, which picks up the
                    // newly created use, its action list and its subscription.
                    if (AktiveNutzung != null) AktiveNutzung = AktiveNutzung;
                }
            }
            else
            {
                // The button's LagerBereich decides the action type, and null means that no
                // existing action is edited.
                LagerAktionsTyp Bereich = Button.LagerBereich;
                LV.OnLagerAktion(Bereich, null);
            }
        }

        public LagerSortierungen Sortierung 
        {
            
            get
            {
                return sortierung;
            } 
            
            set 
            { 
                sortierung = value;
                LagerSortieren();
            }
        }

        bool lagerAufAb;
        public bool LagerAufAb
        {
            get
            { 
                return lagerAufAb; 
            }
            set 
            { 
                lagerAufAb = value;
                LagerSortieren();
            }
        }

        private void LagerSortieren()
        {
            // Existing sort keys are cleared first; without this, every change of order or
            // direction would add further keys.
            LagerView.SortDescriptions.Clear();
            ListSortDirection dir = ListSortDirection.Ascending;
            if (lagerAufAb) dir = ListSortDirection.Descending;
            // Name order sorts by store name and then by cell name. For example, Halle A/Box 2 and
            // Halle A/Box 1 come out as Box 1, then Box 2. Any other choice sorts by the product
            // name of the current use.
            if (Sortierung == LagerSortierungen.Name)
            {
                LagerView.SortDescriptions.Add(new SortDescription("Lagerzelle.Lager.Name", dir));
                LagerView.SortDescriptions.Add(new SortDescription("Lagerzelle.Name", dir));
            }
                

            else 
            {

                LagerView.SortDescriptions.Add(new SortDescription("Nutzung.Produkt.Name",dir));
            }
        }

        private class LagerFilter
        {
            KulturGruppe KulturGruppe;
            public bool Filter(object item)
            {
                if (!(item is VmLagerMitNutzung lagerMitNutzung)) return false;
                if (KulturGruppe.Name != "ALLE")
                {
                    if (lagerMitNutzung.Nutzung.Produkt.Id == KulturGruppe.Id) return true;
                }
                
                return false;
            }
        }

        private class VornutzungFilter
        {
            public LagerZelle Zelle;
            public bool Filter(object item)
            {
                if (!(item is LagerNutzung nutzung)) return false;
                // Keeps only visible uses of the selected cell that already have a follow-up use,
                // which means earlier uses and not the current one. Without a selected cell,
                // nothing passes.
                if (nutzung != null && Zelle != null && nutzung.Anzeigen && nutzung.LagerZelle.Id == Zelle.Id && nutzung.FolgeNutzungsID != null )
                {
                    return true;
                }
                return false;
            }
        }
        /// <summary>
        /// Filter um LagerAktionen auf Existenz zu prüfen
        /// </summary>
        private class LagerAktionFilter
        {
            public bool Filter(object item)
            {
                // Non-actions are rejected, and actions are shown only when their Anzeigen flag is
                // set.
                if (!(item is LagerAktionMaster lagerAktion))
                    return false;
                return lagerAktion != null && lagerAktion.Anzeigen;
            }
        }
    }
}
