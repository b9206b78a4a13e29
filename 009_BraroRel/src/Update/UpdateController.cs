/*
 * Wraps the updateSystemDotNet updateController for the main window's view model. The constructor
 * sets the server, project, signing key, release filter and close and restart behaviour, and
 * subscribes the handlers. CheckForUpdate runs a synchronous check; when that returns true, it
 * starts the asynchronous check, whose updateFound event lists the new packages in a dialog.
 * Confirming the dialog starts downloadUpdates. On completion, errors are logged and shown;
 * otherwise the parent's data-model services are stopped and applyUpdate is called.
 */
using System.ComponentModel;
using System.Linq;
using Datenmodel;
using FluentFTP.Helpers;
using ImExport;
using System;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Windows;
using System.Windows.Data;
using updateSystemDotNet;



namespace BraroRel.Update
{
    public class UpdateController : ViewModelMaster
    {
        /// <summary>
        /// Address of the update server: the appSettings key UpdateUrl of ProFlura.exe.config, else
        /// the update server's own address.
        /// </summary>
        public static string UpdateUrl { get; set; } = System.Configuration.ConfigurationManager.AppSettings["UpdateUrl"] ?? "http://update.example/Update26";
        private updateController    updController;
        /// <summary>
        /// Kept so the download-completed handler can reach the parent's DModell and stop its
        /// services.
        /// </summary>
        private VmMainwindow        Parent;
        public UpdateController(VmMainwindow p)
        {
            Parent = p;

            // Handlers are attached before any check runs, so the found, progress and completed
            // events of the first check are received.
            updController = new updateController();
            updController.updateFound += UpdController_updateFound;
            updController.downloadUpdatesProgressChanged += UpdController_downloadUpdatesProgressChanged;
            updController.downloadUpdatesCompleted += UpdController_downloadUpdatesCompleted;

            updController.updateUrl = UpdateUrl;
            updController.projectId = "<project-id>";
            updController.publicKey = "<RSAKeyValue><Modulus>sWREwvWFJk7gtyyHqWCuIWODhqlPGr9v/RXuHJKdEoa8uF/1ttzMg9IzsMA1Lyb9eYYCsR6eI3wxVcXXhDsppRjYmzccFPdxdfbshwjZpegWehCEwwy+0Y1gQ5DpD3XJXp673chDcOWtJc1LjEBKeGq3/kAecRBHIABOR54CGSsBoJE+rFznjW73E3WXy3J6vjJCdFNpxMVwifV5FCAQZp5yEK1+n9GZeyG0mTA+0cVRVrfaRFauP9P4r49+/t1+aZ69b9U05cJqTL2bt+lP7NV8K4wttR8AX6JvNeY4tYSaPE6Y2ZUZJgvqB6TBPAJM+pmAgfQ90rCcxmCBna+NsR4NHPooavsyzG7PzKhRrxn6iFG0yWMtwRqXlpe29UrfQwJOGC72wtimurSGubT6gPa6QAc6zuXQPgWIUF0qQm5gYnyMHure5td5srvOGRy5/clpsldnwO2Je96Nwg0JOt28SszJvZq4kfoqPHxdAydAjgPDZFHyeVIaPprn64A2jZXXC7dVAhvOE15hVvoym32tgLoCIxzKL6SoAdHWDa5GPyVmN4DiiszB+zoQIblcknyg2C8gEjvWKwk5/Qa7mDO6ErEkD0KfEfvNo1gvT1XG0WnPJpsx1JbhyrY9sbWRrN6ROVlpJcaB6L/6rPg54DdC7u3D0sTqpuaQZY+bQU0=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>";

            // Final releases are always offered; beta and alpha releases only when
            // DModell.IstSupportConfig is true.
            updController.releaseFilter.checkForFinal = true;
            updController.releaseFilter.checkForBeta  = DModell.IstSupportConfig;
            updController.releaseFilter.checkForAlpha = DModell.IstSupportConfig;
            updController.autoCloseHostApplication    = true;
            updController.restartApplication          = true;
            updController.retrieveHostVersion         = true;
        }

        private void UpdController_downloadUpdatesCompleted(object sender, AsyncCompletedEventArgs e)
        {
            // A failed download is written twice to the error log, once as text and once as an
            // object dump, then shown as a warning, and no update is applied.
            if(e.Error != null)
            {
                Datenmodel.Print.Fehler("Updatecontoller -> downnloadUpdateCompleted -> Error: " + e.Error.ToString());
                Datenmodel.Print.Fehler(ValuePrinter.ObjectToString(e.Error));
                MessageBox.Show("Es ist ein Fehler beim Update-Download aufgetreten!" + Environment.NewLine + Environment.NewLine + e.Error.ToString(),
                        "DorreTec AutoUpdate", MessageBoxButton.OK, MessageBoxImage.Warning);
            }
            else
            {
                // Services are stopped before the message and applyUpdate, since
                // autoCloseHostApplication is set and the host closes when the update is applied.
                Parent.DModell.DiensteStoppen();
                System.Threading.Thread.Sleep(500);

                MessageBox.Show("Download abgeschlossen, Dorretec wird jetzt beendet um das Update zu installieren." + Environment.NewLine + Environment.NewLine + "Nach der Installation des Updates muss DorreTec manuell neu gestartet werden.",
                        "DorreTec", MessageBoxButton.OK, MessageBoxImage.Information);
                updController.applyUpdate();
            }
        }

        private void UpdController_downloadUpdatesProgressChanged(object sender, appEventArgs.downloadUpdatesProgressChangedEventArgs e)
        {
            Debug.WriteLine(e.ProgressPercentage);
        }

        /// <summary>
        /// Returns true only when the synchronous check returned true; in that case the
        /// asynchronous check is started, and its updateFound event drives the dialog. When it
        /// returns false, no event handler runs.
        /// </summary>
        public bool CheckForUpdate()
        {
            bool provide = updController.checkForUpdates();

            if (provide)
            {
                updController.checkForUpdatesAsync();
                return true;
            }
            else
                return false;
        }

        private void UpdController_updateFound(object sender, appEventArgs.updateFoundEventArgs e)
        {
            try
            {
                // AnzahlIgnoriert comes from the current settings and feeds the remaining-count
                // text of UpdateInfos.
                UpdateInfos infos = new UpdateInfos();
                infos.AnzahlIgnoriert = DModell.AktuelleSettings.IgnorierteUpdates;

                string vers = e.Result.newUpdatePackages.Last().releaseInfo.Version;
                if (e.Result.newUpdatePackages.Last().releaseInfo.Type == releaseTypes.Alpha)
                    vers += " [Alpha]";
                if (e.Result.newUpdatePackages.Last().releaseInfo.Type == releaseTypes.Beta)
                    vers += " [Beta]";

                // Builds one dialog row per new package, using the German changelog entry stored
                // for that package. The release date goes through DateTime.Parse with the current
                // culture.
                foreach (var item in e.Result.newUpdatePackages)
                {
                    UpdateInfos.UpdateInfo i = new UpdateInfos.UpdateInfo();
                    i.Changes = e.Result.Changelogs[item].germanChanges;
                    i.Datum = DateTime.Parse(item.ReleaseDate);
                    i.Version = item.Version;
                    // Final releases leave Beta null; beta and alpha packages get a "[Beta]" or
                    // "[Alpha]" marker.
                    if (item.releaseInfo.Type == releaseTypes.Beta)
                        i.Beta = "[Beta]";
                    if (item.releaseInfo.Type == releaseTypes.Alpha)
                        i.Beta = "[Alpha]";

                    infos.Updates.Add(i);
                }

                fwpUpdateInfo w = new fwpUpdateInfo();
                w.DataContext = infos;
                w.Owner = DModell.MainWindow;

                // The download starts only when the dialog returns true; cancelling leaves the
                // update pending.
                if (w.ShowDialog().Value)
                {
                    updController.downloadUpdates();
                }
            }
            catch (System.Exception)
            {
            }
        }
    }

    /// <summary>
    /// Data context of the update dialog, holding the package rows and their sorted view.
    /// </summary>
    class UpdateInfos
    {
        public ObservableCollection<UpdateInfo> Updates { get; set; } = new ObservableCollection<UpdateInfo>();
        public UpdateInfos()
        {
            // The view wraps the same collection, so rows added to Updates later appear in it. It
            // sorts by Datum descending, putting the newest release first.
            UpdateView = new ListCollectionView(Updates);
            UpdateView.SortDescriptions.Add(new SortDescription("Datum" , ListSortDirection.Descending));
        }
        public int AnzahlIgnoriert
        {
            get; set;
        }
        public ListCollectionView UpdateView { get; set; }


        private string NochVerbeiben
        {
            get
            {
                // Counts down from five; with AnzahlIgnoriert = 2 the text reads "(3) verbleiben",
                // and with 6 it reads "(-1) verbleiben".
                return $"({5 - AnzahlIgnoriert}) verbleiben";
            }
        }
        /// <summary>
        /// One dialog row per update package: version, German change text, release marker and
        /// parsed release date.
        /// </summary>
        internal class UpdateInfo
        {
            public string Version { get; set; }
            public string Changes { get; set; }
            public string Beta { get; set; }
            public DateTime Datum { get; set; }
        }
    }
}
