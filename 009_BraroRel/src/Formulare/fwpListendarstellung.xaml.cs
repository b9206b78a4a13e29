/*
 * Dialog that closes with true on OK, closes without a result from its close button, and can be
 * moved by dragging a border.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpListendarstellung.xaml
    /// </summary>
    public partial class fwpListendarstellung : Window {
        public fwpListendarstellung() {
            InitializeComponent();
        }

        private void btOK_Click(object sender, RoutedEventArgs e) {
            DialogResult = true;
        }

        private void Border_MouseLeftButtonDown(object sender, MouseButtonEventArgs e) {
            // DragMove needs the left mouse button held down, which this event guarantees; it
            // moves the whole window.
            DragMove();
        }

        private void btnClose_Click(object sender, RoutedEventArgs e) {
            // Close leaves DialogResult unset, so ShowDialog returns false here.
            Close();
        }
    } // public class fwpListendarstellung
}
