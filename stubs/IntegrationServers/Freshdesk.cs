// Loopback stand-in for a Freshdesk help desk's API v2 (https://<integrate.freshdesk.domain>/api/v2/), reached over
// HTTPS only (an HttpsServer, HttpsServer.cs). Basic auth with the API key as user name (any password). It keeps
// tickets, contacts, replies, groups and ticket fields in memory as JSON objects and serves:
//   GET  tickets, tickets/<id>       POST tickets (needs subject and email, else 400 {description, errors[]}; the
//                                    requester is the contact with that email, made when there is none)
//   PUT  tickets/<id>                POST tickets/<id>/reply {body}
//   GET  contacts?email=             PUT  contacts/<id>
//   GET  groups, agents/me, admin/ticket_fields (without choices), admin/ticket_fields/<id> (with choices)
// A PUT merges the sent fields into the stored object; an unknown id is answered 404.
using System;
using System.Collections.Generic;
using System.Linq;
using Newtonsoft.Json.Linq;

namespace IntegrationServers
{
    public class FreshdeskServer : HttpsServer
    {
        public string ApiKey = "fdkey";
        public readonly List<JObject> Tickets = new List<JObject>();
        public readonly List<JObject> Contacts = new List<JObject>();
        public readonly List<JObject> Replies = new List<JObject>();
        public readonly List<JObject> Groups = new List<JObject>();
        public readonly List<JObject> TicketFields = new List<JObject>();
        private long nextId = 1000;

        public FreshdeskServer(string folder) : base(folder) { }

        private static string NotFound(out int status) { status = 404; return "{\"code\":\"access_denied\",\"message\":\"not found\"}"; }

        private static JObject Find(List<JObject> list, string id) => list.FirstOrDefault(o => (string)o["id"] == id);

        protected override string Handle(string method, string target, Dictionary<string, string> headers, string body, out int status, List<string> replyHeaders)
        {
            status = 200;
            var auth = BasicAuth(headers);
            if (auth == null || auth[0] != ApiKey) { status = 401; return "{\"code\":\"invalid_credentials\",\"message\":\"You have to be logged in to perform this action.\"}"; }
            var uri = new Uri("https://localhost" + target);
            var parts = uri.AbsolutePath.Replace("/api/v2/", "").Trim('/').Split('/');
            var query = System.Web.HttpUtility.ParseQueryString(uri.Query);
            var sent = body.Length > 0 ? JObject.Parse(body) : new JObject();
            lock (Tickets)
            {
                switch (parts[0] + "/" + parts.Length + "/" + method)
                {
                    case "tickets/1/GET": return new JArray(Tickets).ToString();
                    case "tickets/1/POST":
                        var errors = new JArray(new[] { "subject", "email" }.Where(f => string.IsNullOrEmpty((string)sent[f]))
                            .Select(f => new JObject { ["field"] = f, ["message"] = "It should be a/an String", ["code"] = "missing_field" }));
                        if (errors.Count > 0) { status = 400; return new JObject { ["description"] = "Validation failed", ["errors"] = errors }.ToString(); }
                        var contact = Contacts.FirstOrDefault(c => string.Equals((string)c["email"], (string)sent["email"], StringComparison.OrdinalIgnoreCase));
                        if (contact == null) Contacts.Add(contact = new JObject { ["id"] = ++nextId, ["email"] = sent["email"], ["name"] = sent["email"] });
                        sent["id"] = ++nextId;
                        sent["requester_id"] = contact["id"];
                        sent["created_at"] = DateTime.Now;
                        Tickets.Add(sent);
                        status = 201;
                        return sent.ToString();
                    case "tickets/2/GET": return Find(Tickets, parts[1])?.ToString() ?? NotFound(out status);
                    case "tickets/2/PUT": return Merge(Tickets, parts[1], sent) ?? NotFound(out status);
                    case "tickets/3/POST":
                        if (Find(Tickets, parts[1]) == null || parts[2] != "reply") return NotFound(out status);
                        sent["id"] = ++nextId;
                        sent["ticket_id"] = long.Parse(parts[1]);
                        Replies.Add(sent);
                        status = 201;
                        return sent.ToString();
                    case "contacts/1/GET": return new JArray(Contacts.Where(c => query["email"] == null || string.Equals((string)c["email"], query["email"], StringComparison.OrdinalIgnoreCase))).ToString();
                    case "contacts/2/PUT": return Merge(Contacts, parts[1], sent) ?? NotFound(out status);
                    case "groups/1/GET": return new JArray(Groups).ToString();
                    case "agents/2/GET": return new JObject { ["id"] = 1, ["available"] = true }.ToString();
                    case "admin/2/GET": return new JArray(TicketFields.Select(f => { var c = (JObject)f.DeepClone(); c.Remove("choices"); return c; })).ToString();
                    case "admin/3/GET": return Find(TicketFields, parts[2])?.ToString() ?? NotFound(out status);
                }
            }
            return NotFound(out status);
        }

        private static string Merge(List<JObject> list, string id, JObject sent)
        {
            var o = Find(list, id);
            if (o == null) return null;
            o.Merge(sent, new JsonMergeSettings { MergeArrayHandling = MergeArrayHandling.Replace });
            return o.ToString();
        }
    }
}
