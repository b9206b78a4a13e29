/*
 * Holds the timeline state shared by all rows: the harvest year, the booking filter, the month and
 * day header, zoom, scroll position and scroll width. SetSchlag rebuilds one TimelineSchlag per
 * Schlag in the given view and collects their cultures. Setting AktuellesJahr reruns einrichten,
 * which renews the filter, the target date and the months. Lanes read zoom, scroll and filter
 * values from here, so each setter walks every TimelineSatz and has it raise its own change
 * notices. SetUserControl has to run before ZoomLevel is set or OnResize is called, because both
 * read the ScrollViewer's ActualWidth.
 */
using Datenmodel;
using Datenmodel.Buchen;
using Datenmodel.GrundDaten;
using static Datenmodel.GrundDaten.Kulturen;
using static Datenmodel.GrundDaten.Saetze;
using static Datenmodel.GrundDaten.Schlaege;
using Microsoft.VisualBasic;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Windows.Controls;
using System.Windows.Data;

namespace BraroRel.Ansichten.Schlag.Timeline
{
    public class VmTimeline : ViewModelMaster
    {
        internal VmSchlagMain parent;

        public ObservableCollection<Kultur> KulturListe { get; set; } = new ObservableCollection<Kultur>();

        public ObservableCollection<TimelineSchlag> TSchlagListe { get; set; } = new ObservableCollection<TimelineSchlag>();

        public ObservableCollection<Monat> MonatsListe { get; set; } = new ObservableCollection<Monat>();

        public VmTimeline(VmSchlagMain Parent)
        {
            parent = Parent;
            // einrichten does nothing while the year is still 0, so the header and filter stay
            // empty until SetSchlag sets a year.
            einrichten();
        }

        private int aktuellesJahr;

        public int AktuellesJahr
        {
            get => aktuellesJahr;
            set
            {
                // einrichten reruns on every set, even when the value is unchanged.
                aktuellesJahr = value;
                einrichten();
            }
        }

        internal BuchnungsFilter bFilter;

        /// <summary>
        /// Builds a fresh filter from the parent's status flags and installs it on every lane,
        /// which also refreshes each lane's view.
        /// </summary>
        internal void FiltereBuchungen()
        {
            refreshFiler();
            foreach (TimelineSchlag tsc in TSchlagListe)
            {
                foreach (TimelineSatz tsa in tsc.SatzListe)
                {
                    tsa.OnBuchungenFiltern(bFilter);
                }
            }
        }

        /// <summary>
        /// Copies the five status switches of the parent into a new filter object; each lane keeps
        /// using whichever object was last passed to it.
        /// </summary>
        private void refreshFiler()
        {
            //Filter
            BuchnungsFilter bf = new BuchnungsFilter();
            bf.statusGebucht = parent.ZeigeGebucht;
            bf.statusAuftrag = parent.ZeigeAuftrag;
            bf.statusVorlaeufig = parent.ZeigeVorlaeufig;
            bf.stautsAutodok = parent.ZeigeAutoDok;
            bf.statusPlanung = parent.ZeigePanung;
            bFilter = bf;
        }

        internal void SetSchlag(ListCollectionView schlagView)
        {
            //Anzeige Kulturen
            KulturListe.Clear();

            //aktuelle Listen löschen
            TSchlagListe.Clear();

            List<Datenmodel.GrundDaten.Schlaege.Schlag> sl = schlagView.Cast<Datenmodel.GrundDaten.Schlaege.Schlag>().ToList();

            //neue Liste erzeugen
            foreach (Datenmodel.GrundDaten.Schlaege.Schlag s in sl)
            {
                // With mixed harvest years, the year ends up as the last Schlag's, and each change
                // rebuilds the header. Setting the year before building the row also makes sure
                // bFilter exists, because the lanes read it in their constructor.
                if (AktuellesJahr != s.Erntejahr) AktuellesJahr = s.Erntejahr; //feuert einrichten()

                TimelineSchlag ts = new TimelineSchlag(s, this);

                foreach (TimelineSatz tsatz in ts.SatzListe)
                {
                    if (!KulturListe.Contains(tsatz.Satz.Kultur)) KulturListe.Add(tsatz.Satz.Kultur);
                }

                TSchlagListe.Add(ts);
            }
            // A new view object is made each time, so its change notice is raised by hand.
            TSchlagView = new ListCollectionView(TSchlagListe);
            OnPropertyChanged("TSchlagView");
        }

        public ListCollectionView TSchlagView { get; set; }

        public double ZoomLevel
        {
            get => DModell.AktuelleSettings.TimeLineZoom;
            set
            {
                Debug.WriteLine($"Scrollviewer Width bevor: {scrollViewer.ActualWidth}");

                var zoomLevelAlt = DModell.AktuelleSettings.TimeLineZoom;

                DModell.AktuelleSettings.TimeLineZoom = value;
                // The zoom is stored in the settings and saved at once, so the getter reads it
                // back from there.
                DModell.AktuelleSettings.Speichern(true, true, null);

                NotifyPropertyChanged("ZoomLevel");

                //refresh einzelne Objekte
                foreach (TimelineSchlag ts in TSchlagListe)
                {
                    foreach (TimelineSatz tsa in ts.SatzListe)
                    {
                        tsa.OnZoomlevelChange();
                    }
                }
                OnPropertyChanged("DetailZoom");
                OnPropertyChanged("DetailZahlZoom");
                OnPropertyChanged("TagBreite");
                OnPropertyChanged("TagXPos");

                Thread.Sleep(10); // warten auf render

                Debug.WriteLine($"Scrollviewer Width danach: {scrollViewer.ActualWidth}");

                // Only zooming out widens the scroll area: going from 1.0 to 0.5 with an
                // ActualWidth of 800 gives 800 * 2 = 1600. Zooming in leaves ScrollWidth as it
                // was.
                if (zoomLevelAlt > value)
                {
                    var mult = zoomLevelAlt / value;

                    ScrollWidth = scrollViewer.ActualWidth * mult;
                }
            }
        }

        public double DetailZoom => 1 / ZoomLevel;

        public double DetailZahlZoom
        {
            get
            {
                // Below zoom 0.5 the number scale is damped: zoom 0.4 gives 0.8 / 0.4 = 2 instead
                // of 2.5.
                if (ZoomLevel < 0.5)
                    return 0.8 / ZoomLevel;
                else
                    return 1 / ZoomLevel;
            }
        }

        private DateTime? zielDatum;
        public DateTime? ZielDatum
        {
            get { return zielDatum is null ? DateTime.Now : zielDatum; }
            set
            {
                zielDatum = value;
                NotifyPropertyChanged("ZielDatum");
                // Setting a date also scrolls to it; null only clears the stored value.
                if (value is not null) tagesPosition((DateTime)value);
            }
        }

        private void tagesPosition(DateTime datum)
        {
            if (ScrollWidth == double.NaN) return;

            int position;

            // Dates before AktuellesJahr are shifted the same way, less the length of their year.
            // Dates in later years are shifted by 182, e.g. 1 Feb gives 32 + 182 = 214.
            if (datum.Year < AktuellesJahr) position = datum.DayOfYear + 182 - (DateTime.IsLeapYear(datum.Year) ? 366 : 365);
            else position = datum.DayOfYear + 182;
            // With scrollWidth 700 and DayWidth 10 this is 49 days, so 1 Feb of AktuellesJahr, at
            // position 214, gives a ScrollPos of (214 - 49) * 10 = 1650.
            int scrollHalb = Convert.ToInt32(scrollWidth / DayWidth * 0.7);

            ScrollPos = (position - scrollHalb) * DayWidth;
        }

        private void einrichten()
        {
            if (aktuellesJahr == 0) return;

            refreshFiler();

            //Zieldatum ist immer heute
            try
            {
                // Today's day and month are moved into the harvest year; for 29 February in a
                // non-leap year the constructor throws, and the current date is used instead.
                ZielDatum = new DateTime(aktuellesJahr, DateTime.Now.Month, DateTime.Now.Day);
            }
            catch
            {
                ZielDatum = DateTime.Now;
            }

            //Monate
            MonatsListe.Clear();

            var jahr = aktuellesJahr;

            // The header covers July to December of the previous year and all of the harvest year,
            // 6 + 12 = 18 months, with one Tagvalue per calendar day.
            for (int j = jahr - 1; j <= jahr; j++)  //Platzhaltjahr + akt
            {
                var firstMonat = j == aktuellesJahr ? 1 : 7;
                for (int i = firstMonat; i <= 12; i++)
                {
                    Monat m = new Monat(i, j, this);
                    var monatsLength = DateTime.DaysInMonth(j, i);
                    for (int t = 1; t <= monatsLength; t++)
                    {
                        DateTime lDateTime = new DateTime(j, i, t);
                        m.Tage.Add(new Monat.Tagvalue(lDateTime));
                    }
                    MonatsListe.Add(m);
                }
            }

            OnPropertyChanged("MonatsListe");
        }

        public class Monat
        {
            public List<Tagvalue> Tage { get; set; } = new List<Tagvalue>();

            public Monat(int nummer, int jahr, VmTimeline vm)
            {
                Jahr = jahr;
                Nummer = nummer;
                Parent = vm;
            }

            /// <summary>
            /// Gives the full, unabbreviated month name in the current culture.
            /// </summary>
            public string Name { get => Microsoft.VisualBasic.DateAndTime.MonthName(Nummer, false); set { } }
            public int Jahr { get; set; }
            public int Nummer { get; set; }
            public VmTimeline Parent { get; set; }

            public class Tagvalue
            {
                public Tagvalue(DateTime datum)
                {
                    Datum = datum;
                }

                private DateTime Datum { get; set; }

                public int Tag { get => Datum.Day; }

                public bool Sonntag => Datum.DayOfWeek == DayOfWeek.Sunday;

                /// <summary>
                /// Every day has the same width, the global field width.
                /// </summary>
                public double TagBreite => Systemvaribalen.FeldBreite;
            }
        }

        private System.Windows.Controls.ScrollViewer scrollViewer;
        internal void SetUserControl(ucTimeline uc)
        {
            scrollViewer = uc.scroVDatum;
        }

        private double scrollPos;
        public double ScrollPos
        {
            get => scrollPos;
            set
            {
                // Each lane reads the position from here, so every lane is told to re-raise it;
                // the today line moves as well, hence TagXPos.
                scrollPos = value;
                NotifyPropertyChanged("ScrollPos");

                //refresh einzelne Objekte
                foreach (TimelineSchlag ts in TSchlagListe)
                {
                    foreach (TimelineSatz tsa in ts.SatzListe)
                    {
                        tsa.OnScrollPosChange();
                    }
                }
                OnPropertyChanged("TagXPos");
            }
        }

        private double listWidth;
        public double ListWidth
        {
            get => listWidth;
            set
            {
                listWidth = value;
            }
        }

        internal void OnResize()
        {
            Debug.WriteLine($"Scrollviewer Width: {scrollViewer.ActualWidth}");
            // Resets the scroll width to the rendered width, dropping any widening that the zoom
            // setter applied.
            ScrollWidth = scrollViewer.ActualWidth;
        }

        private double scrollWidth;
        public double ScrollWidth
        {
            get => scrollWidth;
            set
            {
                // NaN widths are ignored, and the old width stays.
                if (double.IsNaN(value)) return;
                scrollWidth = value;
                NotifyPropertyChanged("ScrollWidth");
                OnPropertyChanged("TagXPos");
                foreach (TimelineSchlag ts in TSchlagListe)
                {
                    foreach (TimelineSatz tsa in ts.SatzListe)
                    {
                        tsa.OnScrollWidth();
                    }
                }
            }
        }

        public double DayWidth => Systemvaribalen.FeldBreite;

        /// <summary>
        /// Uses the same day numbering as tagesPosition, shifted one day to the right, taken as an
        /// offset from ScrollPos and scaled by zoom: day 214, DayWidth 10, ScrollPos 1650 and zoom
        /// 0.5 give (2150 - 1650) * 0.5 = 250. Reading it also sets ShowTagesLinie, which is false
        /// when the result is negative.
        /// </summary>
        public double TagXPos
        {
            get
            {
                int position;
                DateTime now = DateTime.Now;
                if (now.Year < AktuellesJahr)
                {
                    position = now.DayOfYear + 182 - (DateTime.IsLeapYear(now.Year) ? 366 : 365);
                }
                else
                {
                    position = now.DayOfYear + 182;
                }

                double tagPosInJahr = (position + 1) * DayWidth;

                var posX = (tagPosInJahr - ScrollPos) * ZoomLevel;

                ShowTagesLinie = (posX < 0) ? false : true;
                OnPropertyChanged("ShowTagesLinie");

                return posX;
            }
        }

        /// <summary>
        /// This is the on-screen day width after zoom, e.g. 10 * 0.5 = 5.
        /// </summary>
        public double TagBreite => DayWidth * ZoomLevel;

        public bool ShowTagesLinie { get; set; }
    }
}
