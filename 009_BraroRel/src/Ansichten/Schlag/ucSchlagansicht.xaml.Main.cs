using BraroRel.Menu;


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
}
