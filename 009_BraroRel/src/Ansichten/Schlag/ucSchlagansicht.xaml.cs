using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag {
    /// <summary>
    /// Interaction logic for ucSchlagansicht.xaml
    /// </summary>
    public partial class ucSchlagansicht : UserControl
    {
        /// <summary>
        /// Handlers live in the Main partial file; this only loads the XAML.
        /// </summary>
        public ucSchlagansicht() {
            InitializeComponent();
        }
    }
}
