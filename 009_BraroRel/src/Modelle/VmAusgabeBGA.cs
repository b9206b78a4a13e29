/*
 * Builds the choice lists for a delivery-note printout, turns the chosen entry into a date range,
 * and opens the resulting PDF. Init fills Jahre with two fixed entries, Id -1 "Zeitraum wählen"
 * and Id 0 "Alle Daten", then one entry per year that has a displayed WdZuAbgangMenge movement. It
 * preselects the current year, or else "Alle Daten". It also makes sure a placeholder business
 * with key Guid.Empty is in the shared business list, and that placeholder is the starting
 * Partner. OnPrint passes AktuellesJahr, Von and Bis through Zeitraum.Bestimmen, hands the range
 * and Partner to Kontenblatt.create, and opens the returned file.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Data;
using BraroRel.Ansichten.Biogas;
using ProFluraPrint;
using static DatenVerwaltung.Betriebsdaten.BetriebeVW;
using System.Diagnostics;
using static Datenmodel.Betriebsmittel.ZuAbgaengeMengen;
using static Datenmodel.Betriebsmittel.WDZuAbgaengeMengen;
using Datenmodel;
using static Datenmodel.GrundDaten.Betriebe;
using static Datenmodel.GrundDaten.Kontakte;

namespace BraroRel.Modelle
{
    public class VmAusgabeBGA : ViewModelMaster
    {
        public List<VmBiogasMain.Item> Jahre { get; set; } = new List<VmBiogasMain.Item>();
        private VmBiogasMain.Item _AktuellesJahr;
        /// <summary>
        /// A public field rather than a property, so it raises no change notification; OnPrint
        /// passes it on as the abgabe flag of Kontenblatt.create.
        /// </summary>
        public bool NurAbgabe = false;
        /// <summary>
        /// True only while the entry with Id -1 is selected; only the AktuellesJahr setter changes
        /// it.
        /// </summary>
        public bool ZeigeVonBis { get; set; } = false;

        public VmAusgabeBGA()
        {
            Init();
        }


        #region AktuellesJahr: VmBiogasMain.Item
        public VmBiogasMain.Item AktuellesJahr
        {
            get { return _AktuellesJahr; }
            set 
            { 
                _AktuellesJahr = value;
                // The setter reads value.Id, so value must not be null.
                ZeigeVonBis = _AktuellesJahr.Id == -1;
                // Only ZeigeVonBis is announced here; no notification for AktuellesJahr itself is
                // raised.
                OnPropertyChanged(nameof(ZeigeVonBis));
            }
        } 
        #endregion

        #region PartnerView: ListCollectionView
        public ListCollectionView PartnerView
        {
            get;
            set;
        } 
        
        public Datenmodel.GrundDaten.Betriebe.Betrieb Partner { get; set; }
        public DateTime? Von { get; set;}
        public DateTime? Bis { get; set; }
        #endregion

        public void OnPrint()
        {
            Drucke(NurAbgabe);
        }

        private void Drucke(bool abgabe)
        {
            Kontenblatt KB = new Kontenblatt("Lieferschein.PDF");
            DateTime von, bis;
            // The range always comes from Zeitraum.Bestimmen, so the same rules apply wherever a
            // period is derived.
            Zeitraum.Bestimmen(AktuellesJahr, Von, Bis, out von, out bis);


            string filename = KB.create(DModell.AktuellerBetrieb, Partner, von, bis, abgabe);

            ProcessStartInfo startInfo = new ProcessStartInfo()
            { FileName = filename, UseShellExecute = true };

            // UseShellExecute = true opens the file with the program the system associates with
            // its type, instead of starting it as an executable.
            Process.Start(startInfo);
        }

        /// <summary>
        /// The period of the chosen entry of Jahre; Kontenblatt takes both ends as whole days.
        /// Nested and free of WPF types, so it runs without WPF.
        /// </summary>
        public static class Zeitraum
        {
            public static void Bestimmen(VmBiogasMain.Item AktuellesJahr, DateTime? Von, DateTime? Bis, out DateTime von, out DateTime bis)
            {
                // With Id -1 both Von and Bis must be set; Value on an empty DateTime? throws
                // InvalidOperationException.
                if (AktuellesJahr.Id == -1)
                {
                    von = Von.Value;
                    bis = Bis.Value;
                }
                else if (AktuellesJahr.Id == 0)
                {
                    // "All data" is bounded to 1 Jan 2000 through 1 Jan 2100, so movements outside
                    // that span are left out.
                    von = DateTime.Parse($@"01.01.2000");
                    bis = DateTime.Parse($@"01.01.2100");
                }
                else
                {
                    // The year ends on 31 December, so a movement on New Year's Day counts in
                    // the following year only.
                    von = DateTime.Parse($@"01.01.{AktuellesJahr.Id}");
                    // Example: Id 2023 gives von = 1 Jan 2023 and bis = 31 Dec 2023, both at
                    // midnight.
                    bis = new DateTime(AktuellesJahr.Id, 12, 31);

                }
            }
        }

        private void Init()
        {
            Jahre.Add(new VmBiogasMain.Item() {Id = -1, Name = "Zeitraum wählen" });
            Jahre.Add(new VmBiogasMain.Item() { Id = 0, Name = "Alle Daten" });

            // After sorting by date descending, GroupBy keeps the order of first appearance, so
            // each year appears once, newest first. Example: movements dated Mar 2024, Jan 2024
            // and Nov 2023 give 2024, then 2023.
            var years = DModell.Betriebsmittel.ZuAbGaenge.BewegungsListe.Values.Where(j => j is WdZuAbgangMenge && j.Anzeigen)
                .OrderByDescending(j => j.Datum).GroupBy(j => j.Datum.Year).Select(jahr => jahr.Key);
            foreach (var j in years)
            {
                Jahre.Add(new VmBiogasMain.Item() {Id = j, Name = $@"Jahr {j}"});
                // If the current year has no movements, no year entry is preselected here.
                if (j == DateTime.Now.Year) AktuellesJahr = Jahre.Last();
            }

            // Jahre[1] is the fixed "Alle Daten" entry.
            if (AktuellesJahr == null) AktuellesJahr = Jahre[1];


            // The placeholder is added to the shared list only once; later instances reuse the
            // same object as Partner.
            if (DModell.Grunddaten.Betriebe.BetriebsListe.ContainsKey(Guid.Empty) ==false)
                            {
                                Datenmodel.GrundDaten.Betriebe.Betrieb betrieb = new Datenmodel.GrundDaten.Betriebe.Betrieb(DModell.Grunddaten.Betriebe);
                                betrieb.Id = Guid.Empty;
                                betrieb.Kontakt = new Datenmodel.GrundDaten.Kontakte.Kontakt(DModell.Grunddaten.Kontakte);
                                betrieb.Kontakt.Name = " Alle ";
                                betrieb.Kontakt.Id = Guid.Empty;
                                DModell.Grunddaten.Betriebe.BetriebsListe.Add(Guid.Empty, betrieb);
                                Partner = betrieb;
            }
            else
                            {
                                Partner = DModell.Grunddaten.Betriebe.BetriebsListe[Guid.Empty];
            }


                            // Partner is an auto-property, so the change is announced explicitly
                            // for the binding.
                            NotifyPropertyChanged("Partner");

            // The view works over the shared list's DataCollection, so the placeholder added above
            // appears in it; ShowAlle and ShowPartner control what the filter lets through.
            PartnerView = new ListCollectionView(DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection);
                            var filter = new BetriebeFilter();
                            filter.ShowAlle = true;
                            filter.ShowPartner = true;
                            PartnerView.Filter = filter.Filter;
                            PartnerView.SortDescriptions.Add(new SortDescription("Name", ListSortDirection.Ascending));

            
        }
    }
}
