/*
 * Filter for all, active or hidden entries; Alle is the default zero.
 */
namespace BraroRel
{
    public enum FilterModi { Alle, Aktiv, Ausgeblendet }
}
