/*
 * Button clicks from the header bar are passed to the VmLagerMain in the DataContext, and the
 * new-entry button hands over its sender. Clicks do nothing when no such view model is set.
 */
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Lager
{
    public partial class ucLagerKopfleiste : UserControl
    {
        public ucLagerKopfleiste()
        {
            InitializeComponent();
        }

        private void BereichErfassenButton_ButtonClick(object sender, RoutedEventArgs e)
        {
            if (this.DataContext is VmLagerMain vm)
                vm.OnAktionNeu(sender);
        }

        private void btDruckDoku_Click(object sender, RoutedEventArgs e)
        {
            if (this.DataContext is VmLagerMain vm)
                vm.OnDokuDruck();
        }
    }
}
