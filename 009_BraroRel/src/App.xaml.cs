using System.Windows;

namespace BraroRel
{
    /// <summary>
    /// The program: starts with the start window (Start/fwpStart), which checks the licence, loads
    /// the data and opens the main window; the program ends when its last window closes.
    /// </summary>
    public partial class App : Application
    {
    }
}
