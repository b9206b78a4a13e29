/*
 * Code-behind for an output menu view that maps each button to an output action. The button's
 * CommandParameter supplies an AusgabeEvents value, which goes to MenuAusgabeHandler.OnMenuEvent.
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
    /// Interaction logic for ucAusgabeOGS.xaml
    /// </summary>
    public partial class ucAusgabeOGS : UserControl
    {
        public ucAusgabeOGS()
        {
            this.InitializeComponent();
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // Nothing happens unless the data context is a MenuAusgabeHandler, the sender is a
            // Button and its parameter is an AusgabeEvents value.
            if (this.DataContext is MenuAusgabeHandler dc)
            {
                if (sender is Button bt)
                {
                    if (bt.CommandParameter is AusgabeEvents ausgabe)
                    {
                        dc.OnMenuEvent(ausgabe);
                    }
                }
            }
        }
    }
}
