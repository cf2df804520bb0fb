// Loopback stand-in for a WooCommerce shop's REST API (https://<ShopURL>/wp-json/wc/v3/), which the shop sync reaches
// over HTTPS only: a small HTTP/1.1 server on 127.0.0.1 behind SslStream, with a self-signed certificate made by
// Debian's openssl program at start (Certificate holds it, for the caller to trust). Basic auth with the
// consumer key and secret. It keeps products and orders in memory as JSON objects and serves:
//   GET  settings/general, settings/tax/<id>          (PricesIncludeTax gives woocommerce_prices_include_tax)
//   GET  products[?sku=], products/<id>               PUT products/<id>      POST products/batch {"update":[...]}
//   GET  orders                                       PUT orders/<id>
// A PUT or batch update merges the sent fields into the stored object.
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
using Newtonsoft.Json.Linq;

namespace IntegrationServers
{
    public class WooCommerceShop : IDisposable
    {
        public readonly X509Certificate2 Certificate;
        public readonly int Port;
        public string ConsumerKey = "ck_test", ConsumerSecret = "cs_test";
        public bool PricesIncludeTax = true;
        public readonly List<JObject> Products = new List<JObject>();
        public readonly List<JObject> Orders = new List<JObject>();
        public readonly List<string> Requests = new List<string>();
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);

        public WooCommerceShop(string folder)
        {
            var key = Path.Combine(folder, "shop.key");
            var crt = Path.Combine(folder, "shop.crt");
            var pfx = Path.Combine(folder, "shop.pfx");
            Openssl("req -x509 -newkey rsa:2048 -nodes -days 2 -subj /CN=127.0.0.1 -keyout \"" + key + "\" -out \"" + crt + "\"");
            Openssl("pkcs12 -export -inkey \"" + key + "\" -in \"" + crt + "\" -out \"" + pfx + "\" -passout pass:shop -certpbe PBE-SHA1-3DES -keypbe PBE-SHA1-3DES -macalg sha1");
            Certificate = new X509Certificate2(pfx, "shop", X509KeyStorageFlags.Exportable);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            new Thread(Loop) { IsBackground = true }.Start();
        }

        /// <summary>The ShopURL setting for this shop.</summary>
        public string ShopURL => "127.0.0.1:" + Port;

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
                    int status;
                    var reply = Handle(first[0], first[1], headers, body, out status);
                    var data = Encoding.UTF8.GetBytes(reply);
                    var resp = "HTTP/1.1 " + status + " " + (status < 300 ? "OK" : "Error") + "\r\nContent-Type: application/json\r\nContent-Length: " + data.Length + "\r\nConnection: close\r\n\r\n";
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

        private static string Error(string code, string message, int status)
        {
            return new JObject { ["code"] = code, ["message"] = message, ["data"] = new JObject { ["status"] = status } }.ToString();
        }

        private string Handle(string method, string target, Dictionary<string, string> headers, string body, out int status)
        {
            lock (Requests) Requests.Add(method + " " + target);
            status = 200;
            string auth;
            var expected = "Basic " + Convert.ToBase64String(Encoding.Default.GetBytes(ConsumerKey + ":" + ConsumerSecret));
            if (!headers.TryGetValue("authorization", out auth) || auth != expected) { status = 401; return Error("woocommerce_rest_cannot_view", "Sorry, you cannot list resources.", 401); }
            var uri = new Uri("https://localhost" + target);
            var path = uri.AbsolutePath.Replace("/wp-json/wc/v3/", "").Trim('/');
            var query = System.Web.HttpUtility.ParseQueryString(uri.Query);
            var parts = path.Split('/');
            lock (Products)
            {
                if (path == "settings/general") return "[]";
                if (path == "settings/tax/woocommerce_prices_include_tax") return new JObject { ["id"] = parts[2], ["value"] = PricesIncludeTax ? "yes" : "no" }.ToString();
                if (parts[0] == "products" && parts.Length == 1 && method == "GET")
                    return new JArray(Products.Where(p => query["sku"] == null || (string)p["sku"] == query["sku"])).ToString();
                if (path == "products/batch" && method == "POST")
                {
                    var updated = new JArray();
                    foreach (JObject u in (JArray)JObject.Parse(body)["update"]) updated.Add(Merge(Products, u));
                    return new JObject { ["update"] = updated }.ToString();
                }
                if (parts[0] == "products" && parts.Length == 2)
                {
                    var p = Products.FirstOrDefault(x => (string)x["id"] == parts[1]);
                    if (p == null) { status = 404; return Error("woocommerce_rest_product_invalid_id", "Invalid ID.", 404); }
                    return (method == "PUT" ? Merge(Products, JObject.Parse(body)) : p).ToString();
                }
                if (parts[0] == "orders" && parts.Length == 1) return new JArray(Orders).ToString();
                if (parts[0] == "orders" && parts.Length == 2 && method == "PUT") return Merge(Orders, JObject.Parse(body)).ToString();
            }
            status = 404;
            return Error("rest_no_route", "No route was found matching the URL and request method.", 404);
        }

        private static JObject Merge(List<JObject> store, JObject sent)
        {
            var o = store.FirstOrDefault(x => (string)x["id"] == (string)sent["id"]);
            if (o == null) return new JObject { ["id"] = sent["id"], ["error"] = JObject.Parse(Error("woocommerce_rest_invalid_id", "Invalid ID.", 400)) };
            o.Merge(sent, new JsonMergeSettings { MergeArrayHandling = MergeArrayHandling.Replace });
            return o;
        }
    }
}
