/*
 * Code-behind for a status hint control that only loads its markup and has no state or handlers of
 * its own.
 */
using System.CodeDom.Compiler;
using System.Windows;
using System.Windows.Controls;
using BraroRel.Menu;
using BraroRel.Modelle;
using ASSWControls;
using Microsoft.Web.WebView2.Wpf;
using BraroRel.Formulare.Mandanten;

namespace BraroRel.Formulare
{
    /// <summary>
    /// Interaction logic for ucStatushinweis.xaml
    /// </summary>
    public partial class ucStatusHinweis : UserControl
    {
        public ucStatusHinweis()
        {
            this.InitializeComponent();
        }
    }
}
