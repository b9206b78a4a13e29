/*
 * Code-behind that only loads this control's XAML markup, so all of its content and bindings come
 * from the markup.
 */
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Details
{
    /// <summary>
    /// Interaktionslogik für ucNormalDetailTagebuch.xaml
    /// </summary>
    public partial class ucNormalDetailTagebuch : UserControl
    {
        public ucNormalDetailTagebuch()
        {
            InitializeComponent();
        }
    }
}
