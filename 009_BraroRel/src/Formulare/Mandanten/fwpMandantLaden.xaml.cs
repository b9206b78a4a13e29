/*
 * Code-behind for two windows. fwpMandantLaden only builds its XAML. fwpNeuMandant is an OK/Cancel
 * dialog that sets DialogResult to true or false, which closes it when it was opened with
 * ShowDialog.
 */
using BraroRel.Modelle;
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Formulare.Mandanten
{
    /// <summary>
    /// Interaction logic for fwpMandantLaden.xaml
    /// </summary>
    public partial class fwpMandantLaden : Window
    {
        public fwpMandantLaden()
        {
            InitializeComponent();
        }
    }

    /// <summary>
    /// Interaction logic for fwpNeuMandant.xaml
    /// </summary>
    public partial class fwpNeuMandant : Window
    {
        public fwpNeuMandant()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Returns true without looking at any entered values; what the caller does next depends
        /// only on this result.
        /// </summary>
        private void btOK_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = true;
        }

        private void btCancel_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
        }
    }
}
