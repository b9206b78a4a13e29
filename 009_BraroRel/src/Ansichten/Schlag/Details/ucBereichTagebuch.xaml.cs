/*
 * Code-behind that only loads this control's XAML markup, with no state or behaviour of its own.
 */
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag.Details
{
    /// <summary>
    /// Interaktionslogik für ucBereichTagebuch.xaml
    /// </summary>
    public partial class ucBereichTagebuch : UserControl
    {
        public ucBereichTagebuch()
        {
            InitializeComponent();
        }
    }
}
