/*
 * The three top-level display modes; Schlagkarte is zero and thus the default.
 */
namespace BraroRel {
    public enum AnzeigeModi { Schlagkarte, BiogasAnlage, Lagerverwaltung}
}
