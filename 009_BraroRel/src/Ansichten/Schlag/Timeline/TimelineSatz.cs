/*
 * Represents one lane of the timeline: one Satz of a Schlag, with a sorted, filtered view of that
 * Schlag's bookings. Zoom, scroll position and scroll width are not stored here but read through
 * parent.parent, the VmTimeline. That view model calls OnZoomlevelChange, OnScrollPosChange and
 * OnScrollWidth so the lane re-raises its bindings. When NurSchlag is true, the lane stands for a
 * Schlag without Sätze and shows only the culture name.
 */
using Datenmodel;
using Datenmodel.Buchen;
using Datenmodel.GrundDaten;
using static Datenmodel.GrundDaten.Saetze;
using static Datenmodel.GrundDaten.Schlaege;
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;

namespace BraroRel.Ansichten.Schlag.Timeline
{
    public class TimelineSatz : ViewModelMaster
    {
        internal TimelineSchlag parent;

        public double DetailHoehe { get; set; } = 22;

        private double controlWidth = 10;

        public TimelineSatz(Datenmodel.GrundDaten.Schlaege.Schlag schlag, Satz satz, TimelineSchlag p, bool nurschlag)
        {
            // parent must be assigned first, because OnBuchungenFiltern below reads the filter
            // through parent.parent.
            parent = p;
            Schlag = schlag;
            Satz = satz;
            NurSchlag = nurschlag;
            // All lanes of a Schlag wrap the same booking collection and differ only in the
            // filter, which is bound to this lane's Satz; the view is sorted by date, ascending.
            BuchungsView = new ListCollectionView(schlag.BuchungsZuordnungen.DataCollection);
            BuchungsView.SortDescriptions.Add(new SortDescription("Datum", ListSortDirection.Ascending));
            OnBuchungenFiltern(parent.parent.bFilter);

            //Details
            if (!DModell.AktuelleSettings.TimelineKompakt)
            {
                int max = 0;
                foreach (BuchungsZuordnung bz in BuchungsView)
                {
                    if (bz.Sammelbuchung.Details.Count > max) max = bz.Sammelbuchung.Details.Count;
                    // The height grows with the largest detail count seen so far: 3 details give 3
                    // * 13 + 32 = 71. With no bookings, or in compact mode, it stays at 22.
                    DetailHoehe = ((max) * 13) + (32);
                    OnPropertyChanged("DetailHoehe");
                }
            }
        }

        internal void OnBuchungenFiltern(BuchnungsFilter BF)
        {
            // The Satz is written into the shared filter object each time the view's predicate
            // runs, so every lane filters by its own Satz.
            BuchungsView.Filter = new Predicate<object>(o => { BF.Satz = Satz; return BF.Filter(o); });
        }

        public bool NurSchlag { get; set; }

        public Satz Satz { get; set; }
        public Datenmodel.GrundDaten.Schlaege.Schlag Schlag { get; set; }

        public double ScrollPos
        {
            // Falls back to 1 when the lane has no parent.
            get => parent != null ? parent.parent.ScrollPos : 1;
            set { }//Nur für Binding
        }

        public double FeldWidth
        {
            get => Systemvaribalen.FeldBreite * 550;
        }

        public double ZoomLevel
        {
            get => parent.parent.ZoomLevel;
        }

        public double DetailZoom
        {
            // This is the inverse of the zoom, e.g. zoom 0.5 gives 2.
            get => 1 / parent.parent.ZoomLevel;
        }

        public string Zeile1Text
        {
            get => NurSchlag ? Satz.Kultur.Name : Satz.Name;
        }

        public string Zeile2Text
        {
            get => NurSchlag ? "" : Satz.Kultur.Name;
        }

        public double ControlWidth => controlWidth;

        public GridLength Zeile2Height
        {
            // A NurSchlag lane has an empty second row sized Auto; otherwise that row takes star
            // size.
            get => NurSchlag ? new GridLength(0, GridUnitType.Auto) : new GridLength(1, GridUnitType.Star);
        }

        public ListCollectionView BuchungsView { get; set; }

        public double ScrollWidth => parent.parent.ScrollWidth;

        internal void OnScrollWidth()
        {
            OnPropertyChanged("ScrollWidth");
        }

        internal ScrollViewer scvSatz { get; set; }

        internal void OnScrollPosChange()
        {
            OnPropertyChanged("ScrollPos");
        }

        internal void OnZoomlevelChange()
        {
            OnPropertyChanged("ZoomLevel");
            OnPropertyChanged("DetailZoom");
        }
    }
}
