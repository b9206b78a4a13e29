/*
 * Code-behind for the database settings view. A shared click handler forwards each button's
 * AusgabeEvents CommandParameter to the MenuAusgabeHandler in the data context.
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
    /// Interaction logic for ucSettingsDatabase.xaml
    /// </summary>
    public partial class ucSettingsDatabase : UserControl
    {
        public ucSettingsDatabase()
        {
            this.InitializeComponent();
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // The click is dropped unless all three type tests pass, for example when DataContext
            // is null or the parameter has another type.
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
