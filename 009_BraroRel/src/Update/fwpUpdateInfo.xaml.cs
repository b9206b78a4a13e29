/*
 * WPF dialog window whose buttons close it by setting DialogResult, telling a ShowDialog caller
 * whether the user confirmed or cancelled.
 */
namespace BraroRel.Update
{
    public partial class fwpUpdateInfo : System.Windows.Window
    {

        public fwpUpdateInfo()
        {
            InitializeComponent();
        }

        private void btCancel_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            // When shown with ShowDialog, assigning DialogResult closes the window and ShowDialog
            // returns this value.
            this.DialogResult = false;
        }

        private void btOK_Click(object sender, System.Windows.RoutedEventArgs e)
        {
            this.DialogResult = true;
        }
    }
}
