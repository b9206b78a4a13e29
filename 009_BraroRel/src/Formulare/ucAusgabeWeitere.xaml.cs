/*
 * Code-behind for a further output menu. A shared click handler sends each button's AusgabeEvents
 * CommandParameter to the MenuAusgabeHandler data context, which carries out the chosen output.
 */
using BraroRel.Menu;
using BraroRel.Modelle;
using System.CodeDom.Compiler;
using System.Windows;
using System.Windows.Controls;
using ASSWControls;
using Microsoft.Web.WebView2.Wpf;
using BraroRel.Formulare.Mandanten;
using Datenmodel;


namespace BraroRel.Formulare
{
    /// <summary>
    /// Interaction logic for ucAusgabeWeitere.xaml
    /// </summary>
    public partial class ucAusgabeWeitere : UserControl
    {
        public ucAusgabeWeitere()
        {
            this.InitializeComponent();
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // Each nested type test guards the next step. A null or mistyped data context, sender
            // or parameter leaves the click without effect and raises no error.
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
