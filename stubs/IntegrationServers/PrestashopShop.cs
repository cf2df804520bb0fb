// Loopback stand-in for a Prestashop shop's XML web service (http://<site url>/api/<resource>...), a small HTTP/1.1
// server on 127.0.0.1. The sync first probes https on the same address: a TLS ClientHello is answered at once with a
// fatal TLS alert (handshake_failure) and the connection closed, so the probe fails and the sync goes on over http.
// Basic auth, user = web service key (a request without it gets a 401 challenge). Resources are kept in memory as
// XElements under Resources["<resource>"] (each element named as Prestashop names it, e.g. <order>, with an <id>):
//   GET    <res>[?display=full|[f1,f2]][&filter[f]=[v]|[a,b]|[a|b]|>[v]|<[v]|v][&sort=[f_ASC|f_DESC]][&schema=synopsis]
//   GET    <res>/<id>         PUT <res>/<id> (replaces the element, keeps the id)
//   POST   <res> (new id = highest + 1)       DELETE <res>/<id>
//   POST   si/clearcache      (the shop's cache module: counts ClearCacheCount)
// The element name of a resource is its name without the plural ending ("order_histories" -> "order_history");
// Singular maps the irregular ones.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Web;
using System.Xml.Linq;

namespace IntegrationServers
{
    public class PrestashopShop : IDisposable
    {
        public static readonly XNamespace XLink = "http://www.w3.org/1999/xlink";
        public readonly int Port;
        public string ApiKey = "PSKEY";
        public int ClearCacheCount;
        public readonly Dictionary<string, List<XElement>> Resources = new Dictionary<string, List<XElement>>();
        public readonly List<string> Requests = new List<string>();
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);

        public PrestashopShop()
        {
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            new Thread(Loop) { IsBackground = true }.Start();
        }

        /// <summary>The site url setting for this shop.</summary>
        public string SiteUrl => "127.0.0.1:" + Port;

        public void Dispose() { listener.Stop(); }

        public List<XElement> this[string resource]
        {
            get
            {
                lock (Resources)
                {
                    List<XElement> l;
                    if (!Resources.TryGetValue(resource, out l)) Resources[resource] = l = new List<XElement>();
                    return l;
                }
            }
        }

        public static string Singular(string resource)
        {
            if (resource == "addresses") return "address";
            if (resource == "order_histories") return "order_history";
            if (resource == "taxes") return "tax";
            if (resource == "categories") return "category";
            return resource.EndsWith("s") ? resource.Substring(0, resource.Length - 1) : resource;
        }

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
            using (var s = client.GetStream())
            {
                try
                {
                    var first = s.ReadByte();
                    if (first == 0x16)
                    {
                        // TLS record "handshake": alert level fatal (2), description handshake_failure (40).
                        s.Write(new byte[] { 0x15, 0x03, 0x01, 0x00, 0x02, 0x02, 0x28 }, 0, 7);
                        return;
                    }
                    var head = (char)first + WooCommerceShop.ReadHead(s);
                    var lines = head.Split(new[] { "\r\n" }, StringSplitOptions.None);
                    var req = lines[0].Split(' ');
                    var headers = lines.Skip(1).Where(l => l.Contains(':')).ToDictionary(l => l.Substring(0, l.IndexOf(':')).Trim().ToLowerInvariant(), l => l.Substring(l.IndexOf(':') + 1).Trim());
                    var body = "";
                    string len;
                    if (headers.TryGetValue("content-length", out len) && int.Parse(len) > 0)
                    {
                        var buf = new byte[int.Parse(len)];
                        var read = 0;
                        while (read < buf.Length) read += s.Read(buf, read, buf.Length - read);
                        body = Encoding.UTF8.GetString(buf);
                    }
                    int status;
                    string auth;
                    string reply;
                    var extra = "";
                    if (!headers.TryGetValue("authorization", out auth) || auth != "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(ApiKey + ":")))
                    {
                        status = 401;
                        extra = "WWW-Authenticate: Basic realm=\"Welcome to PrestaShop Webservice, please enter the authentication key as the login. No password required.\"\r\n";
                        reply = Error(17, "Authentication key is empty or not valid");
                    }
                    else
                    {
                        lock (Requests) Requests.Add(req[0] + " " + HttpUtility.UrlDecode(req[1]));
                        lock (Resources) reply = Handle(req[0], req[1], body, out status);
                    }
                    var data = Encoding.UTF8.GetBytes(reply);
                    var resp = "HTTP/1.1 " + status + " " + (status < 300 ? "OK" : "Error") + "\r\n" + extra + "Content-Type: text/xml;charset=utf-8\r\nContent-Length: " + data.Length + "\r\nConnection: close\r\n\r\n";
                    s.Write(Encoding.ASCII.GetBytes(resp), 0, resp.Length);
                    s.Write(data, 0, data.Length);
                    s.Flush();
                }
                catch (Exception) { }
            }
        }

        private static string Error(int code, string message)
        {
            return new XElement("prestashop", new XElement("errors", new XElement("error", new XElement("code", code), new XElement("message", message)))).ToString();
        }

        private static string Doc(params object[] content)
        {
            return new XDocument(new XDeclaration("1.0", "UTF-8", null), new XElement("prestashop", new XAttribute(XNamespace.Xmlns + "xlink", XLink.NamespaceName), content)).ToString();
        }

        private string Handle(string method, string target, string body, out int status)
        {
            status = 200;
            var uri = new Uri("http://localhost" + target);
            var parts = uri.AbsolutePath.Substring("/api/".Length).Trim('/').Split('/');
            var query = HttpUtility.ParseQueryString(uri.Query);
            if (parts[0] == "si" && parts.Length > 1 && parts[1] == "clearcache") { ClearCacheCount++; return Doc(); }
            var res = parts[0];
            var unit = Singular(res);
            var list = this[res];
            XElement item = null;
            if (parts.Length > 1)
            {
                item = list.FirstOrDefault(x => (string)x.Element("id") == parts[1]);
                if (item == null) { status = 404; return Error(87, "Could not find " + unit + " with id " + parts[1]); }
            }
            switch (method)
            {
                case "GET":
                    if (item != null) return Doc(item);
                    if (query["schema"] != null)
                        return Doc(new XElement(unit, list.SelectMany(x => x.Elements()).Select(e => e.Name).Distinct().Select(n => new XElement(n))));
                    IEnumerable<XElement> rows = list;
                    foreach (var key in query.AllKeys.Where(k => k != null && k.StartsWith("filter[")))
                    {
                        var field = key.Substring(7).TrimEnd(']');
                        var f = query[key];
                        rows = rows.Where(x => Matches((string)x.Element(field) ?? "", f)).ToList();
                    }
                    var sort = query["sort"];
                    if (sort != null)
                    {
                        var m = Regex.Match(sort, @"^\[?(\w+)_(ASC|DESC)\]?$");
                        Func<XElement, decimal> k2 = x => Num((string)x.Element(m.Groups[1].Value));
                        rows = m.Groups[2].Value == "ASC" ? rows.OrderBy(k2) : rows.OrderByDescending(k2);
                    }
                    var display = query["display"];
                    return Doc(new XElement(res, rows.Select(x =>
                        display == "full" ? new XElement(x)
                        : display != null ? new XElement(unit, display.Trim('[', ']').Split(',').Select(fl => new XElement(x.Element(fl) ?? new XElement(fl))))
                        : new XElement(unit, new XAttribute("id", (string)x.Element("id")), new XAttribute(XLink + "href", "http://" + SiteUrl + "/api/" + res + "/" + (string)x.Element("id"))))));
                case "PUT":
                    var sent = XElement.Parse(body).Element(unit);
                    sent.SetElementValue("id", (string)item.Element("id"));
                    list[list.IndexOf(item)] = sent;
                    return Doc(sent);
                case "POST":
                    var added = XElement.Parse(body).Element(unit);
                    added.SetElementValue("id", (list.Count == 0 ? 0 : list.Max(x => (int)Num((string)x.Element("id")))) + 1);
                    list.Add(added);
                    status = 201;
                    return Doc(added);
                case "DELETE":
                    list.Remove(item);
                    return Doc();
            }
            status = 405;
            return Error(4, "Method Not Allowed");
        }

        private static decimal Num(string s)
        {
            decimal d;
            return decimal.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, out d) ? d : 0;
        }

        /// <summary>Prestashop's filter forms: [v] exact, [a|b] any of, [a,b] interval, >[v], &lt;[v], bare v exact.</summary>
        private static bool Matches(string value, string filter)
        {
            if (filter.StartsWith(">[")) return Num(value) > Num(filter.Substring(2).TrimEnd(']'));
            if (filter.StartsWith("<[")) return Num(value) < Num(filter.Substring(2).TrimEnd(']'));
            var f = filter.Trim('[', ']');
            if (f.Contains(','))
            {
                var ab = f.Split(',');
                return Num(value) >= Num(ab[0]) && Num(value) <= Num(ab[1]);
            }
            return f.Split('|').Contains(value);
        }
    }
}
