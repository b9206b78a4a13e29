using BraroRel.Menu;
using System;
using System.Windows;
using System.Windows.Input;

namespace BraroRel
{
    /// <summary>
    /// The main window; VmMainwindow.ShowMainWindow creates it with itself as DataContext. The
    /// first activation closes the start window and starts the timer, the field view and the update
    /// check.
    /// </summary>
    public partial class MainWindow : Window
    {
        private bool aktiviert;

        public MainWindow()
        {
            InitializeComponent();
        }

        private VmMainwindow VM => DataContext as VmMainwindow;

        private void Window_Activated(object sender, EventArgs e)
        {
            if (VM == null) return;
            if (!aktiviert)
            {
                aktiviert = true;
                VM.OnErsteAktivierung();
            }
            VM.OnMainWindowAktiv(true);
        }

        private void Window_Deactivated(object sender, EventArgs e)
        {
            VM?.OnMainWindowAktiv(false);
        }

        private void Window_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (VM == null) return;
            VM.InnerWidth = panContent.ActualWidth;
            VM.InnerHeight = panContent.ActualHeight;
        }

        private void btLog_Click(object sender, RoutedEventArgs e)
        {
            VM?.OnShowLog();
        }

        /// <summary>
        /// Print and output buttons of the sub-menu send an AusgabeEvents value, its left-menu
        /// entries (planning, tracking, crops) a MenuEvents value.
        /// </summary>
        private void OnMenuEvent(object sender, ExecutedRoutedEventArgs e)
        {
            if (VM == null) return;
            if (e.Parameter is AusgabeEvents ausgabe) VM.MenuAusgabeHandler.OnMenuEvent(ausgabe);
            else if (e.Parameter is MenuEvents menu) VM.MenuHandler.OnMenuEvent(menu);
        }

        /// <summary>
        /// Command buttons of the sub-menu send their SubMenuItem.
        /// </summary>
        private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
        {
            if (VM != null && e.Parameter is MenuHandler.SubMenuItem item) VM.MenuHandler.OnSubMenuEvent(item.Befehl);
        }
    }
}
