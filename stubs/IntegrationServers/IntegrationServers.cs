// Loopback stand-ins for outside services that 011_Integrations calls over HTTP, all on one
// http://127.0.0.1:<port>/ (HttpListener):
// - SMS gateways, one account each (user/password or API key given to the constructor); sent messages are kept
//   in Messages and each costs one credit from Credits:
//     Clickatell HTTP API  GET /http/auth|sendmsg|getbalance?user=&password=&api_id=&to=&text=
//     Clickatell platform  POST /messages (Authorization: <api key>) {"content","to":[...]}
//     SMSPortal            POST /v1/bulkmessages, GET /v1/balance (Basic auth)
//     bulksms.com          POST /v1/messages [{"to","body"}], GET /v1/profile (Basic auth)
//     FoneWorx             POST /sendsms form username,password,number,message
// - supplier feeds: GET /files/<name> sends <folder>/<name>; when BearerToken is set the request must carry it.
//   The Axiz proxy, POST /axiz-proxy/axiz-proxy.php {"password"}, answers {result, URL} with the /files/ URL of
//   AxizFile when the password is AxizPassword, else result false.
// - shops and stock services (one file each): Shopify under /shopify/, Dear Inventory under /dear/, Lightspeed
//   Retail under /lightspeed/, TransactionJunction card payments under /tjpos/v1/, the online SMTP proxy under
//   /api/v1/smtp/proxy/.
// - brisaVex hub: GET / answers 200 (the sync's connection check); /api/v1/<path>: POST keeps the body (gunzipped
//   when sent as application/x-gzip), GET returns the last body kept under that path, HEAD answers with its MD5 as
//   ETag, DELETE forgets it; Basic auth user = API key, which must be one of HubApiKeys.
// Run standalone: mono IntegrationServers.exe <folder> <port>
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Web;

namespace IntegrationServers
{
    public class SmsMessage
    {
        public string Gateway, To, Text;
    }

    public partial class Server : IDisposable
    {
        public readonly string Url;
        public string Folder;
        public string BearerToken;
        public string AxizPassword, AxizFile;
        public string SmsUser = "smsuser", SmsPassword = "smspass", SmsApiId = "77", SmsApiKey = "apikey123";
        public int Credits = 100;
        public readonly List<SmsMessage> Messages = new List<SmsMessage>();
        public readonly HashSet<string> HubApiKeys = new HashSet<string>();
        public readonly ConcurrentDictionary<string, byte[]> Hub = new ConcurrentDictionary<string, byte[]>();
        public readonly List<string> Requests = new List<string>();
        private readonly HttpListener listener = new HttpListener();

        public Server(string folder, int port)
        {
            Folder = folder;
            Url = "http://127.0.0.1:" + port + "/";
            listener.Prefixes.Add(Url);
        }

        /// <summary>A server on a free port.</summary>
        public static Server StartOnFreePort(string folder)
        {
            var l = new System.Net.Sockets.TcpListener(IPAddress.Loopback, 0);
            l.Start();
            var port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            var s = new Server(folder, port);
            s.Start();
            return s;
        }

        public void Start()
        {
            listener.Start();
            new Thread(Loop) { IsBackground = true }.Start();
        }

        public void Dispose() { try { listener.Close(); } catch (Exception) { } }

        public static void Main(string[] args)
        {
            var s = new Server(args[0], int.Parse(args[1]));
            s.Start();
            Console.WriteLine("IntegrationServers on " + s.Url);
            Thread.Sleep(Timeout.Infinite);
        }

        private void Loop()
        {
            while (listener.IsListening)
            {
                HttpListenerContext c;
                try { c = listener.GetContext(); } catch (Exception) { return; }
                ThreadPool.QueueUserWorkItem(_ => Handle(c));
            }
        }

        private void Handle(HttpListenerContext c)
        {
            var req = c.Request;
            var path = req.Url.AbsolutePath;
            lock (Requests) Requests.Add(req.HttpMethod + " " + req.Url.PathAndQuery);
            try
            {
                byte[] body;
                using (var ms = new MemoryStream()) { req.InputStream.CopyTo(ms); body = ms.ToArray(); }
                if (path.StartsWith("/files/")) Files(c, path.Substring(7));
                else if (path == "/axiz-proxy/axiz-proxy.php")
                    Reply(c, 200, "application/json", AxizPassword != null && JsonStrings(Json(body), "password").FirstOrDefault() == AxizPassword
                        ? "{\"result\":true,\"URL\":\"" + Url + "files/" + AxizFile + "\"}" : "{\"result\":false,\"URL\":null}");
                else if (path.StartsWith("/api/v1/smtp/proxy/")) SmtpProxy(c, path.Substring(19), body);
                else if (path == "/") Reply(c, 200, "text/plain", "brisaVex hub");
                else if (path.StartsWith("/api/v1/") || path == "/api/v1") HubRequest(c, path.Substring(Math.Min(path.Length, 8)), body);
                else if (path.StartsWith("/shopify/")) Shopify(c, path.Substring(9), body);
                else if (path.StartsWith("/dear/")) Dear(c, path.Substring(6));
                else if (path.StartsWith("/lightspeed/")) Lightspeed(c, path.Substring(12), body);
                else if (path.StartsWith("/tjpos/v1/")) TransactionJunction(c, path.Substring(10), body);
                else Sms(c, path, body);
            }
            catch (Exception ex)
            {
                Reply(c, 500, "text/plain", ex.Message);
            }
        }

        private static void Reply(HttpListenerContext c, int status, string type, string text, string etag = null)
        {
            Reply(c, status, type, Encoding.UTF8.GetBytes(text ?? ""), etag);
        }

        private static void Reply(HttpListenerContext c, int status, string type, byte[] data, string etag = null)
        {
            c.Response.StatusCode = status;
            c.Response.ContentType = type;
            if (etag != null) c.Response.AddHeader("ETag", etag);
            if (c.Request.HttpMethod != "HEAD") c.Response.OutputStream.Write(data, 0, data.Length);
            c.Response.Close();
        }

        private static string[] BasicAuth(HttpListenerRequest req)
        {
            var h = req.Headers["Authorization"];
            if (h == null || !h.StartsWith("Basic ")) return null;
            var s = Encoding.UTF8.GetString(Convert.FromBase64String(h.Substring(6)));
            var i = s.IndexOf(':');
            return i < 0 ? null : new[] { s.Substring(0, i), s.Substring(i + 1) };
        }

        private void Files(HttpListenerContext c, string name)
        {
            if (BearerToken != null && c.Request.Headers["Authorization"] != "Bearer " + BearerToken) { Reply(c, 401, "text/plain", "Unauthorized"); return; }
            var fn = Path.Combine(Folder, Path.GetFileName(HttpUtility.UrlDecode(name)));
            if (!File.Exists(fn)) { Reply(c, 404, "text/plain", "Not Found"); return; }
            Reply(c, 200, "application/octet-stream", File.ReadAllBytes(fn));
        }

        private static string Md5(byte[] data)
        {
            using (var md5 = MD5.Create()) return string.Concat(md5.ComputeHash(data).Select(b => b.ToString("x2")));
        }

        private void HubRequest(HttpListenerContext c, string key, byte[] body)
        {
            var auth = BasicAuth(c.Request);
            if (auth == null || !HubApiKeys.Contains(auth[0])) { Reply(c, 401, "text/plain", "API key not published"); return; }
            key = key.Trim('/');
            byte[] stored;
            switch (c.Request.HttpMethod)
            {
                case "POST":
                case "PUT":
                    if ((c.Request.ContentType ?? "").Contains("gzip"))
                        using (var gz = new GZipStream(new MemoryStream(body), CompressionMode.Decompress))
                        using (var ms = new MemoryStream()) { gz.CopyTo(ms); body = ms.ToArray(); }
                    Hub[key] = body;
                    Reply(c, 200, "application/xml", "<result>ok</result>");
                    break;
                case "HEAD":
                    if (Hub.TryGetValue(key, out stored)) Reply(c, 200, "application/xml", new byte[0], Md5(stored));
                    else Reply(c, 404, "text/plain", "");
                    break;
                case "DELETE":
                    Hub.TryRemove(key, out stored);
                    Reply(c, 200, "application/xml", "<result>ok</result>");
                    break;
                default:
                    if (Hub.TryGetValue(key, out stored)) Reply(c, 200, "application/xml", stored);
                    else Reply(c, 404, "text/plain", "Not Found");
                    break;
            }
        }

        private bool Spend(string gateway, string to, string text)
        {
            lock (Messages)
            {
                if (Credits <= 0) return false;
                Credits--;
                Messages.Add(new SmsMessage { Gateway = gateway, To = to, Text = text });
                return true;
            }
        }

        private static string Json(byte[] body) { return Encoding.UTF8.GetString(body); }

        private static IEnumerable<string> JsonStrings(string json, string name)
        {
            foreach (Match m in Regex.Matches(json, "\"" + name + "\"\\s*:\\s*\"((?:[^\"\\\\]|\\\\.)*)\""))
                yield return Regex.Unescape(m.Groups[1].Value);
        }

        private void Sms(HttpListenerContext c, string path, byte[] body)
        {
            var q = c.Request.QueryString;
            var auth = BasicAuth(c.Request);
            bool basicOk = auth != null && auth[0] == SmsUser && auth[1] == SmsPassword;
            switch (path)
            {
                case "/http/auth":
                case "/http/sendmsg":
                case "/http/getbalance":
                    if (q["user"] != SmsUser || q["password"] != SmsPassword || q["api_id"] != SmsApiId) { Reply(c, 200, "text/plain", "ERR: 001, Authentication failed"); return; }
                    if (path == "/http/auth") Reply(c, 200, "text/plain", "OK: session");
                    else if (path == "/http/getbalance") Reply(c, 200, "text/plain", "Credit: " + Credits);
                    else if (Spend("clickatell", q["to"], q["text"])) Reply(c, 200, "text/plain", "ID: " + Guid.NewGuid().ToString("N"));
                    else Reply(c, 200, "text/plain", "ERR: 301, No Credit Left");
                    return;
                case "/messages":
                    if (c.Request.Headers["Authorization"] != SmsApiKey) { Reply(c, 401, "application/json", "{\"error\":\"Invalid API key\"}"); return; }
                    var json = Json(body);
                    var content = JsonStrings(json, "content").FirstOrDefault();
                    var tos = Regex.Match(json, "\"to\"\\s*:\\s*\\[([^\\]]*)\\]").Groups[1].Value.Split(',').Select(t => t.Trim().Trim('"')).Where(t => t.Length > 0);
                    var results = tos.Select(t => Spend("clickatell2", t, content)
                        ? "{\"apiMessageId\":\"" + Guid.NewGuid().ToString("N") + "\",\"accepted\":true,\"to\":\"" + t + "\",\"error\":null}"
                        : "{\"accepted\":false,\"to\":\"" + t + "\",\"error\":\"No credit\"}");
                    Reply(c, 202, "application/json", "{\"messages\":[" + string.Join(",", results) + "],\"error\":null}");
                    return;
                case "/v1/bulkmessages":
                case "/v1/balance":
                case "/v1/messages":
                case "/v1/profile":
                    if (!basicOk) { Reply(c, 401, "application/json", "{\"message\":\"Unauthorized\"}"); return; }
                    if (path == "/v1/balance") { Reply(c, 200, "application/json", "{\"balance\":" + Credits + "}"); return; }
                    if (path == "/v1/profile") { Reply(c, 200, "application/json", "{\"credits\":{\"balance\":" + Credits + "}}"); return; }
                    var j = Json(body);
                    var texts = JsonStrings(j, path == "/v1/messages" ? "body" : "content").ToList();
                    var dests = JsonStrings(j, path == "/v1/messages" ? "to" : "destination").ToList();
                    for (int i = 0; i < dests.Count; i++)
                        if (!Spend(path == "/v1/messages" ? "bulksms" : "smsportal", dests[i], texts[i])) { Reply(c, 402, "application/json", "{\"message\":\"Insufficient credits\"}"); return; }
                    Reply(c, 201, "application/json", "{\"cost\":" + dests.Count + "}");
                    return;
                case "/sendsms":
                    var form = HttpUtility.ParseQueryString(Encoding.UTF8.GetString(body));
                    if (form["username"] != SmsUser || form["password"] != SmsPassword) { Reply(c, 200, "text/plain", "ERROR Invalid login"); return; }
                    Reply(c, 200, "text/plain", Spend("foneworx", form["number"], form["message"]) ? "OK " + Guid.NewGuid().ToString("N") : "ERROR No credits");
                    return;
            }
            Reply(c, 404, "text/plain", "Not Found");
        }
    }
}
