/*
 * Supplies the program information view. The constructor calls Infos, which reads the program
 * configuration and status from DModell, shows "DEMO-MODUS" in place of a missing licensee, and
 * builds the list of active program modules from configuration flags. Module and file lists are
 * exposed as read-only properties over private lists.
 */
using Datenmodel.Datenbank;
using System;
using System.Collections.Generic;

namespace BraroRel.Modelle
{
    public class VmProgInfo : ViewModelMaster
    {
        public string Status { get; set; }
        public string Lizenznehmer { get; set;}

        /// <summary>
        /// The getters return the private lists themselves, so the view sees entries added by
        /// Infos.
        /// </summary>
        public List<ListItem> ProgrammModule { get { return ProgModule; } }
        public List<DateiItem> ProgrammDateien { get { return ProgDat; }}

        public Datenmodel.ProFluraConfiguration CFG { get; set; }

        private List<VmProgInfo.ListItem> ProgModule = new List<ListItem>();
        private List<DateiItem> ProgDat = new List<DateiItem>();


        public VmProgInfo()
        {     
            Infos();
        }
        public void OnKommdozeile()
        {
        }
        public void Infos()
        {
            CFG = DModell.ProgrammConfig;
            Status = DModell.ProgrammStatus.ToString();

            // A null or empty licensee counts as demo mode.
            if (string.IsNullOrEmpty(DModell.ProgrammConfig.Lizenznehmer))
            {
                Lizenznehmer = "DEMO-MODUS";
            }
            else
            {
                Lizenznehmer = DModell.ProgrammConfig.Lizenznehmer;
            }
            // Basismodul is always listed first. The others follow in a fixed order, one per set
            // configuration flag.
            ProgModule.Add(new ListItem() { Name = "Basismodul" });
            if (CFG.Mutibetrieb)
                ProgModule.Add(new ListItem() { Name = "Multibetrieb" });
            if (CFG.Mandant)
                ProgModule.Add(new ListItem() { Name = "Mandantenversion" });
            if (CFG.OGS)
                ProgModule.Add(new ListItem() { Name = "OGS-Kulturen" });
            if (CFG.WDüVO)
                ProgModule.Add(new ListItem() { Name = "Verbringung" });
            if (CFG.HatWeb)
                ProgModule.Add(new ListItem() { Name = "Onlinefunktionen" });

        }
        /// <summary>
        /// Name-only row for the module list. ID is left unset by Infos.
        /// </summary>
        public class ListItem
        {

            public string ID { get; set; }
            public string Name { get; set; }
        }
        /// <summary>
        /// File row that adds version and date text to a ListItem.
        /// </summary>
        public class DateiItem : ListItem
        {

            public string Version { get; set; }
            public string Datum { get; set; }

        }
    }
}
