/*
 * Culture filter by none, group or single culture; Keine is the default.
 */
namespace BraroRel.Modelle
{
    public enum FilterModusKultur { Keine, Gruppe, Kultur }

}
