/*
 * Code-behind for an output view whose print button asks its VmAusgabeBGA data context to print.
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
    /// Interaction logic for ucAusgabeBGA.xaml
    /// </summary>
    public partial class ucAusgabeBGA : UserControl
    {
        public ucAusgabeBGA()
        {
            this.InitializeComponent();
        }

        private void btDruckDoku_Click(object sender, RoutedEventArgs e)
        {
            // The pattern match skips the call when DataContext is null or of another type, so the
            // click then does nothing.
            if (this.DataContext is VmAusgabeBGA vm) vm.OnPrint();
        }
    }
}
