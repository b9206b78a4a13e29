/*
 * Console-style dialog that passes the typed command text to its view model, from either the
 * button or the Enter key, and closes when the view model says so.
 */
using System.Windows;
using System.Windows.Input;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpKonsole.xaml
    /// </summary>
    public partial class fwpKonsole : Window {
        public fwpKonsole() {
            InitializeComponent();
        }

        private void btAusführen_Click(object sender, RoutedEventArgs e) {
            verarbeiten();
        }

        private void btClose_Click(object sender, RoutedEventArgs e) {
            DialogResult = false;
        }

        private void txtCommand_KeyUp(object sender, KeyEventArgs e) {
            // Other keys are ignored, so only releasing Enter runs the command.
            if (e.Key == Key.Enter) verarbeiten();
        }

        /// <summary>
        /// Nothing happens unless DataContext is a VmKonsole; a true return from OnVerarbeiten
        /// closes the dialog with a false result, while false keeps it open for another command.
        /// </summary>
        private void verarbeiten() {
            if (DataContext is BraroRel.Modelle.VmKonsole vm)
                if (vm.OnVerarbeiten(txtCommand.Text))
                    DialogResult = false;
        }
    }
}
