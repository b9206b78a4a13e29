/*
 * Dialog whose code only loads its markup and closes with a true result on OK or false on Cancel.
 */
using System.Windows;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpStartJahrLeer.xaml
    /// </summary>
    public partial class fwpStartJahrLeer : Window {
        public fwpStartJahrLeer() {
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
    } // public class fwpStartJahrLeer : Window
}
