// Stand-in for the updateSystem.NET library (namespace updateSystemDotNet), which is not served by
// any package registry. It has the members the program calls. The update server it would ask is not
// reachable here, so a check never finds an update: checkForUpdates returns false and updateFound
// is never raised. A download or apply without a found update ends with an error.
using System;
using System.Collections.Generic;
using System.ComponentModel;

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

        /// <summary>No update server is reachable: no package is found.</summary>
        public bool checkForUpdates()
        {
            return result.newUpdatePackages.Count > 0;
        }

        /// <summary>Raises updateFound only when the check found packages, which it never does here.</summary>
        public void checkForUpdatesAsync()
        {
            if (checkForUpdates()) updateFound?.Invoke(this, new appEventArgs.updateFoundEventArgs(result));
        }

        public void downloadUpdates()
        {
            downloadUpdatesProgressChanged?.Invoke(this, new appEventArgs.downloadUpdatesProgressChangedEventArgs(0));
            downloadUpdatesCompleted?.Invoke(this, new AsyncCompletedEventArgs(new InvalidOperationException("Kein Update gefunden: " + updateUrl), false, null));
        }

        public void applyUpdate()
        {
            throw new InvalidOperationException("Kein Update geladen.");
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
