using System.Windows;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpUserProfil.xaml
    /// </summary>
    public partial class fwpUserProfil : Window {
        public fwpUserProfil() {
            InitializeComponent();
        }

        /// <summary>
        /// New returns true and Copy false; closing by the title bar also yields false from
        /// ShowDialog.
        /// </summary>
        private void btNew_Click(object sender, RoutedEventArgs e) {
            DialogResult = true;
        } // private void btNew_Click(object sender, RoutedEventArgs e)

        private void btCopy_Click(object sender, RoutedEventArgs e) {
            DialogResult = false;
        }
    } // public class fwpUserProfil : Window
}
