using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag {
    /// <summary>
    /// Interaction logic for ucSchlagKopf.xaml
    /// </summary>
    public partial class ucSchlagKopf : UserControl
    {
        /// <summary>
        /// Handlers live in the Main partial file; this only loads the XAML.
        /// </summary>
        public ucSchlagKopf() {
            InitializeComponent();
        }
    }
}
