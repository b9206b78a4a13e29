// Stand-in for the updateSystem.NET library (namespace updateSystemDotNet), which is not served by
// any package registry. It has the members the program calls and works against a plain release
// list at updateUrl + "/releases.xml":
//   <releases>
//     <release version="1.1.0.0" type="Final" date="2026-03-01" package="ProFlura-1.1.0.0.exe">changes</release>
//   </releases>
// (type Final, Beta or Alpha; package relative to updateUrl). The check offers the releases newer
// than the host program's version that the release filter lets through; a list that cannot be
// fetched means no update. The asynchronous check raises updateFound on the caller's context (the
// UI thread). The download fetches the packages into the temp folder; apply starts the newest one
// and, with autoCloseHostApplication, ends the program.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Xml.Linq;

namespace updateSystemDotNet
{
    public enum releaseTypes { Final, Beta, Alpha }

    public class releaseFilter
    {
        public bool checkForFinal { get; set; } = true;
        public bool checkForBeta { get; set; }
        public bool checkForAlpha { get; set; }
    }

    public class releaseInfo
    {
        public string Version { get; set; }
        public releaseTypes Type { get; set; }
    }

    public class updatePackage
    {
        public string Version { get; set; }
        public string ReleaseDate { get; set; }
        public releaseInfo releaseInfo { get; set; } = new releaseInfo();
        internal string Paket;
        internal string Datei;
    }

    public class changelogDictionary
    {
        public string germanChanges { get; set; }
    }

    public class updateResult
    {
        public List<updatePackage> newUpdatePackages { get; } = new List<updatePackage>();
        public Dictionary<updatePackage, changelogDictionary> Changelogs { get; } = new Dictionary<updatePackage, changelogDictionary>();
    }

    public class updateController
    {
        public string updateUrl { get; set; }
        public string projectId { get; set; }
        public string publicKey { get; set; }
        public bool autoCloseHostApplication { get; set; }
        public bool restartApplication { get; set; }
        public bool retrieveHostVersion { get; set; }
        public releaseFilter releaseFilter { get; } = new releaseFilter();

        public event EventHandler<appEventArgs.updateFoundEventArgs> updateFound;
        public event EventHandler<appEventArgs.downloadUpdatesProgressChangedEventArgs> downloadUpdatesProgressChanged;
        public event AsyncCompletedEventHandler downloadUpdatesCompleted;

        private readonly updateResult result = new updateResult();
        private readonly Assembly programm;

        /// <summary>The host program: the entry assembly, else (when hosted) the one creating the controller.</summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public updateController()
        {
            programm = Assembly.GetEntryAssembly() ?? Assembly.GetCallingAssembly();
        }

        /// <summary>Reads the release list and keeps the newer releases the filter lets through.</summary>
        public bool checkForUpdates()
        {
            result.newUpdatePackages.Clear();
            result.Changelogs.Clear();
            Version host = programm.GetName().Version;
            string basis = updateUrl.TrimEnd('/') + "/";
            XDocument liste;
            try
            {
                using (var web = new WebClient { Encoding = Encoding.UTF8 })
                    liste = XDocument.Parse(web.DownloadString(basis + "releases.xml"));
            }
            catch (WebException)
            {
                return false;
            }
            foreach (XElement r in liste.Root.Elements("release").OrderBy(r => Version.Parse((string)r.Attribute("version"))))
            {
                var info = new releaseInfo { Version = (string)r.Attribute("version"), Type = (releaseTypes)Enum.Parse(typeof(releaseTypes), (string)r.Attribute("type") ?? "Final", true) };
                bool erlaubt = info.Type == releaseTypes.Final ? releaseFilter.checkForFinal : info.Type == releaseTypes.Beta ? releaseFilter.checkForBeta : releaseFilter.checkForAlpha;
                if (!erlaubt || Version.Parse(info.Version) <= host) continue;
                var paket = new updatePackage { Version = info.Version, ReleaseDate = (string)r.Attribute("date"), releaseInfo = info, Paket = basis + (string)r.Attribute("package") };
                result.newUpdatePackages.Add(paket);
                result.Changelogs[paket] = new changelogDictionary { germanChanges = r.Value };
            }
            return result.newUpdatePackages.Count > 0;
        }

        /// <summary>
        /// Checks again on a worker thread and, when it finds packages, raises updateFound through
        /// the caller's context (the UI thread in the program).
        /// </summary>
        public void checkForUpdatesAsync()
        {
            SynchronizationContext aufrufer = SynchronizationContext.Current ?? new SynchronizationContext();
            Task.Run(() =>
            {
                if (checkForUpdates()) aufrufer.Post(_ => updateFound?.Invoke(this, new appEventArgs.updateFoundEventArgs(result)), null);
            });
        }

        /// <summary>Fetches the found packages into "ProFlura Update" in the temp folder.</summary>
        public void downloadUpdates()
        {
            Exception fehler = null;
            try
            {
                if (result.newUpdatePackages.Count == 0) throw new InvalidOperationException("Kein Update gefunden: " + updateUrl);
                string ordner = Path.Combine(Path.GetTempPath(), "ProFlura Update");
                Directory.CreateDirectory(ordner);
                using (var web = new WebClient())
                    for (int i = 0; i < result.newUpdatePackages.Count; i++)
                    {
                        updatePackage p = result.newUpdatePackages[i];
                        p.Datei = Path.Combine(ordner, Path.GetFileName(new Uri(p.Paket).LocalPath));
                        web.DownloadFile(p.Paket, p.Datei);
                        downloadUpdatesProgressChanged?.Invoke(this, new appEventArgs.downloadUpdatesProgressChangedEventArgs((i + 1) * 100 / result.newUpdatePackages.Count));
                    }
            }
            catch (Exception ex)
            {
                fehler = ex;
            }
            downloadUpdatesCompleted?.Invoke(this, new AsyncCompletedEventArgs(fehler, false, null));
        }

        /// <summary>Starts the newest downloaded package (the installer) and ends the host program.</summary>
        public void applyUpdate()
        {
            updatePackage p = result.newUpdatePackages.LastOrDefault(x => x.Datei != null) ?? throw new InvalidOperationException("Kein Update geladen.");
            Process.Start(new ProcessStartInfo(p.Datei) { UseShellExecute = true });
            if (autoCloseHostApplication) Environment.Exit(0);
        }
    }

    public static class appEventArgs
    {
        public class updateFoundEventArgs : EventArgs
        {
            public updateFoundEventArgs(updateResult result) { Result = result; }
            public updateResult Result { get; }
        }

        public class downloadUpdatesProgressChangedEventArgs : EventArgs
        {
            public downloadUpdatesProgressChangedEventArgs(int percentage) { ProgressPercentage = percentage; }
            public int ProgressPercentage { get; }
        }
    }
}
