using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Details
{
    /// <summary>
    /// Interaktionslogik für ucNormalDetail.xaml
    /// </summary>
    public partial class ucNormalDetail : UserControl
    {
        public ucNormalDetail()
        {
            // Loads the markup, which holds only an empty Grid so far.
            InitializeComponent();
        }
    }
}
