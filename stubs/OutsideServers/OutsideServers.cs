// Loopback stand-ins for the outside servers that 003_BackendService (and 001's telemetry) reach through the settings
// UpdateServerUrl, TelemetryUrl, LicenseServerUrl and SmtpHost/SmtpPort of install.ini ([install]):
// - HttpServer on http://127.0.0.1:<port>, one base URL for three servers:
//   update server: GET /updatecheck.php?version=V answers the ProgramUpdateInfo JSON for the files in <folder>/update
//   (version from its version.txt, latest when V is not older), GET/HEAD /files/<name> sends one of those files;
//   telemetry: POST /telemetry_* appends the body as a line to <folder>/telemetry.log;
//   licence server: every /license/... request is refused (403).
// - SmtpServer on 127.0.0.1:<port>: takes mail and keeps each message as a .eml file in <folder>/mail.
// Run: mono OutsideServers.exe <folder> <http port> <smtp port>
using System;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace OutsideServers
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            var http = new HttpServer(args[0], int.Parse(args[1]));
            var smtp = new SmtpServer(Path.Combine(args[0], "mail"), int.Parse(args[2]));
            http.Start();
            smtp.Start();
            Console.WriteLine("OutsideServers: http on " + http.Url + ", smtp on port " + args[2]);
            Thread.Sleep(Timeout.Infinite);
        }
    }

    public class HttpServer
    {
        public readonly string Folder;
        public readonly string Url;
        private readonly HttpListener listener = new HttpListener();

        public HttpServer(string folder, int port)
        {
            Folder = folder;
            Directory.CreateDirectory(UpdateFolder);
            Url = "http://127.0.0.1:" + port;
            listener.Prefixes.Add(Url + "/");
        }

        public string UpdateFolder => Path.Combine(Folder, "update");

        public void Start()
        {
            listener.Start();
            listener.BeginGetContext(OnContext, null);
        }

        public void Stop() => listener.Close();

        private void OnContext(IAsyncResult ar)
        {
            HttpListenerContext ctx;
            try { ctx = listener.EndGetContext(ar); } catch (Exception) { return; }
            listener.BeginGetContext(OnContext, null);
            var res = ctx.Response;
            try { Handle(ctx.Request, res); }
            catch (Exception ex) { Send(res, 500, "text/plain", Encoding.UTF8.GetBytes(ex.Message)); }
            finally { res.Close(); }
        }

        private void Handle(HttpListenerRequest req, HttpListenerResponse res)
        {
            var path = req.Url.AbsolutePath;
            if (path.StartsWith("/license/"))
            {
                Send(res, 403, "text/plain", Encoding.UTF8.GetBytes("Licence server stand-in: request refused"));
            }
            else if (path.StartsWith("/telemetry_") && req.HttpMethod == "POST")
            {
                string body;
                using (var r = new StreamReader(req.InputStream, Encoding.UTF8)) body = r.ReadToEnd();
                lock (this) File.AppendAllText(Path.Combine(Folder, "telemetry.log"), path + " " + body.Replace("\n", " ") + "\n");
                Send(res, 200, "text/plain", new byte[0]);
            }
            else if (path == "/updatecheck.php")
            {
                Send(res, 200, "application/json", Encoding.UTF8.GetBytes(UpdateInfo(req.QueryString["version"])));
            }
            else if (path.StartsWith("/files/"))
            {
                var file = Path.Combine(UpdateFolder, Path.GetFileName(Uri.UnescapeDataString(path)));
                if (!File.Exists(file)) Send(res, 404, "text/plain", new byte[0]);
                else if (req.HttpMethod == "HEAD") { res.StatusCode = 200; res.ContentLength64 = new FileInfo(file).Length; }
                else Send(res, 200, "application/octet-stream", File.ReadAllBytes(file));
            }
            else
            {
                Send(res, 404, "text/plain", new byte[0]);
            }
        }

        private string UpdateInfo(string clientVersion)
        {
            var versionFile = Path.Combine(UpdateFolder, "version.txt");
            var version = File.Exists(versionFile) ? File.ReadAllText(versionFile).Trim() : "0.0.0.0";
            var built = File.Exists(versionFile) ? File.GetLastWriteTime(versionFile) : DateTime.MinValue;
            Version.TryParse(clientVersion ?? "", out var client);
            var latest = client != null && client >= Version.Parse(version);
            string List(string name) => File.Exists(Path.Combine(UpdateFolder, name)) ? "\"" + Url + "/files/" + name + "\"" : "";
            return "{\"backend\":[" + List("siBackend_Update.exe") + "],\"frontend\":[" + List("siFrontend_Update.exe") +
                   "],\"version\":\"" + version + "\",\"latest\":" + (latest ? "true" : "false") +
                   ",\"build_date_isostring\":\"" + built.ToString("s", CultureInfo.InvariantCulture) + "\"}";
        }

        private static void Send(HttpListenerResponse res, int status, string contentType, byte[] body)
        {
            res.StatusCode = status;
            res.ContentType = contentType;
            res.ContentLength64 = body.Length;
            res.OutputStream.Write(body, 0, body.Length);
        }
    }

    public class SmtpServer
    {
        public readonly string Folder;
        private readonly TcpListener listener;

        public SmtpServer(string folder, int port)
        {
            Folder = folder;
            Directory.CreateDirectory(folder);
            listener = new TcpListener(IPAddress.Loopback, port);
        }

        public void Start()
        {
            listener.Start();
            new Thread(Accept) { IsBackground = true }.Start();
        }

        public void Stop() => listener.Stop();

        private void Accept()
        {
            while (true)
            {
                TcpClient client;
                try { client = listener.AcceptTcpClient(); } catch (Exception) { return; }
                new Thread(() => Session(client)) { IsBackground = true }.Start();
            }
        }

        private void Session(TcpClient client)
        {
            using (client)
            using (var stream = client.GetStream())
            using (var r = new StreamReader(stream, Encoding.ASCII))
            using (var w = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true })
            {
                w.WriteLine("220 localhost SMTP stand-in");
                string line;
                while ((line = r.ReadLine()) != null)
                {
                    var cmd = line.Length >= 4 ? line.Substring(0, 4).ToUpperInvariant() : line.ToUpperInvariant();
                    if (cmd == "EHLO" || cmd == "HELO") w.WriteLine("250 localhost");
                    else if (cmd == "MAIL" || cmd == "RCPT" || cmd == "RSET" || cmd == "NOOP") w.WriteLine("250 OK");
                    else if (cmd == "DATA")
                    {
                        w.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                        var msg = new StringBuilder();
                        while ((line = r.ReadLine()) != null && line != ".") msg.AppendLine(line.StartsWith("..") ? line.Substring(1) : line);
                        File.WriteAllText(Path.Combine(Folder, DateTime.Now.ToString("yyyyMMdd-HHmmss-") + Guid.NewGuid().ToString("N") + ".eml"), msg.ToString());
                        w.WriteLine("250 OK");
                    }
                    else if (cmd == "QUIT") { w.WriteLine("221 Bye"); return; }
                    else w.WriteLine("502 Command not implemented");
                }
            }
        }
    }
}
