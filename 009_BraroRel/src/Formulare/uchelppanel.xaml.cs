/*
 * Code-behind for the help panel. It forwards hyperlink navigation and routed commands to the
 * MenuAusgabeHandler of its VmMainwindow data context. Links raise HelpCallURL with the target URI
 * as text, and commands pass their parameter as the AusgabeEvents value.
 */
using System;
using System.CodeDom.Compiler;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;
using BraroRel.Menu;
using BraroRel.Modelle;
using ASSWControls;
using Microsoft.Web.WebView2.Wpf;
using BraroRel.Formulare.Mandanten;

namespace BraroRel.Formulare
{
    /// <summary>
    /// Interaction logic for ucHelpPanel.xaml
    /// </summary>
    public partial class ucHelpPanel : UserControl
    {
        public ucHelpPanel()
        {
            this.InitializeComponent();
        }

        private void NavigateToHomePage(object sender, RequestNavigateEventArgs e)
        {
            VmMainwindow dc = this.DataContext as VmMainwindow;
            // The as-cast gives null for any other data context, and the event is then ignored.
            if (dc != null)
            {
                dc.MenuAusgabeHandler.OnMenuEvent(AusgabeEvents.HelpCallURL, e.Uri.ToString());
            }
        }

        private void OnMenuEvent(object sender, ExecutedRoutedEventArgs e)
        {
            VmMainwindow dc = this.DataContext as VmMainwindow;
            if (dc != null)
            {
                // Unboxing requires the command parameter to be a boxed AusgabeEvents. A null or
                // other parameter throws.
                dc.MenuAusgabeHandler.OnMenuEvent((AusgabeEvents)e.Parameter);
            }
        }
    }
}
