// Stand-in for the Pastel Partner SDK (COM library PasSDK, class PastelPartnerSDK), outside code that can't be had
// here. Instead of Btrieve files it reads plain exports: the records of a Pastel file (e.g. ACCPRMGL) are the lines of
// <data path>/<file>.txt, each a record's fields joined by "|" as the SDK returns them after its status code.
// GetNearest/GetNext answer "0|<record>" and "9" past the last record (Btrieve's end-of-file status).
using System.Collections.Generic;
using System.IO;
using System.Text;

namespace PasSDK
{
    public class PastelPartnerSDK
    {
        private string dataPath;
        private readonly Dictionary<string, int> positions = new Dictionary<string, int>();

        /// <summary>The vendor licence of the SDK; the stand-in takes any serial and code.</summary>
        public string SetLicense(string serial, string authCode) { return "0"; }

        public string SetDataPath(string path)
        {
            if (!Directory.Exists(path)) return "99|An error occurred while checking the version";
            dataPath = path;
            return "0";
        }

        private string[] Records(string file)
        {
            var fn = Path.Combine(dataPath ?? "", file + ".txt");
            return File.Exists(fn) ? File.ReadAllLines(fn, Encoding.UTF8) : new string[0];
        }

        public int NumberOfRecords(string file) { return Records(file).Length; }

        /// <summary>Positions on the first record (the stand-in keeps file order; the key value is not used).</summary>
        public string GetNearest(string file, short key, string value)
        {
            positions[file] = 0;
            return Current(file);
        }

        public string GetNext(string file, short key)
        {
            int p;
            positions[file] = (positions.TryGetValue(file, out p) ? p : -1) + 1;
            return Current(file);
        }

        private string Current(string file)
        {
            var r = Records(file);
            var p = positions[file];
            return p < r.Length ? "0|" + r[p] : "9";
        }

        public void StopBtrieve() { positions.Clear(); }
    }
}
