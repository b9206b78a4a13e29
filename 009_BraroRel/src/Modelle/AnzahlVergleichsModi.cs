/*
 * Comparison modes for counts, each labelled with a Description text.
 */
using DatenErfassen;
using System.ComponentModel;

namespace BraroRel.Modelle
{
    [TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum AnzahlVergleichsModi
    {

        [Description("weniger als (<)")]
        Kleiner,
        [Description("gleich (=)")]
        Gleich,
        /// <summary>
        /// The explicit 3 leaves 2 unnamed: Kleiner is 0, Gleich is 1 and Groesser is 3.
        /// </summary>
        [Description("mehr als (>)")]
        Groesser = 3,
    }
}
