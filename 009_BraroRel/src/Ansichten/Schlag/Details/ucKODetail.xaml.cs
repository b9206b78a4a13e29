/*
 * Creates the control from its XAML; the code-behind keeps no state and handles no events itself.
 */
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Details
{
        /// <summary>
    /// Interaktionslogik für ucKODetail.xaml
    /// </summary>
    public partial class ucKODetail : UserControl
        {
        public ucKODetail()
            {
            InitializeComponent();
            }
        }
}
