/*
 * Code-behind that only loads this control's XAML markup and adds no state or behaviour.
 */
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Details
{
    /// <summary>
    /// Interaktionslogik für ucPSAuflagen.xaml
    /// </summary>
    public partial class ucPSAuflagen : UserControl
    {
        public ucPSAuflagen()
        {
            InitializeComponent();
        }
    }
}
