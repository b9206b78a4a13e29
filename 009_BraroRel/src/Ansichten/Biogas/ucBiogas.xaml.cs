/*
 * Forwards user actions from the Biogas view to its view model. The add button opens an edit with
 * Guid.Empty instead of an item id. The edit, delete and print commands pass the Guid carried in
 * the command parameter. Each handler does nothing unless the DataContext is a VmBiogasMain.
 */
using BraroRel.Ansichten;
using BraroRel.Menu;
using System;
using System.Windows;
using System.Windows.Input;

namespace BraroRel.Ansichten.Biogas
{
    public partial class ucBiogas
    {
        public ucBiogas()
        {
            InitializeComponent();
        }
        private void BereichErfassenButton_ButtonClick(object sender, RoutedEventArgs e)
        {
            if (DataContext is VmBiogasMain vm)
                vm.OnBuchungEdit(sender, Guid.Empty);
        }
        private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
        {
            if (DataContext is VmBiogasMain vm)
                vm.OnBuchungEdit(this, (Guid)e.Parameter);
        }

        private void OnItemDelete(object sender, ExecutedRoutedEventArgs e)
        {
            if (DataContext is VmBiogasMain vm)
                vm.OnBuchungDelete(this, (Guid)e.Parameter);
        }

        private void OnItemPrint(object sender, ExecutedRoutedEventArgs e)
        {
            if (DataContext is VmBiogasMain vm)
                vm.OnBuchungPrint(this, (Guid)e.Parameter);
        }
    }
}
