/*
 * Code-behind that routes list commands and an invite button to a VmBerater data context. Edit and
 * delete commands store the clicked MandantenClient from the command parameter as
 * AktuellerBerater, then call OnBeraterVerknuepfung with true or false. The invite button first
 * parses NeuMandantenId as an integer.
 */
using System;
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
    /// Interaction logic for ucBeratungsClient.xaml
    /// </summary>
    public partial class ucBeratungsClient : UserControl
    {
        public ucBeratungsClient()
        {
            this.InitializeComponent();
        }

        private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
        {
            if (this.DataContext is VmBerater dc)
            {
                // AktuellerBerater is set before OnBeraterVerknuepfung is called. A parameter of
                // another type makes the cast throw.
                dc.AktuellerBerater = (Datenmodel.MandantenClient)e.Parameter;
                dc.OnBeraterVerknuepfung(true);
            }
        }

        private void OnItemDelete(object sender, ExecutedRoutedEventArgs e)
        {
            if (this.DataContext is VmBerater dc)
            {
                dc.AktuellerBerater = (Datenmodel.MandantenClient)e.Parameter;
                dc.OnBeraterVerknuepfung(false);
            }
        }

        private void btEinladen_Click(object sender, RoutedEventArgs e)
        {
            if (this.DataContext is VmBerater dc)
            {
                // TryParse refuses empty, non-numeric or out-of-range text. For example, "42"
                // calls OnBeraterEinrichten(42), while "abc" calls nothing and reports nothing.
                if (Int32.TryParse(dc.NeuMandantenId, out int mid))
                {
                    dc.OnBeraterEinrichten(mid);
                }
            }
        }
    }
}
