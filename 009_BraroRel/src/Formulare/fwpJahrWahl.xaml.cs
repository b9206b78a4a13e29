/*
 * Dialog window whose code only loads its markup and turns the OK and Cancel buttons into a true
 * or false dialog result.
 */
using System.Windows;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpJahrWahl.xaml
    /// </summary>
    public partial class fwpJahrWahl : Window {
        public fwpJahrWahl() {
            InitializeComponent();
        }

        private void btOK_Click(object sender, RoutedEventArgs e) {
            // When the window was opened with ShowDialog, setting DialogResult closes it and
            // ShowDialog returns this value.
            DialogResult = true;
        }

        private void btCancel_Click(object sender, RoutedEventArgs e) {
            DialogResult = false;
        }
    } // public class fwpJahrWahl
}
