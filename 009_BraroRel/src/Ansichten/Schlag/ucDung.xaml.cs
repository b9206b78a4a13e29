using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag {
    /// <summary>
    /// Interaction logic for ucDung.xaml
    /// </summary>
    public partial class ucDung : UserControl
    {
        /// <summary>
        /// Handlers live in the Main partial file; this only loads the XAML.
        /// </summary>
        public ucDung() {
            InitializeComponent();
            
        }
    }
}
