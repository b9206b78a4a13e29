/*
 * WPF user control whose code does nothing beyond loading its markup.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using UserControl = System.Windows.Controls.UserControl;

namespace BraroRel.Formulare {
    /// <summary>
    ///     Interaktionslogik für ucMandanten.xaml
    /// </summary>
    public partial class ucMandanten : UserControl {
        public ucMandanten() {
            InitializeComponent();
        }
    }
}
