/*
 * Groups the German captions of the left-menu entries as compile-time constants, one for each
 * module or data area the menu offers.
 */
namespace BraroRel.Ansichten
{
    /// <summary>
    /// Texts of the left menu (ucMenuLeft), read with x:Static.
    /// </summary>
    public static class Uebersetzung
    {
        /// <summary>
        /// As const, each value is copied into any C# code that references it when that code is
        /// compiled.
        /// </summary>
        public const string UcMenuLeftRbSchlag = "Schlagkartei";
        public const string UcMenuLeftLagerNav = "Lager";
        public const string UcMenuLeftBiogasNav = "Biogasanlage";
        public const string UcMenuLeftDatenNav = "Stammdaten";
        public const string UcMenuLeftBiogasDatenNav = "Biogas-Daten";
        public const string UcMenuLeftLagerDatenNav = "Lager-Daten";
        public const string UcMenuLeftAuftragsdaten = "Aufträge";
        public const string UcMenuLeftSmartNav = "Smart Farming";
        public const string UcMenuLeftDuVo = "DüVO";
        public const string UcMenuLeftMandantNav = "Mandanten";
        public const string UcMenuLeftEinrichtungNav = "Einrichtung";
    }
}
