using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag {
    /// <summary>
    /// Interaction logic for ucSchlagFilter.xaml
    /// </summary>
    public partial class ucSchlagFilter : UserControl
    {
        /// <summary>
        /// Only loads the XAML; this view has no code of its own.
        /// </summary>
        public ucSchlagFilter() {
            InitializeComponent();
        }
    }
}
