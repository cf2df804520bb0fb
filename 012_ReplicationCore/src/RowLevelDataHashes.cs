/*
 * Collects each row's c_hash and a chained table hash, then compares two such snapshots to list
 * the primary keys whose rows are missing on one side or differ. GetRetrieveAll takes one snapshot
 * per primary table through GetRetrieve. Compare then works on two snapshots and returns a
 * CompareResult.
 */
using System;
using System.Linq;
using System.Data.Common;
using System.Collections.Generic;


using AppCore;
using BackendClient;
using melredor;
using DataSchema;

using MessagePack;
using MessagePack.Formatters;
using Microsoft.VisualBasic.CompilerServices;
using Version;


namespace ReplicationCore {
    public class RowLevelDataHashes {
        public string TableName { get; set; }
        public string TableHash { get; set; }
        public Dictionary<string,string> RowHashes { get; set; } = new Dictionary<string,string>();
        public static List<RowLevelDataHashes> GetRetrieveAll(MelreDorContext ddxA) {
            var dds = new ddSync();
            var rv = new List<RowLevelDataHashes>();
            foreach (var tbl in dds.GetPrimaryTables()) {
                var tblname = tbl.tblname;
                rv.Add(GetRetrieve(ddxA,tblname));
            }
            return rv;
        }
        /// <summary>
        /// Reads c_hash and the primary key in descending key order, keys the map by the key's
        /// string form and chains h = SHA1(h + c_hash); the chain matches UpdateTableHash, except
        /// that an empty table gives "" here instead of "E".
        /// </summary>
        public static RowLevelDataHashes GetRetrieve(MelreDorContext ddxA, string tblname) {
            var dds = new ddSync();
            var ddt = dds.GetTableByName(tblname);
            var pknc = ddt._global_primarykeycolumn._colname.ToLowerInvariant();

            var rv = new RowLevelDataHashes();
            rv.TableName = tblname;
            var result = ddxA.getSQLvalues("select c_hash,"+pknc+" from "+tblname+" order by "+pknc+" desc");

            string th = "";
            foreach (var row in result) {
                // A null c_hash is replaced with "" before it is stored in the map and chained.
                row["c_hash"] = Utils.coalesce(row["c_hash"],"");
                rv.RowHashes[Conversions.ToString(row[pknc])] = Conversions.ToString(row["c_hash"]);
                th = Utils.SHA1string(th+(string)row["c_hash"]);
            }

            rv.TableHash = th;
            return rv;
        }
        /// <summary>
        /// Equal table hashes (null counted as "") are taken as a full match and rows are not
        /// checked. Otherwise keys on only one side, then shared keys whose row hashes differ, are
        /// added to Differing and Success is set false.
        /// </summary>
        public static CompareResult Compare(RowLevelDataHashes A,RowLevelDataHashes B) {
            var rv = new CompareResult();
            rv.Success = true;
            if ((A.TableHash??"")==(B.TableHash??""))
                return rv;

            var AK = A.RowHashes.Keys;
            var BK = B.RowHashes.Keys;

            var setdifferences = AK.Except(BK).Union(BK.Except(AK));
            if (setdifferences.Any()) {
                rv.Success = false;
                rv.AddRange(setdifferences);
            }

            foreach (var key in AK) {
                if (B.RowHashes.ContainsKey(key)) {
                    if ((A.RowHashes[key]??"")!=(B.RowHashes[key]??"")) {
                        rv.Success = false;
                        rv.Differing.Add(key);
                    }
                }
            }

            return rv;
        }


        public class CompareResult {
            public bool Success { get; set; }
            public List<string> Differing { get; set; } = new List<string>();
            public void AddRange(IEnumerable<string> tbls) {
                foreach (var tbl in tbls) {
                    Differing.Add(tbl);
                }
            }
            /// <summary>
            /// Writes nothing when Success is true.
            /// </summary>
            public void PrintToConsole() {
                if (!Success) {
                    foreach (var read in Differing) {
                        Console.WriteLine("    Key:{0}",read);
                    }
                }
            }
        }
    }
}
