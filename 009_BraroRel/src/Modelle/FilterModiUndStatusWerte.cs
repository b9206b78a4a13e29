/*
 * Declares the enumerations for filter comparisons, status codes, and the display and counting
 * modes; they hold only named values and display descriptions, no logic.
 */
using System.Windows;
using DatenErfassen;

namespace BraroRel.Modelle {
    
    public enum VergleichsModi {
        Kleiner,
        Gleich,
        Größer
    }

    /// <summary>
    /// The codes are explicit and not sequential, so declaration order says nothing about numeric
    /// order; Gültig is 0, which is also the value of an unset StatusWerte field.
    /// </summary>
    public enum StatusWerte {
        Gültig=0,
        VorübergehenedGesperrt=88,
        GekündigtJahresende=99,
        ErweiterteTestversion=11,
        Schulversion=77,
        SEPAungültig=22,
        FehlendesSEPA=33,
        TrialOverTime=44
        
    }

    /// <summary>
    /// Each member carries a Description text for the attached converter, and that wording differs
    /// from the member name.
    /// </summary>
    [System.ComponentModel.TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum WSGAnzeigeModi{
        [System.ComponentModel.Description("Alle")]
        Alles,
        [System.ComponentModel.Description("Nur Schläge in WSG")]
        Ohne,
        [System.ComponentModel.Description("Nur Schläge außerhalb WSG")]
        Mit,
        
    }

    [System.ComponentModel.TypeConverter(typeof(EnumDescriptionTypeConverter))]
    public enum ZählModi {
        [System.ComponentModel.Description("Kulturbeginn")]
        KulturBeginn,
        [System.ComponentModel.Description("Ab Datum")]
        AbZeitpunkt
    }
}
