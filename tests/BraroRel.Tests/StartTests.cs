/*
 * Checks how the start settles the program status. A login that the server refuses leaves the demo
 * status and no configuration. A configuration that is taken over sets the status from its licence
 * state and expiry. The refused login runs against a local test server, whose address goes into
 * the shared Http.ServerUrl.
 */
using System;
using System.Net;
using System.Net.Sockets;
using BraroRel.Start;
using Datenmodel;
using Datenmodel.Stuff;
using Xunit;

namespace BraroRel.Tests
{
    /// <summary>The licence decision of the start (vmProgrammStart through Anmeldung).</summary>
    public class StartTests
    {
        private static Daten Modell() => Daten.createInstance(false, 0);

        /// <summary>
        /// Binds port 0 so the system picks a free loopback port, then releases it for the test
        /// server to take.
        /// </summary>
        private static string FreierPrefix()
        {
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return $"http://localhost:{port}/api/";
        }

        [Fact]
        public void AbgelehnteAnmeldungBleibtImDemoStatus()
        {
            using (var server = new AuthServer.RefusingServer(FreierPrefix()))
            {
                Http.ServerUrl = server.Prefix;
                Daten modell = Modell();
                // Starting from no configuration lets the assertions tell whether Anmelden took
                // one over.
                modell.ProgrammConfig = null;
                modell.ProgrammStatus = ProgrammStatusValues.DemoModus;
                var data = new Datenmodel.Dictionary<string, string>();
                data["FKey"] = "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE";

                HttpResult antwort = Anmeldung.Anmelden(modell, data, true);

                // The start shows the server's login error and keeps the demo status, so the key
                // panel or the demo path follows; no configuration is taken over.
                Assert.NotNull(antwort);
                Assert.Equal(HttpStatus.fehler, antwort.status);
                Assert.Equal(AuthServer.RefusingServer.LoginUngueltig, antwort.fehlerId);
                Assert.Equal(ProgrammStatusValues.DemoModus, modell.ProgrammStatus);
                Assert.Null(modell.ProgrammConfig);
            }
        }

        /// <summary>
        /// Cases: a licence with invalid login data stays in demo mode even with 30 days left; an
        /// unlocked licence that expired a day ago becomes TrialOverTime; one with 30 days left
        /// becomes TrialModus.
        /// </summary>
        [Theory]
        [InlineData(LizenzStati.logindaten_ungueltig, 30, ProgrammStatusValues.DemoModus)]
        [InlineData(LizenzStati.Freigeschaltet, -1, ProgrammStatusValues.TrialOverTime)]
        [InlineData(LizenzStati.Freigeschaltet, 30, ProgrammStatusValues.TrialModus)]
        public void KonfigurationBestimmtDenProgrammstatus(LizenzStati lizenz, int tageBisAblauf, ProgrammStatusValues erwartet)
        {
            Daten modell = Modell();
            var config = new DorreTecConfiguration { LizenzStatus = lizenz, Ablaufdatum = DateTime.Now.AddDays(tageBisAblauf), Betrieb = 4711 };
            var data = new Datenmodel.Dictionary<string, string>();
            data["UserName"] = "anna";
            data["Password"] = "geheim";

            Anmeldung.Uebernehmen(modell, config, data, false);

            Assert.Equal(erwartet, modell.ProgrammStatus);
            Assert.Same(config, modell.ProgrammConfig);
            // Betrieb 4711 from the configuration becomes the model's BetriebsId, and the user
            // name comes from the login data.
            Assert.Equal(4711, modell.BetriebsId);
            Assert.Equal("anna", modell.LoginDaten.UserName);
        }
    }
}
