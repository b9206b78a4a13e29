/*
 * Builds the control from its XAML markup; the code-behind only calls InitializeComponent and
 * keeps no state.
 */
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Timeline
{
    /// <summary>
    /// Interaktionslogik für ucToolTipTimelineBeratung.xaml
    /// </summary>
    public partial class ucToolTipTimelineBeratung : UserControl
    {
        public ucToolTipTimelineBeratung()
        {
            InitializeComponent();
        }
    }
}
