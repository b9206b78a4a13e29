/*
 * Loads the control's XAML-defined layout; the code-behind adds no behaviour beyond
 * InitializeComponent.
 */
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Details
{
    /// <summary>
    /// Interaktionslogik für ucBereich.xaml
    /// </summary>
    public partial class ucBereich : UserControl
    {
        public ucBereich()
        {
            InitializeComponent();
        }
        
    }
}
