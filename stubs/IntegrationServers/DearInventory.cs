// Loopback stand-in for the Dear Inventory external API v2, part of Server: DearInventorySupplierWS.APIURL is
// pointed at <Server.Url>dear/ExternalApi/v2/. Requests must carry the headers api-auth-accountid = DearAccountId
// and api-auth-applicationkey = DearApplicationKey. Products and availability rows are kept in memory:
//   GET me                                   the account
//   GET product?Page=&Limit=                 {Total, Page, Products}
//   GET ref/productavailability?Page=&Limit= {Total, Page, ProductAvailabilityList}
using System.Collections.Generic;
using System.Linq;
using System.Net;
using Newtonsoft.Json.Linq;

namespace IntegrationServers
{
    public partial class Server
    {
        public string DearAccountId = "dear-account", DearApplicationKey = "dear-key";
        public readonly List<JObject> DearProducts = new List<JObject>();
        public readonly List<JObject> DearAvailability = new List<JObject>();

        private void Dear(HttpListenerContext c, string path)
        {
            var h = c.Request.Headers;
            if (h["api-auth-accountid"] != DearAccountId || h["api-auth-applicationkey"] != DearApplicationKey)
            {
                ReplyJson(c, 403, new JArray(new JObject { ["ErrorCode"] = 403, ["Exception"] = "Incorrect credentials!" }));
                return;
            }
            lock (DearProducts)
            {
                switch (path)
                {
                    case "ExternalApi/v2/me":
                        ReplyJson(c, 200, new JObject { ["Company"] = "Stand-in Trading", ["Currency"] = "ZAR" });
                        return;
                    case "ExternalApi/v2/product":
                        DearPage(c, "Products", DearProducts);
                        return;
                    case "ExternalApi/v2/ref/productavailability":
                        DearPage(c, "ProductAvailabilityList", DearAvailability);
                        return;
                }
            }
            ReplyJson(c, 404, new JArray(new JObject { ["ErrorCode"] = 404, ["Exception"] = "Not Found" }));
        }

        private static void DearPage(HttpListenerContext c, string root, List<JObject> all)
        {
            var page = int.Parse(c.Request.QueryString["Page"] ?? "1");
            var limit = int.Parse(c.Request.QueryString["Limit"] ?? "100");
            ReplyJson(c, 200, new JObject { ["Total"] = all.Count, ["Page"] = page, [root] = new JArray(all.Skip((page - 1) * limit).Take(limit)) });
        }
    }
}
