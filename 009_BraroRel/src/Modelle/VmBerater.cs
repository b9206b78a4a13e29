/*
 * Lets the user withdraw or restore an advisor's access and connect to the client management by
 * number. The shared DModell.Mandanten client is created on first use, either by BeraterListe or
 * by OnBeraterEinrichten. After each change, BeraterListe is announced so the bound list is read
 * again.
 */
using System.Collections.ObjectModel;
using Datenmodel;
using Microsoft.VisualBasic;

namespace BraroRel.Modelle
{
    class VmBerater : ViewModelMaster
    {
        public MandantenClient AktuellerBerater { get; set; }

        public void OnBeraterVerknuepfung(bool value)
        {

                var berater = this.AktuellerBerater;

                object frage;

                // false means access is withdrawn and true means it is restored; the question
                // names the selected advisor.
                if (value == false)
                {
                    frage = "Berater " + berater.Name + " " + berater.Vorname + " Zugriff entziehen.";
                }
                else
                {
                    frage = "Berater " + berater.Name + " " + berater.Vorname + " Zugriff wieder erlauben.";
                }

                // Answering No leaves both the access and the list untouched.
                if (Interaction.MsgBox(frage, MsgBoxStyle.YesNo | MsgBoxStyle.Question, "ProFlura") == MsgBoxResult.No) return;

                DModell.Mandanten.OnBeraterVerknuepfung(value, AktuellerBerater);
                OnPropertyChanged(nameof(this.BeraterListe));
            


        }
        public void OnBeraterEinrichten(int nummer)
        {
            // Numbers of 1000 or less are ignored without any message.
            if (nummer > 1000)
            {
                if (DModell.Mandanten == null) DModell.Mandanten = new MandatenClient(true);
                DModell.Mandanten.MitMandantenverwaltungVerbinden(nummer);
                OnPropertyChanged(nameof(this.BeraterListe));
            }
        }

        public ObservableCollection<MandantenClient> BeraterListe
        {
            get
            {
                // The getter creates the shared client on first read, so binding to the list is
                // enough to set it up.
                if (DModell.Mandanten == null) DModell.Mandanten = new MandatenClient(true);
                return DModell.Mandanten.BeraterListe;
            }
        }

        

        public string NeuMandantenId { get; set; }
    }
}
