// Loopback stand-in for Kevro's StockFeed SOAP 1.1 web service (https://wslive.kevro.co.za/StockFeed.asmx), reached
// over HTTPS only (an HttpsServer, HttpsServer.cs) at Url. Every request needs HTTP Basic auth with the service
// account (ServiceUser/ServicePassword); without it the answer is 401 with a Basic challenge. It keeps the customer
// login (Token, Username, Password, EntityName, EntityID), the sessions it opened and the stock feed (Items), and
// answers the SOAP actions
//   login                   TokenKey, username, psw, EntityName, entityID: a matching login opens a session, sent
//                           back as the ASP.NET_SessionId cookie
//   CheckIfSessionIsActive  true when the request carries the cookie of an open session
//   GetFeedByEntityID       entityID, username, psw, ReturnType XML, in an open session: ResponseData is
//                           <StockFeed><Item><field>value</field>...</Item>...</StockFeed> from Items
// each with a Response {Callresult, ResponseData, ErrorMsg}; a refused call has Callresult false and an ErrorMsg.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace IntegrationServers
{
    public class KevroServer : HttpsServer
    {
        public const string Ns = "https://wslive.kevro.co.za/StockFeed.asmx";
        public string ServiceUser = "YOUR_SERVICE_USERNAME", ServicePassword = "YOUR_SERVICE_PASSWORD";
        public string Token = "tok", Username = "user", Password = "pw", EntityName = "Shop", EntityID = "42";
        /// <summary>The feed: one dictionary of element name to value per item.</summary>
        public readonly List<Dictionary<string, string>> Items = new List<Dictionary<string, string>>();
        private readonly HashSet<string> sessions = new HashSet<string>();
        private static readonly XNamespace Soap = "http://schemas.xmlsoap.org/soap/envelope/";
        private static readonly XNamespace K = Ns;

        public KevroServer(string folder) : base(folder) { ContentType = "text/xml; charset=utf-8"; }

        public string Url => "https://" + HostPort + "/StockFeed.asmx";

        protected override string Handle(string method, string target, Dictionary<string, string> headers, string body, out int status, List<string> replyHeaders)
        {
            status = 200;
            var auth = BasicAuth(headers);
            if (auth == null || auth[0] != ServiceUser || auth[1] != ServicePassword)
            {
                status = 401;
                replyHeaders.Add("WWW-Authenticate: Basic realm=\"wslive.kevro.co.za\"");
                return "";
            }
            var call = XDocument.Parse(body).Root.Element(Soap + "Body").Elements().First();
            Func<string, string> f = n => (string)call.Element(K + n);
            string cookie;
            headers.TryGetValue("cookie", out cookie);
            var session = (cookie ?? "").Split(';').Select(c => c.Trim()).Where(c => c.StartsWith("ASP.NET_SessionId=")).Select(c => c.Substring(18)).FirstOrDefault();
            bool active;
            lock (sessions) active = session != null && sessions.Contains(session);
            bool ok;
            string data = null, error = null;
            switch (call.Name.LocalName)
            {
                case "login":
                    ok = f("TokenKey") == Token && f("username") == Username && f("psw") == Password && f("EntityName") == EntityName && f("entityID") == EntityID;
                    if (ok)
                    {
                        session = Guid.NewGuid().ToString("N");
                        lock (sessions) sessions.Add(session);
                        replyHeaders.Add("Set-Cookie: ASP.NET_SessionId=" + session + "; path=/; HttpOnly");
                    }
                    else error = "Invalid login details";
                    break;
                case "CheckIfSessionIsActive":
                    ok = active;
                    if (!ok) error = "Session is not active, please login";
                    break;
                case "GetFeedByEntityID":
                    ok = active && f("entityID") == EntityID && f("username") == Username && f("psw") == Password && f("ReturnType") == "XML";
                    if (ok) data = new XElement("StockFeed", Items.Select(i => new XElement("Item", i.Select(kv => new XElement(kv.Key, kv.Value))))).ToString();
                    else error = active ? "Invalid entity, login or return type" : "Session is not active, please login";
                    break;
                default:
                    status = 500;
                    return new XElement(Soap + "Envelope", new XElement(Soap + "Body", new XElement(Soap + "Fault",
                        new XElement("faultcode", "soap:Client"), new XElement("faultstring", "Unknown operation " + call.Name.LocalName)))).ToString();
            }
            var result = new XElement(K + (call.Name.LocalName + "Result"), new XElement(K + "Callresult", ok ? "true" : "false"));
            if (data != null) result.Add(new XElement(K + "ResponseData", data));
            if (error != null) result.Add(new XElement(K + "ErrorMsg", error));
            return new XElement(Soap + "Envelope", new XAttribute(XNamespace.Xmlns + "soap", Soap),
                new XElement(Soap + "Body", new XElement(K + (call.Name.LocalName + "Response"), result))).ToString(SaveOptions.DisableFormatting);
        }
    }
}
