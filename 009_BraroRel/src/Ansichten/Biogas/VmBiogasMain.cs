/*
 * View model for the biogas view: it keeps a sorted, filtered view of all material movements and a
 * filtered list of partner farms, and hands edit, delete and print requests to a lazily built
 * BiogasAnlagenVW. One BewegungsFilter instance holds the filter criteria. The year, Von, Bis,
 * FilterModus and Partner setters copy their value into it and then reassign the view filter,
 * which makes the view re-evaluate. Init must create BewegungsView before it sets AktuellesJahr,
 * because that setter already filters the view.
 */
using Datenmodel;
using Datenmodel.Betriebsmittel;
using static Datenmodel.Betriebsmittel.ZuAbgaengeMengen;
using static Datenmodel.Betriebsmittel.WDZuAbgaengeMengen;
using static Datenmodel.GrundDaten.Betriebe;
using DatenVerwaltung.Biogas;
using BraroRel.Controls;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Data;

namespace BraroRel.Ansichten.Biogas
{
    public class VmBiogasMain:INotifyPropertyChanged
    {
        private Daten _DModell;
        private BiogasAnlagenVW biogasAnlagenVW;

        public List<Item> Jahre { get; set; } = new();
        private Item _AktuellesJahr;

        public bool ZeigeVonBis { get; set; } = false;

        private DateTime? von;
        private DateTime? bis;

        private Betrieb partner;

        /// <summary>
        /// Shared by every filter-changing setter; its fields are read on each Filter call, so a
        /// changed criterion only shows after FiltereBewegung reassigns the filter.
        /// </summary>
        private BewegungsFilter matfilter = new ();
        private FilterModi filterModus = FilterModi.Aktiv;
        public VmBiogasMain(VmMainwindow main)
        {
            parent = main;
            this.MainWindow = main.MainWindow;
            DModell = main.DModell;
            Init();
        }

        public ucBiogas ucBiogas { get; set; }
        public VmMainwindow parent { get; set; }

        public event PropertyChangedEventHandler? PropertyChanged;
        public void OnPropertyChanged(string value)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(value));
        }
        private void NotifyPropertyChanged([CallerMemberName] string propertyName = "")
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
                NotifyPropertyChanged();
            }
        }

        /// <summary>
        /// Switching farm re-filters the movements and reloads the digestate entry, and drops the
        /// cached BiogasAnlagenVW so the next use is built for the new farm. The partner filter
        /// excludes the current farm, so if the selected partner is that farm, selection falls back
        /// to the Guid.Empty "Alle" entry. PartnerView.Filter is reassigned so the list is
        /// evaluated against the new farm.
        /// </summary>
        public void AktuellerBetrieb(Betrieb betrieb)
        {
            FiltereBewegung();
            GärrestErmitteln();
            biogasAnlagenVW = null;
            if (partner == betrieb) Partner = DModell.Grunddaten.Betriebe.BetriebsListe[Guid.Empty];
            if (PartnerView != null) PartnerView.Filter = new BetriebeFilter().Filter;
        }


        private WirtschaftsDuenger JahresGaerRest { get; set; } = null;

        private bool HatRest {  get; set; } = false;

        public MainWindow MainWindow { get; set; }

        /// <summary>
        /// A Guid.Empty id means a new booking: the sender is cast to BereichErfassenButton and its
        /// BiogasBereich picks the new-entry method. Any other mode does nothing. A real id opens
        /// the stored movement for editing.
        /// </summary>
        public void OnBuchungEdit(object sender, Guid id)
        {
            if(id == Guid.Empty)
            {
                BereichErfassenButton bt = sender as BereichErfassenButton;
                if(bt.BiogasBereich == BereichErfassenButton.BioGasModus.RestAbgabe) BiogasAnlagenVW.NeuAbgabe();
                else if(bt.BiogasBereich == BereichErfassenButton.BioGasModus.SubstratAufnahme) BiogasAnlagenVW.NeuAufnahme();
                else if (bt.BiogasBereich == BereichErfassenButton.BioGasModus.Pflanzen) BiogasAnlagenVW.NeuNaWaRo();
            }
            else
            {
                // The movement is looked up by id, and nothing happens when no movement is
                // returned.
                var mat = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe[id];
                if (mat != null)
                {
                    BiogasAnlagenVW.AktuelleBewegung = mat;
                    BiogasAnlagenVW.OnItemEdit(false);
                }
            }
        }

        private BiogasAnlagenVW BiogasAnlagenVW
        {
            get
            {
                // Created on first use for the farm current at that moment. A later farm change
                // discards it, so the next use rebuilds it.
                if (biogasAnlagenVW == null)
                {
                    biogasAnlagenVW = new BiogasAnlagenVW(DModell.AktuellerBetrieb);
                }
                return biogasAnlagenVW;
            }
        }

        /// <summary>
        /// Same lookup as editing; the found movement becomes AktuelleBewegung before the delete is
        /// handed on.
        /// </summary>
        public void OnBuchungDelete(object sender, Guid id)
        {
            var mat = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe[id];
            if (mat != null)
            {
                BiogasAnlagenVW.AktuelleBewegung = mat;
                BiogasAnlagenVW.OnItemDelete();
            }
        }

        /// <summary>
        /// Same pattern as delete, but for printing.
        /// </summary>
        public void OnBuchungPrint(object sender, Guid id)
        {
            var mat = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe[id];
            if (mat != null)
            {
                BiogasAnlagenVW.AktuelleBewegung = mat;
                BiogasAnlagenVW.OnItemPrint();
            }
        }

        private void Init()
        {
            // The view wraps the shared movement collection, so changes to it appear without
            // rebuilding; newest dates come first.
            BewegungsView = new ListCollectionView(DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.DataCollection);
            BewegungsView.SortDescriptions.Add(new System.ComponentModel.SortDescription("Datum", System.ComponentModel.ListSortDirection.Descending));


            // Ids -1 and 0 are special values that BewegungsFilter reads: -1 uses the Von/Bis
            // range and 0 shows every year.
            Jahre.Add(new Item() { Id = -1, Name = "Zeitraum wählen" });
            Jahre.Add(new Item() { Id = 0, Name = "Alle Daten" });
            // Distinct years of visible WdZuAbgangMenge entries, newest first; they are added
            // after the two special entries.
            var jahrealle = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values
                .Where(j => j is WdZuAbgangMenge && j.Anzeigen)
                .OrderByDescending(j => j.Datum)
                .GroupBy(j => j.Datum.Year)
                .Select(jahr => jahr.Key);


            foreach (int jahr in jahrealle)
            {
                Jahre.Add(new Item { Id = jahr, Name = "Jahr " + jahr });
                // Selecting the current calendar year runs the setter, which filters the view and
                // loads the digestate entry.
                if (jahr == DateTime.Now.Year) AktuellesJahr = Jahre.Last();
            }
            // If the current year has no data, "Alle Daten" (index 1) is selected.
            if (AktuellesJahr == null) AktuellesJahr = Jahre[1];

            // A placeholder farm keyed Guid.Empty and named " Alle " is added to the shared farm
            // list once; later instances reuse it.
            if (!DModell.Grunddaten.Betriebe.BetriebsListe.ContainsKey(Guid.Empty))
            {
                var aktbet = new Betrieb(DModell.Grunddaten.Betriebe);
                aktbet.Id = Guid.Empty;
                aktbet.Kontakt = new Datenmodel.GrundDaten.Kontakte.Kontakt(DModell.Grunddaten.Kontakte);
                aktbet.Kontakt.Name = " Alle ";
                aktbet.Kontakt.Id = Guid.Empty;
                DModell.Grunddaten.Betriebe.BetriebsListe.Add(Guid.Empty, aktbet);
                Partner = aktbet;
            }
            else Partner = DModell.Grunddaten.Betriebe.BetriebsListe[Guid.Empty];

            // Raised here because the Partner setter itself raises no change notification.
            NotifyPropertyChanged(nameof(Partner));
            PartnerView = new ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection);
            PartnerView.Filter = new BetriebeFilter().Filter;
            PartnerView.SortDescriptions.Add(new System.ComponentModel.SortDescription("Name", System.ComponentModel.ListSortDirection.Ascending));
        }
        public class Item
        {
            public int Id { get; set; }
            public string Name { get; set; }
        }
        private class BetriebeFilter : ViewModelMaster
        {

            /// <summary>
            /// Read on each Filter call, so it always reflects the farm that is current at that
            /// moment.
            /// </summary>
            Betrieb RefBetrieb
            {
                get { return DModell.AktuellerBetrieb; }
            }
            /// <summary>
            /// The Guid.Empty placeholder always passes. Other farms pass only if they are a
            /// supplier or a buyer and are not the current farm.
            /// </summary>
            public bool Filter(object item)
            {
                if (item is Betrieb bw)
                {
                    if (bw.Id == Guid.Empty) return true;
                    return (bw.Lieferant || bw.Abnehmer) && bw != RefBetrieb;
                }
                else return false;
            }

        }
        private class BewegungsFilter:ViewModelMaster
        {
            public int Jahr { get; set; } = -1;
            public DateTime? von;
            public DateTime? bis;
            public FilterModi filtermodus = FilterModi.Aktiv;
            public Betrieb partner = null;
            /// <summary>
            /// Only WdZuAbgangMenge entries in which the current farm is supplier or receiver can
            /// pass. They are then checked by visibility mode, by partner (either side matches),
            /// and last by year. With Jahr -1 the range is inclusive at both ends and a null bound
            /// is open; for example, with von set and bis null, every entry dated on or after von
            /// passes.
            /// </summary>
            public bool Filter(object item)
            {
                if (item is WdZuAbgangMenge bw)
                {
                    if (bw.Lieferant == DModell.AktuellerBetrieb || bw.Aufnehmer == DModell.AktuellerBetrieb)
                    {
                        if (filtermodus == FilterModi.Aktiv && !bw.Anzeigen) return false;
                        if (filtermodus == FilterModi.Ausgeblendet && bw.Anzeigen) return false;
                        if (partner != null && bw.Lieferant != partner && bw.Aufnehmer != partner) return false;
                        if (Jahr == 0) return true;
                        if (Jahr == -1)
                        {
                            bool erg = false;
                            if (von != null)
                            {
                                if (bw.Datum >= von.Value) erg = true;
                                else erg = false;
                            }
                            else erg = true;
                            if (bis != null)
                            {
                                // Keeps the result of the von check, so an entry passes only if it
                                // meets both bounds.
                                if (bw.Datum <= bis.Value) erg = erg;
                                else erg = false;
                            }
                            return erg;
                        }
                        else return bw.Datum.Year == Jahr;
                    }
                }
                return false;               
            }
        }
        public ListCollectionView BewegungsView { get; set; }

        /// <summary>
        /// The value is dereferenced, so it must not be null. Only the -1 entry shows the Von/Bis
        /// inputs.
        /// </summary>
        public Item AktuellesJahr
        {
            get { return _AktuellesJahr; }
            set
            {
                _AktuellesJahr = value;
                matfilter.Jahr = value.Id;
                ZeigeVonBis = value.Id == -1;
                OnPropertyChanged(nameof(ZeigeVonBis));
                FiltereBewegung();
                GärrestErmitteln();
            }
        }
        /// <summary>
        /// Refilters even when a year is selected, though the bounds only take effect while Jahr is
        /// -1.
        /// </summary>
        public DateTime? Von
        {
            get { return von; }
            set
            {
                von = value;
                matfilter.von = von;
                FiltereBewegung();
            }
        }
        public DateTime? Bis
        {
            get { return bis; }
            set
            {
                bis = value;
                matfilter.bis = bis;
                FiltereBewegung();
            }
        }

        /// <summary>
        /// Aktiv shows visible entries and Ausgeblendet shows hidden ones; any other mode skips the
        /// visibility check.
        /// </summary>
        public FilterModi FilterModus
        {
            get { return filterModus; }
            set
            {
                filterModus = value;
                matfilter.filtermodus = value;
                FiltereBewegung();
                OnPropertyChanged(nameof(FilterModus));
            }
        }

       

        public ListCollectionView PartnerView { get; set; }

        /// <summary>
        /// The Guid.Empty placeholder is stored in the filter as null, which turns off the partner
        /// check. The value must not be null.
        /// </summary>
        public Betrieb Partner
        {
            get { return partner; }
            set
            {
                partner = value;
                matfilter.partner = value.Id == Guid.Empty ? null : value;
                FiltereBewegung();
                GärrestErmitteln();
            }
        }

        /// <summary>
        /// Reassigning Filter, even with the same delegate, makes the ListCollectionView
        /// re-evaluate all items.
        /// </summary>
        private void FiltereBewegung()
        {
            BewegungsView.Filter = matfilter.Filter;
        }

        /// <summary>
        /// Gärrest aktuelles Jahr
        /// </summary>
        internal void GärrestErmitteln()
        {
            // Guards calls that arrive before any year is selected.
            if (AktuellesJahr == null) return;
            JahresGaerRest = null;
            // Picks the first visible manure entry whose type Id is 104, whose farm is the current
            // one and whose Jahr equals the selected Item Id; with -1 or 0 selected, those values
            // are compared directly. Partner changes also call this, but the partner plays no part
            // in the query.
            JahresGaerRest = DModell.Betriebsmittel.Wirtschftsduenger.WDListe.Values.
                Where(wd => wd.WirtschaftsduengerTyp != null && wd.WirtschaftsduengerTyp.Id == 104 && wd.Betrieb == DModell.AktuellerBetrieb && wd.Anzeigen && wd.Jahr == AktuellesJahr.Id).FirstOrDefault();
            HatRest = JahresGaerRest != null;
            OnPropertyChanged(nameof(JahresGaerRest));
            OnPropertyChanged(nameof(HatRest));
        }
    }
}
