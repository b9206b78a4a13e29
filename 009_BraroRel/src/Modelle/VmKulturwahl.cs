/*
 * Asks the user to pick one main crop grown by the current Betrieb in the current year. ShowWahl
 * gathers the distinct Hauptkultur values of the displayed Schläge into KulturListe, preselects
 * the first one, and shows a modal dialog bound to this object. It returns the selection only when
 * the dialog is confirmed.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using static Datenmodel.GrundDaten.Kulturen;
using static Datenmodel.GrundDaten.Schlaege;
using DatenVerwaltung;
using BraroRel.Formulare;

namespace BraroRel.Modelle
{
    public class vmKulturwahl : ViewModelMaster
    {
        public Kultur ShowWahl()
        {
            // Only Schläge of the current Betrieb and year with Anzeigen set count. Grouping
            // yields each crop once.
            var Res = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(S => S.Betrieb == DModell.AktuellerBetrieb && S.Anzeigen && S.Erntejahr == DModell.AktuellesJahr).GroupBy(S => S.Hauptkultur);
            foreach (var r in Res)
                KulturListe.Add(r.Key);

            // Preselects the first crop. With an empty list, AktuelleKultur keeps its earlier
            // value, which is null on a new instance.
            if (KulturListe.Count > 0)
                AktuelleKultur = KulturListe[0];

            fwpKulturwahl wp = new fwpKulturwahl();
            wp.DataContext = this;
            wp.Owner = DModell.MainWindow;
            // Cancel or close returns null. OK returns whatever AktuelleKultur holds at that
            // moment.
            if (wp.ShowDialog() == true)
                return AktuelleKultur;
            else
                return null;

        }

        public Kultur AktuelleKultur
        {
            get;
            set;
        }

        public List<Kultur> KulturListe
        {
            get;
            set;
        } = new List<Kultur>();
    }

}
