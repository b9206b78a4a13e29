using System;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using BraroRel.Update;
using Datenmodel;
using Xunit;

namespace BraroRel.Tests
{
    /// <summary>The update check (UpdateController) against a release list served on this machine.</summary>
    public class UpdateTests
    {
        /// <summary>The UI thread's context: keeps the found event posted to it without running it (its dialog needs WPF).</summary>
        private sealed class Oberflaeche : SynchronizationContext
        {
            public readonly ManualResetEventSlim Gemeldet = new ManualResetEventSlim();
            public override void Post(SendOrPostCallback d, object state) => Gemeldet.Set();
        }

        [Theory]
        [InlineData(1, true)]
        [InlineData(0, false)]
        public void UpdatePruefungFindetNurNeuereFreigaben(int majorPlus, bool gefunden)
        {
            Daten.createInstance(false, 0);
            Version programm = typeof(UpdateController).Assembly.GetName().Version;
            string liste = $"<releases><release version=\"{new Version(programm.Major + majorPlus, programm.Minor)}\" type=\"Final\" date=\"2026-03-01\" package=\"ProFlura.exe\">Neue Berichte</release></releases>";
            var t = new TcpListener(IPAddress.Loopback, 0);
            t.Start();
            string url = $"http://localhost:{((IPEndPoint)t.LocalEndpoint).Port}/Update26/";
            t.Stop();
            using (var server = new HttpListener())
            {
                server.Prefixes.Add(url);
                server.Start();
                string gefragt = null;
                Task.Run(() =>
                {
                    while (server.IsListening)
                    {
                        // Answers every request with the list, whatever its path, and records the
                        // path so the test can check where the controller asked.
                        HttpListenerContext ctx = server.GetContext();
                        gefragt = ctx.Request.Url.AbsolutePath;
                        byte[] b = Encoding.UTF8.GetBytes(liste);
                        ctx.Response.OutputStream.Write(b, 0, b.Length);
                        ctx.Response.Close();
                    }
                });
                UpdateController.UpdateUrl = url;
                var ui = new Oberflaeche();
                // Installed on the test thread, so a post to the caller's context reaches
                // Oberflaeche instead of a real dispatcher.
                SynchronizationContext.SetSynchronizationContext(ui);

                Assert.Equal(gefunden, new UpdateController(null).CheckForUpdate());
                Assert.Equal("/Update26/releases.xml", gefragt);
                // A found update may be posted from another thread, so it gets up to ten seconds;
                // when there is no update, Wait(0) only reads whether anything was posted.
                Assert.Equal(gefunden, ui.Gemeldet.Wait(gefunden ? 10000 : 0));
            }
        }
    }
}
