/*
 * Shows collective bookings as a filtered journal sorted newest first, and draws the selected
 * booking's fields or track on a map. The constructor wraps the booking collection in a view,
 * builds the employee list from the bookings plus the universal employee, registers every booking
 * area and then applies TagebuchFilter. Changing the employee, toggling an area through
 * WahlBereich.Aktiv, or calling OnFiltern applies the filter again. AddMAPSchlag has to create the
 * map control before AktuelleBuchung is set or a track is drawn, because both draw on it.
 */
using Datenmodel;
using Datenmodel.Buchen;
using MapViewer;
using ProFluraRes;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Media;
using System.Windows.Media.Animation;
using static Datenmodel.GrundDaten.Mitarbeitende;
using static Datenmodel.GrundDaten.Maschinen;


namespace BraroRel.Ansichten.Schlag
{
    public class VmTagebuch: ViewModelMaster
    {
        VmSchlagMain Parent;

        Sammelbuchung? aktuelleBuchung;
        /// <summary>
        /// Setting a booking clears the map's routes and draws each field named by its non-deleted
        /// assignments. A field shared by several assignments is added only once.
        /// </summary>
        public Datenmodel.Buchen.Sammelbuchung AktuelleBuchung { 
            get { return aktuelleBuchung; } 
            set { aktuelleBuchung = value;
                List<Datenmodel.GrundDaten.Schlaege.Schlag> SchlagListe = new List<Datenmodel.GrundDaten.Schlaege.Schlag>();
                if (aktuelleBuchung?.Zuordnungen!= null )
                    foreach (BuchungsZuordnung buz in aktuelleBuchung.Zuordnungen) 
                        if (!buz.geloescht && !SchlagListe.Contains(buz.Schlag)) SchlagListe.Add(buz.Schlag);
                ucMapControl.ClearRouten(false);
                ucMapControl.AddAlleSchläge(SchlagListe, true, true);
                
                NotifyPropertyChanged("AktuelleBuchung"); } }

        private Mitarbeiter? aktuellerMitarber;
        public Datenmodel.GrundDaten.Mitarbeitende.Mitarbeiter AktuellerMitarber { get { return aktuellerMitarber; }
            // Copies the employee into the filter and refreshes the view, so the list follows the
            // selection right away.
            set { aktuellerMitarber = value; buchungsViewFilter.ma = value; OnFiltern(); } }   

        private List<Mitarbeiter>? MitarbeiterListe;
        ucMapForm? ucMapControl;

        /// <summary>
        /// Holds the filter state for BuchungsView; the status flags and Bereiche are read on every
        /// refresh.
        /// </summary>
        public TagebuchFilter buchungsViewFilter { get; } = new TagebuchFilter() ;

        public VmTagebuch(VmSchlagMain parent)
        {
            Parent = parent;
            BuchungsView = new ListCollectionView(parent.DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.DataCollection);
            BuchungsView.SortDescriptions.Add(new SortDescription("FirstDate", ListSortDirection.Descending));
            // The view is already sorted by date, so grouping by employee gives each employee only
            // once; bookings without an employee form a null group, which is skipped.
            var sbListe = BuchungsView.Cast<Sammelbuchung>().ToList();
            List<Mitarbeiter> MitarbeiterListe = new List<Mitarbeiter>();
            var maGruppen = sbListe.GroupBy(sb => sb.Mitarbeiter)              
                                .ToList();
            foreach (var gruppe in maGruppen) if (gruppe.Key != null) MitarbeiterListe.Add(gruppe.Key);
            // The universal employee is added even without bookings so that it can be chosen to
            // show all employees.
            Mitarbeiter? maUniversal =  parent.DModell.Grunddaten.Mitarbeiter.MitarbeiterListe.Values.FirstOrDefault(ma=>ma.Universal);
            if (maUniversal!=null && !MitarbeiterListe.Contains(maUniversal)) MitarbeiterListe.Add(maUniversal);

            // Every area starts active; the filter looks up the area of each booking, so every
            // booking area is registered.
            foreach (BuchungsBereich bereich in Enum.GetValues(typeof(BuchungsBereich)))
                AddBereich(bereich);

            // Taken after every area is registered, so the selection list holds one entry per
            // area.
            Wahlbereiche = buchungsViewFilter.Bereiche.Values.ToList();

            // The setter already calls OnFiltern; the explicit call that follows runs the same
            // filter again.
            AktuellerMitarber = maUniversal;
            OnFiltern();
            MaView = new ListCollectionView(MitarbeiterListe);
            MaView.SortDescriptions.Add(new SortDescription("Name", ListSortDirection.Ascending));

        }
        public void AddBereich(BuchungsBereich Bereich)
        {
            WahlBereich wahl = new WahlBereich(Bereich);
            wahl.Wahlwechsel += Bereichswechsel;
            buchungsViewFilter.Bereiche[Bereich] = wahl;
        }

        private void Bereichswechsel(object sender, bool e)
        {
            OnFiltern();
        }

        public List<WahlBereich> Wahlbereiche { get; set; }


        public ListCollectionView MaView { get; set; }

        /// <summary>
        /// The view does not watch the filter's fields, so Refresh is needed to re-evaluate every
        /// booking after a flag, employee or area changes.
        /// </summary>
        internal void OnFiltern()
        {
            BuchungsView.Filter = buchungsViewFilter.Filter;
            BuchungsView.Refresh();
        }

        internal void OnBuchungEdit(Guid Id)
        {
            // First throws if no booking has this Id.
            AktuelleBuchung = Parent.DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.DataCollection.First(b => b.Id == Id);
        }

        internal void OnBuchungDelete(Guid Id)
        {
            Parent.OnBuchungDelete(Id);
        }

        /// <summary>
        /// Assigning the booking first redraws its fields, and then the track is drawn on top of
        /// them.
        /// </summary>
        internal void OnBuchungSpur(Guid Id)
        {
            AktuelleBuchung = Parent.DModell.Buchungen.Sammelbuchungen.SammelbuchungsListe.DataCollection.First(b => b.Id == Id);

            if (AktuelleBuchung.TrackingSequenz != null)
            {

                var routPunktliste = new List<Punkt>();
                // Points are ordered by timestamp so the route follows the path actually driven.
                var TrackListe = AktuelleBuchung.TrackingSequenz.PunktListe.OrderBy(P =>P.Zeitpunkt);
                var Farbe = Colors.Red;
                // Red is the default when the track's device has no colour of its own.
                if (AktuelleBuchung.TrackingSequenz?.Device?.Farbe != null) Farbe = (Color)aktuelleBuchung.TrackingSequenz.Device.Farbe;
                foreach (var TP in TrackListe)
                {
                    routPunktliste.Add(new Punkt(TP.Xpos(), TP.YPos()));
                }
                ucMapControl.DrawRoute(routPunktliste, 0, Farbe, false, null, false);

            }

        }





        public ListCollectionView BuchungsView { get; set; }

        public void AddMAPSchlag(System.Windows.Controls.Panel panel)
        {
            // The map is created only once; later calls with another panel leave it where it was
            // first added.
            if (this.ucMapControl == null)
            {
                ucMapControl = new MapViewer.ucMapForm();
                
                ucMapControl.SetZoom(14);
                panel.Children.Add(ucMapControl);
            }
        }
        public class TagebuchFilter
        {
            /// <summary>
            /// Statuses whose integer value lies between these two constants, both ends included,
            /// count as auto-documentation.
            /// </summary>
            private const int ErsterAutoDokStatus = 3;
            private const int LetzterAutoDokStatus = 9;

            public bool statusGebucht { get; set; } = true;
            public bool stautsAutodok { get; set; } = false;
            public bool statusPlanung { get; set; } = false;
            public bool statusAuftrag { get; set; } = false;
            public bool statusVorlaeufig { get; set; } = false;
            /// <summary>
            /// The cutoff is fixed when the filter is created, two years before that moment, and
            /// bookings starting earlier stay hidden.
            /// </summary>
            private DateTime ab = DateTime.Now.AddYears(-2);

            /// <summary>
            /// Null or the universal employee means no filtering by employee.
            /// </summary>
            public Mitarbeiter ma;

            public Datenmodel.Dictionary<BuchungsBereich, WahlBereich> Bereiche= new Datenmodel.Dictionary<BuchungsBereich, WahlBereich>();

            public bool Filter(object item)
            {
                // Anything that is not a collective booking is hidden.
                if (item is Sammelbuchung)
                {
                    var itemAsSB = item as Sammelbuchung;
                    if (itemAsSB.geloescht) return false;
                    if (itemAsSB.FirstDate < ab) return false;
                    bool bExist = false;                    
                    if (itemAsSB.Status==BuchungsStatus.Gebucht && statusGebucht) bExist = true;
                    if (itemAsSB.Status == BuchungsStatus.Planung && statusPlanung) bExist = true;
                    if (itemAsSB.Status == BuchungsStatus.Auftrag && statusAuftrag) bExist = true;
                    if (itemAsSB.Status == BuchungsStatus.MitarbeiterVorlaeufig && statusVorlaeufig) bExist = true;
                    // A status is shown when any matching flag is set. For example, with only
                    // statusGebucht true, a Gebucht booking passes and a Planung booking does not.
                    if (
                        (int)itemAsSB.Status >= ErsterAutoDokStatus &&
                        (int)itemAsSB.Status <= LetzterAutoDokStatus
                        ) 
                        if (stautsAutodok) bExist = true;

                    // Checked only after a status matched. If ma is a specific employee, a booking
                    // from anyone else is dropped.
                    if (bExist)
                        if (ma!= null && !ma.Universal)                            
                            bExist = itemAsSB.Mitarbeiter == ma;

                    // Indexing needs an entry for every area, which the constructor provides by
                    // registering them all.
                    if (bExist)
                        if (!Bereiche[itemAsSB.Bereich ].Aktiv)
                            bExist = false;

                    return bExist;;
                }
                else 
                    return false;
            }
        }
        public class WahlBereich
        {

            public event WalhBereichDelegate? Wahlwechsel;



            private bool aktiv = true;
            public BuchungsBereich Bereich { get; set; }
            public WahlBereich(BuchungsBereich bereich)
            {
                Bereich = bereich;
            }
            /// <summary>
            /// Raises Wahlwechsel on every assignment, even when the value stays the same. For
            /// areas created by AddBereich, this triggers a new filter pass.
            /// </summary>
            public bool Aktiv { get { return aktiv; } set { aktiv = value;Wahlwechsel.Invoke(this, value); } }
            public delegate void WalhBereichDelegate(object sender, bool e);
        }
    }
}
