

/*
 * Passes button clicks, routed commands and list double-clicks on to the VmSchlagMain held in
 * DataContext. Each handler does nothing when DataContext is null or of another type.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace BraroRel.Ansichten.Schlag;

/// <summary>
/// Interaction logic for ucDung.xaml
/// </summary>
public partial class ucDung
{
    /// <summary>
    /// Does the same as btDüngebedarfRechnen_Click: both call OnEinzelBedarfRechnen.
    /// </summary>
    private void btNew_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain Model = DataContext as VmSchlagMain;
        Model?.OnEinzelBedarfRechnen();
    }

    /// <summary>
    /// The command parameter must be a boxed Guid. With a model present, a null or non-Guid
    /// parameter throws on unboxing.
    /// </summary>
    private void OnZeigePdfN(object sender, ExecutedRoutedEventArgs e)
    {
        VmSchlagMain Model = DataContext as VmSchlagMain;
        Model?.OnPdfOpenN((Guid)e.Parameter);
    }

    private void OnZeigePdfPK(object sender, ExecutedRoutedEventArgs e)
    {
        VmSchlagMain Model = DataContext as VmSchlagMain;
        Model?.OnPdfOpenPK((Guid)e.Parameter);
    }

    private void btDüngebedarfRechnen_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain Model = DataContext as VmSchlagMain;
        Model?.OnEinzelBedarfRechnen();
    }

    private void OnDeleteBedarfsWert(object sender, ExecutedRoutedEventArgs e)
    {
        VmSchlagMain Model = DataContext as VmSchlagMain;
        Model?.OnDungBedDelete((Guid)e.Parameter);
    }

    /// <summary>
    /// Opens the editor only when the list's selected item is a DuengeBedarf and DataContext is a
    /// VmSchlagMain. An empty selection does nothing.
    /// </summary>
    private void DoppelClick(object? sender, EventArgs e)
    {
        var Daten = lstDBdearf.SelectedItem as Datenmodel.GrundDaten.DungBedarfswerte.DuengeBedarf;
        if (Daten is not null && DataContext is VmSchlagMain Model) Model.OnDateEdit(Daten);
    }
}
