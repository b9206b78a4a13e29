using System.Windows;
using System.Windows.Controls;

namespace BraroRel.Ansichten.Schlag;

/// <summary>
/// Interaction logic for ucExterneDaten.xaml
/// </summary>
public partial class ucExterneDaten : UserControl
{
    /// <summary>
    /// Handlers live in the Main partial file; this only loads the XAML.
    /// </summary>
    public ucExterneDaten()
    {
        InitializeComponent();
    }
}
