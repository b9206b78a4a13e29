/*
 * Builds the timeline row for one Schlag: one TimelineSatz lane per Satz not marked deleted,
 * exposed through SatzView.
 */
using Datenmodel;
using static Datenmodel.GrundDaten.Saetze;
using static Datenmodel.GrundDaten.Schlaege;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Data;

namespace BraroRel.Ansichten.Schlag.Timeline
{
    public class TimelineSchlag : ViewModelMaster
    {
        internal VmTimeline parent;

        public List<TimelineSatz> SatzListe { get; set; } = new List<TimelineSatz>();

        public TimelineSchlag(Datenmodel.GrundDaten.Schlaege.Schlag schlag, VmTimeline p)
        {
            Schlag = schlag;
            parent = p;

            if (schlag.SatzListe != null && schlag.SatzListe.Count > 0) //Schläge in den DB ohne Sätze
            {
                foreach (Satz s in schlag.SatzListe)
                {
                    // If every Satz is deleted, the row gets no lanes, since the placeholder below
                    // is made only when the list is null or empty.
                    if (!s.geloescht) SatzListe.Add(new TimelineSatz(schlag, s, this, false));
                }
            }
            else
            {
                // A Schlag without Sätze gets one placeholder Satz with its main culture and area,
                // and NurSchlag true, so the lane shows only the culture.
                Satz satz = new Satz(null);
                satz.Kultur = schlag.Hauptkultur;
                satz.Flaeche = schlag.Flaeche;
                TimelineSatz ts = new TimelineSatz(Schlag, satz, this, true);
                SatzListe.Add(ts);
            }
            SatzView = new ListCollectionView(SatzListe);
        }

        public Datenmodel.GrundDaten.Schlaege.Schlag Schlag { get; set; }

        public ListCollectionView SatzView { get; set; }
    }
}
