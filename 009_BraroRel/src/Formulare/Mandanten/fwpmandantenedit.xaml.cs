/*
 * Code-behind for a modal dialog. OK and Cancel end it by setting DialogResult, so a caller of
 * ShowDialog receives true or false.
 */
using System.CodeDom.Compiler;
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Formulare.Mandanten
{
    /// <summary>
    /// Interaction logic for fwpMandantenEdit.xaml
    /// </summary>
    public partial class fwpMandantenEdit : Window
    {
        public fwpMandantenEdit()
        {
            this.InitializeComponent();
        }

        private void btOK_Click(object sender, RoutedEventArgs e)
        {
            // Setting DialogResult also closes the window, which WPF only allows for a window
            // opened with ShowDialog.
            this.DialogResult = true;
        }

        private void btCancel_Click(object sender, RoutedEventArgs e)
        {
            this.DialogResult = false;
        }
    }
}
