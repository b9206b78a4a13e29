namespace BraroRel.Ansichten.Schlag
{
    /// <summary>
    /// Inside BraroRel.Ansichten.Schlag this nested AnzeigeModi hides the one in
    /// BraroRel, so code there gets this list unless it names the outer type in full.
    /// </summary>
    internal enum AnzeigeModi { KeinSchlag, Schlagkarte, Multiwaahl, Extern }
}
