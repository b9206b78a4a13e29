using System.Windows;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpProfil.xaml
    /// </summary>
    public partial class fwpProfil : Window {
        public fwpProfil() {
            InitializeComponent();
        }

        private void btNew_Click(object sender, RoutedEventArgs e) {
            DialogResult = true;
        } // private void btNew_Click(object sender, RoutedEventArgs e)

        /// <summary>
        /// Copy also closes the dialog but reports false, so the caller tells New from Copy by
        /// DialogResult.
        /// </summary>
        private void btCopy_Click(object sender, RoutedEventArgs e) {
            DialogResult = false;
        }
    } // public class fwpProfil : Window
}
