/*
 * Supplies the layout values a WPF window binds to for the field view: grid column widths, column
 * and row spans, a border thickness and whether bookings are grouped. Most values are computed on
 * each read from the current settings, the display options in the base data and the width reported
 * through OnBreite. Setters and update methods therefore only store a setting and raise change
 * notifications for the dependent properties. The column count comes in through OnSpaltenZahl, and
 * changing the view mode calls back into the owning view model and its parent.
 */
using Datenmodel;
using ImExport;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;

namespace BraroRel.Ansichten.Schlag
{
    internal class LayoutMainwindow : ViewModelMaster
    {
        /// <summary>
        /// Owning view model; it supplies the booking view to regroup, the map switch and, through
        /// its own parent, the refresh of farms.
        /// </summary>
        private VmSchlagMain parent;
        private SchlagAnsichten schlagAnsicht = SchlagAnsichten.SchlagKlassisch;

        /// <summary>
        /// Number of detail columns last reported through OnSpaltenZahl, plus one when automatic
        /// documentation is on; it sets the width of DetailsColumn.
        /// </summary>
        private int SpaltenAnzahl = 0;

        public LayoutMainwindow(VmSchlagMain p)
        {
            parent = p;
        }

        /// <summary>
        /// Stored in the current settings, so the choice outlives this object; setting it also
        /// rebuilds the grouping of the parent's booking view.
        /// </summary>
        public bool gruppieren
        {
            get
            {
                return DModell.AktuelleSettings.AnzeigeGruppieren;
            }
            set
            {
                DModell.AktuelleSettings.AnzeigeGruppieren = value;

                // The booking view may not exist yet, in which case only the setting is stored and
                // the view picks it up later.
                if (parent.BuchungsView != null)
                {
                    parent.BuchungsView.GroupDescriptions.Clear();
                    // Grouping is cleared first so that switching on twice never adds a second
                    // group level on the same path.
                    if (value)
                    {
                        parent.BuchungsView.GroupDescriptions.Add(new PropertyGroupDescription("Sammelbuchung.Bereich"));
                    }
                }
                OnPropertyChanged("gruppieren");
                // detailBorder depends on gruppieren, so the binding has to be told to read it
                // again.
                OnPropertyChanged("detailBorder");
            }
        }

        /// <summary>
        /// Besides the mode itself, both column widths and IsSchlagAnsicht are re-announced,
        /// because all of them are derived from it.
        /// </summary>
        public SchlagAnsichten SchlagAnsicht { get { return schlagAnsicht; } set { schlagAnsicht = value; NotifyPropertyChanged("SchlagAnsicht"); OnPropertyChanged("Spalte1"); OnPropertyChanged("Spalte2");
                // Only the map mode needs the parent to prepare map data; the farm refresh below
                // runs on every change.
                if (schlagAnsicht == SchlagAnsichten.SchlagMap) parent.SchlagToMAP();
                OnPropertyChanged("IsSchlagAnsicht");
                parent.parent.OnBetriebe();
            } }

        public bool IsSchlagAnsicht
        {
            get { return schlagAnsicht == SchlagAnsichten.SchlagMap || schlagAnsicht == SchlagAnsichten.SchlagKlassisch; }
        }

        /// <summary>
        /// Classic mode sizes the first column to its content and gives the rest to the second; any
        /// other mode stretches the first and fixes the second at 675 pixels.
        /// </summary>
        public GridLength Spalte1
        {
            get
            {
                if (SchlagAnsicht == SchlagAnsichten.SchlagKlassisch) return new GridLength(0, GridUnitType.Auto);
                else return new GridLength(1, GridUnitType.Star);
            }
        }

        public GridLength Spalte2
        {
            get
            {
                if (SchlagAnsicht == SchlagAnsichten.SchlagKlassisch) return new GridLength(1, GridUnitType.Star);
                else return new GridLength(675, GridUnitType.Pixel);
            }
        }

        /// <summary>
        /// Notifies only on a real change, so repeated size events with the same width cause no
        /// rebinding of the spans.
        /// </summary>
        public void OnBreite(double val)
        {
            if (Breite != val)
            {
                Breite = val;
                OnPropertyChanged("Breite");
                OnPropertyChanged("colSpanDetails");
                OnPropertyChanged("colSpanKarte");
                OnPropertyChanged("rowSpanKarte");
                OnPropertyChanged("spalteKarte");
            }
        }

        #region Eigenshafte
        public double Breite { get; set; }

        /// <summary>
        /// When grouped, the group headers separate the rows, so no top line is drawn; otherwise a
        /// one-pixel top line is shown.
        /// </summary>
        public Thickness detailBorder
        {
            get
            {
                if(gruppieren) return new Thickness(0);
                else return new Thickness(0, 1, 0, 0);
            }
        }

        /// <summary>
        /// The four span and position values switch together on Kompakt, for example the map spans
        /// 12 rows in compact mode and 10 otherwise.
        /// </summary>
        public int colSpanDetails
        {
            get
            {
                if (Kompakt) return 4;
                else return 5;
            }       
        }

         public int colSpanKarte
        {
            get
            {
                if (Kompakt) return 2;
                else return 3;
            }      
        }

        public int rowSpanKarte
        {
            get
            {
                if (Kompakt) return 12;
                else return 10;
            }    
        }

        public int spalteKarte
        {
            get
            {
                if (Kompakt) return 4;
                else return 3;
            }
        }

        /// <summary>
        /// Writes the same setting that the Kompakt setter writes, then re-announces the column
        /// widths and, through Kompakt, the spans.
        /// </summary>
        public bool OhneDetail
        {
            get { return DModell.AktuelleSettings.SchlagKompakt; } 
            set
            {
                DModell.AktuelleSettings.SchlagKompakt = value;
                SpaltenLayoutUpdate();
                Kompakt = value;
            }
        }

        public void SpaltenLayoutUpdate()
        {
            OnPropertyChanged("DetailsColumn");
            OnPropertyChanged("DungColumn");
            OnPropertyChanged("SortenColumn");
            OnPropertyChanged("WartezeitColumn");
            OnPropertyChanged("DetailsMinWidth");
            OnPropertyChanged("DungMinWidth");
            OnPropertyChanged("SortenMinWidth");
            OnPropertyChanged("WartezeitMinWidth");
        }

        /// <summary>
        /// Reads true either when details are hidden or when the reported width exceeds 1100, e.g.
        /// a width of 1200 with details shown still gives the compact spans.
        /// </summary>
        public bool Kompakt
        { get { return OhneDetail || Breite > 1100; }
            set
            { 
                DModell.AktuelleSettings.SchlagKompakt = value; 
                OnPropertyChanged("colSpanDetails");
                OnPropertyChanged("colSpanKarte");
                OnPropertyChanged("rowSpanKarte");
                OnPropertyChanged("spalteKarte");
            }
        }
        #endregion
        #region Spalten in der Schlagsansicht Dynamisch
        /// <summary>
        /// Only DetailsColumn is re-announced here, since the other columns do not depend on the
        /// count.
        /// </summary>
        internal void OnSpaltenZahl(int anzahl)
        {
            SpaltenAnzahl = anzahl;
            if (DModell.ProgrammConfig.AutoDoku) SpaltenAnzahl++;
            OnPropertyChanged("DetailsColumn");
        }

        /// <summary>
        /// Each detail column gets 28 pixels plus a 3-pixel margin: 4 reported columns with
        /// automatic documentation on give 5 × 28 + 3 = 143 pixels.
        /// </summary>
        public GridLength DetailsColumn
        {
            get
            {
                if (OhneDetail)
                {
                    return new GridLength(0, GridUnitType.Pixel);
                }
                else
                {
                    int max = SpaltenAnzahl; 
                    return new GridLength(max * 28 + 3, GridUnitType.Pixel);
                }
            }
        }
        /// <summary>
        /// The minimum widths follow the same conditions as their columns, so a hidden column also
        /// loses its minimum width and really collapses.
        /// </summary>
        public double DetailsMinWidth
        {
            get
            {   
                if (OhneDetail)
                {
                    return 0;
                }
                else
                {
                    return 85;
                }
            }
        }

        public GridLength SortenColumn
        {
            get
            {
                if (OhneDetail || !DModell.Grunddaten.SchlagAnzeigeOptionen.Sorten)
                {
                    return  new GridLength(0, GridUnitType.Pixel);
                }
                else
                {
                    return  new GridLength(1, GridUnitType.Auto);
                }
            }
        }
        public double SortenMinWidth
        {
            get
            {   
                if (OhneDetail || !DModell.Grunddaten.SchlagAnzeigeOptionen.Sorten)
                {
                    return 0;
                }
                else
                {
                    return 40;
                }
            }
        }
        public GridLength WartezeitColumn
        {
            get
            {
                if (OhneDetail || !DModell.Grunddaten.SchlagAnzeigeOptionen.WZ)
                {
                    return new GridLength(0, GridUnitType.Pixel);
                }
                else
                {
                    return new GridLength(1, GridUnitType.Auto);
                }
            }
        }
        public double WartezeitMinWidth
        {
            get
            {   
                if (OhneDetail || !DModell.Grunddaten.SchlagAnzeigeOptionen.WZ)
                {
                    return 0;
                }
                else
                {
                    return 40;
                }
            }
        }
        /// <summary>
        /// The fertiliser column is shown if any one of the three need options is on, and hidden
        /// only when details are hidden or all three are off.
        /// </summary>
        public GridLength DungColumn
        {
            get
            {
                if (OhneDetail || (!DModell.Grunddaten.SchlagAnzeigeOptionen.DungBedarf && !DModell.Grunddaten.SchlagAnzeigeOptionen.RestBedarf && !DModell.Grunddaten.SchlagAnzeigeOptionen.PrestBedarf))
                {
                    return new GridLength(0, GridUnitType.Pixel);
                }
                else
                {
                    return new GridLength(1, GridUnitType.Auto);
                }
            }
        }
        public double DungMinWidth
        {
            get
            {   
                if (OhneDetail || (!DModell.Grunddaten.SchlagAnzeigeOptionen.DungBedarf && !DModell.Grunddaten.SchlagAnzeigeOptionen.RestBedarf && !DModell.Grunddaten.SchlagAnzeigeOptionen.PrestBedarf))
                {
                    return 0;
                }
                else
                {
                    return 40;
                }
            }
        }
        #endregion       
    }
}
