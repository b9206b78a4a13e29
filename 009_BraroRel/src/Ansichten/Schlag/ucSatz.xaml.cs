using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag {
    /// <summary>
    /// Interaction logic for ucSatz.xaml
    /// </summary>
    public partial class ucSatz : UserControl
    {
        /// <summary>
        /// Handlers live in the Main partial file; this only loads the XAML.
        /// </summary>
        public ucSatz() {
            InitializeComponent();
        }
    }
}
