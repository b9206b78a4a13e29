/*
 * Dialog whose code only loads its markup and closes with a true result on OK or false on Cancel.
 */
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpKulturFarben.xaml
    /// </summary>
    public partial class fwpKulturFarben : Window {
        public fwpKulturFarben() {
            InitializeComponent();
        }

        private void btCancel_Click(object sender, RoutedEventArgs e) {
            // When the window was opened with ShowDialog, this closes it and ShowDialog returns
            // false.
            DialogResult = false;
        }

        private void btOK_Click(object sender, RoutedEventArgs e) {
            DialogResult = true;
        }
    }
}
