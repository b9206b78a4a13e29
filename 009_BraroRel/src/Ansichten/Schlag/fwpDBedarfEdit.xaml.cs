/*
 * An OK/Cancel dialog with no logic of its own: OK sets DialogResult to true and Cancel sets it to
 * false. When the window was opened with ShowDialog, either button closes it and its value becomes
 * the result of ShowDialog.
 */
using System.Windows;
using System.Windows.Controls;


namespace BraroRel.Ansichten.Schlag
{
    /// <summary>
    /// Interaction logic for fwpDBedarfEdit.xaml
    /// </summary>
    public partial class fwpDBedarfEdit : Window
    {
        public fwpDBedarfEdit()
        {
            InitializeComponent();
        }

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
