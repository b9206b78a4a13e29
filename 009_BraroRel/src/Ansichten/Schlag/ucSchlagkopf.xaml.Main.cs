/*
 * Gives the map panel to the model whenever DataContext becomes a VmSchlagMain, and reports each
 * new control width to Layout.OnBreite.
 */
using System.Windows;

namespace BraroRel.Ansichten.Schlag;

public partial class ucSchlagKopf
{
    private void UserControl_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
    {
        if (DataContext is VmSchlagMain Model)
        {
            Model.addMAP(panMAP);
        }
    }

    private void UserControl_SizeChanged(object sender, SizeChangedEventArgs e)
    {
        if (DataContext is VmSchlagMain Model) Model.Layout.OnBreite(e.NewSize.Width);
    }
}
