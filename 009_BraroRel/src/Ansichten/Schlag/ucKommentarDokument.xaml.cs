/*
 * Builds the control's XAML-declared content through InitializeComponent, so named elements exist
 * only after the constructor has run.
 */
using BraroRel.Properties;
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag
{
    /// <summary>
    /// Interaction logic for ucKommentarDokument.xaml
    /// </summary>
    public partial class ucKommentarDokument : UserControl
    {
        public ucKommentarDokument()
        {
            InitializeComponent();
        }

        private void DoppelClick()
        {
        }
    }
}
