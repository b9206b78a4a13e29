/*
 * Turns menu commands from the field (Schlag) view into actions: most open a management window,
 * and some run a fertiliser-demand calculation, an Excel export, a PDF field card or a shell
 * launch. OnMenuExecute is the single entry point and picks a branch by the MenuSchlagCommand
 * value. It reads its context from the owning VmSchlagMain: the current year, business, selection
 * and status bar. Long-lived helpers (Excel exporter, demand calculator, operating-supplies and
 * material-flow managers) are created lazily on first use and then reused by every later command.
 * Excel exports report completion through an event that is marshalled back to the UI dispatcher to
 * update the status bar.
 */
using System;
using System.Collections.Generic;
using System.Configuration.Internal;
using System.Diagnostics;
using System.Linq;
using System.Windows;
using System.Windows.Interop;
using DatenErfassen;
using Datenmodel;
using Datenmodel.Buchen;
using static Datenmodel.GrundDaten.Saetze;
using static Datenmodel.GrundDaten.Schlaege;
using DatenVerwaltung;
using DatenVerwaltung.AutoDoku;
using DatenVerwaltung.AutoDoku.FT;
using DatenVerwaltung.Betriebsmittel;
using DatenVerwaltung.Boden;
using DatenVerwaltung.Duengebedarf;
using DatenVerwaltung.InOutPut;
using DatenVerwaltung.MaschinenVerwaltung;
using DatenVerwaltung.Skizzen;
using FluentFTP;
using ImExport;
using ImExport.ExportExcel;
using ImExport.ISOXML.Lesen;
using MapControl;
using Microsoft.Win32;
using BraroRel.Formulare;
using BraroRel.Modelle;
using ProFluraPrint;

namespace BraroRel.Ansichten.Schlag
    {
    class MenuCommandsSchlag
        {
        /// <summary>
        /// Owning view model that supplies the current year, selection and current field. Its own
        /// parent (parent.parent) supplies the current business, the status bar and AgriRouter().
        /// </summary>
        VmSchlagMain parent;
        /// <summary>
        /// Backing fields for the lazily created helpers below. Each stays null until its property
        /// is first read, then holds one instance for the lifetime of this object.
        /// </summary>
        ImExport.ExportExcel.ExportToExcel eAus;
        DatenVerwaltung.Duengebedarf.DuengebedarfRechnen dBedarf;
        DatenVerwaltung.Betriebsmittel.BetriebsmittelVW betriebsmittelVW;
        DatenVerwaltung.StoffStrom.StoffStromVW stoffStromVW;

        /// <summary>
        /// Only stores the owner. No helper is built here, so constructing this class costs nothing
        /// until a command needs one.
        /// </summary>
        public MenuCommandsSchlag(VmSchlagMain main)
            {
            parent = main;
            
            }

        public void test(Datenmodel.ViewModellMaster master)
            {
            
            }

        /// <summary>
        /// Dispatches one menu command. Most branches create a new window per call, so invoking the
        /// same command twice opens two windows. The Betriebsmittel, Stoffstrom, demand-calculation
        /// and Excel branches reuse the shared lazy instances instead.
        /// </summary>
        public void OnMenuExecute(MenuSchlagCommand command, object Data = null)
            {
            // Without an owner there is no year, business or selection to work with, so every
            // command is silently ignored.
            if (parent == null) return;
            
            switch (command)
                {
                case MenuSchlagCommand.DatenBetrieb:
                    {
                    DatenVerwaltung.Betriebsdaten.BetriebeVW view = new DatenVerwaltung.Betriebsdaten.BetriebeVW();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenMitarbeiter:
                    {
                    DatenVerwaltung.MitarbeiterVerwaltung.MitarbeiterVW view = new DatenVerwaltung.MitarbeiterVerwaltung.MitarbeiterVW ();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenKulturen:
                    {
                    DatenVerwaltung.Kultur.KulturenVW view = new DatenVerwaltung.Kultur.KulturenVW();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenFlurstueck:
                    {
                    FlurstueckeVW view = new FlurstueckeVW();
                    // The lease-contract handlers are attached before Show and detached as soon as
                    // Show returns. They stay attached only while that call runs.
                    view.ShowPachtvertrag += showPachtvertrag;
                    view.PrintPachtVertrag += printPachtvertrag;
                    view.Show();
                    view.ShowPachtvertrag -= showPachtvertrag;
                    view.PrintPachtVertrag -= printPachtvertrag;
                    break;
                    }
                case MenuSchlagCommand.DatenMaschinen:
                    {
                    DatenVerwaltung.MaschinenVerwaltung.MaschinenVW  view = new DatenVerwaltung.MaschinenVerwaltung.MaschinenVW ();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenSchlag:
                    {
                    // A year of 0 only triggers an informational message. Execution then falls
                    // through and the planting-plan view still opens, with ErnteJahr set to 0.
                    if (parent.AktuellesJahr == 0)
                        {
                        MessageBox.Show("Neuen Betrieb importieren fehlt noch");
                        }
                    DatenVerwaltung.Anbauplan.AnbauVW view = new DatenVerwaltung.Anbauplan.AnbauVW() { ErnteJahr = parent.AktuellesJahr, Betrieb = parent.parent.AktuellerBetrieb };
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenSchlagNeuesJahr:
                    {
                    DatenVerwaltung.Anbauplan.NutzungenVW v = new DatenVerwaltung.Anbauplan.NutzungenVW();
                    // OnNeuesAnbaujahr returns null when no new year results. In that case nothing
                    // opens and the current year is left unchanged.
                    int? neuesJahr = v.OnNeuesAnbaujahr(parent.DModell.AktuellerBetrieb);

                    if (neuesJahr != null)
                        {
                        DatenVerwaltung.Anbauplan.AnbauVW view = new DatenVerwaltung.Anbauplan.AnbauVW() { ErnteJahr = neuesJahr.Value, Betrieb = parent.parent.AktuellerBetrieb };
                        view.Show();
                        // The owner's current year is switched only after the new year's
                        // planting-plan view has been shown, so the rest of the screen follows the
                        // newly created year.
                        parent.AktuellesJahr = neuesJahr.Value;
                        }
                    break;
                    }
                case MenuSchlagCommand.DatenSchlagZusammen:
                    {
                    DatenVerwaltung.Anbauplan.SchlagZusammenlegen view = new DatenVerwaltung.Anbauplan.SchlagZusammenlegen();
                    // AuswahlUebertragen runs before MWahl is read on the next line, so whatever
                    // it updates is in place when the merge dialog receives the selection.
                    parent.AuswahlUebertragen();
                    view.OnSchlagZusammenlegen(parent.parent.AktuellerBetrieb, parent.AktuellesJahr, parent.MWahl);
                    break;
                    }
                case MenuSchlagCommand.DatenSchlagFreiSatz:
                    {
                    DatenVerwaltung.Anbauplan.VmLeerflaechen view = new DatenVerwaltung.Anbauplan.VmLeerflaechen();
                    view.ShowOverview();
                    break;
                    }
                case MenuSchlagCommand.DatenSchlagSammel:
                    {
                    VmSchlagSammelEdit  view = new VmSchlagSammelEdit();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenSkizzen:
                    {
                    KartenVerwaltung schlagKart = new KartenVerwaltung();
                    schlagKart.ShowKarten(parent.AktuellesJahr, parent.SchlagView);
                    break;
                    }
                case MenuSchlagCommand.DatenBodenuntersuchung:
                    {
                    vmBodenuntersuchung materialien = new vmBodenuntersuchung ();
                    materialien.Jahr = parent.AktuellesJahr;
                    materialien.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenBedarfErtrag:
                    {
                    ErtragsModell bedarf = new ErtragsModell();
                    bedarf.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenBedarfHand:
                    {
                    vmBedarfHand view = new vmBedarfHand();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenBedarfRoteGebiete:
                    {
                    RoteGebieteVerwalten view = new RoteGebieteVerwalten ();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenNutzung:
                    {
                    AktiverSchlag aktivierung = new AktiverSchlag();
                    aktivierung.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenHandarbeit:
                    {
                    ArbeitsgangVerwaltung view = new ArbeitsgangVerwaltung();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenPartner:
                    {
                    DatenVerwaltung.Betriebsdaten.vmPartner view = new DatenVerwaltung.Betriebsdaten.vmPartner();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenKontrolle:
                    {
                    DatenVerwaltung.Kontrolle.KontrollenVW view = new DatenVerwaltung.Kontrolle.KontrollenVW();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenBedarfRechnen:
                    {
                    // With a non-empty multi-selection the calculation covers just the selected
                    // fields. Otherwise it covers the whole current year through the year
                    // overload.
                    if (parent.Multiwahl != null && parent.Multiwahl.GesamtAnzahl > 0)
                        {
                        List<Datenmodel.GrundDaten.Schlaege.Schlag> schlaege = new List<Datenmodel.GrundDaten.Schlaege.Schlag>();
                        
                        // The marked rows are booking assignments, not fields. Several rows can
                        // point at the same field, or at none at all.
                        List<BuchungsZuordnung> markiert = parent.Multiwahl.ReihungsView.Cast<BuchungsZuordnung>().ToList() ;
                        foreach(BuchungsZuordnung zuordnung in markiert)
                            {
                            // Skips rows without a field and keeps each field once. For example,
                            // rows for fields A, A, B and one with a null field give the list [A,
                            // B]. Contains uses Schlag's equality, and the check is linear per
                            // row.
                            if (zuordnung.Schlag != null && schlaege.Contains(zuordnung.Schlag) == false)
                                {
                                schlaege.Add(zuordnung.Schlag);
                                }
                            }

                        dBedarfRechnen.SammelRechnung(schlaege);
                        }
                    else
                        {
                        dBedarfRechnen.SammelRechnung(parent.AktuellesJahr);
                        }
                    break;
                    }
                case MenuSchlagCommand.PlanungPS:
                    {
                    DatenVerwaltung.Planung.PlanungPS view = new DatenVerwaltung.Planung.PlanungPS();
                    // The planning views raise PlanungEdit when a booking is to be edited. Both
                    // planning branches route it to the same handler, which delegates to the
                    // booking editor.
                    view.PlanungEdit += PlanungPS_PlanungEdit;
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.PlanungDung:
                    {
                    DatenVerwaltung.Planung.PlanungDung view = new DatenVerwaltung.Planung.PlanungDung();
                    view.PlanungEdit += PlanungPS_PlanungEdit;
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.PlaungOrgJahr:
                    {
                    DatenVerwaltung.Planung.PlanungOrganischJahr view = new DatenVerwaltung.Planung.PlanungOrganischJahr();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.AutodokMaschinen:
                    {
                    DatenVerwaltung.AutoDoku.VmTrackingGeraete view = new VmTrackingGeraete();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.AutodokPunkte:
                    {
                    DatenVerwaltung.AutoDoku.VmPunkteVonInteresse view = new VmPunkteVonInteresse();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.AutodokSchlaege:
                    {
                    VmAutoDokSchlagVW view = new VmAutoDokSchlagVW();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.DatenMD:
                    {
                    // All Betriebsmittel entries share one lazily built BetriebsmittelVW and
                    // differ only in the mode passed, which selects the category of supplies
                    // shown.
                    BetriebsmittelVW.Show(BetriebsmittelModus.Mineraldünger);
                    break;
                    }
                case MenuSchlagCommand.DatenPS:
                    {
                    BetriebsmittelVW.Show(BetriebsmittelModus.Pflanzenschutz);
                    break;
                    }
                case MenuSchlagCommand.DatenWD:
                    {
                    BetriebsmittelVW.Show(BetriebsmittelModus.Wirtschaftsdünger);
                    break;
                    }
                case MenuSchlagCommand.DatenZF:
                    {
                    BetriebsmittelVW.Show(BetriebsmittelModus.Zwischenfrüchte);
                    break;
                    }
                    
                case MenuSchlagCommand.DatenWasser:
                    {
                    BetriebsmittelVW.Show(BetriebsmittelModus.Wasser);
                    break;
                    }
                    case MenuSchlagCommand.DatenSorten:
                    {
                    BetriebsmittelVW.Show(BetriebsmittelModus.Saatgut);
                    break;
                    }
                case MenuSchlagCommand.DatenStoffstrom:
                    {
                    
                    // Uses the lazily created instance, so repeated calls reuse the same
                    // material-flow manager.
                    StoffStromVW.Show();
                    break;
                    }
                case MenuSchlagCommand.AuftragsVerwaltung:
                    {
                    vmAuftrag view = new vmAuftrag(parent.GetSchlagBuchungen());
                    // Sending is forwarded to the business-level AgriRouter(), which is looked up
                    // at send time rather than when the view is created.
                    view.SendToAgriRouter += (id, pfad) => parent.parent.AgriRouter().Senden(id, pfad);
                    view.ShowVerwaltung();
                    break;
                    }
                case MenuSchlagCommand.AusgabeSchlagkarte:
                    {
                    vmDruckUmfang v = new vmDruckUmfang();
                    v.DruckUmfang.Titel = "Buchungsübersicht";
                    
                    // Print scope is chosen by priority: a non-empty multi-selection first, then
                    // the current set (Satz), then the current field. The null-conditional chain
                    // yields null when Multiwahl or ReihungsView is missing, and null > 0 is
                    // false, so that case falls through to the next check.
                    if (parent.Multiwahl?.ReihungsView?.Count > 0 )
                        {
                        // Reduces the selected booking rows to their distinct, non-null fields.
                        // For example, rows on A, B, A give [A, B].
                        v.DruckUmfang.Schlagliste = parent.Multiwahl.ReihungsView.Cast<BuchungsZuordnung>().Where(f => f.Schlag != null).Select(f => f.Schlag).Distinct().ToList();
                        }
                    else if (parent.AktuellerSatz != null)
                        {
                        v.DruckUmfang.Satzliste = new List<Satz>() {parent.AktuellerSatz};
                        }
                    else if (parent.AktuellerSchlag != null)
                        {
                        v.DruckUmfang.Schlagliste = new List<Datenmodel.GrundDaten.Schlaege.Schlag>() { parent.AktuellerSchlag };
                        }
                    else
                        {
                        MessageBox.Show("Bitte einen Schlag auswählen.");
                        // This break leaves the whole switch, so without any selection no scope
                        // dialog is shown and no PDF is created.
                        break;
                        }

                    

                    // The card is built only when the scope dialog returns true. Comparing with
                    // true also covers a nullable result, where a closed or cancelled dialog
                    // counts as no.
                    if (v.ShowDruckumfangFestlegen() == true)
                        {
                        Schlagkarte schlagkarte = new Schlagkarte("Schlagkarte.pdf");
                        // create returns the path of the generated PDF, which is then opened with
                        // the program registered for that file type.
                        string file = schlagkarte.create(v.DruckUmfang);
                        StartProcess(file);
                        }

                    break;
                    }
                case MenuSchlagCommand.AusgabeFlurstueckeSchlag:
                    {
                    // The status bar is switched to "export running" before the export starts.
                    // Excel_AusgabeErfolgt switches it back when the exporter reports completion.
                    parent.parent.Statusbar.ExcelAusgabeStatus(ExportModus.Flurstuecke);
                    ExcelAusgabe.Exportieren(ExportModus.Flurstuecke, ExportUmfang.Alle);
                    break;
                    }
                case MenuSchlagCommand.AusgabeBetMitMDmonat:
                    {
                    parent.parent.Statusbar.ExcelAusgabeStatus(ExportModus.BestandsLagerBlock);
                    // Both monthly stock exports use the same export mode and scope. Only
                    // MittelTyp differs, which selects mineral fertiliser versus plant-protection
                    // products. The year comes from the data model's current year.
                    MonatsBestandsParameter monatsBestandsParameter = new MonatsBestandsParameter();
                    monatsBestandsParameter.Jahr = parent.DModell.AktuellesJahr;
                    monatsBestandsParameter.MittelTyp = MonatsBestandsParameter.MittelTypen.Mineraldünger;

                    ExcelAusgabe.Exportieren(ExportModus.BestandsLagerBlock, ExportUmfang.BetriebAlle, monatsBestandsParameter);
                    break;
                    }
                case MenuSchlagCommand.AusgabeBetMitPSmonat:
                    {
                    parent.parent.Statusbar.ExcelAusgabeStatus(ExportModus.BestandsLagerBlock);
                    MonatsBestandsParameter monatsBestandsParameter = new MonatsBestandsParameter();
                    monatsBestandsParameter.Jahr = parent.DModell.AktuellesJahr;
                    monatsBestandsParameter.MittelTyp = MonatsBestandsParameter.MittelTypen.PSMittel;

                    ExcelAusgabe.Exportieren(ExportModus.BestandsLagerBlock, ExportUmfang.BetriebAlle, monatsBestandsParameter);
                    break;
                    }
                case MenuSchlagCommand.SmartFarmblick:
                    {
                    // Opens a fixed web address in the default browser through the shell launch in
                    // StartProcess.
                    StartProcess("https://app.farmblick.de");
                    break;
                    }
                case MenuSchlagCommand.SmartAgrirouter:
                    {
                    fwpLeerWindow view = new fwpLeerWindow();
                    view.Title = "Organische Düngung im Kalenderjahr";
                    view.Owner = ( Window)parent.MainWindow;
                    // The AgriRouter control is hosted inside an empty generic window. The owner
                    // is set to the main window and shown modally, so this call blocks until the
                    // window closes.
                    view.panContent.Children.Add(parent.parent.AgriRouter().GetControl());
                    view.ShowDialog();
                    break;
                    }
                case MenuSchlagCommand.SmartIsoXML:
                    {
                    parent.TaskDataLesen();
                    break;
                        }
                case MenuSchlagCommand.SmartTracking:
                    {
                    parent.Buchen.ShowTracking();
                    break;
                    }
                case MenuSchlagCommand.SmartTagesspur:
                    {
                    VmTagesspuren view = new ();
                    view.Show();
                    break;
                    }
                case MenuSchlagCommand.SmartAktuellePosition:
                    {
                    VmAktuellePosition view = new VmAktuellePosition();
                    view.Show();
                    break;
                    }
                default:
                    {
                    // Any command without a branch above lands here and only reports itself by
                    // name. No exception is thrown.
                    MessageBox.Show($"Command {command} is not implemented.");
                    break;
                    }
                }
            
            }

        /// <summary>
        /// Handler for the planning views' PlanungEdit event. The view receives its answer through
        /// the ref parameter. The booking editor gets the object returned by Clone() rather than
        /// the instance the view raised. Its boolean result becomes the event result.
        /// </summary>
        private void PlanungPS_PlanungEdit(ref bool result, Sammelbuchung Buchung)
            {
            result = parent.Buchen.OnBuchungEdit((Sammelbuchung)Buchung.Clone());
            }


        /// <summary>
        /// Opens a file path or web address through the operating-system shell. UseShellExecute =
        /// true lets a PDF or URL open in its associated application instead of being run as an
        /// executable.
        /// </summary>
        private void StartProcess(string file)
        {
        try
            {
            ProcessStartInfo psi = new ProcessStartInfo
                {
                FileName = file,
                UseShellExecute = true
                };

            Process.Start(psi);
            }
        catch (System.Exception e)
            {
            // Launch failures, such as a missing file or no associated application, are caught and
            // shown as a message. The calling command then finishes normally.
            MessageBox.Show("Fehler beim Öffnen: " + e.Message);
            }
        }

    

        

        /// <summary>
        /// Lazily creates the shared Excel exporter. The completion handler is attached only once,
        /// at creation, so each finished export triggers exactly one status-bar reset however many
        /// exports are run.
        /// </summary>
        internal ImExport.ExportExcel.ExportToExcel ExcelAusgabe
            {
            get
                {
                if (eAus == null)
                    {
                    eAus = new ImExport.ExportExcel.ExportToExcel();
                    eAus.AusgabeErfolgt += Excel_AusgabeErfolgt;
                    }
                return eAus;
                }
            }

        /// <summary>
        /// Receives the export mode of the finished export, which is the method parameter rather
        /// than the field of the same name.
        /// </summary>
        private void Excel_AusgabeErfolgt(ImExport.ExportExcel.ExportModus eAus)
            {
            System.Windows.Threading.Dispatcher dispatcher = parent.DModell.Dispatcher;

            // Invoke runs the status-bar update synchronously on the data model's dispatcher
            // thread, where UI-bound objects must be changed. Passing false clears the
            // running-export indicator set before Exportieren was called.
            dispatcher.Invoke(() =>
            {
                parent.parent.Statusbar.ExcelAusgabeStatus(eAus, false);
            
            }
            );
            }

        /// <summary>
        /// Lazily creates one fertiliser-demand calculator, which is reused for both the selection
        /// overload and the year overload of SammelRechnung.
        /// </summary>
        DatenVerwaltung.Duengebedarf.DuengebedarfRechnen dBedarfRechnen
            {
            get
                {
                if (dBedarf == null) dBedarf = new DatenVerwaltung.Duengebedarf.DuengebedarfRechnen();
                return dBedarf;
                }
            }

        /// <summary>
        /// The single operating-supplies manager behind all the Betriebsmittel menu entries. It is
        /// created on first access and never replaced.
        /// </summary>
        DatenVerwaltung.Betriebsmittel.BetriebsmittelVW BetriebsmittelVW
            {
            get
                {
                if (betriebsmittelVW == null) betriebsmittelVW = new DatenVerwaltung.Betriebsmittel.BetriebsmittelVW();
                return betriebsmittelVW;
                }
            }

        /// <summary>
        /// The single material-flow manager, created the first time the Stoffstrom command runs.
        /// </summary>
        DatenVerwaltung.StoffStrom.StoffStromVW StoffStromVW
            {
            get
                {
                if (stoffStromVW == null) stoffStromVW = new DatenVerwaltung.StoffStrom.StoffStromVW();
                return stoffStromVW;
                }
            }

        /// <summary>
        /// Handler for the land-parcel view's print request. It only shows a message box and
        /// receives the contract without using it.
        /// </summary>
        private void printPachtvertrag(vmPachtvertrag vertrag)
            {
            MessageBox.Show("Print Vertrag");
            }

        /// <summary>
        /// Handler for the land-parcel view's show request. It only displays a message.
        /// </summary>
        private void showPachtvertrag()
            {
            MessageBox.Show("Show Vertrag");
            }
        }
    }
