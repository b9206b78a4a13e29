/*
 * Sends header actions to the VmSchlagMain in DataContext: area buttons, filter popup closing,
 * search clearing and menu commands. Printing instead goes through the parent's output handler.
 */
using BraroRel.Menu;


using System;
using System.Windows;
using System.Windows.Input;

namespace BraroRel.Ansichten.Schlag;

public partial class ucHeader
{
    /// <summary>
    /// The sender must be a BereichButton; OnNewBuchung receives its Bereich, with null as the
    /// second argument.
    /// </summary>
    private void BereichButton_ButtonClick(object sender, RoutedEventArgs e)
    {
        BereichButton TheBtn = sender as BereichButton;
        VmSchlagMain Model = DataContext as VmSchlagMain;
        if (Model is not null) Model.OnNewBuchung(TheBtn.Bereich, null);
    }

    private void btDruckDoku_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain Model = DataContext as VmSchlagMain;
        if (Model is not null) Model.parent.MenuAusgabeHandler.OnMenuEvent(AusgabeEvents.Schlagkarte, null, null);
    }

    private void popFilter_Closed(object sender, EventArgs e)
    {
        VmSchlagMain Model = DataContext as VmSchlagMain;
        if (Model is not null) Model.ShowFilter = null;
    }

    private void btClearSearch_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain Model = DataContext as VmSchlagMain;
        Model?.OnClearSuchbegriff();
    }

    /// <summary>
    /// The parameter must be a boxed ContexSchlagCommands value. It is unboxed and passed to
    /// SchlagContextMenu.
    /// </summary>
    private void OnMenuEvent(object sender, ExecutedRoutedEventArgs e)
    {
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        if (Model is not null) Model.SchlagContextMenu.OnMenu((ContexSchlagCommands)e.Parameter);
    }
}
