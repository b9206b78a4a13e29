/*
 * Runs a maintenance console. ShowKonsole builds a help table of known commands once and opens a
 * modal console window bound to this object. OnVerarbeiten maps a typed command to a settings
 * switch, a repair routine or a database change. Switches write to DModell.AktuelleSettings, and
 * most of them persist it with Speichern. Commands that change Schlag data ask for confirmation
 * and then show a notice asking for a restart. The Lieferanten command fills BetriebsListe so that
 * a second dialog, bound to the same object, can edit the Betriebe before they are saved.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Datenmodel.Datenbank;
using static Datenmodel.GrundDaten.Betriebe;
using static Datenmodel.GrundDaten.Schlaege;
using DatenVerwaltung;
using Microsoft.VisualBasic;
using BraroRel.Formulare;
namespace BraroRel.Modelle
{
    public class VmKonsole : ViewModelMaster
    {
        /// <summary>
        /// Opens the console as a modal dialog owned by the main window, with this view model as
        /// DataContext so the window can bind CListe.
        /// </summary>
        public void ShowKonsole()
        {
            // The help table is built only on the first call, and later calls reuse the same list.
            if (CListe == null)
            {
                CListe = new List<CHelp>();
                CListe.Add(new CHelp("Schläge ohne Anbau", "Fügt Kultur 'Nicht fesgelegt' ein bei Schlägen ohne Anbaudaten"));
                CListe.Add(new CHelp("Obstumbau", "Löst Kernobst auf in Apfel und Birnen ..."));
                CListe.Add(new CHelp("Jahr löschen", "Löscht für den Aktuellen Betrieb das Aktuelle Anbaujahr"));
                CListe.Add(new CHelp("Alle Aktiv", "Setzt alle Schläge auf 'aktiv'"));
                CListe.Add(new CHelp("Lieferanten", "Ermöglicht es Betriebe in Partner umzuwandeln (frühes Problem beim Umbau)"));
                // Entries built with three arguments carry the accepted switch words in Optionen,
                // and the two-argument entries leave it null.
                CListe.Add(new CHelp("Excelprüfung", "Schaltet die Prüfung auf vorhanden Excel", "ein / aus"));
                CListe.Add(new CHelp("Testportal", "Düngebedarfsrechnungen BW über das Testportal", "ein / aus"));
                CListe.Add(new CHelp("Inner", "Zeigt inneres Polygon für Tracking temporär an", "ein / aus"));
                CListe.Add(new CHelp("Indikationen", "Fehlende Indikationstexte werden nachgeladen"));
            }
            fwpKonsole DV = new fwpKonsole();
            DV.DataContext=this;
            DV.Owner = DModell.MainWindow;
            DV.ShowDialog();
        }

        /// <summary>
        /// Returns true for every recognised command, even when the user answers No to a
        /// confirmation. It returns false only for unknown text, after showing a message. command
        /// must not be null, because Trim is called on it directly.
        /// </summary>
        public bool OnVerarbeiten(string command)
        {
            // Matching ignores outer whitespace and case, so " Testportal EIN " is read as
            // "testportal ein". Inner spacing must match a case label exactly.
            switch (command.Trim().ToLower())
            {
                case "testportal aus":
                case "testportal 0":
                    // Switching the test portal off means marking the productive portal as active,
                    // so the flag is the inverse of the typed word.
                    DModell.AktuelleSettings.PortalBWPrdouktiv = true;
                    DModell.AktuelleSettings.Speichern();
                    break;
                case "testportal ein":
                case "testportal -1":
                case "testportal 1":
                    DModell.AktuelleSettings.PortalBWPrdouktiv = false;
                    DModell.AktuelleSettings.Speichern();
                    break;
                case "excel ein":
                case "excel prüfen ein":
                case "excelprüfung ein":
                    // "ein" sets IgnoreExcelCheck to true and "aus" sets it to false, and each
                    // change is saved immediately.
                    DModell.AktuelleSettings.IgnoreExcelCheck = true;
                    DModell.AktuelleSettings.Speichern();
                    break;
                case "excel aus":
                case "excel prüfen aus":
                case "excelprüfung aus":
                    DModell.AktuelleSettings.IgnoreExcelCheck = false;
                    DModell.AktuelleSettings.Speichern();
                    break;
                case "inner ein":
                case "inner on":
                case "inner 1":
                    // Unlike the other switches, the inner-polygon setting is not followed by
                    // Speichern, so it lives only in the current settings object.
                    DModell.AktuelleSettings.ShowInnerPolygon = true;
                    break;
                case "inner aus":
                case "inner off":
                case "inner 0":
                    DModell.AktuelleSettings.ShowInnerPolygon = false;
                    break;
                case "lieferanten":
                case "partner":
                case "lieferant":
                    // A fresh list on each call keeps repeated Lieferanten commands from piling up
                    // entries. Only Betriebe with a non-empty Guid are offered for editing.
                    BetriebsListe = new List<Betrieb>();
                   
                    foreach (Betrieb B in DModell.Grunddaten.Betriebe.BetriebsListe.DataCollection)
                    {
                        if (B.Id != Guid.Empty)
                            BetriebsListe.Add(B);
                    }
                    fwpKonsoleBetriebe D = new fwpKonsoleBetriebe();
                    D.DataContext = this;
                    var R=    D.ShowDialog();
                    // Betriebe are saved only when the dialog reports true. Each listed Betrieb is
                    // saved, whether or not it was edited.
                    if (R.Value)
                    {
                        foreach (Betrieb B in BetriebsListe)
                        {
                            B.Speichern();
                        }
                    }
                    break;
                case "alle aktiv":
                case "alle schläge aktiv":
                    if (Interaction.MsgBox("Alle Schläge für das Jahr "+DModell.AktuellesJahr.ToString()+" auf 'AKTIV' setzen?", MsgBoxStyle.Question | MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
                    {
                        // Only Schläge of the current year that are inactive and have NutzNummer 0
                        // are switched on.
                        var SL = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(S => S.Erntejahr == DModell.AktuellesJahr && ! S.Aktiv && S.NutzNummer == 0);
                        int c = 0;
                        foreach (Schlag s in SL)
                        {
                            c++;
                            s.Aktiv = true;
                            s.Speichern();
                        }
                        // The restart notice appears only if something changed. For example, three
                        // matching Schläge give c = 3 and show the notice, while zero matches show
                        // nothing.
                        if (c > 0)
                            NeuStarthinweis();
                    }
                    break;
                case "jahr löschen":
                    if (Interaction.MsgBox("Anbaujahr "+DModell.AktuellesJahr.ToString()+" für Betrieb "+DModell.AktuellerBetrieb.Name+" löschen?", MsgBoxStyle.Question | MsgBoxStyle.YesNo) == MsgBoxResult.Yes)
                    {
                        // Collects the current Betrieb's Schläge of the current year, whose ids
                        // drive the assignment delete.
                        var SL = DModell.Grunddaten.Schlaege.SchlagListe.Values.Where(S => S.Erntejahr == DModell.AktuellesJahr && S.Betrieb == DModell.AktuellerBetrieb);
                        var SB = new StringBuilder();
                        foreach (Schlag s in SL)
                        {
                            // Joins one condition per Schlag with OR. For ids a and b the text
                            // becomes "Schlag=a OR Schlag=b".
                            if (SB.Length > 0)
                                SB.Append(" OR ");
                            SB.AppendFormat("Schlag={0}", s.Id.ToString());
                        }
                        List<Query> QL = new List<Query>();
                        // Without any matching Schlag the assignment delete is skipped, because an
                        // empty WHERE clause would be invalid SQL.
                        if (SB.Length > 0)
                            QL.Add(new Datenmodel.Datenbank.Query("DELETE FROM SchlagFlurstueckZuordnung WHERE " + SB.ToString(), (Datenmodel.Datenbank.DatenbankArt)(DModell.ProgrammConfig.DatenRestBestand + 1)));
                        // Each query names its target database by a configuration value plus one,
                        // cast to DatenbankArt.
                        QL.Add(new Datenmodel.Datenbank.Query("DELETE FROM Schlag WHERE Erntejahr=" + DModell.AktuellesJahr.ToString(), (Datenmodel.Datenbank.DatenbankArt)(DModell.ProgrammConfig.DatenAppBestand + 1)));
                        // Both queries are handed to DModell.Query as one list. The restart notice
                        // follows without checking any result.
                        DModell.Query(QL, false);
                        NeuStarthinweis();
                    }
                    break;
                case "obstumbau":
                    // Obstumbau, Indikationen and the Schläge-ohne-Anbau variants each create a
                    // new PostDatenUpdate and run one of its repair methods, with no confirmation
                    // and no restart notice.
                    Datenmodel.PostDatenUpdate P1 = new Datenmodel.PostDatenUpdate();
                    P1.UpdateObst();
                    break;
                case "indikationen":
                    Datenmodel.PostDatenUpdate P3 = new Datenmodel.PostDatenUpdate();
                    P3.IndikationenRepair();
                    break;
                case "schlag ohne anbau":
                case "schläge ohne anbau":
                case "schläge ohne kultur":
                    Datenmodel.PostDatenUpdate P2 = new Datenmodel.PostDatenUpdate();
                    P2.SchlaegeOhneKultur();
                    break;
                default:
                    Interaction.MsgBox("Kommando unbekannt!", MsgBoxStyle.Information);
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Help rows for the console window, filled by ShowKonsole.
        /// </summary>
        public List<CHelp> CListe
        {
            get;
            set;
        }


        /// <summary>
        /// Describes one help row: Kommand is the text to type, Result the effect, and Optionen the
        /// optional switch words.
        /// </summary>
        public class CHelp
        {
           
            public CHelp(string K, string R)
            {
                Kommand = K;
                Result = R;
            }
            public CHelp(string K, string R, string O)
            {
                Kommand = K;
                Result = R;
                Optionen = O;
            }

            public string Kommand
            {
                get;
                set;
            }
            public string Result
            {
                get;
                set;
            }
            public string Optionen
            {
                get;
                set;
            }
        }
        /// <summary>
        /// Application-modal message shown after changes to Schlag data.
        /// </summary>
        private void NeuStarthinweis()
        {
            Interaction.MsgBox("Bitte jetzt neu starten, um die Änderungen wirksam werden zu lassen.", MsgBoxStyle.ApplicationModal);
        }
        /// <summary>
        /// Betriebe offered by the Lieferanten command, and saved after that dialog is confirmed.
        /// </summary>
        public List<Betrieb> BetriebsListe
        {
            get;
            set;
        }
    }
}
