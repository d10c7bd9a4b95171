// Stand-in for the central server (not in the repo): a plain HTTP listener on 127.0.0.1 that
// answers the clients' XML requests, the diagnostics log service and the app catalogue.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;

namespace NordeDor.ServerStandIn
{
    /// <summary>
    /// NordeDorServerStandIn.exe port [data folder] [data file]. The data folder keeps what the
    /// clients store (state.xml and blobs/, logs/, messages/); the data file (institution, users,
    /// classes, labs) defaults to the one next to the program and is read only while the data
    /// folder holds no state.xml yet.
    /// </summary>
    public static class Program
    {
        public const string MainPath = "/dysrv40/dysrv40.aspx";
        public const string LogPath = "/dylogservice/NordeDorLogger.asmx";
        public const string AppsPath = "/v1/apps";

        public static int Main(string[] args)
        {
            int port;
            if (args.Length < 1 || !int.TryParse(args[0], out port))
            {
                Console.Error.WriteLine("usage: NordeDorServerStandIn.exe port [data folder] [data file]");
                return 2;
            }
            string home = AppDomain.CurrentDomain.BaseDirectory;
            string dataDir = args.Length > 1 ? args[1] : Path.Combine(Path.GetTempPath(), "ndsrv");
            string dataFile = args.Length > 2 ? args[2] : Path.Combine(home, "NordeDorServerStandIn.xml");
            CentralServer server = new CentralServer(dataDir, dataFile, Path.Combine(home, "NordeDorServerStandIn.apps.json"));

            HttpListener listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            Console.WriteLine("NordeDor server stand-in on http://127.0.0.1:" + port + MainPath + ", data in " + dataDir);
            while (listener.IsListening)
            {
                HttpListenerContext ctx = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Serve(server, ctx));
            }
            return 0;
        }

        static void Serve(CentralServer server, HttpListenerContext ctx)
        {
            string path = ctx.Request.Url.AbsolutePath;
            string reply;
            string type = "text/xml; charset=utf-8";
            int status = 200;
            try
            {
                string body;
                using (StreamReader sr = new StreamReader(ctx.Request.InputStream, Encoding.UTF8))
                    body = sr.ReadToEnd();
                if (ctx.Request.HttpMethod == "POST" && path.Equals(MainPath, StringComparison.OrdinalIgnoreCase))
                    reply = server.Answer(body);
                else if (ctx.Request.HttpMethod == "POST" && path.Equals(LogPath, StringComparison.OrdinalIgnoreCase))
                    reply = server.AnswerLogService(body);
                else if (ctx.Request.HttpMethod == "GET" && path.Equals(AppsPath, StringComparison.OrdinalIgnoreCase))
                {
                    reply = server.AnswerApps(ctx.Request.QueryString["term"]);
                    type = "application/json; charset=utf-8";
                }
                else
                {
                    status = 404;
                    reply = "not found";
                    type = "text/plain";
                }
            }
            catch (Exception e)
            {
                Console.Error.WriteLine(path + ": " + e);
                status = 500;
                reply = e.Message;
                type = "text/plain";
            }
            try
            {
                byte[] bytes = new UTF8Encoding(false).GetBytes(reply);
                ctx.Response.StatusCode = status;
                ctx.Response.ContentType = type;
                ctx.Response.ContentLength64 = bytes.Length;
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
                ctx.Response.OutputStream.Close();
            }
            catch (Exception e)
            {
                Console.Error.WriteLine(path + ": reply not sent: " + e.Message);
            }
        }
    }
}
