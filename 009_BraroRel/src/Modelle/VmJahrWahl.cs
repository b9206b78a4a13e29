/*
 * Asks the user for a year through a dialog and returns it, or 0 on cancel; the dialog binds to
 * Jahresliste as the choices and to AktuellesJahr as the selection.
 */
using Datenmodel;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

namespace BraroRel.Modelle
{
    public class VmJahrWahl : ViewModelMaster
    {
        public int AktuellesJahr { get; set; }
        public bool NurRotesGebiet { get; set; }

        public int ShowJahrWaehlen()
        {
            // Clearing first keeps repeated calls from stacking entries; the loop adds four years,
            // from the current one down to current minus three.
            Jahresliste.Clear();

            for (int y = System.DateTime.Now.Year; y >= System.DateTime.Now.Year - 3; y--)
                Jahresliste.Add(y);

            AktuellesJahr = System.DateTime.Now.Year - 1;
 
            // With current year Y, a model year of Y-5 is appended and preselected, while Y-2 is
            // already listed and the default stays Y-1.
            if (DModell.AktuellesJahr < System.DateTime.Now.Year)
            {
                if(!Jahresliste.Contains(DModell.AktuellesJahr))
                {
                    Jahresliste.Add(DModell.AktuellesJahr);
                    AktuellesJahr = DModell.AktuellesJahr;
                }
            }

            BraroRel.Formulare.fwpJahrWahl f = new BraroRel.Formulare.fwpJahrWahl();
            f.Owner = DModell.MainWindow;
            f.DataContext = this;

            if (f.ShowDialog().GetValueOrDefault())
            {
                return AktuellesJahr;
            }

            return 0;
        }
        public System.Collections.ObjectModel.ObservableCollection<int> Jahresliste { get; set; } = new System.Collections.ObjectModel.ObservableCollection<int>();
    }
}
