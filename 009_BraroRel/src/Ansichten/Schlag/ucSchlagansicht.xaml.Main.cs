using BraroRel.Menu;


using System.Windows.Controls;
using System.Windows.Input;

namespace BraroRel.Ansichten.Schlag;

public partial class ucSchlagansicht
{
    /// <summary>
    /// The parameter must be a SubMenuItem; only its Befehl is forwarded.
    /// </summary>
    private void OnItemEdit(object sender, ExecutedRoutedEventArgs e)
    {
        var info = (MenuHandler.SubMenuItem) e.Parameter;
        var Model = DataContext as VmSchlagMain;
        Model?.parent.MenuHandler.OnSubMenuEvent(info.Befehl);
    }

    /// <summary>
    /// The tabs Schlag, Karte, Tagebuch and Zeitstrahl are the layout's views in that order;
    /// choosing the map tab puts the listed fields on the map. The lists inside the tabs raise
    /// the same event, which is left to them.
    /// </summary>
    private void TabControl_SelectionChanged(object sender, SelectionChangedEventArgs e)
    {
        var tabs = (TabControl) sender;
        if (e.Source == tabs && tabs.SelectedIndex < 4 && DataContext is VmSchlagMain model)
            model.Layout.SchlagAnsicht = (SchlagAnsichten) tabs.SelectedIndex;
    }
}
