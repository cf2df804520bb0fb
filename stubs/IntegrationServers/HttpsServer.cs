// Base of the loopback stand-ins reached over HTTPS only (WooCommerce, Freshdesk, Kevro): a small HTTP/1.1 server
// on 127.0.0.1:<free port> behind SslStream, with a self-signed certificate for 127.0.0.1 made by Debian's openssl
// program at start (Certificate holds it, for the caller to trust). Each request is read whole and passed to Handle;
// its answer goes back with ContentType, the status and any headers Handle sets, one request per connection.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;

namespace IntegrationServers
{
    public abstract class HttpsServer : IDisposable
    {
        public readonly X509Certificate2 Certificate;
        public readonly int Port;
        public readonly List<string> Requests = new List<string>();
        protected string ContentType = "application/json";
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);

        protected HttpsServer(string folder)
        {
            var name = GetType().Name;
            var key = Path.Combine(folder, name + ".key");
            var crt = Path.Combine(folder, name + ".crt");
            var pfx = Path.Combine(folder, name + ".pfx");
            Openssl("req -x509 -newkey rsa:2048 -nodes -days 2 -subj /CN=127.0.0.1 -keyout \"" + key + "\" -out \"" + crt + "\"");
            Openssl("pkcs12 -export -inkey \"" + key + "\" -in \"" + crt + "\" -out \"" + pfx + "\" -passout pass:shop -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1");
            Certificate = new X509Certificate2(pfx, "shop", X509KeyStorageFlags.Exportable);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            new Thread(Loop) { IsBackground = true }.Start();
        }

        /// <summary>host:port of this server, for a domain or address setting.</summary>
        public string HostPort => "127.0.0.1:" + Port;

        /// <summary>Answers one request (lowercase header names); replyHeaders takes "Name: value" lines to send.</summary>
        protected abstract string Handle(string method, string target, Dictionary<string, string> headers, string body, out int status, List<string> replyHeaders);

        private static void Openssl(string args)
        {
            var p = Process.Start(new ProcessStartInfo("openssl", args) { UseShellExecute = false, RedirectStandardError = true, RedirectStandardOutput = true });
            p.StandardError.ReadToEnd();
            p.WaitForExit();
            if (p.ExitCode != 0) throw new InvalidOperationException("openssl " + args + " failed");
        }

        public void Dispose() { listener.Stop(); }

        private void Loop()
        {
            while (true)
            {
                TcpClient c;
                try { c = listener.AcceptTcpClient(); } catch (Exception) { return; }
                ThreadPool.QueueUserWorkItem(_ => Serve(c));
            }
        }

        private void Serve(TcpClient client)
        {
            using (client)
            using (var ssl = new SslStream(client.GetStream()))
            {
                try
                {
                    ssl.AuthenticateAsServer(Certificate, false, System.Security.Authentication.SslProtocols.Tls12, false);
                    var head = ReadHead(ssl);
                    var lines = head.Split(new[] { "\r\n" }, StringSplitOptions.None);
                    var first = lines[0].Split(' ');
                    var headers = lines.Skip(1).Where(l => l.Contains(':')).ToDictionary(l => l.Substring(0, l.IndexOf(':')).Trim().ToLowerInvariant(), l => l.Substring(l.IndexOf(':') + 1).Trim());
                    var body = "";
                    string len;
                    if (headers.TryGetValue("content-length", out len) && int.Parse(len) > 0)
                    {
                        var buf = new byte[int.Parse(len)];
                        var read = 0;
                        while (read < buf.Length) read += ssl.Read(buf, read, buf.Length - read);
                        body = Encoding.UTF8.GetString(buf);
                    }
                    lock (Requests) Requests.Add(first[0] + " " + first[1]);
                    int status;
                    var extra = new List<string>();
                    var reply = Handle(first[0], first[1], headers, body, out status, extra);
                    var data = Encoding.UTF8.GetBytes(reply);
                    var resp = "HTTP/1.1 " + status + " " + (status < 300 ? "OK" : "Error") + "\r\nContent-Type: " + ContentType + "\r\nContent-Length: " + data.Length + "\r\n" +
                        string.Concat(extra.Select(h => h + "\r\n")) + "Connection: close\r\n\r\n";
                    ssl.Write(Encoding.ASCII.GetBytes(resp));
                    ssl.Write(data);
                    ssl.Flush();
                }
                catch (Exception) { }
            }
        }

        internal static string ReadHead(Stream s)
        {
            var sb = new StringBuilder();
            while (!sb.ToString().EndsWith("\r\n\r\n"))
            {
                var b = s.ReadByte();
                if (b < 0) break;
                sb.Append((char)b);
            }
            return sb.ToString();
        }

        /// <summary>The user name and password of a Basic Authorization header, or null.</summary>
        protected static string[] BasicAuth(Dictionary<string, string> headers)
        {
            string h;
            if (!headers.TryGetValue("authorization", out h) || !h.StartsWith("Basic ")) return null;
            var s = Encoding.UTF8.GetString(Convert.FromBase64String(h.Substring(6)));
            var i = s.IndexOf(':');
            return i < 0 ? null : new[] { s.Substring(0, i), s.Substring(i + 1) };
        }
    }
}
