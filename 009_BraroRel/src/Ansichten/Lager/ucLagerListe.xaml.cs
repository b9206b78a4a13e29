/*
 * The list's edit command is passed to the VmLagerMain in the DataContext with its parameter cast
 * to VmLagerMitNutzung, and nothing happens without that view model.
 */
using DatenVerwaltung.LagerVerwaltung;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BraroRel.Ansichten.Lager;

public partial class ucLagerListe : UserControl
{
    public ucLagerListe()
    {
        InitializeComponent();
    }
    private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
    {
        if (this.DataContext is VmLagerMain vm)
            vm.OnLagerEdit(this, (VmLagerMitNutzung)e.Parameter);
    }
}
