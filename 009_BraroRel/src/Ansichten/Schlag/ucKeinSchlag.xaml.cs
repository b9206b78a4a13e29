using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag {
    /// <summary>
    /// Interaction logic for ucKeinSchlag.xaml
    /// </summary>
    public partial class ucKeinSchlag : UserControl
    {
        /// <summary>
        /// Only loads the XAML; this view has no code of its own.
        /// </summary>
        public ucKeinSchlag() {
            InitializeComponent();
        }
    }
}
