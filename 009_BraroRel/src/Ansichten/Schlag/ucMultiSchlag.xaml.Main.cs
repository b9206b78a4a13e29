/*
 * Passes multi-selection buttons to the VmSchlagMain in DataContext. These cover new entries per
 * area, stepping Multiwahl up or down, clearing the selection and OnSammelBedarfRechnen.
 */
using BraroRel.Menu;


using System.Windows;

namespace BraroRel.Ansichten.Schlag;

public partial class ucMultiSchlag
{
    /// <summary>
    /// The sender must be a BereichButton; OnNewBuchung receives its Bereich with null.
    /// </summary>
    private void BereichButton_ButtonClick(object sender, RoutedEventArgs e)
    {
        BereichButton TheBtn = sender as BereichButton;
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        if (Model is not null)
        {
            Model.OnNewBuchung(TheBtn.Bereich, null);
        }
    }

    private void btDown_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        if (Model is not null)
        {
            Model.Multiwahl.Down();
        }
    }

    private void btUP_Click(object sender, RoutedEventArgs e)
    {
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        if (Model is not null)
        {
            Model.Multiwahl.Up();
        }
    }

    /// <summary>
    /// Clearing goes through the context menu's AuswahlAufheben command, so it behaves exactly like
    /// the menu entry.
    /// </summary>
    private void AuswahlClear_Click(object sender, RoutedEventArgs e) {
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        if (Model is not null) Model.SchlagContextMenu.OnMenu(ContexSchlagCommands.AuswahlAufheben);
    }

    private void DungBedarf_Click(object sender, RoutedEventArgs e) {
        VmSchlagMain? Model = DataContext as VmSchlagMain;
        if (Model is not null) {
            Model.OnSammelBedarfRechnen();
        }
    }
}
