using System.Windows;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpSchlagOhneDaten.xaml
    /// </summary>
    public partial class fwpSchlagOhneDaten : Window {
        /// <summary>
        /// Shows a notice only; this code sets no DialogResult.
        /// </summary>
        public fwpSchlagOhneDaten() {
            InitializeComponent();
        }
    } // public class fwpSchlagOhneDaten
}
