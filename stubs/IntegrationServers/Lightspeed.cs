// Loopback stand-in for Lightspeed Retail (OAuth token endpoint and API v3), part of Server: the client's
// LightspeedRetailAPIClient.AuthURL is pointed at <Server.Url>lightspeed/oauth/access_token.php and its APIURL at
// <Server.Url>lightspeed/API/.
//   POST oauth/access_token.php   grant_type=refresh_token with LightspeedRefreshToken gives a new access token
//   GET  API/Account.json         the account (Bearer access token required on every API call)
//   GET  API/Account/<id>/<Resource>.json[?<field>=<value>|<field>=>,<value>&orderby=<field>]
//        lists Shop, Employee, Manufacturer, Item (with ItemShops), ... as {"@attributes":{count},"<Resource>":...};
//        as Lightspeed does, a single match is sent as an object, not a list; at most 100 a page
//   POST API/Account/<id>/<Resource>.json  adds the record with a new <resource>ID; a new Item gets an ItemShop with
//        qoh 0 for every shop; an InventoryCountReconcile sets each counted item's qoh at the count's shop
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Newtonsoft.Json.Linq;

namespace IntegrationServers
{
    public partial class Server
    {
        public string LightspeedRefreshToken = "ls-refresh";
        public int LightspeedAccountId = 4242;
        /// <summary>Records by resource name (Shop, Employee, Manufacturer, Item, InventoryCount, ...).</summary>
        public readonly Dictionary<string, List<JObject>> LightspeedData = new Dictionary<string, List<JObject>>();
        private string lightspeedAccessToken;

        public List<JObject> LightspeedRecords(string resource)
        {
            lock (LightspeedData)
            {
                List<JObject> l;
                if (!LightspeedData.TryGetValue(resource, out l)) LightspeedData[resource] = l = new List<JObject>();
                return l;
            }
        }

        private static string IdField(string resource) { return char.ToLowerInvariant(resource[0]) + resource.Substring(1) + "ID"; }

        private void Lightspeed(HttpListenerContext c, string path, byte[] body)
        {
            if (path == "oauth/access_token.php")
            {
                var form = HttpUtility.ParseQueryString(Encoding.UTF8.GetString(body));
                if (form["grant_type"] != "refresh_token" || form["refresh_token"] != LightspeedRefreshToken || string.IsNullOrEmpty(form["client_id"]))
                {
                    ReplyJson(c, 400, new JObject { ["error"] = "invalid_grant", ["error_description"] = "Invalid refresh token" });
                    return;
                }
                lightspeedAccessToken = Guid.NewGuid().ToString("N");
                ReplyJson(c, 200, new JObject { ["access_token"] = lightspeedAccessToken, ["expires_in"] = 1800, ["token_type"] = "bearer", ["scope"] = "employee:all" });
                return;
            }
            if (lightspeedAccessToken == null || c.Request.Headers["Authorization"] != "Bearer " + lightspeedAccessToken)
            {
                ReplyJson(c, 401, new JObject { ["httpCode"] = "401", ["httpMessage"] = "Unauthorized", ["message"] = "Invalid access token.", ["errorClass"] = "Exception" });
                return;
            }
            c.Response.AddHeader("X-LS-API-Bucket-Level", "1/60");
            if (path == "API/Account.json")
            {
                ReplyJson(c, 200, new JObject { ["@attributes"] = new JObject { ["count"] = "1" }, ["Account"] = new JObject { ["accountID"] = LightspeedAccountId.ToString(), ["name"] = "Stand-in Retail" } });
                return;
            }
            var m = Regex.Match(path, @"^API/Account/(\d+)/(\w+)\.json$");
            if (!m.Success || m.Groups[1].Value != LightspeedAccountId.ToString())
            {
                ReplyJson(c, 404, new JObject { ["httpCode"] = "404", ["httpMessage"] = "Not Found", ["message"] = "Not Found" });
                return;
            }
            var resource = m.Groups[2].Value;
            var records = LightspeedRecords(resource);
            lock (LightspeedData)
            {
                if (c.Request.HttpMethod == "POST")
                {
                    var rec = JObject.Parse(Encoding.UTF8.GetString(body));
                    var id = records.Count == 0 ? 1 : records.Max(r => (int)r[IdField(resource)]) + 1;
                    rec[IdField(resource)] = id.ToString();
                    rec["timeStamp"] = DateTime.Now.ToString("o");
                    if (resource == "Item")
                        rec["ItemShops"] = new JObject { ["ItemShop"] = new JArray(LightspeedRecords("Shop").Select(s => new JObject { ["itemShopID"] = Guid.NewGuid().ToString("N"), ["itemID"] = id.ToString(), ["shopID"] = s["shopID"], ["qoh"] = "0" })) };
                    if (resource == "InventoryCountReconcile")
                    {
                        var count = LightspeedRecords("InventoryCount").First(x => (string)x["inventoryCountID"] == (string)rec["inventoryCountID"]);
                        foreach (var ci in LightspeedRecords("InventoryCountItem").Where(x => (string)x["inventoryCountID"] == (string)rec["inventoryCountID"]))
                            foreach (var ish in LightspeedRecords("Item").Where(x => (string)x["itemID"] == (string)ci["itemID"]).SelectMany(x => x["ItemShops"]["ItemShop"].Children<JObject>()))
                                if ((string)ish["shopID"] == (string)count["shopID"]) ish["qoh"] = ((int)ci["qty"]).ToString();
                    }
                    records.Add(rec);
                    ReplyJson(c, 200, new JObject { ["@attributes"] = new JObject { ["count"] = "1" }, [resource] = rec });
                    return;
                }
                IEnumerable<JObject> found = records;
                var q = c.Request.QueryString;
                foreach (var key in q.AllKeys.Where(k => k != null && k != "orderby" && k != "load_relations" && k != "limit"))
                {
                    var v = q[key];
                    if (v.StartsWith(">,")) found = found.Where(r => decimal.Parse((string)r[key] ?? "0", CultureInfo.InvariantCulture) > decimal.Parse(v.Substring(2), CultureInfo.InvariantCulture));
                    else found = found.Where(r => (string)r[key] == v);
                }
                if (q["orderby"] != null) found = found.OrderBy(r => decimal.Parse((string)r[q["orderby"]] ?? "0", CultureInfo.InvariantCulture));
                var all = found.ToList();
                var page = all.Take(100).ToList();
                var reply = new JObject { ["@attributes"] = new JObject { ["count"] = all.Count.ToString(), ["offset"] = "0", ["limit"] = "100" } };
                if (page.Count == 1) reply[resource] = page[0];
                else if (page.Count > 1) reply[resource] = new JArray(page);
                ReplyJson(c, 200, reply);
            }
        }
    }
}
