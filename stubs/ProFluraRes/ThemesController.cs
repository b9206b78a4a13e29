// Stand-in for the program's resource assembly ProFluraRes, which is not in the repository. It holds
// the theme dictionary (Themes/FluraRes.xaml) with the keys the parts' XAML names from the
// application resources, the hazard pictograms Gefahren/<name>.gif that the order sheet (004) draws
// (plain frames), and ThemesController, which puts the theme into the application's resources.
using System;
using System.Linq;
using System.Windows;

namespace ProFluraRes
{
    /// <summary>The colour models a user setting can choose (UserSetting.FarbModell).</summary>
    public enum ThemeTypes { Standard }

    public static class ThemesController
    {
        private static readonly Uri Quelle = new Uri("pack://application:,,,/ProFluraRes;component/Themes/FluraRes.xaml", UriKind.Absolute);

        /// <summary>
        /// Replaces the theme dictionary among the application's merged dictionaries. There is one
        /// colour model; any other value gets it too.
        /// </summary>
        public static void SetTheme(ThemeTypes theme)
        {
            if (Application.Current == null) return;
            var merged = Application.Current.Resources.MergedDictionaries;
            foreach (var alt in merged.Where(d => d.Source != null && d.Source.OriginalString.EndsWith("Themes/FluraRes.xaml", StringComparison.OrdinalIgnoreCase)).ToList())
                merged.Remove(alt);
            merged.Add(new ResourceDictionary { Source = Quelle });
        }
    }
}
