// Stand-in for the state fertiliser portal's JSON web service (the calls of
// PortalClient.DüngeportalV3.Client), which cannot be had here. It listens on a free loopback port
// below BaseUrl, reads each request and computes its answer with the plain arithmetic of
// Berechnungen.cs, not with the portal's rule sets. Reference lists are those the starter puts
// into Referenzdaten; the calculations look crops up there.
namespace PortalServer
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Net.Sockets;
    using System.Text;
    using System.Threading.Tasks;
    using Newtonsoft.Json.Linq;

    public sealed class PortalStandIn : IDisposable
    {
        private readonly HttpListener _listener = new HttpListener();
        private readonly string _basisPfad = "/landwirt-partner-ws/";

        public PortalStandIn()
        {
            var probe = new TcpListener(IPAddress.Loopback, 0);
            probe.Start();
            var port = ((IPEndPoint)probe.LocalEndpoint).Port;
            probe.Stop();
            BaseUrl = "http://localhost:" + port + _basisPfad.TrimEnd('/');
            _listener.Prefixes.Add("http://localhost:" + port + _basisPfad);
            _listener.Start();
            Task.Run(Annehmen);
        }

        /// <summary>The address to hand to PortalClient.DüngeportalV3.Client.</summary>
        public string BaseUrl { get; }

        /// <summary>
        /// Reference lists by type name (KULTUREN, DUENGER …), each an array of
        /// {"key": …, "eigenschaften": {name: value}}. KULTUREN entries may carry "bedarfswert"
        /// (kg N/ha) and "p2o5", "k2o", "mgo" (kg per dt of yield) for the calculations.
        /// </summary>
        public JObject Referenzdaten { get; } = new JObject();

        public void Dispose()
        {
            _listener.Close();
        }

        private async Task Annehmen()
        {
            while (true)
            {
                HttpListenerContext kontext;
                try { kontext = await _listener.GetContextAsync().ConfigureAwait(false); }
                catch (Exception) { return; }
                Beantworten(kontext);
            }
        }

        private void Beantworten(HttpListenerContext kontext)
        {
            int status = 200;
            JToken antwort;
            try
            {
                var pfad = kontext.Request.Url.AbsolutePath.Substring(_basisPfad.Length);
                var post = kontext.Request.HttpMethod == "POST";
                var fehler = new List<JObject>();
                if (post && pfad == "n-berechnung")
                    antwort = Berechnungen.N(Lesen(kontext), this, fehler);
                else if (post && pfad == "gns-berechnung")
                    antwort = Berechnungen.Gns(Lesen(kontext), this, fehler);
                else if (post && pfad == "bilanz-berechnung")
                    antwort = Berechnungen.Bilanz(Lesen(kontext), fehler);
                else if (!post && pfad.StartsWith("referenzdaten/"))
                    antwort = Liste(pfad.Substring("referenzdaten/".Length), out status);
                else
                {
                    status = 404;
                    antwort = Meldung("Unbekannter Aufruf", kontext.Request.HttpMethod + " " + pfad);
                }
                if (fehler.Count > 0)
                {
                    status = 400;
                    antwort = new JObject { ["errorDetails"] = new JArray(fehler) };
                }
            }
            catch (Exception ex)
            {
                status = 500;
                antwort = Meldung(ex.Message, null);
            }
            var bytes = Encoding.UTF8.GetBytes(antwort.ToString(Newtonsoft.Json.Formatting.None));
            kontext.Response.StatusCode = status;
            kontext.Response.ContentType = "application/json; charset=utf-8";
            kontext.Response.ContentLength64 = bytes.Length;
            kontext.Response.OutputStream.Write(bytes, 0, bytes.Length);
            kontext.Response.Close();
        }

        private static JObject Lesen(HttpListenerContext kontext)
        {
            using (var reader = new StreamReader(kontext.Request.InputStream, Encoding.UTF8))
                return JObject.Parse(reader.ReadToEnd());
        }

        private JToken Liste(string typ, out int status)
        {
            status = 200;
            if (!Enum.GetNames(typeof(PortalClient.DüngeportalV3.ReferenzdatenType)).Contains(typ))
            {
                status = 404;
                return Meldung("Unbekannter Referenzdatentyp", typ);
            }
            return Referenzdaten[typ] ?? new JArray();
        }

        /// <summary>The eigenschaften of the reference entry with this key, or null.</summary>
        internal JObject Eintrag(string typ, string key)
        {
            var eintrag = (Referenzdaten[typ] as JArray)?.FirstOrDefault(e => (string)e["key"] == key);
            return eintrag?["eigenschaften"] as JObject;
        }

        private static JObject Meldung(string message, string additionalMessage)
        {
            return new JObject { ["message"] = message, ["additionalMessage"] = additionalMessage };
        }
    }
}
