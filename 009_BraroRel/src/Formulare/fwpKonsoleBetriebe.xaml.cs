/*
 * Dialog whose code only loads its markup and maps OK to a true dialog result and Cancel to false.
 */
using System.Windows;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpKonsoleBetriebe.xaml
    /// </summary>
    public partial class fwpKonsoleBetriebe : Window {
        public fwpKonsoleBetriebe() {
            InitializeComponent();
        }

        private void btOK_Click(object sender, RoutedEventArgs e) {
            // When the window was opened with ShowDialog, this closes it and ShowDialog returns
            // true.
            DialogResult = true;
        }

        private void btCancel_Click(object sender, RoutedEventArgs e) {
            DialogResult = false;
        }
    }
}
