/*
 * Lets the user edit the colours of the crops grown in the current year and undo the edits on
 * cancel. ShowFarben collects the distinct main crops of the current year's Schläge into the bound
 * AktuelleKulturen and keeps clones as a backup. It then opens a modal dialog, and afterwards
 * either saves every listed crop or copies the backed-up colours back onto the live objects.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using static Datenmodel.GrundDaten.Kulturen;
using static Datenmodel.GrundDaten.Schlaege;
using DatenVerwaltung;
using BraroRel.Formulare;

namespace BraroRel.Modelle
{
    internal class VmKulturFarben : ViewModelMaster
    {
        internal bool ShowFarben()
        {           
            // The year filter ignores the Betrieb, so crops of every Betrieb count. Grouping by
            // Hauptkultur and keeping only the keys yields each crop once.
            var Res = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(s => s.Erntejahr == DModell.AktuellesJahr).ToList().GroupBy(s => s.Hauptkultur).Select(g => g.Key);
            // The collection is cleared instead of replaced, so bindings to the same instance keep
            // working.
            AktuelleKulturen.Clear();

            List<Kultur> Backup = new List<Kultur>();

            foreach (Kultur K in Res)
            {
                AktuelleKulturen.Add(K);
                // Clones are taken before the dialog can change anything, which makes them the
                // restore source on cancel.
                Backup.Add((Kultur)K.Clone());
            }
            fwpKulturFarben wp = new fwpKulturFarben();
            wp.DataContext= this;
            wp.Owner = DModell.MainWindow;
            var Res2 = wp.ShowDialog();
            if (Res2.HasValue && Res2.Value)
            {
                foreach (Kultur K in AktuelleKulturen)
                {
                    K.Speichern();
                }
            }
            else
            {
                // On cancel or close, only Farbe is restored, matched by Id. Other edited fields
                // stay changed in memory without being saved.
                foreach (Kultur K in Backup)
                {
                    var Org = AktuelleKulturen.FirstOrDefault(a => a.Id == K.Id);
                    if (Org != null )
                    {
                        Org.Farbe = K.Farbe; 
                    }
                }
            }
            // True only when the dialog ended with OK and the crops were saved.
            return Res2.HasValue && Res2.Value;
        }
        public ObservableCollection<Kultur> AktuelleKulturen { get; set; } = new ObservableCollection<Kultur>();
    }
}
