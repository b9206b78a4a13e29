/*
 * Dialog with two buttons: one closes it with a false result, the other copies a fixed text to the
 * clipboard.
 */
using System.Windows;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpKeinZugriff.xaml
    /// </summary>
    public partial class fwpKeinZugriff : Window {
        public fwpKeinZugriff() {
            InitializeComponent();
        }

        private void btClose_Click(object sender, RoutedEventArgs e) {
            DialogResult = false;
        }

        private void btCopy_Click(object sender, RoutedEventArgs e) {
            // DialogResult is not set here, so the dialog stays open after copying.
            Clipboard.SetText("db-server.example");
        }
    } // public class fwpKeinZugriff
}
