// Loopback stand-in for a WooCommerce shop's REST API (https://<ShopURL>/wp-json/wc/v3/), which the shop sync reaches
// over HTTPS only (an HttpsServer, HttpsServer.cs). Basic auth with the consumer key and secret, or with a WordPress
// user's Username and ApplicationPassword.
// It keeps products and orders in memory as JSON objects and serves:
//   GET  settings/general, settings/tax/<id>          (PricesIncludeTax gives woocommerce_prices_include_tax)
//   GET  products[?sku=], products/<id>               PUT products/<id>      POST products/batch {"update":[...]}
//   POST products (a new id)                          DELETE products/<id>
//   GET, POST products/categories                     (in Categories; a new id)
//   GET  orders                                       PUT orders/<id>
//   GET, POST wp/v2/location    PUT wp/v2/location/<id>   (the stock location plugin's terms, in Locations)
// A PUT or batch update merges the sent fields into the stored object.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Newtonsoft.Json.Linq;

namespace IntegrationServers
{
    public class WooCommerceShop : HttpsServer
    {
        public string ConsumerKey = "ck_test", ConsumerSecret = "cs_test";
        public bool PricesIncludeTax = true;
        public readonly List<JObject> Products = new List<JObject>();
        public readonly List<JObject> Orders = new List<JObject>();
        public string Username = "shopadmin", ApplicationPassword = "abcd efgh ijkl";
        public readonly List<JObject> Locations = new List<JObject>();
        public readonly List<JObject> Categories = new List<JObject>();

        public WooCommerceShop(string folder) : base(folder) { }

        /// <summary>The ShopURL setting for this shop.</summary>
        public string ShopURL => HostPort;

        private static string Error(string code, string message, int status)
        {
            return new JObject { ["code"] = code, ["message"] = message, ["data"] = new JObject { ["status"] = status } }.ToString();
        }

        protected override string Handle(string method, string target, Dictionary<string, string> headers, string body, out int status, List<string> replyHeaders)
        {
            status = 200;
            string auth;
            var expected = "Basic " + Convert.ToBase64String(Encoding.Default.GetBytes(ConsumerKey + ":" + ConsumerSecret));
            var appPassword = "Basic " + Convert.ToBase64String(Encoding.Default.GetBytes(Username + ":" + ApplicationPassword));
            if (!headers.TryGetValue("authorization", out auth) || (auth != expected && auth != appPassword)) { status = 401; return Error("woocommerce_rest_cannot_view", "Sorry, you cannot list resources.", 401); }
            var uri = new Uri("https://localhost" + target);
            var path = uri.AbsolutePath.Replace("/wp-json/wc/v3/", "").Trim('/');
            var query = System.Web.HttpUtility.ParseQueryString(uri.Query);
            var parts = path.Split('/');
            lock (Products)
            {
                if (path == "wp-json/wp/v2/location" && method == "GET") return new JArray(Locations).ToString();
                if (path == "wp-json/wp/v2/location" && method == "POST")
                {
                    var l = JObject.Parse(body);
                    l["id"] = Locations.Count == 0 ? 1 : Locations.Max(x => (int)x["id"]) + 1;
                    Locations.Add(l);
                    return l.ToString();
                }
                if (path.StartsWith("wp-json/wp/v2/location/") && method == "PUT") return Merge(Locations, JObject.Parse(body)).ToString();
                if (path == "products/categories" && method == "GET") return new JArray(Categories).ToString();
                if (path == "products/categories" && method == "POST") return Add(Categories, JObject.Parse(body)).ToString();
                if (path == "products" && method == "POST") return Add(Products, JObject.Parse(body)).ToString();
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
                    if (method == "DELETE") { Products.Remove(p); return p.ToString(); }
                    return (method == "PUT" ? Merge(Products, JObject.Parse(body)) : p).ToString();
                }
                if (parts[0] == "orders" && parts.Length == 1) return new JArray(Orders).ToString();
                if (parts[0] == "orders" && parts.Length == 2 && method == "PUT") return Merge(Orders, JObject.Parse(body)).ToString();
            }
            status = 404;
            return Error("rest_no_route", "No route was found matching the URL and request method.", 404);
        }

        private static JObject Add(List<JObject> store, JObject sent)
        {
            sent["id"] = store.Count == 0 ? 1 : store.Max(x => (int)x["id"]) + 1;
            store.Add(sent);
            return sent;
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
