/*
 * The first three members match BraroRel.AnzeigeModi in name and order, so values 0 to 2 agree.
 */
namespace BraroRel {
    public enum MainMeunModi { Schlagkarte, BiogasAnlage, Lagerverwaltung, DatenSchlagkarte, DatenBiogasAnlage, DatenLagerverwaltung, AusgabeSchlagkarte, AusgabeBiogasAnlage, AusgabeLagerverwaltung, Samrtfarming, Auftrag, Planung, Dungplanung, Mandanten, Settings }
}
