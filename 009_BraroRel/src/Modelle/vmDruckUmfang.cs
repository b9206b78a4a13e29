/*
 * Loads the stored print selection, lets the user edit it in a dialog and stores it again. The
 * setting is one integer bitmask. ShowDruckumfangFestlegen unpacks each bit into a boolean flag on
 * DruckUmfang, and the dialog binds to those flags through this view model. On confirmation the
 * flags are summed back into a mask in the same bit order and saved. Cancelling leaves the stored
 * value untouched and returns false.
 */
using Datenmodel;
using Microsoft.VisualBasic.CompilerServices;
using ProFluraPrint;

namespace BraroRel.Modelle
{
    public class vmDruckUmfang : ViewModelMaster
    {
        public bool ShowDruckumfangFestlegen()
        {
            // Example: a stored 5 has bits 1 and 4 set, so only MM and PS are switched on.
            int wert = DModell.AktuelleSettings.DruckWert;

            // A stored 0 is replaced by 65535, which sets the sixteen lowest bits, MM through
            // BeratungsKommentare; VorernteDokumentation and the later flags, at 65536 and above,
            // stay off.
            if (wert == 0)
                wert = 65535; 

            // Conversions.ToBoolean turns any non-zero AND result into true; flags are only set
            // here, never cleared, so an unset bit leaves whatever state DruckUmfang already had.
            if (Conversions.ToBoolean(wert & 1))
                DruckUmfang.MM = true;
            if(Conversions.ToBoolean(wert & 2))
                DruckUmfang.BE = true;
            if (Conversions.ToBoolean(wert & 4))
                DruckUmfang.PS = true;
            if (Conversions.ToBoolean(wert & 8))
                DruckUmfang.MD = true;
            if (Conversions.ToBoolean(wert & 16))
                DruckUmfang.WD = true;
            if (Conversions.ToBoolean(wert & 32))
                DruckUmfang.WA = true;
            if (Conversions.ToBoolean(wert & 64))
                DruckUmfang.ER = true;
            if (Conversions.ToBoolean(wert & 128))
                DruckUmfang.KO = true;
            if (Conversions.ToBoolean(wert & 256))
                DruckUmfang.SO = true;
            if (Conversions.ToBoolean(wert & 512))
                DruckUmfang.Weide = true;
            if (Conversions.ToBoolean(wert & 1024))
                DruckUmfang.Wartezeit = true;
            if (Conversions.ToBoolean(wert & 2048))
                DruckUmfang.VorErnte = true;
            if (Conversions.ToBoolean(wert & 4096))
                DruckUmfang.DungSumme = true;
            if (Conversions.ToBoolean(wert & 8192))
                DruckUmfang.SchagDauerKommentar = true;
            if (Conversions.ToBoolean(wert & 16384))
                DruckUmfang.SchlagKommetarJahr = true;
            if (Conversions.ToBoolean(wert & 32768))
                DruckUmfang.BeratungsKommentare = true;
            if (Conversions.ToBoolean(wert & 65536))
                DruckUmfang.VorernteDokumentation = true;
            if (Conversions.ToBoolean(wert & 131072))
                DruckUmfang.AGL = true;
            if (Conversions.ToBoolean(wert & 262144))
                DruckUmfang.Versorgung = true;
            if (Conversions.ToBoolean(wert & 524288))
                DruckUmfang.Flurstuecke = true;
            if (Conversions.ToBoolean(wert & 1048576))
                DruckUmfang.BlackWhite = true;

            BraroRel.Formulare.fwpDruckumfang f = new BraroRel.Formulare.fwpDruckumfang();
            f.DataContext = this;
            f.Owner = DModell.MainWindow;

            if (f.ShowDialog().GetValueOrDefault())
            {
                // Rebuilding starts from 0 and adds each flag's power of two, which must match the
                // bit used when reading; ticking MM, BE and KO gives 1 + 2 + 128 = 131.
                wert = 0;
                if (DruckUmfang.MM)
                    wert++;
                if (DruckUmfang.BE)
                    wert += 2;
                if (DruckUmfang.PS)
                    wert += 4;
                if (DruckUmfang.MD)
                    wert += 8;
                if (DruckUmfang.WD)
                    wert += 16;
                if (DruckUmfang.WA)
                    wert += 32;
                if (DruckUmfang.ER)
                    wert += 64;
                if (DruckUmfang.KO)
                    wert += 128;
                if (DruckUmfang.SO)
                    wert += 256;
                if (DruckUmfang.Weide)
                    wert += 512;
                if (DruckUmfang.Wartezeit)
                    wert += 1024;
                if (DruckUmfang.VorErnte)
                    wert += 2048;
                if (DruckUmfang.DungSumme)
                    wert += 4096;
                if (DruckUmfang.SchagDauerKommentar)
                    wert += 8192;
                if (DruckUmfang.SchlagKommetarJahr)
                    wert += 16384;
                if (DruckUmfang.BeratungsKommentare)
                    wert += 32768;
                if (DruckUmfang.VorernteDokumentation)
                    wert += 65536;
                if (DruckUmfang.AGL)
                    wert += 131072;
                if (DruckUmfang.Versorgung)
                    wert += 262144;
                if (DruckUmfang.Flurstuecke)
                    wert += 524288;
                if (DruckUmfang.BlackWhite)
                    wert += 1048576;

                // The new mask is written into the settings and persisted before success is
                // reported.
                DModell.AktuelleSettings.DruckWert = wert;
                DModell.AktuelleSettings.Speichern(true, true);

                return true;
            }

            return false;
        }

        /// <summary>
        /// Created once per view model and shared with the dialog through DataContext, so edits in
        /// the dialog land directly in the flags read above.
        /// </summary>
        public DruckUmfang DruckUmfang { get; set; } = new DruckUmfang();
        public bool ShowDung { get; set; } = true;
    }
}
