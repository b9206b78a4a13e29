/*
 * Holds the export scope picked in the fwpAusgabeUmfang dialog. Umfang, Von, Bis and Elemet only
 * forward to the shared ZeitModell Data. ShowAbfrage may take an element list, resets the scope to
 * the current year, shows the dialog modally with this object as its DataContext, and returns the
 * dialog result.
 */
using ImExport;
using ImExport.ExportExcel;
using BraroRel.Formulare;
using System;
using System.Collections.Generic;

namespace BraroRel.Modelle
{
    class VmAusgabeUmfang:ViewModelMaster
    {
        public ZeitModell Data;

        public VmAusgabeUmfang()
        {
            Data = new ZeitModell();
            // Defaults to the whole current year, for example 1.1.2024 through 31.12.2024.
            Von = DateTime.Parse("1.1." + DateTime.Now.Year);
            Bis = DateTime.Parse("31.12." + DateTime.Now.Year);
        }
        /// <summary>
        /// ZeigeZeitraum becomes true only for ExportUmfang.Zeitraum.
        /// </summary>
        public ExportUmfang Umfang { get => Data.Umfang; set { Data.Umfang = value; ZeigeZeitraum = Data.Umfang == ExportUmfang.Zeitraum; OnPropertyChanged(nameof(ZeigeZeitraum));  NotifyPropertyChanged(nameof(Umfang)); } }
        public DateTime Von { get => Data.Von; set => Data.Von = value; }
        public DateTime Bis { get => Data.Bis; set => Data.Bis = value; }

        public bool ZeigeZeitraum { get; set; }
        public object Elemet { get => Data.Element; set => Data.Element = value; }
        public List<Datenmodel.DatenElemetMaster> ElementListe { get; set; }
        /// <summary>
        /// The element choice is shown only after a list has been passed in.
        /// </summary>
        public bool ZeigeElemente { get => ElementListe != null; }




        internal bool ShowAbfrage(List<Datenmodel.DatenElemetMaster> Liste = null)
        {
            // A null argument keeps a list set by an earlier call.
            if (Liste != null) ElementListe = Liste;

            Umfang = ExportUmfang.AktuellesJahr;
            fwpAusgabeUmfang fwp = new fwpAusgabeUmfang();
            fwp.Owner = DModell.MainWindow;
            fwp.DataContext = this;

            return fwp.ShowDialog().Value;
        }
    }
}
