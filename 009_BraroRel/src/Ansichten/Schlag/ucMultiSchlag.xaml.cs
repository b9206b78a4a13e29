using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag {
    /// <summary>
    /// Interaction logic for ucMultiSchlag.xaml
    /// </summary>
    public partial class ucMultiSchlag : UserControl
    {
        /// <summary>
        /// Handlers live in the Main partial file; this only loads the XAML.
        /// </summary>
        public ucMultiSchlag() {
            InitializeComponent();
        }
    }
}
