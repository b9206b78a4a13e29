/*
 * Keeps the parent view's multi-selection of plots in sync with a list of BuchungsZuordnung
 * entries that carry an order number (Reihung). SetSchlagListe adds an entry for each newly
 * selected plot, drops entries for deselected plots and groups the selection by main crop into
 * AuswahlUmfang. ReihungsView shows the entries sorted by Reihung; Down and Up swap the current
 * entry with a neighbour, then ReihungsNummern renumbers and, in map layout, redraws the numbers
 * on the map. Clear undoes all of this, and ReihungsView must exist before UpEnable,
 * AktuellerIndex, Up or Down are used.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using Datenmodel;
using Datenmodel.Buchen;
using static Datenmodel.GrundDaten.Kulturen;
using static Datenmodel.GrundDaten.Schlaege;
using MapViewer;

namespace BraroRel.Ansichten.Schlag;


public class VmMultiwahl : ViewModelMaster {
    public VmSchlagMain Parent { get; set; }
    /// <summary>
    /// Counts up for each new entry and is not reset by Clear, so a new entry starts behind all
    /// earlier ones until ReihungsNummern compacts the numbers.
    /// </summary>
    private int lastId = 0;

    //das ist die eigentliche Schlagliste 
    internal List<Datenmodel.GrundDaten.Schlaege.Schlag> SchlagListe = new List<Datenmodel.GrundDaten.Schlaege.Schlag>();

    //für die internenen Operationen dieser Ansicht
    private ObservableCollection<BuchungsZuordnung> Zuordnungen = new ObservableCollection<BuchungsZuordnung>();
    /// <summary>
    /// Position of the current row in ReihungsView, set through AktuellerIndex and used by Down and
    /// Up.
    /// </summary>
    private int aktuellerIndex = 0;

    #region Eigenschaften
    public bool ZeigeGesamtWerte { get; set; } = false;

    public ObservableCollection<AufragUmfang> AuswahlUmfang { get; set; } = new ObservableCollection<AufragUmfang >();

    public VmMultiwahl(VmSchlagMain P) {
        Parent = P;
    }

    internal void SetSchlagListe(ObservableCollection<Datenmodel.GrundDaten.Schlaege.Schlag> schlagListe) {

        Parent.OnRemoveOptExakteKosten();

        //die liste Leeren wen schon was vorhanden ist
        SchlagListe.Clear();

        //erst positif auffüllen
        foreach (Datenmodel.GrundDaten.Schlaege.Schlag schlag in schlagListe) {
            SchlagListe.Add(schlag);
            // Plots that already have an entry keep it and its Reihung; only new plots get one.
            if (!Zuordnungen.Any(z => z.Schlag.Id == schlag.Id)) {
                BuchungsZuordnung Z = new BuchungsZuordnung(Parent.DModell.Buchungen.BuchungsZuordnungen);
                lastId++;
                Z.Reihung = lastId;
                Zuordnungen.Add(Z);
                Z.Schlag = schlag;
            }
        }
        //dann einen negativen abgleich
        var bisherige = Zuordnungen.ToList();
        foreach (BuchungsZuordnung zuordnung in bisherige) {
            if (!schlagListe.Any(s => s.Id == zuordnung.Schlag.Id)) {
                Zuordnungen.Remove(zuordnung);

            }
        }
        // Von oben kommt die Liste in 'Zuordnungen' die muss wohl sortiert sein und so
        if (ReihungsView == null)
            ReihungsView = new ListCollectionView(Zuordnungen);
        ReihungsNummern();

        #region NEU:
        OnPropertyChanged(nameof(DownEnable));
        OnPropertyChanged(nameof(UpEnable));
        OnPropertyChanged(nameof(GesamtAnzahl));
        OnPropertyChanged(nameof(GesamtFlaeche));
        OnPropertyChanged(nameof(ReihungsView));


        // One plot hides the totals; two or more show them.
        ZeigeGesamtWerte = GesamtAnzahl > 1;
        OnPropertyChanged(nameof(ZeigeGesamtWerte)); // Abfrage Gesamtanzahl/Gesamtfläche


        // zur Ermittelung der Kulturen
        AuswahlUmfang.Clear();
        // Plots with crops A, A, B and areas 2, 3, 1 give A with count 2 and area 5, and B with
        // count 1 and area 1.
        var Gruppe = schlagListe
            .GroupBy(slg => slg.Hauptkultur)
            .Select(g => new AufragUmfang(g.Key, anzahl: g.Count(), flaeche: g.Sum(s => s.Flaeche)));

        foreach (var umfang in Gruppe) {
            if (!AuswahlUmfang.Any(a => a.Kultur == umfang.Kultur)) {
                AuswahlUmfang.Add(new AufragUmfang(umfang.Kultur, umfang.Anzahl, umfang.Flaeche));
            }
        }
        #endregion //NEU
    }

    // Alle Auswahlen beenden
    internal void Clear() {
        // Read before the lists are cleared so this plot can be made current again below.
        Datenmodel.GrundDaten.Schlaege.Schlag schlagOriginal = SchlagListe.FirstOrDefault();

        // Each selected plot is removed from the map selection before the entries are dropped.
        foreach (BuchungsZuordnung item in Zuordnungen) {
            Parent.MapViewSchlagwahl.AddRemoveSchlag(item.Schlag, false, false);
        }

        Parent.MapViewSchlagwahl.NummernClear();
        Zuordnungen.Clear();
        SchlagListe.Clear();
        AuswahlUmfang.Clear();
        Parent.MWahl.Clear();
        ReihungsView = null;
        aktuellerIndex = 0;

        OnPropertyChanged(nameof(DownEnable));
        OnPropertyChanged(nameof(UpEnable));
        OnPropertyChanged(nameof(GesamtAnzahl));
        OnPropertyChanged(nameof(GesamtFlaeche));
        OnPropertyChanged(nameof(ReihungsView));


        if (schlagOriginal != null && Parent.Layout.SchlagAnsicht == SchlagAnsichten.SchlagKlassisch) {
            Parent.UCSchlag.lstSchlaege.SelectedItems.Clear();
            Parent.AktuellerSchlag = schlagOriginal;
        }
    }

    #region Reihungsfunktionen
    public ListCollectionView ReihungsView { get; set; }

    public bool DownEnable => Zuordnungen.Count > 1 && aktuellerIndex > 0;

    /// <summary>
    /// True only if the current row is not the last one in the view.
    /// </summary>
    public bool UpEnable => Zuordnungen.Count > 1 && aktuellerIndex < ReihungsView.Count - 1;

    public int GesamtAnzahl => Zuordnungen.Count;
    public double GesamtFlaeche {
        get {
            // Each read resets and refills the parent's third FlaechenInfo entry, so raising
            // PropertyChanged for GesamtFlaeche also updates that entry; entries without a Schlag
            // are skipped.
            Parent.FlaechenInfo[2].Flaeche = 0;
            Parent.FlaechenInfo[2].Anzahl = 0;
            double ret = 0;
            foreach (BuchungsZuordnung item in Zuordnungen) {
                if (item.Schlag != null) {
                    ret += item.Schlag.Flaeche;
                    Parent.FlaechenInfo[2].Anzahl++;
                }
            }
            Parent.FlaechenInfo[2].Flaeche = ret;
            Parent.FlaechenInfo[2].OnAktuall();
            return ret;
        }
    }

    public int AktuellerIndex {
        get => aktuellerIndex;
        set {
            aktuellerIndex = value;
            // The value is stored even when out of range, but the button states are only refreshed
            // for a valid row.
            if (value >= 0 && value < ReihungsView.Count) {
                NotifyPropertyChanged(nameof(DownEnable));
                NotifyPropertyChanged(nameof(UpEnable));
            }
        }
    }

    /// <summary>
    /// Needs a row above, as DownEnable checks: with Reihung 3 at index 2 and 2 at index 1, the two
    /// become 2 and 3 and the re-sort swaps them; aktuellerIndex itself is not moved.
    /// </summary>
    public void Down() {
        BuchungsZuordnung selected = ReihungsView.GetItemAt(aktuellerIndex) as BuchungsZuordnung;
        BuchungsZuordnung other = ReihungsView.GetItemAt(aktuellerIndex - 1) as BuchungsZuordnung;

        selected.Reihung -= 1;
        other.Reihung += 1;
        ReihungsNummern();
    }
    public void Up() {
        BuchungsZuordnung selected = ReihungsView.GetItemAt(aktuellerIndex) as BuchungsZuordnung;
        BuchungsZuordnung other = ReihungsView.GetItemAt(aktuellerIndex + 1) as BuchungsZuordnung;

        selected.Reihung += 1;
        other.Reihung -= 1;
        ReihungsNummern();
    }
    private void ReihungsNummern() {
        ReihungsView.SortDescriptions.Clear();
        ReihungsView.SortDescriptions.Add(new SortDescription("Reihung", ListSortDirection.Ascending));
        // Read after the sort is set, so numbering follows the current order; gaps left by removed
        // plots close, e.g. 1, 3, 4 become 1, 2, 3.
        List<BuchungsZuordnung> Z = ReihungsView.Cast<BuchungsZuordnung>().ToList();
        for (int i = 0; i < Z.Count; i++) {
            Z[i].Reihung = i + 1; // Indexierung beginnt bei 0, Reihungsnummern typischerweise bei 1
        }

        ReihungsView.Refresh(); // Aktualisiert die Ansicht

        // Map numbers are only cleared and redrawn in map layout.
        if (Parent.Layout.SchlagAnsicht == SchlagAnsichten.SchlagMap) {
            Parent.MapViewSchlagwahl.NummernClear();
            foreach (var z in Z) {
                Parent?.MapViewSchlagwahl.ReihungsNummer(z.Schlag, z.Reihung);
            }
        }
    }
    #endregion //ReihungsFunktionen  

    #endregion //Eigenschaften

    /// <summary>
    /// One row per main crop with the number of selected plots and their summed area.
    /// </summary>
    public class AufragUmfang {
        public Kultur Kultur { get; set; }
        public int Anzahl { get; set; }
        public double Flaeche { get; set; }

        public AufragUmfang(Kultur kultur, int anzahl, double flaeche) {
            Kultur = kultur;
            Anzahl = anzahl;
            Flaeche = flaeche;
        }


    }
}
