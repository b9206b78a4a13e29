/*
 * Lets the user pick one or more businesses and returns them. ShowWahl filters the model's
 * business list and wraps each match in an AusBetrieb that carries a selection flag. It then binds
 * itself to a selection dialog whose checkboxes write into those flags, and it collects the
 * flagged entries after the dialog closes.
 */
using System.Collections.Generic;
using System.Linq;
using static Datenmodel.GrundDaten.Betriebe;

namespace BraroRel.Modelle
{
    class VmBetriebswahl : ViewModelMaster
    {
        public List<Betrieb> ShowWahl()
        {
            List<Betrieb> betriebe = new List<Betrieb>();

            // Only displayable, non-partner businesses with a non-blank name pass; a null
            // BetriebsTyp makes the ?. comparison null != 10, which is true, so untyped businesses
            // are kept.
            foreach (Betrieb b in DModell.Grunddaten.Betriebe.BetriebsListe.Values.Where(e => e.Anzeigen && !e.IstPartner 
                                                                                 && e.BetriebsTyp?.Id != 10 
                                                                                 && !string.IsNullOrWhiteSpace(e.Name)))
                BetriebsListe.Add(new AusBetrieb(b));

            // A single candidate is returned at once without a dialog, while zero candidates still
            // open it.
            if (BetriebsListe.Count == 1)
            {
                betriebe.Add(BetriebsListe[0].Betrieb);
                return betriebe;
            }


            BraroRel.Formulare.fwpBetriebeWaehlen fwp = new BraroRel.Formulare.fwpBetriebeWaehlen();
            fwp.Owner = DModell.MainWindow;
            fwp.DataContext = this;
            if ((bool)fwp.ShowDialog())
            {
                foreach(AusBetrieb ab in BetriebsListe)
                    if (ab.gewaehlt) 
                       betriebe.Add(ab.Betrieb);

                // Cancelling and confirming with nothing ticked both yield null, so callers never
                // get an empty list.
                if (betriebe.Count == 0)
                    return null;

                return betriebe;
            }

            return null;
        }

        public List<AusBetrieb> BetriebsListe { get; set; } = new List<AusBetrieb>();


        public class AusBetrieb
        {
            public AusBetrieb(Betrieb bet)
            {
                Betrieb = bet;
            }

            public bool gewaehlt { get; set; } = false;
            public Betrieb Betrieb { get; set; }
        }
    }
}
