// Stand-in for the version answer of a building server, which the WorkStation automation client (022) asks before it
// opens. It listens on port <port> under any name of this machine, answers only callers on this machine, and answers
// a POST in one of two styles:
//   2.0: /prelogin-info/   -> {InternalVersion:'<version>'}
//   1.7: /vp/GetChallenge  -> Challenge=<random> V=<version>
// Without a version it answers the style's path with a text that holds none. Any other path gets 404.
// Run: mono BuildingServerVersion.exe <port> 2.0|1.7 [version]   (stops on Enter or when killed)
using System;
using System.Net;
using System.Text;
using System.Threading;

namespace BuildingServerVersion
{
    public sealed class VersionServer : IDisposable
    {
        private readonly HttpListener listener = new HttpListener();
        private readonly string style;
        private readonly string version;

        public VersionServer(int port, string style, string version)
        {
            this.style = style;
            this.version = version;
            listener.Prefixes.Add("http://*:" + port + "/"); // any host name (localhost, 127.0.0.1, ...); Mono binds all addresses
            listener.Start();
            new Thread(Serve) { IsBackground = true }.Start();
        }

        private void Serve()
        {
            while (listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = listener.GetContext();
                }
                catch (Exception)
                {
                    return;
                }
                try
                {
                    var path = context.Request.IsLocal ? context.Request.Url.AbsolutePath : null; // a caller on another machine gets 404
                    string answer = null;
                    if (style == "2.0" && path == "/prelogin-info/")
                        answer = version == null ? "{Product:'Building server'}" : "{Product:'Building server',InternalVersion:'" + version + "'}";
                    else if (style == "1.7" && path == "/vp/GetChallenge")
                        answer = "Challenge=" + Guid.NewGuid().ToString("N") + (version == null ? string.Empty : " V=" + version);
                    var body = Encoding.UTF8.GetBytes(answer ?? "Not found");
                    context.Response.StatusCode = answer == null ? 404 : 200;
                    context.Response.ContentLength64 = body.Length;
                    context.Response.OutputStream.Write(body, 0, body.Length);
                    context.Response.Close();
                }
                catch (Exception)
                {
                    // a request that failed (e.g. a POST without Content-Length, which Mono answers 411 itself): serve on
                }
            }
        }

        public void Dispose()
        {
            listener.Close();
        }

        private static int Main(string[] args)
        {
            if (args.Length < 2 || !int.TryParse(args[0], out var port))
            {
                Console.Error.WriteLine("usage: BuildingServerVersion.exe <port> 2.0|1.7 [version]");
                return 2;
            }
            using (new VersionServer(port, args[1], args.Length > 2 ? args[2] : null))
            {
                Console.WriteLine("Answering version requests on port " + port + " of this machine");
                if (Console.ReadLine() == null) Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }
}
