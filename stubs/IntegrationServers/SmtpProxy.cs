// Loopback stand-in for the online SMTP proxy (https://<online services>/api/v1/smtp/proxy/), served by the Server
// under /api/v1/smtp/proxy/. Body {Servername, Port, Username, Password[, MimeMsgBase64UTF8]}; the login must be one
// of SmtpAccounts ("user@server:port" -> password), else the answer is an RFC 7807 problem (401).
//   POST send  decodes the message (base64 of its EML bytes), checks it has From and To headers (else problem 400)
//              and queues it on the login's session;
//   POST done  ends the session and delivers its queued messages into <Folder>/outbox/<n>.eml, as an SMTP server's
//              pickup folder would receive them.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using Newtonsoft.Json.Linq;

namespace IntegrationServers
{
    public partial class Server
    {
        public readonly Dictionary<string, string> SmtpAccounts = new Dictionary<string, string>();
        private readonly Dictionary<string, List<byte[]>> smtpSessions = new Dictionary<string, List<byte[]>>();
        private int smtpDelivered;

        private void SmtpProxy(HttpListenerContext c, string action, byte[] body)
        {
            var req = JObject.Parse(Encoding.UTF8.GetString(body));
            Func<string, string> f = n => (string)req.Properties().FirstOrDefault(p => string.Equals(p.Name, n, StringComparison.OrdinalIgnoreCase))?.Value;
            var login = f("Username") + "@" + f("Servername") + ":" + f("Port");
            string pw;
            lock (smtpSessions)
            {
                if (!SmtpAccounts.TryGetValue(login, out pw) || pw != f("Password")) { Problem(c, 401, "Authentication failed", "535 5.7.8 Authentication credentials invalid for " + login); return; }
                List<byte[]> queue;
                if (!smtpSessions.TryGetValue(login, out queue)) smtpSessions[login] = queue = new List<byte[]>();
                if (action == "send")
                {
                    var eml = Convert.FromBase64String(f("MimeMsgBase64UTF8") ?? "");
                    var head = Encoding.UTF8.GetString(eml).Replace("\r\n", "\n").Split(new[] { "\n\n" }, 2, StringSplitOptions.None)[0];
                    var names = head.Split('\n').Where(l => l.Contains(':')).Select(l => l.Substring(0, l.IndexOf(':')).ToLowerInvariant()).ToList();
                    if (!names.Contains("from") || !names.Contains("to")) { Problem(c, 400, "Invalid message", "554 5.6.0 message has no sender or recipient"); return; }
                    queue.Add(eml);
                }
                else if (action == "done")
                {
                    var outbox = Directory.CreateDirectory(Path.Combine(Folder, "outbox")).FullName;
                    foreach (var eml in queue) File.WriteAllBytes(Path.Combine(outbox, ++smtpDelivered + ".eml"), eml);
                    smtpSessions.Remove(login);
                }
                else { Reply(c, 404, "text/plain", "Not Found"); return; }
            }
            Reply(c, 200, "application/json", "{}");
        }

        private static void Problem(HttpListenerContext c, int status, string title, string detail)
        {
            Reply(c, status, "application/problem+json", new JObject { ["type"] = "about:blank", ["title"] = title, ["status"] = status, ["detail"] = detail }.ToString());
        }
    }
}
