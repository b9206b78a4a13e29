/*
 * Code-behind for two user controls. ucMandantenContainer only builds its XAML. ucMandantenVW
 * passes command executions and a button click on to the VmMandanten in its DataContext. Editing
 * an existing entry and the btneu button both call VmMandanten.OnEdit: the edit command passes the
 * entry's ID and btneu passes 0. Each handler does nothing when the DataContext is not a
 * VmMandanten.
 */
using BraroRel.Modelle;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;


namespace BraroRel.Formulare.Mandanten
{
    /// <summary>
    /// Interaction logic for ucMandantenContainer.xaml
    /// </summary>
    public partial class ucMandantenContainer : UserControl
    {
        public ucMandantenContainer()
        {
            InitializeComponent();
        }
    }

    /// <summary>
    /// Interaction logic for ucMandantenVW.xaml
    /// </summary>
    public partial class ucMandantenVW : UserControl
    {
        public ucMandantenVW()
        {
            InitializeComponent();

        }

        /// <summary>
        /// Acts only when the command parameter is a boxed int. A string such as "5", or null, is
        /// ignored without any feedback.
        /// </summary>
        private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
        {
            VmMandanten vm = this.DataContext as VmMandanten;
            if (vm != null && e.Parameter is int mandantID)
            {
                vm.OnEdit(mandantID);
            }
        }
        /// <summary>
        /// Unlike OnItemEdit, this handler ignores e.Parameter and passes nothing to the view
        /// model.
        /// </summary>
        private void OnItemAccept(object sender, ExecutedRoutedEventArgs e)
        {
            VmMandanten vm = this.DataContext as VmMandanten;
            if (vm != null) vm.OnAnfrageAnnehmen();
        }

        private void btneu_Click(object sender, RoutedEventArgs e)
        {
            VmMandanten vm = this.DataContext as VmMandanten;
            if (vm != null) vm.OnEdit(0);
        }
    }
}
