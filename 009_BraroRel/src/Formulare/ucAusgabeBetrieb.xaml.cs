/*
 * Code-behind for an output menu view. Every button shares one click handler, which reads the
 * button's CommandParameter as an AusgabeEvents value and passes it to the MenuAusgabeHandler in
 * the data context.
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
    /// Interaction logic for ucAusgabeBetrieb.xaml
    /// </summary>
    public partial class ucAusgabeBetrieb : UserControl
    {
        public ucAusgabeBetrieb()
        {
            this.InitializeComponent();
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // The three checks must all succeed or the click is ignored. For example, a
            // CommandParameter given as plain text in markup is a string, not an AusgabeEvents,
            // and dispatches nothing.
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
