/*
 * Code-behind that only loads the control's XAML markup and adds no logic.
 */
using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Lager;

public partial class ucLager : UserControl
{
    public ucLager()
    {
        InitializeComponent();
    }
}
