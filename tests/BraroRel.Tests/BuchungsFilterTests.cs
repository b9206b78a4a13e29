/*
 * Builds single Pflanzenschutz bookings with a chosen status and runs them through the diary's
 * TagebuchFilter and the timeline's BuchnungsFilter, checking that each status switch admits its
 * own status and no other. Buchung links the group booking and its dated assignment both ways. The
 * diary cases hand the filter the group booking; the timeline cases hand it the assignment.
 */
using System;
using BraroRel.Ansichten;
using BraroRel.Ansichten.Schlag;
using Datenmodel;
using Datenmodel.Buchen;
using Xunit;

namespace BraroRel.Tests
{
    /// <summary>
    /// Which bookings the diary (VmTagebuch) and the timeline (BuchnungsFilter) show for the status
    /// switches.
    /// </summary>
    public class BuchungsFilterTests
    {
        /// <summary>
        /// A property, so every use calls createInstance anew.
        /// </summary>
        private static Daten Modell => Daten.createInstance(false, 0);

        private static BuchungsZuordnung Buchung(BuchungsStatus status)
        {
            var sammel = new Sammelbuchung(Modell.Buchungen.Sammelbuchungen, BuchungsBereich.Pflanzenschutz) { Status = status };
            var zuordnung = new BuchungsZuordnung(Modell.Buchungen.BuchungsZuordnungen) { Datum = DateTime.Today, Sammelbuchung = sammel };
            sammel.Zuordnungen.Add(zuordnung);
            return zuordnung;
        }

        /// <summary>
        /// statusGebucht is off, so only the Planung and Auftrag switches decide; the
        /// Pflanzenschutz area is registered because every booking that Buchung builds lies in it.
        /// </summary>
        private static VmTagebuch.TagebuchFilter Tagebuch(bool planung, bool auftrag)
        {
            var filter = new VmTagebuch.TagebuchFilter { statusGebucht = false, statusPlanung = planung, statusAuftrag = auftrag };
            filter.Bereiche[BuchungsBereich.Pflanzenschutz] = new VmTagebuch.WahlBereich(BuchungsBereich.Pflanzenschutz);
            return filter;
        }

        [Fact]
        public void TagebuchZeigtAuftraegeUndPlanungenNachIhremSchalter()
        {
            Sammelbuchung auftrag = Buchung(BuchungsStatus.Auftrag).Sammelbuchung;
            Sammelbuchung planung = Buchung(BuchungsStatus.Planung).Sammelbuchung;

            Assert.True(Tagebuch(planung: false, auftrag: true).Filter(auftrag));
            Assert.False(Tagebuch(planung: false, auftrag: true).Filter(planung));
            Assert.True(Tagebuch(planung: true, auftrag: false).Filter(planung));
            Assert.False(Tagebuch(planung: true, auftrag: false).Filter(auftrag));
        }

        [Fact]
        public void ZeitstrahlZeigtAutodokuUndVorlaeufigesNurMitIhremSchalter()
        {
            BuchungsZuordnung autodoku = Buchung(BuchungsStatus.VorschlagAutodokuLaeuft);
            BuchungsZuordnung vorlaeufig = Buchung(BuchungsStatus.MitarbeiterVorlaeufig);
            var nurGebucht = new BuchnungsFilter();

            // A filter with no switches set hides both the running Autodoku proposal and the
            // provisional employee booking.
            Assert.False(nurGebucht.Filter(autodoku));
            Assert.False(nurGebucht.Filter(vorlaeufig));
            Assert.True(new BuchnungsFilter { stautsAutodok = true }.Filter(autodoku));
            Assert.True(new BuchnungsFilter { statusVorlaeufig = true }.Filter(vorlaeufig));
            // The Autodoku switch alone still hides a provisional booking.
            Assert.False(new BuchnungsFilter { stautsAutodok = true }.Filter(vorlaeufig));
        }
    }
}
