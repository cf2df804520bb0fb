// Loopback stand-in for the BlueLabel Aeon prepaid-vending server (integrate.BlueLabelAeon.IPAddress:IPPort):
// XML over TCP on 127.0.0.1:<free port>, several requests per connection, each request one UTF-8 XML document
// <request>[<SessionId/>]<EventType/><event>...</event></request> read until it parses whole, answered with one
// <response Version="1.0"><SessionId/><EventType/><event><EventCode/></event><data>...</data></response>.
// It keeps the device login (DeviceId, DeviceSer, UserPin), the meters it can vend for (Meters), the sessions it
// opened and each confirmed transaction, and serves:
//   Authentication   the device login opens a session
//   ConfirmMeter     the device login and a known meter with an amount within its Min/Max open a session and a
//                    transaction (TransRef) for that meter and amount; answers the customer details
//   GetVoucher       Type Token, TransRef of a transaction confirmed in this session, vended once: a 20-digit token
//                    for Amount / Tariff units, with the VAT part (15/115) as Tax; kept in Vouchers
//   Reprint          the latest voucher of MeterNum, marked Reprint
//   ProductList, ListSuppliers  the names in Products / Suppliers
// Anything else (bad login, unknown session, meter or TransRef) is answered with EventCode 1 and data/ErrorText.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml;
using System.Xml.Linq;

namespace IntegrationServers
{
    public class BlueLabelMeter
    {
        public string MeterNum, CustomerName, CustomerAddress;
        public decimal Min = 10, Max = 5000;
    }

    public class BlueLabelVoucher
    {
        public string TransRef, MeterNum, Token;
        public decimal Amount, Units;
    }

    public class BlueLabelAeonServer : IDisposable
    {
        public string DeviceId = "dev1", DeviceSer = "ser1", UserPin = "1234";
        public decimal Tariff = 2.5m;
        public readonly List<BlueLabelMeter> Meters = new List<BlueLabelMeter>();
        public readonly List<BlueLabelVoucher> Vouchers = new List<BlueLabelVoucher>();
        public readonly List<string> Products = new List<string>(), Suppliers = new List<string>();
        public readonly int Port;
        private readonly Dictionary<string, BlueLabelVoucher> pending = new Dictionary<string, BlueLabelVoucher>();
        private readonly Dictionary<string, string> transSession = new Dictionary<string, string>();
        private readonly HashSet<string> sessions = new HashSet<string>();
        private readonly Random rnd = new Random();
        private readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
        private long nextRef = 1306021557000;

        public BlueLabelAeonServer()
        {
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            new Thread(Loop) { IsBackground = true }.Start();
        }

        public void Dispose() { listener.Stop(); }

        private void Loop()
        {
            while (true)
            {
                TcpClient c;
                try { c = listener.AcceptTcpClient(); } catch (Exception) { return; }
                new Thread(() => Serve(c)) { IsBackground = true }.Start();
            }
        }

        private void Serve(TcpClient client)
        {
            using (client)
            using (var s = client.GetStream())
            {
                var received = new MemoryStream();
                var buf = new byte[4096];
                try
                {
                    int n;
                    while ((n = s.Read(buf, 0, buf.Length)) > 0)
                    {
                        received.Write(buf, 0, n);
                        XElement req;
                        try { req = XElement.Parse(Encoding.UTF8.GetString(received.ToArray())); }
                        catch (XmlException) { continue; }
                        received.SetLength(0);
                        XElement reply;
                        lock (Vouchers) reply = Handle(req);
                        var data = Encoding.UTF8.GetBytes(reply.ToString(SaveOptions.DisableFormatting));
                        s.Write(data, 0, data.Length);
                    }
                }
                catch (IOException) { }
            }
        }

        private static XElement Response(string session, string eventType, int code, params object[] data)
        {
            return new XElement("response", new XAttribute("Version", "1.0"), new XElement("SessionId", session ?? ""),
                new XElement("EventType", eventType), new XElement("event", new XElement("EventCode", code)), new XElement("data", data));
        }

        private static XElement Error(string session, string eventType, string text) => Response(session, eventType, 1, new XElement("ErrorText", text));

        private string NewSession()
        {
            var id = new string(Enumerable.Range(0, 8).Select(_ => (char)('a' + rnd.Next(26))).ToArray());
            sessions.Add(id);
            return id;
        }

        private XElement Handle(XElement req)
        {
            var type = (string)req.Element("EventType");
            var ev = req.Element("event") ?? new XElement("event");
            Func<string, string> f = name => ((string)ev.Element(name) ?? "").Trim();
            var session = (string)req.Element("SessionId");
            bool login = f("DeviceId") == DeviceId && f("DeviceSer") == DeviceSer && f("UserPin") == UserPin;
            if (type == "Authentication" || type == "ConfirmMeter")
            {
                if (!login) return Error(null, type, "Invalid device or user pin");
                session = NewSession();
                if (type == "Authentication") return Response(session, type, 0);
                var meter = Meters.FirstOrDefault(m => m.MeterNum == f("MeterNum"));
                if (meter == null) return Error(session, type, "Meter not found");
                decimal amount;
                if (!decimal.TryParse(f("Amount"), System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture, out amount) || amount < meter.Min || amount > meter.Max)
                    return Error(session, type, "Amount outside " + meter.Min + " - " + meter.Max);
                var v = new BlueLabelVoucher { TransRef = (++nextRef).ToString(), MeterNum = meter.MeterNum, Amount = amount };
                pending[v.TransRef] = v;
                transSession[v.TransRef] = session;
                return Response(session, type, 0, new XElement("TransRef", v.TransRef), new XElement("Reference", f("Reference")),
                    new XElement("CustomerName", meter.CustomerName), new XElement("CustomerAddress", meter.CustomerAddress),
                    new XElement("Min", meter.Min), new XElement("Max", meter.Max));
            }
            if (session == null || !sessions.Contains(session)) return Error(session, type, "Session not authenticated");
            switch (type)
            {
                case "GetVoucher":
                    BlueLabelVoucher v;
                    string owner;
                    if (!pending.TryGetValue(f("TransRef"), out v) || !transSession.TryGetValue(v.TransRef, out owner) || owner != session)
                        return Error(session, type, "Unknown or already vended TransRef");
                    pending.Remove(v.TransRef);
                    v.Units = Math.Round(v.Amount / Tariff, 1);
                    v.Token = string.Concat(Enumerable.Range(0, 20).Select(_ => rnd.Next(10)));
                    Vouchers.Add(v);
                    return Voucher(session, type, v, false);
                case "Reprint":
                    var last = Vouchers.LastOrDefault(x => x.MeterNum == f("MeterNum"));
                    return last == null ? Error(session, type, "No voucher for meter") : Voucher(session, type, last, true);
                case "ProductList":
                case "ListSuppliers":
                    return Response(session, type, 0, (type == "ProductList" ? Products : Suppliers).Select(p => new XElement("Name", p)));
            }
            return Error(session, type, "Unknown EventType");
        }

        private XElement Voucher(string session, string type, BlueLabelVoucher v, bool reprint)
        {
            var inv = System.Globalization.CultureInfo.InvariantCulture;
            return Response(session, type, 0, new XElement("Utility", "Eskom"), new XElement("TransRef", v.TransRef),
                new XElement("ReceiptNumber", v.TransRef), new XElement("Reprint", reprint ? "true" : "false"),
                new XElement("Meter", new XElement("MeterNum", v.MeterNum)),
                new XElement("Tokens", new XElement("Token", new XElement("Number", v.Token), new XElement("Amount", v.Amount.ToString(inv)),
                    new XElement("Tax", Math.Round(v.Amount * 15 / 115, 2).ToString(inv)), new XElement("Units", v.Units.ToString(inv)),
                    new XElement("UnitType", "kWh"), new XElement("Desc", "Electricity"))),
                new XElement("CustMsg", "Thank you"));
        }
    }
}
