/*
 * Declares the settings categories and the three Nmin filter modes, with display texts for the
 * filter modes.
 */
using DatenErfassen;
using ImExport;
using ProFluraRes;
using System.ComponentModel;
using System.Windows;

namespace BraroRel.Modelle {
    /// <summary>
    /// With no explicit values the members number 0 to 8 in declaration order, so Verhalten is the
    /// default.
    /// </summary>
    internal enum SettingModus {
        Verhalten,
        Betriebsmittle,
        Oekonomik,
        OGS,
        Proxy,
        Weitere,
        MySQL,
        Zugriffe,
        Sonstiges
    }


    [System.ComponentModel.TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum NminModi {
        [System.ComponentModel.Description("Alle")]
        Alle,
        [System.ComponentModel.Description("Ohne Wert")]
        OhneWert,
        [System.ComponentModel.Description("Mit Wert")]
        MitWert
    }



}
