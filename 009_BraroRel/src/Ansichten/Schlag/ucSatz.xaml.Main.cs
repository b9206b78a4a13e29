/*
 * Picks how a new Satz is created for the current Schlag, forwards context menu choices to the
 * model, and adapts the list's context menu to the selected Satz.
 */
using Datenmodel;
using BraroRel.Menu;


using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag;

public partial class ucSatz
{
    private void btNeuerSatz_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        if (Model is not null) {
            // OnNeuSatzAnbau runs only when NeuerSatzAlsBE is on, the Hauptkultur category key is
            // "G" and Dauerkultur is false. For example, "G" with Dauerkultur true falls back to
            // OnSatzEdit(true, ...). Once the setting is on, the chain from AktuellerSchlag must
            // not be null.
            if (Model.DModell.AktuelleSettings.NeuerSatzAlsBE && Model.AktuellerSchlag.Hauptkultur.Kulturgruppe.KulturKategorie.Key == "G" && !Model.AktuellerSchlag.Hauptkultur.Dauerkultur) Model.OnNeuSatzAnbau(Model.AktuellerSchlag); else Model.OnSatzEdit(true,Model.AktuellerSchlag);
        }
    }

    private void btNeuSatzAnbau_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        // With no model, the null-conditional skips the whole call, so AktuellerSchlag is never
        // read.
        Model?.OnNeuSatzAnbau(Model.AktuellerSchlag);
    }

    private void btNeuSatzOhne_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        Model?.OnSatzEdit(true,Model.AktuellerSchlag);
    }
    private void MenuItem_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        if (Model is not null)
        {
            MenuItem mi = sender as MenuItem;
            if (mi is not null)
            {
                Model.SchlagContextMenu.OnMenu((ContexSchlagCommands)mi.CommandParameter);
            }
        }
    }

    private void lstSatz_ContextMenuOpening(object sender, ContextMenuEventArgs e)
    {
        VmSchlagMain Model = DataContext as VmSchlagMain;
        if (Model is not null) {
            // Suppresses the menu when no Satz is selected or it has no Id. The delete entry shows
            // only for a Löschbar Satz.
            if (Model.AktuellerSatz == null || !Model.AktuellerSatz.Id.HasValue) e.Handled = true;
            if (Model.AktuellerSatz != null && Model.AktuellerSatz.Löschbar) cmuDelete.Visibility = Visibility.Visible; else cmuDelete.Visibility = Visibility.Collapsed;
        }
    }
}
