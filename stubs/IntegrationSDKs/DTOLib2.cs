// Stand-in for Pervasive's Distributed Tuning Objects (COM library DTOLib2), outside code that can't be had here:
// the named databases (DSN-like entries over a data folder) the Pastel serial-number import registers are kept in
// the file dtolib2-databases.txt in the user's application data folder, one "name|datapath|ddfpath|flags" a line.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace DTOLib2
{
    public enum dtoResult { Dto_Success = 0, Dto_errGeneral = 1, Dto_errDuplicateName = 7036 }

    public enum dtoDbFlags { dtoDbFlagNotApplicable = 0, dtoDbFlagRI = 1, dtoDbFlagBoundDb = 2 }

    public class DtoDatabase
    {
        public string Name { get; set; }
        public string DataPath { get; set; }
        public string DdfPath { get; set; }
        public dtoDbFlags Flags { get; set; }
    }

    public class DtoDatabases : IEnumerable
    {
        internal static string StoreFile => Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "dtolib2-databases.txt");

        private List<DtoDatabase> Load()
        {
            if (!File.Exists(StoreFile)) return new List<DtoDatabase>();
            return File.ReadAllLines(StoreFile).Where(l => l.Length > 0).Select(l => l.Split('|')).Select(b => new DtoDatabase
            { Name = b[0], DataPath = b[1], DdfPath = b[2], Flags = (dtoDbFlags)int.Parse(b[3]) }).ToList();
        }

        public dtoResult Add(DtoDatabase db, string dictionaryPassword)
        {
            var all = Load();
            if (all.Any(d => string.Equals(d.Name, db.Name, StringComparison.OrdinalIgnoreCase))) return dtoResult.Dto_errDuplicateName;
            Directory.CreateDirectory(Path.GetDirectoryName(StoreFile));
            File.AppendAllText(StoreFile, string.Join("|", db.Name, db.DataPath, db.DdfPath, (int)db.Flags) + Environment.NewLine);
            return dtoResult.Dto_Success;
        }

        public IEnumerator GetEnumerator() { return Load().GetEnumerator(); }
    }

    public class DtoSession
    {
        private bool connected;
        public dtoResult Connect(string server, string user, string password)
        {
            if (!string.Equals(server, "localhost", StringComparison.OrdinalIgnoreCase) && server != "127.0.0.1") return dtoResult.Dto_errGeneral;
            connected = true;
            return dtoResult.Dto_Success;
        }
        public DtoDatabases Databases { get { if (!connected) throw new InvalidOperationException("Not connected"); return new DtoDatabases(); } }
        public dtoResult Disconnect() { connected = false; return dtoResult.Dto_Success; }
    }
}
