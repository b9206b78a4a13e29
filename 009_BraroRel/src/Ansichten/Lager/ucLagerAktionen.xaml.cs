/*
 * Command and click events from the markup are passed to the VmLagerMain held in the DataContext,
 * and each command parameter is cast to LagerAktionMaster. Every handler does nothing when the
 * DataContext holds some other type.
 */
using Datenmodel.Lagerung;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BraroRel.Ansichten.Lager
{
    public partial class ucLagerAktionen : System.Windows.Controls.UserControl
    {
        public ucLagerAktionen()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The cast throws InvalidCastException if the command parameter is not a
        /// LagerAktionMaster. The control itself goes to the view model as the first argument, as
        /// it does in the delete and print handlers.
        /// </summary>
        private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
        {
            if (this.DataContext is VmLagerMain vm)
                vm.OnAktionEdit(this, (LagerAktionMaster)e.Parameter);
        }


        private void OnItemDelete(object sender, ExecutedRoutedEventArgs e)
        {
            if (this.DataContext is VmLagerMain vm)
                vm.OnAktionDelete(this, (LagerAktionMaster)e.Parameter);
        }
        private void btAltAnsichtClose_Click(object sender, RoutedEventArgs e)
        {
            if (this.DataContext is VmLagerMain vm)
                vm.OnCloseArchiv();
        }

   

        private void OnItemPrint(object sender, ExecutedRoutedEventArgs e)
        {
            if (this.DataContext is VmLagerMain vm)
                vm.OnTrasportDruck(this, (LagerAktionMaster)e.Parameter);
        }
    }
}
