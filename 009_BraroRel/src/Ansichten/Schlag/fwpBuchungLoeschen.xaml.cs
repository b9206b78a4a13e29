/*
 * A dialog with three action buttons and a close button. Each action button passes its choice to
 * the VmSchlagMain in the DataContext and then sets DialogResult to true, while the close button
 * sets it to false. On a window opened with ShowDialog, setting DialogResult closes the window,
 * and that value becomes the return value of ShowDialog.
 */
using System.Windows;
using System.Windows.Controls;



namespace BraroRel.Ansichten.Schlag
{
    /// <summary>
    /// Interaction logic for fwpBuchungLoeschen.xaml
    /// </summary>
    public partial class fwpBuchungLoeschen : Window
    {
        public fwpBuchungLoeschen()
        {
            InitializeComponent();
        }

        private void btAusChecken_Click(object sender, RoutedEventArgs e)
        {
            VmSchlagMain vm = this.DataContext as VmSchlagMain;
            if (vm != null) vm.OnCheckOut();
            // DialogResult is set to true even when the DataContext is not a VmSchlagMain and no
            // action ran.
            this.DialogResult = true;
        }

        private void btDelelteAll_Click(object sender, RoutedEventArgs e)
        {
            VmSchlagMain vm = this.DataContext as VmSchlagMain;
            if (vm != null) vm.OnDeleteAll();
            this.DialogResult = true;
        }

        private void btDeleteSingle_Click(object sender, RoutedEventArgs e)
        {
            VmSchlagMain vm = this.DataContext as VmSchlagMain;
            if (vm != null) vm.OnDelelteSingle();
            this.DialogResult = true;
        }

        private void btclose_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
        }
    }
}
