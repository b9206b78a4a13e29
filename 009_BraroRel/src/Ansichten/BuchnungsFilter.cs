/*
 * Decides whether a booking assignment should be shown, letting it pass only when its status is
 * enabled by one of the flags and, if set, its record matches Satz. Filter takes any object and
 * rejects everything that is not a BuchungsZuordnung.
 */
namespace BraroRel.Ansichten
{
    public class BuchnungsFilter
    {
        /// <summary>
        /// By default only booked entries pass, since every other status flag starts false.
        /// </summary>
        public bool statusGebucht { get; set; } = true;

        public bool stautsAutodok { get; set; } = false;

        public bool statusPlanung { get; set; } = false;

        public bool statusAuftrag { get; set; } = false;
        public bool statusVorlaeufig { get; set; } = false;

        /// <summary>
        /// While null, no record restriction applies.
        /// </summary>
        public Datenmodel.GrundDaten.Saetze.Satz Satz { get; set; } = null;

        public bool Filter(object item)
        {
            if (item is Datenmodel.Buchen.BuchungsZuordnung bz)
            {
                if (bz.geloescht)
                    return false;
                // A deleted parent Sammelbuchung hides all its assignments.
                if (bz.Sammelbuchung.geloescht)
                    return false;
                // Starts false, so a status whose flag is off is rejected.
                bool erfolg = false;
                if (bz.Sammelbuchung.Status == Datenmodel.Buchen.BuchungsStatus.Gebucht)
                    if (this.statusGebucht)
                        erfolg = true;
                if (bz.Sammelbuchung.Status == Datenmodel.Buchen.BuchungsStatus.Auftrag)
                    if (this.statusAuftrag)
                        erfolg = true;
                if (bz.Sammelbuchung.Status == Datenmodel.Buchen.BuchungsStatus.Planung)
                    if (this.statusPlanung)
                        erfolg = true;
                if (bz.Sammelbuchung.Status == Datenmodel.Buchen.BuchungsStatus.MitarbeiterVorlaeufig)
                    if (this.statusVorlaeufig)
                        erfolg = true;
                // Relies on enum order: every status from VorschlagAutodoku through
                // VorschlagAutodokuAuftragLaeuft is governed by the single stautsAutodok flag.
                if (bz.Sammelbuchung.Status >= Datenmodel.Buchen.BuchungsStatus.VorschlagAutodoku &&
                    bz.Sammelbuchung.Status <= Datenmodel.Buchen.BuchungsStatus.VorschlagAutodokuAuftragLaeuft)
                    if (this.stautsAutodok)
                        erfolg = true;
                // Can only reject: with Satz Id 5 and an item whose Satz has Id 7, the result is
                // false even if its status matched, while an item without Satz is kept.
                if (Satz != null && bz.Satz != null)
                    if(bz.Satz.Id != Satz.Id)
                        erfolg = false;

                return erfolg;
            }
            else
                return false;
        }
    }
}
