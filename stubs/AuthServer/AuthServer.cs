// Stand-in for the program's own server (licence check, login and the calls made with its token),
// which cannot be had. It listens on this machine and refuses every request with the server's reply
// envelope {success, message, fehlerId}: fehlerId 70000001 is "login data invalid", so the
// program's start shows its login error and goes on in demo mode. Run:
//   AuthServer.exe [prefix]      (default http://localhost:5089/api/)
// and point the program's server address (setting ProFluraServerUrl in ProFlura.exe.config) at it.
using System;
using System.Net;
using System.Text;
using System.Threading;

namespace AuthServer
{
    public sealed class RefusingServer : IDisposable
    {
        public const int LoginUngueltig = 70000001;
        private readonly HttpListener listener = new HttpListener();
        private readonly Thread worker;

        public RefusingServer(string prefix)
        {
            Prefix = prefix.EndsWith("/") ? prefix : prefix + "/";
            listener.Prefixes.Add(Prefix);
            listener.Start();
            worker = new Thread(Loop) { IsBackground = true };
            worker.Start();
        }

        public string Prefix { get; }

        private void Loop()
        {
            while (listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = listener.GetContext(); }
                catch (Exception) { return; }
                byte[] body = Encoding.UTF8.GetBytes("{\"success\":false,\"message\":\"Anmeldung abgelehnt\",\"fehlerId\":" + LoginUngueltig + "}");
                ctx.Response.StatusCode = 200;
                ctx.Response.ContentType = "application/json";
                ctx.Response.ContentLength64 = body.Length;
                ctx.Response.OutputStream.Write(body, 0, body.Length);
                ctx.Response.Close();
            }
        }

        public void Dispose()
        {
            listener.Close();
        }

        public static void Main(string[] args)
        {
            using (var server = new RefusingServer(args.Length > 0 ? args[0] : "http://localhost:5089/api/"))
            {
                Console.WriteLine("AuthServer refuses every request at " + server.Prefix + " (Enter ends).");
                Console.ReadLine();
            }
        }
    }
}
