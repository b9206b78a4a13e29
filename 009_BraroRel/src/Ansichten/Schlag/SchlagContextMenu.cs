/*
 * Turns one context-menu command of the field view into a call. The field records and the output
 * handler are fetched from the view model at the start of every call, before the switch, even for
 * commands that need neither. Commands that run a job over several fields first copy the view's
 * multi-selection into the field records with AuswahlUebertragen, because those records work from
 * their own selection list. Commands not handled in the switch end in a message box rather than an
 * exception.
 */
using BraroRel.Menu;
using BraroRel.Modelle;
using DatenErfassen;
using System.Linq;
using System.Windows;

namespace BraroRel.Ansichten.Schlag
{
    /// <summary>
    /// Commands of the field context menu (field list, plantings, header, multi-selection). Most
    /// go to the data-entry part's field records, outputs to the output handler.
    /// </summary>
    internal class SchlagContextMenu
    {
        /// <summary>
        /// The field view model, through which the records, the multi-selection and the main
        /// window's output handler are reached.
        /// </summary>
        private readonly VmSchlagMain parent;

        public SchlagContextMenu(VmSchlagMain p)
        {
            parent = p;
        }

        /// <summary>
        /// Each command is handled in exactly one case; no case returns a value or rethrows.
        /// </summary>
        internal void OnMenu(ContexSchlagCommands befehl)
        {
            SchlagBuchungen sb = parent.GetSchlagBuchungen();
            MenuAusgabeHandler ausgabe = parent.parent.MenuAusgabeHandler;
            switch (befehl)
            {
                case ContexSchlagCommands.None:
                case ContexSchlagCommands.SchlagVerschieben:
                    // Moving needs the target farm, which its sub-menu sends with the MoveField
                    // command (OnSchlagVerschieben).
                    break;
                case ContexSchlagCommands.AuswahlAufheben:
                    // The Multiwahl getter creates the selection when none exists, so clearing
                    // works with nothing selected.
                    parent.Multiwahl.Clear();
                    break;
                case ContexSchlagCommands.Listendarstellung:
                    // After the list options change, the filter is reapplied so the list and its
                    // area figures refresh.
                    sb.OnContexMenu(SchlagEventTyp.ListenOptionen);
                    parent.OnFilterChanged();
                    break;
                case ContexSchlagCommands.SchlagBearbeiten:
                    sb.OnContexMenu(SchlagEventTyp.Edit);
                    break;
                case ContexSchlagCommands.SchlagTeilen:
                    sb.OnContexMenu(SchlagEventTyp.Teilen);
                    break;
                case ContexSchlagCommands.SchlagZusammenlegen:
                    // Copies the selection and sets MultiSelection when more than one field is
                    // chosen, before the merge runs.
                    parent.AuswahlUebertragen();
                    sb.OnContexMenu(SchlagEventTyp.Zusammenlegen);
                    break;
                case ContexSchlagCommands.SchlagImFolgejahr:
                    sb.OnContexMenu(SchlagEventTyp.MakeInNextYear);
                    break;
                case ContexSchlagCommands.WeiterNutzung:
                    parent.AuswahlUebertragen();
                    sb.OnContexMenu(SchlagEventTyp.WeiterNutzung);
                    break;
                case ContexSchlagCommands.Dungbedarf:
                    // With two or more selected fields the collective calculation runs; with one
                    // or none, only the current field's.
                    if (parent.Multiwahl.SchlagListe.Count > 1) parent.OnSammelBedarfRechnen();
                    else parent.OnEinzelBedarfRechnen();
                    break;
                case ContexSchlagCommands.ValnoniaProbe:
                    parent.AuswahlUebertragen();
                    sb.OnValnoniaExport();
                    break;
                case ContexSchlagCommands.SchlagKartenDrucken:
                    ausgabe.OnMenuEvent(AusgabeEvents.Schlagkarte);
                    break;
                case ContexSchlagCommands.ListeDrucken:
                    ausgabe.OnMenuEvent(AusgabeEvents.ExcelSchlagListe);
                    break;
                case ContexSchlagCommands.ExakteKosten:
                    ausgabe.OnMenuEvent(AusgabeEvents.ExcelExakteKosten);
                    break;
                case ContexSchlagCommands.ExportBetriebsmitteleinsatz:
                    // ToList hands over a snapshot, so later changes to the selection do not alter
                    // the export's list.
                    ausgabe.OnMenuEvent(AusgabeEvents.Betriebsmittel, parameter: parent.Multiwahl.SchlagListe.ToList());
                    break;
                case ContexSchlagCommands.ExportKml:
                    sb.OnKMLExport();
                    break;
                case ContexSchlagCommands.ExportISOxml:
                    sb.OnKonturXMLExport();
                    break;
                case ContexSchlagCommands.ExportBGpower:
                    sb.OnMultiwahlEvent(SchlagEventTyp.ExportBiogasPower);
                    break;
                case ContexSchlagCommands.KulturFarben:
                    // A new colour view model is created on each call.
                    new VmKulturFarben().ShowFarben();
                    break;
                case ContexSchlagCommands.SatzEdit:
                    sb.OnContextSatz(SatzEventTyp.Bearbeiten);
                    break;
                case ContexSchlagCommands.SatzDelete:
                    sb.OnSatzDelete();
                    break;
                case ContexSchlagCommands.SatzValnonia:
                    sb.OnContextSatz(SatzEventTyp.Valnonia);
                    break;
                // Any command without a case of its own lands here.
                default:
                    // ExportShapefile and ExportGeoJson: no writer for these formats exists.
                    MessageBox.Show($"Command {befehl} is not implemented.");
                    break;
            }
        }
    }
}
