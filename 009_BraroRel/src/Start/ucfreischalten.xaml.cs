/*
 * User control whose Weiter button reports back to the owning vmProgrammStart through
 * InfoVerarbeiten, passing false and null for every argument.
 */
using System.Windows;
using System.Windows.Controls;



namespace BraroRel.Start
{
    /// <summary>
    /// Interaktionslogik für UcFreischalten.xaml
    /// </summary>

    public partial class ucFreischalten : System.Windows.Controls.UserControl
    {
        /// <summary>
        /// Must be assigned before the button is clicked, otherwise btWeiter_Click throws.
        /// </summary>
        internal vmProgrammStart xParent;

        public ucFreischalten()
        {
            InitializeComponent();

        }

        private void btWeiter_Click(object sender, RoutedEventArgs e)
        {
            this.xParent.InfoVerarbeiten(false, null, false, null, null, false);
        }


    }
}
