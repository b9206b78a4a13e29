/*
 * Code-behind for the settings view. It passes button clicks and list commands to a VmSettings
 * data context: OK calls Speichern, Cancel calls Close, and the request button calls
 * OnMandClientAnfragen. Edit and delete commands set AktuellerBerater from the command parameter
 * before calling OnBeraterVerknuepfung with true or false.
 */
using System.CodeDom.Compiler;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using BraroRel.Menu;
using BraroRel.Modelle;
using ASSWControls;
using Microsoft.Web.WebView2.Wpf;
using BraroRel.Formulare.Mandanten;

namespace BraroRel.Formulare
{
    /// <summary>
    /// Interaction logic for ucSettings.xaml
    /// </summary>
    public partial class ucSettings : UserControl
    {
        public ucSettings()
        {
            this.InitializeComponent();
        }

        private void btOK_Click(object sender, RoutedEventArgs e)
        {
            // The null-conditional call makes the button do nothing when the data context is
            // missing or is not a VmSettings.
            VmSettings dc = this.DataContext as VmSettings;
            dc?.Speichern();
        }

        private void btCancel_Click(object sender, RoutedEventArgs e)
        {
            VmSettings dc = this.DataContext as VmSettings;
            dc?.Close();
        }

        private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
        {
            if (this.DataContext is VmSettings dc)
            {
                // The clicked entry is stored first so that OnBeraterVerknuepfung runs on it. A
                // parameter that is not a MandantenClient makes the cast throw.
                dc.AktuellerBerater = (Datenmodel.MandantenClient)e.Parameter;
                dc.OnBeraterVerknuepfung(true);
            }
        }

        private void OnItemDelete(object sender, ExecutedRoutedEventArgs e)
        {
            if (this.DataContext is VmSettings dc)
            {
                // This is the same order as editing, with false passed instead of true.
                dc.AktuellerBerater = (Datenmodel.MandantenClient)e.Parameter;
                dc.OnBeraterVerknuepfung(false);
            }
        }

        private void btAnfragen_Click(object sender, RoutedEventArgs e)
        {
            (this.DataContext as VmSettings)?.OnMandClientAnfragen();
        }
    }
}
