using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag {
    /// <summary>
    /// Interaction logic for ucHeader.xaml
    /// </summary>
    public partial class ucHeader : UserControl
    {
        /// <summary>
        /// Handlers live in the Main partial file; this only loads the XAML.
        /// </summary>
        public ucHeader() {
            InitializeComponent();
        }
       
    }
}
