/*
 * Code-behind that only loads this control's XAML markup and adds no state or behaviour.
 */
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Details
{
    /// <summary>
    /// Interaktionslogik für ucTfSorte.xaml
    /// </summary>
    public partial class ucTfSorte : UserControl
    {
        public ucTfSorte()
        {
            InitializeComponent();
        }
    }
}
