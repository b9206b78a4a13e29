/*
 * Window with a single close button that ends the dialog with a true result.
 */
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpLeerWindow.xaml
    /// </summary>
    public partial class fwpLeerWindow : Window {
        public fwpLeerWindow() {
            InitializeComponent();
        }

        private void btClose_Click(object sender, RoutedEventArgs e) {
            // The result is true rather than false, so a caller cannot tell closing apart from
            // confirming.
            DialogResult = true;
        }
    }
}
