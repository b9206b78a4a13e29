using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpWaitBackup.xaml
    /// </summary>
    public partial class fwpWaitBackup : Window {
        /// <summary>
        /// The code-behind defines no handlers; the window only loads its XAML.
        /// </summary>
        public fwpWaitBackup() {
            InitializeComponent();
        }
    } // public partial class fwpWaitBackup : Window
}
