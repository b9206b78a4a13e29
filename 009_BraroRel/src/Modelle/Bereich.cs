namespace BraroRel.Modelle
{
    /// <summary>
    /// Every member has an explicit number and none is 0, so default(Bereich) is not a named
    /// member; the numbers can be kept when members are reordered.
    /// </summary>
    public enum Bereich
    {
        MM = 1, //Mittel Mittel
        BE = 2, //Bestand
        PS = 3, //Spriztung
        MD = 4,  //Mineraldünger
        WD = 5, //Wirltschaftsdünger
        BW = 6, //Bewässerung
        ER = 7,  // Ernte
        BR = 20, //Bruttberatung
        WE = 61, //Weiterdung
        AG = 90, //Kultur
        KO = 99, //Kost
        Nmin = 100
    }
}
