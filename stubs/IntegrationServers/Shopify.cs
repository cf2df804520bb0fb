// Loopback stand-in for the Shopify Admin REST API (2024-01) of one or more shops, part of Server: the shop sync's
// ShopifyAPIClient.APIURL is pointed at <Server.Url>shopify/{0}/admin/api/2024-01/. Every request must carry
// X-Shopify-Access-Token = ShopifyToken. Products (with their variants), locations, inventory levels and orders
// are kept in memory as JSON objects and served as Shopify does:
//   GET  shop.json, products.json[?status=], locations.json, inventory_levels.json?location_ids=,
//        orders.json?status=open&created_at_min=    (lists page by limit, with a Link rel="next" header)
//   POST inventory_levels/set.json                   sets (or adds) the level of an item at a location
//   PUT  variants/<id>.json, products/<id>.json      merge the sent fields into the stored object
// Every reply carries X-Shopify-Shop-Api-Call-Limit.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace IntegrationServers
{
    public partial class Server
    {
        public string ShopifyToken = "shpat_test";
        public readonly List<JObject> ShopifyProducts = new List<JObject>();
        public readonly List<JObject> ShopifyLocations = new List<JObject>();
        public readonly List<JObject> ShopifyLevels = new List<JObject>();
        public readonly List<JObject> ShopifyOrders = new List<JObject>();

        private static void ReplyJson(HttpListenerContext c, int status, JToken json)
        {
            Reply(c, status, "application/json", json.ToString(Formatting.None));
        }

        private void Shopify(HttpListenerContext c, string rest, byte[] body)
        {
            var m = Regex.Match(rest, "^([^/]+)/admin/api/[^/]+/(.*)$");
            if (!m.Success) { ReplyJson(c, 404, new JObject { ["errors"] = "Not Found" }); return; }
            if (c.Request.Headers["X-Shopify-Access-Token"] != ShopifyToken)
            {
                ReplyJson(c, 401, new JObject { ["errors"] = "[API] Invalid API key or access token (unrecognized login or wrong password)" });
                return;
            }
            c.Response.AddHeader("X-Shopify-Shop-Api-Call-Limit", "1/40");
            var shop = m.Groups[1].Value;
            var res = m.Groups[2].Value;
            var q = c.Request.QueryString;
            var method = c.Request.HttpMethod;
            var sent = body.Length > 0 ? JObject.Parse(Encoding.UTF8.GetString(body)) : null;
            lock (ShopifyProducts)
            {
                if (res == "shop.json")
                    ReplyJson(c, 200, new JObject { ["shop"] = new JObject { ["id"] = 1, ["name"] = shop, ["myshopify_domain"] = shop + ".myshopify.com", ["currency"] = "ZAR" } });
                else if (res == "products.json")
                    ShopifyPage(c, "products", ShopifyProducts.Where(p => q["status"] == null || (string)p["status"] == q["status"]));
                else if (res == "locations.json")
                    ShopifyPage(c, "locations", ShopifyLocations);
                else if (res == "inventory_levels.json")
                {
                    var ids = (q["location_ids"] ?? "").Split(',');
                    ShopifyPage(c, "inventory_levels", ShopifyLevels.Where(l => ids.Contains((string)l["location_id"])));
                }
                else if (res == "orders.json")
                {
                    var min = q["created_at_min"] == null ? DateTime.MinValue : DateTime.Parse(q["created_at_min"]);
                    ShopifyPage(c, "orders", ShopifyOrders.Where(o => (q["status"] != "open" || (o["closed_at"] == null || o["closed_at"].Type == JTokenType.Null))
                        && (DateTime)o["created_at"] >= min));
                }
                else if (res == "inventory_levels/set.json" && method == "POST")
                {
                    var level = ShopifyLevels.FirstOrDefault(l => (string)l["location_id"] == (string)sent["location_id"] && (string)l["inventory_item_id"] == (string)sent["inventory_item_id"]);
                    if (level == null) ShopifyLevels.Add(level = new JObject { ["location_id"] = sent["location_id"], ["inventory_item_id"] = sent["inventory_item_id"] });
                    level["available"] = sent["available"];
                    level["updated_at"] = DateTime.Now.ToString("o");
                    ReplyJson(c, 200, new JObject { ["inventory_level"] = level });
                }
                else if (Regex.IsMatch(res, @"^variants/\d+\.json$") && method == "PUT")
                {
                    var v = ShopifyProducts.SelectMany(p => p["variants"].Children<JObject>()).FirstOrDefault(x => (string)x["id"] == (string)sent["variant"]["id"]);
                    if (v == null) { ReplyJson(c, 404, new JObject { ["errors"] = "Not Found" }); return; }
                    v.Merge(sent["variant"]);
                    ReplyJson(c, 200, new JObject { ["variant"] = v });
                }
                else if (Regex.IsMatch(res, @"^products/\d+\.json$") && method == "PUT")
                {
                    var p = ShopifyProducts.FirstOrDefault(x => (string)x["id"] == (string)sent["product"]["id"]);
                    if (p == null) { ReplyJson(c, 404, new JObject { ["errors"] = "Not Found" }); return; }
                    p.Merge(sent["product"]);
                    ReplyJson(c, 200, new JObject { ["product"] = p });
                }
                else ReplyJson(c, 404, new JObject { ["errors"] = "Not Found" });
            }
        }

        /// <summary>One page of a list, by limit and page_info (here the offset), with a Link header to the next.</summary>
        private static void ShopifyPage(HttpListenerContext c, string root, IEnumerable<JObject> all)
        {
            var q = c.Request.QueryString;
            var limit = int.Parse(q["limit"] ?? "50");
            var from = int.Parse(q["page_info"] ?? "0");
            var list = all.ToList();
            if (from + limit < list.Count)
            {
                var next = HttpUtility.ParseQueryString(c.Request.Url.Query);
                next["page_info"] = (from + limit).ToString();
                c.Response.AddHeader("Link", "<" + c.Request.Url.GetLeftPart(UriPartial.Path) + "?" + next + ">; rel=\"next\"");
            }
            ReplyJson(c, 200, new JObject { [root] = new JArray(list.Skip(from).Take(limit)) });
        }
    }
}
