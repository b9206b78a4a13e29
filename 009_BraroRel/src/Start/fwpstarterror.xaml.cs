/*
 * Error window that makes explanatory text elements visible according to an HttpResult passed to
 * OnStatus. A keinInternet status shows the no-network text, and a fehler status selects a text by
 * its numeric fehlerId. The close button just closes the window.
 */
using Datenmodel.Stuff;
using System.Windows;


namespace BraroRel.Start
{
    /// <summary>
    /// Interaktionslogik für fwpStartError.xaml
    /// </summary>
    public partial class fwpStartError : System.Windows.Window
    {
        public fwpStartError()
        {
            InitializeComponent();
        }

        private void btClose_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Only makes elements visible and never hides any, so repeated calls add up; null, other
        /// statuses and unlisted ids change nothing.
        /// </summary>
        public void OnStatus(HttpResult value)
        {

            if (value != null)
            {
                if (value.status == HttpStatus.keinInternet) txKeinNetz.Visibility = System.Windows.Visibility.Visible;
                else if (value.status == HttpStatus.fehler)
                {
                    switch (value.fehlerId)
                    {
                        // Both ids share the login text.
                        case 70000001:
                        case 70000005:
                            txLogin.Visibility = System.Windows.Visibility.Visible;
                            break;
                        case 70000003:
                            txClient.Visibility = System.Windows.Visibility.Visible;
                            break;
                        case 70000004:
                            txMandant.Visibility = System.Windows.Visibility.Visible;
                            break;
                        case 70000016:
                            txKonfig.Visibility = System.Windows.Visibility.Visible;
                            break;
                        // This id shows both a text and the spZuviel panel.
                        case 70000009:
                            txZuviel.Visibility = System.Windows.Visibility.Visible;
                            spZuviel.Visibility = System.Windows.Visibility.Visible;
                            break;
                        case 70000002:
                            txKeinDatensatz.Visibility = System.Windows.Visibility.Visible;
                            break;
                        // These ids are recognised but show no extra element.
                        case 70000006:
                            break;
                        case 70000007:
                            break;
                        case 70000008:
                            break;
                    }
                }
            }
        }
    }
    
}
