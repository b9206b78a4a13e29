/*
 * Detail modes for cultures: all, by previous crop, or by variety, each with a Description text.
 */
using DatenErfassen;
using System.ComponentModel;
using System.Runtime.CompilerServices;


namespace BraroRel.Modelle
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum KulturDetailModi
    {
        [Description("Alle")]
        Alle,
        [Description("Nach Vorfrucht")]
        NachVorfrucht,
        /// <summary>
        /// The text of NachSorte is just Sorte, so display and member names differ.
        /// </summary>
        [Description("Sorte")]
        NachSorte
    }
}
