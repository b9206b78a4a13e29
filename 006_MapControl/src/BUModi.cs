/*
 * Declares four modes, Pwerte, Kwerte, MGwerte and Nmin, numbered from zero.
 */
namespace MapControl;

public enum BUModi
{
    Pwerte,
    Kwerte,
    MGwerte,
    Nmin,
}
