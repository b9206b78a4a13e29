/*
 * The code-behind only calls InitializeComponent, so the control's layout and behaviour come from
 * its XAML.
 */
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Details
{
    /// <summary>
    /// Interaktionslogik für ucBuchungsflaeche.xaml
    /// </summary>
    public partial class ucBuchungsflaeche : UserControl
    {
        public ucBuchungsflaeche()
        {
            InitializeComponent();
        }
    }
}
