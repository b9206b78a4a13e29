/*
 * Builds the control from its XAML markup; the code-behind holds no state and handles no events.
 */
using ImExport;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Details
{
    /// <summary>
    /// Interaktionslogik für ucBildDetail.xaml
    /// </summary>
    public partial class ucBildDetail : UserControl
    {
        public ucBildDetail()
        {
            InitializeComponent();
        }
    }
}
