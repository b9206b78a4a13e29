/*
 * Creates and saves the user settings profile for the current Windows user and machine. A
 * confirmed dialog creates a new profile named and assigned as "user:machine". Otherwise the
 * preset Profil is cloned and "§user:machine" is appended to its assignments. Profil must be set
 * before the call when the dialog may be cancelled.
 */
using static Datenmodel.GrundDaten.UserSettings;
using BraroRel.Formulare;
using System;

namespace BraroRel.Modelle
{
    class VmProfilAbfrage : ViewModelMaster
    {
        public UserSetting ProfilAbfragen()
        {
            fwpProfil P=new fwpProfil();
            P.DataContext= this;
            UserSetting settings;
            // ShowDialog's nullable result is read with Value, so a dialog that returns no result
            // would throw here.
            if (P.ShowDialog().Value)
            {
                settings = new UserSetting(DModell.Grunddaten.UserSettings);
                settings.Name = System.Environment.UserName + ":" + System.Environment.MachineName;
                settings.Zuordnungen=System.Environment.UserName + ":" + System.Environment.MachineName;
            }
            else
            {
                settings=(UserSetting)Profil.Clone();
                // § separates assignments. For user u on machine m, "x:y" becomes "x:y§u:m".
                settings.Zuordnungen += "§" + System.Environment.UserName +":" + System.Environment.MachineName;
            }
            // Both branches save, so a cancelled dialog still stores the extended clone.
            settings.Speichern();
            return settings;
        }
        public UserSetting Profil { get; set; }
    }
}
