/*
 * Holds the menu state the main window binds to: header text, container visibility, sub-menu and
 * print entries, and the data view currently open. When a data view is left, SpeichernAbfragen
 * offers to save pending changes and clears the reference. The view reports saves and reload
 * requests back through DatenView_ChangesSaved and DatenView_Reload. These add an entry to the
 * parent's status bar or replay a sub-menu command.
 */
using System.Collections.ObjectModel;
using System.Windows;
using DatenVerwaltung;
using Datenmodel;
using BraroRel.Modelle;
using System.Windows.Controls;

namespace BraroRel.Menu
{
    public partial class MenuHandler : ViewModelMaster
    {
        // Context
        public VmMainwindow parent { get; set; }

        // Neu -> Titel

        public string HeaderText
        {
            get
            {
                return headerText;
            }
            set
            {
                headerText = value;
                OnPropertyChanged("HeaderText");
            }
        }

        // Bool für Sichtbarkeit von Minibuttons
        public bool HatDruckOption
        {
            get
            {
                // Derived from DruckCommands with no backing field, so it reflects the collection
                // at the moment it is read.
                return DruckCommands.Count > 0;
            }
        }

        public ObservableCollection<SubMenuItem> SubMenuItems { get; set; } = new ObservableCollection<SubMenuItem>();
        public ObservableCollection<SubMenuItem> SubMenuCommands { get; set; } = new ObservableCollection<SubMenuItem>();
        public ObservableCollection<PrintMenuItem> DruckCommands { get; set; } = new ObservableCollection<PrintMenuItem>();

        public string BorderDicke { get; set; } = "0";
        public MenuEvents AktuellesEvent { get; set; } = MenuEvents.keine;

        private string headerText = "ProFlura";

        public bool ZeigeMenuContaier
        {
            get { return zeigeMenuContaier; }
            set
            {
                zeigeMenuContaier = value;
                OnPropertyChanged("ZeigeMenuContaier");
            }
        }

        private bool zeigeMenuContaier = false;
        internal DatenViewMaster datenView = null;
        /// <summary>
        /// Called when the current data view is left. With unsaved changes the user is asked; on
        /// Yes the view saves, its flag is cleared and both event handlers are detached. A
        /// planting-plan view also makes the field view recompute its years. The reference is
        /// cleared whenever a view was set, whatever was answered.
        /// </summary>
        internal void SpeichernAbfragen()
        {
            if (datenView != null)
            {
                if (datenView.SpeichernAbfragen)
                {
                    if (MessageBox.Show("Es gibt ungespeicherte Änderungen. Möchten Sie diese speichern?", "Daten speichern", MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes)
                    {
                        datenView.Speichern();
                        datenView.SpeichernAbfragen = false;
                        datenView.ChangesSaved -= DatenView_ChangesSaved;
                        datenView.Reload -= DatenView_Reload;
                    }
                }
                if (datenView is DatenVerwaltung.Anbauplan.AnbauVW)
                {
                    parent.VmSchlag.JahreErmitteln();
                }
                datenView = null;
            }
        }
        /// <summary>
        /// Wird von der View aufgerufen, wenn sich die Änderung gespeichert wurden.
        /// </summary>
        internal void DatenView_ChangesSaved(string value)
        {
            // Each save adds its own status entry flagged IsTimerRemove and makes sure the
            // parent's status timer is running.
            VmStatusValue stat = new VmStatusValue();
            stat.StatusText = " Gespeichert: " + value+" ";
            stat.IsTimerRemove= true;
            parent.Statusbar.StatusListe.Add(stat);
            if (parent.StatusTimer.IsEnabled == false) parent.StatusTimer.IsEnabled = true;
        }
        internal void DatenView_Reload(object value)
        {
            // value must be a boxed SubMenuEvents; any other type makes the cast throw.
            parent.MenuHandler.OnSubMenuEvent((SubMenuEvents)value);
        }
        public class SubMenuItem
        {
            public SubMenuItem(string titel, SubMenuEvents befehl)
            {
                Titel = titel;
                Befehl = befehl;
            }

            public string Titel { get; set; }
            public SubMenuEvents Befehl { get; set; }

            private bool isSelected;

            /// <summary>
            /// Only setting true raises OnSelectChanged with Befehl. Setting true again raises it
            /// again, and setting false raises nothing.
            /// </summary>
            public bool IsSelected
            {
                get { return isSelected; }
                set
                {
                    isSelected = value;
                    if (isSelected)
                    {
                        OnSelectChanged?.Invoke(Befehl);
                    }
                }
            }

            public event OnSelectChangedHandler OnSelectChanged;

            public delegate void OnSelectChangedHandler(SubMenuEvents item);
        }
        /// <summary>
        /// Print entry: pairs a display name with an AusgabeEvents command, the value OnMenuEvent
        /// switches on.
        /// </summary>
        public class PrintMenuItem
        {
            public PrintMenuItem(string titel, AusgabeEvents befehl)
            {
                Name = titel;
                Befehl = befehl;
            }

            public string Name { get; set; }
            public AusgabeEvents Befehl { get; set; }
        }

    }
}
