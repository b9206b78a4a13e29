/*
 * Holds display values with defaults: the Windows user name, the executing assembly's version
 * string, preset status and progress texts, and a white background brush.
 */
using System.Windows.Media;

namespace BraroRel.Start
{
    public class StartInfos 
    {
        public string User { get; set; } = System.Environment.UserName;
        public string Version { get; set; } = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
        public string Status { get; set; } = "Ermitteln ...";
        public string Progress { get; set; } = "Daten werden geladen ...";
        public SolidColorBrush BackColor { get; set; } = new SolidColorBrush(Colors.White);

    }
}
