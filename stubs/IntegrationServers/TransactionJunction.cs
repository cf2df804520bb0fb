// Loopback stand-in for a TransactionJunction card terminal service (http://<host>:<port>/tjpos/v1/), served by the
// Server under /tjpos/v1/. One terminal (TjPos) of one store (TjStore); the card holder's account holds TjBalance
// cents:
//   POST card    {tran, reference, pos, store, chain, amount, cash}  tran 10 purchase / 60 cash-back takes amount
//                (+ cash) from the balance, 20 refund adds it back; answers 00 approved, 51 insufficient funds,
//                12 invalid transaction (unknown terminal or store, repeated reference); data holds UTI and SerialId.
//   POST reverse {reference, original_reference}  undoes an approved transaction once: 00, or 25 when not found.
// TjDelaySeconds holds each card reply back that long (a terminal waiting for the card holder), for the timeout path.
using System;
using System.Collections.Generic;
using System.Net;
using System.Text;
using System.Threading;
using Newtonsoft.Json.Linq;

namespace IntegrationServers
{
    public class CardTransaction
    {
        public string Reference, Tran, Uti;
        public int Amount;
        public bool Reversed;
    }

    public partial class Server
    {
        public string TjPos = "POS1", TjStore = "STORE1";
        public int TjBalance = 100000;
        public int TjDelaySeconds;
        public readonly List<CardTransaction> CardTransactions = new List<CardTransaction>();

        private void TransactionJunction(HttpListenerContext c, string path, byte[] body)
        {
            var req = JObject.Parse(Encoding.UTF8.GetString(body));
            JObject resp;
            lock (CardTransactions) resp = path == "card" ? Card(req) : path == "reverse" ? Reverse(req) : null;
            if (resp == null) { Reply(c, 404, "text/plain", "Not Found"); return; }
            if (TjDelaySeconds > 0 && path == "card") Thread.Sleep(TjDelaySeconds * 1000);
            Reply(c, 200, "application/json", resp.ToString());
        }

        private JObject Card(JObject req)
        {
            var tran = (string)req["tran"];
            var reference = (string)req["reference"];
            var amount = (int)req["amount"] + ((int?)req["cash"] ?? 0);
            var resp = new JObject { ["reference"] = reference, ["tran"] = tran, ["pos"] = req["pos"], ["store"] = req["store"], ["amount"] = req["amount"] };
            if ((string)req["pos"] != TjPos || (string)req["store"] != TjStore || CardTransactions.Exists(x => x.Reference == reference)
                || (tran != "10" && tran != "20" && tran != "60"))
                return Code(resp, "12", "INVALID TRANSACTION");
            var sign = tran == "20" ? 1 : -1;
            if (sign < 0 && TjBalance < amount) return Code(resp, "51", "INSUFFICIENT FUNDS");
            TjBalance += sign * amount;
            var t = new CardTransaction { Reference = reference, Tran = tran, Amount = sign * amount, Uti = Guid.NewGuid().ToString() };
            CardTransactions.Add(t);
            resp["data"] = new JArray(new JObject { ["Key"] = "UTI", ["Value"] = t.Uti }, new JObject { ["Key"] = "SerialId", ["Value"] = TjPos + "-" + CardTransactions.Count });
            resp["seq"] = CardTransactions.Count.ToString("000000");
            return Code(resp, "00", "APPROVED");
        }

        private JObject Reverse(JObject req)
        {
            var resp = new JObject { ["reference"] = req["reference"] };
            var t = CardTransactions.Find(x => x.Reference == (string)req["original_reference"] && !x.Reversed);
            if (t == null) return Code(resp, "25", "UNABLE TO LOCATE RECORD");
            t.Reversed = true;
            TjBalance -= t.Amount;
            return Code(resp, "00", "REVERSED");
        }

        private static JObject Code(JObject resp, string code, string text)
        {
            resp["response_code"] = code;
            resp["response_text"] = text;
            return resp;
        }
    }
}
