/*
 * Feeds the main status bar with the last data-update time, the running Excel export kinds and
 * counts of communication-log entries. The constructor subscribes to the data model's update event
 * and the log's change event and fills the counts once at the start. ShowKommunikationsLog caches
 * its answer and is reset only when visible entries appear while it is false. VmStatusValue
 * formats one progress entry as text with an optional current/total counter.
 */
using Datenmodel;
using static Datenmodel.GrundDaten.KommunikationsLogs;
using ImExport.ExportExcel;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using static Datenmodel.Daten;

namespace BraroRel.Modelle
{
    public class VmStatusbarMain : ViewModelMaster
    {
        Datenmodel.GrundDaten.KommunikationsLogs KommLog;
        public ObservableCollection<string> Ausgaben { get; set; } = new ObservableCollection<string>();

        public ObservableCollection<VmStatusValue> StatusListe { get; set; } = new ObservableCollection<VmStatusValue>();
        public int UnreadLogdata { get; set; } = 0;
        public int AllLogdata { get; set; } = 0;

        internal VmStatusbarMain(VmMainwindow p)
        {
            // Parent must be set first, because the update subscription below goes through
            // Parent.DModell.
            Parent = p;
            Parent.DModell.UpdateDurchgeführt += DModell_Update;
            KommLog = DModell.Grunddaten.KommunikationsLog;
            KommLog.MapObjectChanged += KommLog_MapObjectChanged;
            UpdateTime = DateTime.Now;
            // The handler ignores its Guid, so a fresh one is passed only to compute the initial
            // counts.
            KommLog_MapObjectChanged(Guid.NewGuid());
        }
        public VmMainwindow Parent { get; set; }

        private void DModell_Update()
        {
            UpdateTime = DateTime.Now;
            OnPropertyChanged("UpdateTime");
        }
        public DateTime UpdateTime { get; set; }
        public void ExcelAusgabeStatus(ExportModus art, bool add = false)
        {
            // ObservableCollection.Remove removes only the first matching name and does nothing if
            // none is present.
            if (add)
                Ausgaben.Add(art.ToString());
            else
                Ausgaben.Remove(art.ToString());
        }

        private void KommLog_MapObjectChanged(Guid ID)
        {
            // Unread counts visible entries that are neither read nor sent. AllLogdata counts
            // every visible entry.
            UnreadLogdata = DModell.Grunddaten.KommunikationsLog.LogListe.Values.Where(K => K.Anzeigen == true && K.Gelesen == false && K.Gesendet == false).Count();
            AllLogdata = DModell.Grunddaten.KommunikationsLog.LogListe.Values.Where(K => K.Anzeigen == true).Count();
            OnPropertyChanged("AllLogdata");
            OnPropertyChanged("UnreadLogdata");
            // A cached false is dropped when visible entries exist. For example, false with one
            // new visible entry becomes null, and the getter then recomputes true unless a mandant
            // version has no Betrieb loaded. A cached true is never reset.
            if (AllLogdata > 0 && ShowKommunikationsLog == false)
            {
                _showKommunikationsLog = null;
                OnPropertyChanged("ShowKommunikationsLog");
            }

        }

        bool? _showKommunikationsLog = null;

        public bool ShowKommunikationsLog
        {
            get
            {
                if (_showKommunikationsLog is null)
                {
                    // In the mandant version the log is hidden until a Betrieb is loaded.
                    // Otherwise it shows whenever the log has any entries, whether visible or not.
                    if (!DModell.IstMandantenVersion || DModell.Mandanten.BetriebGeladen)
                        _showKommunikationsLog = (DModell.Grunddaten.KommunikationsLog.LogListe.Values.Count > 0);
                    else
                        _showKommunikationsLog = false;
                }
                return (bool)_showKommunikationsLog;
            }
        }
    }

    public class VmStatusValue : ViewModelMaster
    {
        public string StatusText { get; set; } = string.Empty;
        public DateTime ZeitStempel = DateTime.Now;
        public bool IsTimerRemove = false;
        int aktuell = 0;
        public int Gesamt { get; set; } = 0;

        public int Id { get; set; } = 0;

        public VmStatusValue()
        {
        }

        /// <summary>
        /// Setting Aktuell raises a change for Text. Gesamt does not, so Gesamt should be set
        /// before the counter starts.
        /// </summary>
        public int Aktuell { get => aktuell; set { aktuell = value; OnPropertyChanged("Text"); } }
        public string Text
        {
            get
            {
                // With Gesamt 10 and Aktuell 3 the text reads "StatusText: 3 / 10". With Gesamt 0
                // only StatusText is shown.
                if (Gesamt > 0)
                    return $"{StatusText}: {Aktuell} / {Gesamt}";
                else
                    return StatusText;
            }
        }
    }
}
