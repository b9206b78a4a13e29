/*
 * Turns a program status into display values: StatusText gives a short label, StatusErläuterung a
 * longer multi-paragraph explanation and StatusColor a colour, each chosen by switching on Status.
 * ZeitText and EndeColor depend instead on EndDatum compared with the current clock, so their
 * results change over time without any setter being called. The class raises no change
 * notifications, so a binding sees new values only when it reads the properties again.
 */
using System;

namespace BraroRel.Modelle
{
    class VmProgrammStatus
    {
        public DateTime? EndDatum { get; set; }
        /// <summary>
        /// Starts out true, so a new instance counts as visible until a caller sets it to false.
        /// </summary>
        public bool Sichtbar { get; set; } = true;
        public int OnlineID { get; set; }
        public string StatusText
        {
            get
            {
                switch (Status)
                {
                    case StatusWerte.Schulversion:
                        return "Schulversion";
                    case StatusWerte.VorübergehenedGesperrt:
                        return "Vorübergehend gesperrt";
                    case StatusWerte.SEPAungültig:
                        return "SEPA-Lastschriftmandat";
                    case StatusWerte.GekündigtJahresende:
                        return "Gekündigt zum Jahresende";
                    case StatusWerte.ErweiterteTestversion:
                        return "Erweiterte Testversion";
                    case StatusWerte.FehlendesSEPA:
                        return "Fehlendes SEPA-Lastschriftmandat";
                    case StatusWerte.TrialOverTime:
                        return "Testzeitraum abgelaufen";

                }
                // Any Status value without a case above yields an empty label instead of an
                // exception.
                return "";
            }
        }
        public string StatusErläuterung
        {
            get
            {
                switch (Status)
                {
                    case StatusWerte.VorübergehenedGesperrt:
                        return "Ihr Programm wurde vorübergehend gesperrt!\r\n\r\nBitte wenden Sie sich an uns, um weitere Fragen zu klären.\r\n\r\nTelefon: 01234 567890";
                    case StatusWerte.SEPAungültig:
                        return "Ihr Programm wurde vorübergehend gesperrt, wegen der SEPA-Rücklastschrift!\r\n\r\nBitte wenden Sie sich an uns, um weitere Fragen zu klären.\r\n\r\nTelefon: 01234 567890";
                    case StatusWerte.Schulversion:
                        return "Sie haben eine Schulversion. Das Programm steht Ihnen bis zum Ende der Vertragslaufzeit uneingeschränkt zur Verfügung.\r\n\r\nNach dem Ende der Vertragslaufzeit haben Sie nur noch lesenden Programmzugriff. Änderungen und Neueingabe von Buchungen ist nicht mehr möglich!\r\n\r\nWeitere Fragen: Telefon 01234 567890";
                    case StatusWerte.GekündigtJahresende:
                        return "Sie haben Ihren Pflegevertrag gekündigt. Das Programm steht Ihnen bis zum Ende der Vertragslaufzeit uneingeschränkt zur Verfügung.\r\n\r\nNach dem Ende der Vertragslaufzeit haben Sie nur noch lesenden Programmzugriff. Änderungen und Neueingabe von Buchungen ist nicht mehr möglich!\r\n\r\nWeitere Fragen: Telefon 01234 567890";
                    case StatusWerte.ErweiterteTestversion:
                        return "Sie haben eine erweiterte Testversion. Das Programm steht Ihnen bis zum Ende der Testzeit uneingeschränkt zur Verfügung.\r\n\r\nNach dem Ende der Testzeit haben Sie nur noch lesenden Programmzugriff. Änderungen und Neueingabe von Buchungen ist nicht mehr möglich!\r\n\r\nWeitere Fragen: Telefon 01234 567890";
                    case StatusWerte.FehlendesSEPA:
                        return "Der Pflegevertrag (SEPA-Lastschriftmandat) ist noch nicht eingegangen!\r\n\r\nBitte senden Sie uns die erforderlichen Unterlagen zu!";
                    case StatusWerte.TrialOverTime:
                        return "Der Testzeitaum für das Programm ist abgelaufen.\r\nSie hatten die Möglichkeit das Programm ausgiebig zu testen und hoffen, dass wir Sie überzeugen konnten.\r\n Wir würden uns über den Kauf des Programmes sehr freuen";
                }

                // As in StatusText, Status values without a case give an empty string; the texts
                // use \r\n\r\n so they break into separate paragraphs in a Windows text control.
                return "";
            }
        }

        public StatusWerte Status { get; set; }

        public string ZeitText
        {
            get
            {

                // Without an EndDatum there is no time label at all.
                if (EndDatum != null)
                {
                    DateTime jetzt = DateTime.Now;
                    // Only an end strictly earlier than now counts as expired: an EndDatum of
                    // yesterday gives "Abgelaufen seit", while one of tomorrow gives "Programm
                    // läuft bis".
                    if (EndDatum < jetzt)
                    {
                        return "Abgelaufen seit";
                    }
                    return "Programm läuft bis";
                }
                return "";
            }
            // Assigned values are discarded; the text is always recomputed from EndDatum and the
            // clock.
            set { }
        }
        public System.Windows.Media.Color StatusColor
        {
            get
            {

                // Both blocking states share red, and a Status without a case falls back to
                // Transparent below, so no colour shows.
                switch (Status)
                {
                    case StatusWerte.Schulversion:
                        return System.Windows.Media.Colors.Yellow;
                    case StatusWerte.VorübergehenedGesperrt:
                    case StatusWerte.SEPAungültig:
                        return System.Windows.Media.Colors.Red;
                    case StatusWerte.GekündigtJahresende:
                        return System.Windows.Media.Colors.Orange;
                    case StatusWerte.ErweiterteTestversion:
                        return System.Windows.Media.Colors.LightSteelBlue;
                    case StatusWerte.FehlendesSEPA:
                        return System.Windows.Media.Colors.LightSeaGreen;
                    case StatusWerte.TrialOverTime:
                        return System.Windows.Media.Colors.LightSalmon;

                }
                return System.Windows.Media.Colors.Transparent;
            }
        }
        public System.Windows.Media.Color EndeColor
        {
            get
            {

                if (EndDatum != null)
                {
                    DateTime jetzt = DateTime.Now;
                    // DateDiff counts days from EndDatum to now, so the result is negative while
                    // the end still lies ahead. Any result below 10 gives OrangeRed: an end 3 days
                    // away gives -3 and an end 4 days past gives 4, both OrangeRed, while an end
                    // 15 days past gives 15 and falls through to LightSalmon.
                    if (Microsoft.VisualBasic.DateAndTime.DateDiff(Microsoft.VisualBasic.DateInterval.Day, (DateTime)EndDatum, jetzt, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) < 10L)
                    {
                        return System.Windows.Media.Colors.OrangeRed;
                    }
                    return System.Windows.Media.Colors.LightSalmon;
                }
                // A missing EndDatum leaves the end marker uncoloured.
                return System.Windows.Media.Colors.Transparent;
            }
        }



    }
}
