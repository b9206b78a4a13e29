using Datenmodel;
using Datenmodel.Stuff;
using System;

namespace BraroRel.Start;

/// <summary>
/// The licence decision of the start without its views: the login goes to the server, and an
/// accepted configuration sets the program status of the data model.
/// </summary>
public static class Anmeldung
{
    /// <summary>
    /// Returns null when the server sent a configuration; else the server's answer with its error
    /// id, and the data model is left as it was.
    /// </summary>
    public static HttpResult Anmelden(Daten DModel, Datenmodel.Dictionary<string, string> Data, bool autologin)
    {
        var result = Datenmodel.Stuff.Http.getAuthentication(Data);
        //oberes Result wird immer gebraucht, wenn es null ist, dann liefert unteres HTTPResturnwert mit Error Code. 
        //Unter Results sind keine Returnwerte von http
        var _erg = result.Item1;
        if (_erg == null) return result.Item2;
        Uebernehmen(DModel, _erg, Data, autologin);
        return null;
    }

    public static void Uebernehmen(Daten DModel, DorreTecConfiguration _erg, Datenmodel.Dictionary<string, string> Data, bool autologin)
    {
        // Only the three credential entries are copied into LoginDaten, so Umziehen can
        // repeat the same login after the move.
        foreach (var item in Data)
        {
            if (item.Key == "FKey") DModel.LoginDaten.FKey = item.Value;
            if (item.Key == "Password") DModel.LoginDaten.Password = item.Value;
            if (item.Key == "UserName") DModel.LoginDaten.UserName = item.Value;
        }
        // This can only set AutoLogin to true; it never clears it.
        if (autologin)
            DModel.AutoLogin = autologin;
        DModel.ProgrammConfig = _erg;
        DModel.BetriebsId = _erg.Betrieb;

        switch (_erg.LizenzStatus)
        {
            case LizenzStati.logindaten_ungueltig:
                DModel.ProgrammStatus = ProgrammStatusValues.DemoModus;
                break;
            default:
                // Every status except invalid login data ends here. A past expiry date
                // gives expired demo; a future or missing date gives the provisional
                // version.
                if(_erg.Ablaufdatum.HasValue && _erg.Ablaufdatum.Value< DateTime.Now)
                {
                    DModel.ProgrammStatus = ProgrammStatusValues.TrialOverTime;
                }
                else
                {
                    DModel.ProgrammStatus = ProgrammStatusValues.TrialModus;
                }
                break;
        }
        DModel.IstMandantenVersion = DModel.ProgrammConfig.Mandant;
    }
}
