using System.Windows;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für fwpTest.xaml
    /// </summary>
    public partial class fwpTest : Window {
        /// <summary>
        /// The code-behind adds nothing beyond loading the XAML through InitializeComponent.
        /// </summary>
        public fwpTest() {
            InitializeComponent();
        }
    } // public class fwpTest
}
