/*
 * When loaded, passes this control to the model parent's BrowserGeladen method.
 */
using System.Windows;

namespace BraroRel.Ansichten.Schlag;

public partial class ucExterneDaten
{
    private void UserControl_Loaded(object sender, RoutedEventArgs e)
    {
        if (DataContext is VmSchlagMain Model) Model.parent.BrowserGeladen(this);
    }
}
