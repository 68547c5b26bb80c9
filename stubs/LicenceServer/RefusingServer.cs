/* Stand-in for the licence/account server that FENLALIO's clients call (UcSysAPI: sign-in, account,
   specialties, online check, pay pages, files; OnlineFamilyLibraryAPI; YunRuleAPI). It listens on this
   machine only and refuses every request, whatever its path or body: each reply is HTTP 200 with one JSON
   that says "refused" in every shape those clients read (State.ReturnCode / IsSuccess / Success / Result /
   Status, with the reason in ReturnInfo / Message). It grants no token, account, specialty or file. */
using System;
using System.Net;
using System.Text;
using System.Threading;

namespace LicenceServer
{
    public sealed class RefusingServer : IDisposable
    {
        /// <summary>The reason every reply gives</summary>
        public const string Refusal = "授权服务器拒绝：本机替身不授予任何许可";

        /// <summary>The one reply, to every request</summary>
        public static readonly string ReplyJson =
            "{\"State\":{\"ReturnCode\":403,\"ReturnInfo\":\"" + Refusal + "\"}," +
            "\"IsSuccess\":false,\"Success\":false,\"Result\":false,\"Status\":403," +
            "\"Message\":\"" + Refusal + "\",\"Data\":null}";

        private readonly HttpListener _listener = new HttpListener();
        private Thread _thread;

        /// <summary>prefix: where to listen, for example http://127.0.0.1:8731/ (this machine only)</summary>
        public RefusingServer(string prefix)
        {
            var uri = new Uri(prefix);
            if (!uri.IsLoopback)
                throw new ArgumentException("the stand-in listens on this machine only (127.0.0.1)", nameof(prefix));
            Prefix = prefix.EndsWith("/") ? prefix : prefix + "/";
            _listener.Prefixes.Add(Prefix);
        }

        public string Prefix { get; }

        public void Start()
        {
            _listener.Start();
            _thread = new Thread(Serve) { IsBackground = true, Name = "LicenceServer" };
            _thread.Start();
        }

        private void Serve()
        {
            var body = Encoding.UTF8.GetBytes(ReplyJson);
            while (_listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = _listener.GetContext();
                }
                catch (Exception)
                {
                    return;   // stopped
                }
                try
                {
                    context.Response.StatusCode = 200;
                    context.Response.ContentType = "application/json; charset=utf-8";
                    context.Response.ContentLength64 = body.Length;
                    context.Response.OutputStream.Write(body, 0, body.Length);
                    context.Response.OutputStream.Close();
                }
                catch (Exception)
                {
                    // the client went away; the next request gets the same answer
                }
            }
        }

        public void Dispose()
        {
            if (_listener.IsListening)
                _listener.Stop();
            _listener.Close();
        }
    }

    public static class Program
    {
        /// <summary>mono LicenceServer.exe [prefix]; default http://127.0.0.1:8731/. Runs until stopped.</summary>
        public static int Main(string[] args)
        {
            var prefix = args.Length > 0 ? args[0] : "http://127.0.0.1:8731/";
            using (var server = new RefusingServer(prefix))
            {
                server.Start();
                Console.WriteLine("licence-server stand-in (refuses everything) on " + server.Prefix);
                Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }
}
