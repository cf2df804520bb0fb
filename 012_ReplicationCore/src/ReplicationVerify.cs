/*
 * Compares the contents of two Firebird databases table by table and key by key, printing every
 * differing column and stopping at the first difference it cannot excuse. Run builds the table
 * list from a ddSync read through a connection to DbA. It gathers the union of primary-key values
 * from both databases for each table and hands each key to CompareRow. CompareRow fetches the row
 * from each side and asks Compare for a list of CompareDiff entries. On any difference it prints
 * both sides' change-history rows and throws. Each table is read between BeginRead and EndRead on
 * both contexts, and both contexts are rolled back in a finally block whether the run completes or
 * fails.
 */
using FirebirdSql.Data.FirebirdClient;
using FirebirdSql.Data.Types;
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data.Common;
using BackendServiceClient;
using core;
using DataSchema;
using melredor;
using static AppCore.Utils;
using System.Xml.XPath;
using System.Data;
using System.IO.Compression;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic;
using MessagePack.Resolvers;
using System.Threading.Channels;
using MessagePack;
using static AppCore.ChangesetProcess;

namespace ReplicationCore
{
    public class ReplicationVerify
    {
        /// <summary>
        /// The private constructor leaves only the static members usable.
        /// </summary>
        private ReplicationVerify() { }

        /// <summary>
        /// One reported difference: Name is a column key, "HASH" for a whole-row hash mismatch, or
        /// "[rowcount]" when the row counts differ; A and B hold the values from each side.
        /// </summary>
        public class CompareDiff
        {
            public string Name;
            public object A;
            public object B;
            public CompareDiff() { }
            public CompareDiff(string n, object a, object b)
            {
                this.Name = n;
                this.A = a;
                this.B = b;
            }
        }

        public static void Run(AppCore.DatabaseConnectionInfo dci, string DbA, string DbB)
        {
            Console.WriteLine("VERIFY");
            // Only DbA is used here, so the table and column metadata that drives the whole
            // comparison comes from database A.
            FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder b = new FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder();
            b.DataSource = "127.0.0.1";
            b.Port = 55504;
            b.Database = DbA;
            b.UserID = "SYSDBA";
            b.Password = "PASSWORD_PLACEHOLDER";
            b.Charset = "UTF8";
            ddSync DDSYNC = new ddSync("cloud1", b);
            // TABLES stays a deferred LINQ query, so it is re-evaluated each time it is
            // enumerated. Except also yields distinct names, so a name listed twice is visited
            // once.
            var TABLES = DDSYNC.Tables.Where(a => a.IsSyncEnabled == true).Select(a => a.tblname);
            TABLES = TABLES.Except(new List<string>() { "CORE_NEXUS_SERVER" });
            // Walks every table, not just sync-enabled ones, so an ancillary table of any table is
            // excluded from the comparison.
            foreach (var TA in new List<ddTable>(DDSYNC.Tables))
            {
                foreach (var TX in TA.AncillaryTables)
                {
                    TABLES = TABLES.Except(new[] { TX.tblname });
                }
            }
            // Appended after the exclusions, so this table is compared even if it is not
            // sync-enabled or is listed as ancillary.
            TABLES = TABLES.Append("STOCK_WAREHOUSE_LEVEL");
            var databaseHelpers = DatabaseHelpers.Instance(dci);
            MelreDorContext ddxA = databaseHelpers.GetDDXForFile(DbA);
            MelreDorContext ddxB = databaseHelpers.GetDDXForFile(DbB);
            ReplicationSource A = new ReplicationSource(dci.WithDatabase(DbA));
            ReplicationSource B = new ReplicationSource(dci.WithDatabase(DbB));
            var sa = A.GetServerNo();
            var sb = B.GetServerNo();
            Console.WriteLine($"A {DbA} - ServerNo:{A.GetServerNo()} ");
            Console.WriteLine($"B {DbB} - ServerNo:{B.GetServerNo()} ");
            Console.WriteLine("---");
            int consoleWritePos = 0;
            // Cursor positioning is skipped when output is redirected. Otherwise the line above
            // the cursor (the "---" separator) becomes a fixed line that progress text keeps
            // overwriting.
            if (Console.IsOutputRedirected == false)
            {
                consoleWritePos = Console.CursorTop - 1;
            }
            try
            {
                int tableCount = TABLES.Count();
                int tableNo = 0;
                foreach (var table in TABLES)
                {
                    tableNo++;
                    ddxA.BeginRead();
                    ddxB.BeginRead();
                    var tbldef = DDSYNC.GetTableByName(table);
                    string pkcol = tbldef._global_primarykeycolumn._colname.ToLowerInvariant();
                    // Distinct key values from each side. The descending order is lost once they
                    // are merged into a HashSet, whose enumeration order is unspecified.
                    List<object> ids_actuals_a = ddxA.getSQLScalarValues<object>($"select distinct {tbldef._global_primarykeycolumn._colname} from {tbldef.tblname} order by {tbldef._global_primarykeycolumn._colname} desc");
                    List<object> ids_actuals_b = ddxB.getSQLScalarValues<object>($"select distinct {tbldef._global_primarykeycolumn._colname} from {tbldef.tblname} order by {tbldef._global_primarykeycolumn._colname} desc");
                    DateTime? mxa = ddxA.getSQLvalueDate("select max(c_modified) from " + tbldef.HistoryChangeTable.tblname);
                    DateTime? mxb = ddxB.getSQLvalueDate("select max(c_modified) from " + tbldef.HistoryChangeTable.tblname);
                    // An empty history table yields null. Mapping it to MinValue makes two empty
                    // history tables count as equal.
                    if (mxa == null) { mxa = DateTime.MinValue; }
                    if (mxb == null) { mxb = DateTime.MinValue; }
                    // A mismatch in the latest history timestamp only prints a warning; the row
                    // comparison below still runs.
                    if ((mxa != mxb) == true)
                    {
                        if (table == "CORE_NEXUS_SERVER")
                        {
                            // IGNORE - LOCAL ONLY
                            continue;
                        }
                        Console.WriteLine();
                        Console.WriteLine($"[{table}] Change History Not Up To Date Can't Compare Last Mod dates diff - A:{mxa} vs B:{mxb}");
                    }
                    // Hash, version and modified columns are left out of the row comparison. The
                    // Except match is case-sensitive against the metadata column names.
                    List<string> colslist = tbldef.Columns.Select(a => a._colname).Except(new[] { "C_HASH", "C_VERSION", "C_MODIFIED" }).ToList();
                    string cols = string.Join(",", colslist.ToArray());
                    // The union makes a key that exists on only one side reach CompareRow, which
                    // then throws. For example, A keys {1,2} and B keys {2,3} give {1,2,3}, and
                    // key 1 fails with "NOT EXIST ... AT B".
                    var ids_actuals = new HashSet<object>();
                    foreach (var x in ids_actuals_a)
                    {
                        ids_actuals.Add(x);
                    }
                    foreach (var x in ids_actuals_b)
                    {
                        ids_actuals.Add(x);
                    }

                    int rowCount = ids_actuals.Count();
                    int rowNum = 0;
                    foreach (var pk in ids_actuals)
                    {
                        rowNum++;
                        if (Console.IsOutputRedirected == false)
                        {
                            Console.SetCursorPosition(0, consoleWritePos);
                            double pc = PercentageOfTotal(rowNum, rowCount);
                            // The trailing spaces blank out leftovers from a longer progress line
                            // written earlier.
                            Console.Write($"[{tableNo:n0}/{tableCount:n0} {table}] {rowNum:n0}/{rowCount:n0} {pc:n2}%                         ");
                        }
                        // CompareRow throws on any difference it does not excuse. That ends the
                        // whole run, with the finally block still rolling back.
                        CompareRow(ddxA, ddxB, table, pk, tbldef, cols);
                    }
                    ddxA.EndRead();
                    ddxB.EndRead();
                }
            }
            finally
            {
                // When a comparison throws, EndRead is not reached; these rollbacks still run on
                // both contexts.
                ddxA.RollbackTransaction();
                ddxB.RollbackTransaction();
            }
            Console.WriteLine();
            Console.WriteLine("VERIFY:COMPLETE");
        }
        /// <summary>
        /// Compares one key across both databases and either returns quietly or prints diagnostics
        /// and throws. The only difference it tolerates is on a non-sync table whose debug hashes
        /// match.
        /// </summary>
        public static void CompareRow(MelreDorContext ddxA, MelreDorContext ddxB, string table, object pk, ddTable tbldef, string collist)
        {
            string keyfield = tbldef._global_primarykeycolumn._colname;
            // The key is passed as a parameter, while the column list, table and key column names
            // are spliced into the SQL text.
            List<Dictionary<string, object>> rows_actualA = ddxA.getSQLvalues($"select {collist} from {tbldef.tblname} WHERE {keyfield} = @pk", new { pk = pk });
            List<Dictionary<string, object>> rows_actualB = ddxB.getSQLvalues($"select {collist} from {tbldef.tblname} WHERE {keyfield} = @pk", new { pk = pk });
            // When A has no rows the message blames A. Every other count mismatch, including both
            // sides non-empty but different, is reported as missing at B.
            if (rows_actualA.Count != rows_actualB.Count)
            {
                if (rows_actualA.Count == 0)
                {
                    throw new Exception($"NOT EXIST {table} #{pk} AT A");
                }
                else
                {
                    throw new Exception($"NOT EXIST {table} #{pk} AT B");
                }
            }
            // An empty diff list means the rows match, and the method returns without output.
            var diffs = Compare(rows_actualA, rows_actualB);
            if (diffs.Count == 0)
            {
                return;
            }
            Console.WriteLine();
            Console.WriteLine($"Table:{table} PK: {keyfield} = {pk}");
            // Left-aligned 20-character columns; longer values are not truncated and push the
            // separators right.
            Console.WriteLine($"{"Name", -20}|{"A", -20}|{"B", -20}");
            foreach (var item in diffs)
            {
                Console.WriteLine($"{item.Name,-20}|{item.A,-20}|{item.B,-20}");
            }

            // History rows for this key, newest first, with ties broken by the history table's own
            // key, descending. The filter uses the base table's key column name, so the history
            // table must carry a column with that name.
            List<Dictionary<string, object>> rowsA = ddxA.getSQLvalues($"select * from {tbldef.HistoryChangeTable.tblname} WHERE {tbldef._global_primarykeycolumn._colname} = @pk order by c_modified desc,{tbldef.HistoryChangeTable._global_primarykeycolumn._colname} desc", new { pk = pk });
            List<Dictionary<string, object>> rowsB = ddxB.getSQLvalues($"select * from {tbldef.HistoryChangeTable.tblname} WHERE {tbldef._global_primarykeycolumn._colname} = @pk order by c_modified desc,{tbldef.HistoryChangeTable._global_primarykeycolumn._colname} desc", new { pk = pk });
            // Display columns are the history key, base key, c_modified, c_base, c_action, then
            // each differing column name.
            List<string> cols = new List<string>();
            cols.Add(tbldef.HistoryChangeTable._global_primarykeycolumn._colname);
            cols.Add(tbldef._global_primarykeycolumn._colname);
            cols.Add("c_modified");
            cols.Add("c_base");
            cols.Add("c_action");
            foreach (var x in diffs)
            {
                cols.Add(x.Name);
                // For a HASH diff, every history row's "hash" value is overwritten with the
                // computed hash of that side's current row, so the printout shows the computed
                // hashes rather than stored ones.
                if (x.Name == "HASH")
                {
                    foreach (var r in rowsA)
                    {
                        r["hash"] = x.A;
                    }
                    foreach (var r in rowsB)
                    {
                        r["hash"] = x.B;
                    }
                }
            }
            Console.WriteLine("Changes A");
            Console.WriteLine("---------");
            Dictionary<string, string> fmts = new Dictionary<string, string>();
            // Widths come from A's history rows only, with the column name length as a minimum.
            // For example, "c_action" (8) with a longest value of 12 characters gives "{0,-12}|".
            // B's section reuses these widths.
            foreach (string col in cols)
            {
                int maxlen = col.Length;
                foreach (Dictionary<string, object> r in rowsA)
                {
                    if (r.ContainsKey(col.ToLowerInvariant()) && r[col.ToLowerInvariant()] != null)
                    {
                        maxlen = Math.Max(maxlen, r[col.ToLowerInvariant()].ToString().Length);
                    }
                }
                string format = "{0," + $"{-maxlen}" + "}|";
                fmts[col] = format;
                Console.Write(format, col);
            }
            Console.WriteLine();
            // The current row lacks history-only columns such as c_base and c_action, so
            // TryGetValue prints those as blanks.
            if (rows_actualA.Count > 0)
            {
                Console.WriteLine("ACTUAL");
                Dictionary<string, object> row_actualA = rows_actualA.First();
                foreach (string col in cols)
                {
                    object val;
                    if (row_actualA.TryGetValue(col.ToLowerInvariant(), out val))
                    {
                        Console.Write(fmts[col], val);
                    }
                    else
                    {
                        Console.Write(fmts[col], string.Empty);
                    }
                }
                Console.WriteLine();
                Console.WriteLine();
            }
            foreach (var row in rowsA)
            {
                foreach (string col in cols)
                {
                    // History rows are indexed directly, so every display column, including each
                    // differing column name, must exist in every history row or the indexer
                    // throws.
                    Console.Write(fmts[col], row[col.ToLowerInvariant()]);
                }
                Console.WriteLine();
            }

            Console.WriteLine("Changes B");
            Console.WriteLine("---------");
            if (rows_actualB.Count > 0)
            {
                Console.WriteLine("ACTUAL");
                Dictionary<string, object> row_actualB = rows_actualB.First();
                foreach (string col in cols)
                {
                    object val;
                    if (row_actualB.TryGetValue(col.ToLowerInvariant(), out val))
                    {
                        Console.Write(fmts[col], val);
                    }
                    else
                    {
                        Console.Write(fmts[col], string.Empty);
                    }
                }
                Console.WriteLine();
                Console.WriteLine();
            }
            foreach (var row in rowsB)
            {
                foreach (string col in cols)
                {
                    Console.Write(fmts[col], row[col.ToLowerInvariant()]);
                }
                Console.WriteLine();
            }
            // These hashes only matter for tables that are not sync-enabled. For sync-enabled
            // tables the method throws regardless of them.
            string hash_a = ReplicationVerifyRemote.CalculateRowHashDEBUG(ddxA, table, pk);
            string hash_b = ReplicationVerifyRemote.CalculateRowHashDEBUG(ddxB, table, pk);
            if (tbldef.IsSyncEnabled == false)
            {
                if (string.Equals(hash_a, hash_b))
                {
                    Console.WriteLine("Non Sync Table '" + table + "' actual same");
                    return;
                }
            }
            throw new Exception("Rows Not The Same");
        }
        /// <summary>
        /// Concatenates the universal-string form of each value, in the dictionary's key
        /// enumeration order and without separators, then hashes the result with SHA1string. Column
        /// names do not enter the hash, only their values and order.
        /// </summary>
        public static string CalculateHash(Dictionary<string, object> rowA)
        {
            StringBuilder sb = new StringBuilder();
            foreach (var c in rowA.Keys)
            {
                sb.Append(ReplicationVerifyRemote.ValueToUniversalString(rowA[c]));
            }
            return AppCore.Utils.SHA1string(sb.ToString());
        }
        /// <summary>
        /// Pairs rows by position. A row-count mismatch yields one "[rowcount]" entry and skips
        /// everything else. Each row pair can add a "HASH" entry plus one entry per differing
        /// column.
        /// </summary>
        public static List<CompareDiff> Compare(List<Dictionary<string, object>> a, List<Dictionary<string, object>> b)
        {
            var DIFFS = new List<CompareDiff>();
            if (a.Count != b.Count)
            {
                DIFFS.Add(new CompareDiff("[rowcount]", a.Count, b.Count));
                return DIFFS;
            }
            {
                var forEndA = a.Count - 1;
                for (int rowno = 0; rowno <= forEndA; rowno++)
                {
                    var A = a[rowno];
                    var B = b[rowno];
                    var hash_a = CalculateHash(A);
                    var hash_b = CalculateHash(B);
                    if ((hash_a.Equals(hash_b) == false))
                    {
                        DIFFS.Add(new CompareDiff("HASH", hash_a, hash_b));
                    }
                    foreach (var kp in A.Keys)
                    {
                        object vA = A[kp];
                        // Both rows come from the same column list, so B is expected to have every
                        // key that A has.
                        object vB = B[kp];
                        // Null and empty strings are treated as equal only when A's value is a
                        // string. A null in A against "" in B is not a string in A, so it falls
                        // through and is reported by the null check below.
                        if ((vA is string && (string.IsNullOrEmpty((string)vA) && string.IsNullOrEmpty((string)vB))) == false)
                        {
                            if ((vA is null && vB is object) == true)
                            {
                                DIFFS.Add(new CompareDiff(kp, vA, vB));
                            }
                            else if ((vA is object && vB is null) == true)
                            {
                                DIFFS.Add(new CompareDiff(kp, vA, vB));
                            }
                            else if ((vA is null && vB is null) == false)
                            {
                                // Times within 0.75 seconds count as equal. For example,
                                // 10:00:00.2 against 10:00:00.9 differ by 0.7 s and match, while a
                                // 1.0 s gap is reported. Both values must be DateTime for the
                                // casts to succeed.
                                if ((vA is DateTime) || (vB is DateTime))
                                {
                                    TimeSpan diff = (DateTime)vA - (DateTime)vB;
                                    if (Math.Abs(diff.TotalSeconds) > 0.75)
                                    {
                                        DIFFS.Add(new CompareDiff(kp, vA, vB));
                                    }
                                }
                                else if ((vA is FbZonedDateTime))
                                {
                                    // Zoned timestamps are converted to DateTimeOffset, so the
                                    // subtraction compares instants and the same 0.75-second
                                    // tolerance applies.
                                    TimeSpan diff = FirebirdDatabase.ToDateTimeOffset((FbZonedDateTime)vA) - FirebirdDatabase.ToDateTimeOffset((FbZonedDateTime)vB);
                                    if (Math.Abs(diff.TotalSeconds) > 0.75)
                                    {
                                        DIFFS.Add(new CompareDiff(kp, vA, vB));
                                    }
                                }
                                else if (vA is FbZonedTime)

                                {
                                    // Zoned times are reduced to TimeSpan values and compared with
                                    // the same tolerance.
                                    TimeSpan diff = FirebirdDatabase.ToTimeSpan((FbZonedTime)vA) - FirebirdDatabase.ToTimeSpan((FbZonedTime)vB);
                                    if (Math.Abs(diff.TotalSeconds) > 0.75)
                                    {
                                        DIFFS.Add(new CompareDiff(kp, vA, vB));
                                    }
                                }
                                else if (vA is short)

                                {
                                    if ((short)vA != (short)vB)
                                    {
                                        DIFFS.Add(new CompareDiff(kp, vA, vB));
                                    }
                                }
                                else if (vA is int)

                                {
                                    if ((int)vA != (int)vB)
                                    {
                                        DIFFS.Add(new CompareDiff(kp, vA, vB));
                                    }
                                }
                                else if (vA is long)

                                {
                                    if ((long)vA != (long)vB)
                                    {
                                        DIFFS.Add(new CompareDiff(kp, vA, vB));
                                    }
                                }
                                else if (vA is string)

                                {
                                    // An ordinal comparison, so case or accent differences count
                                    // as changes.
                                    if (!string.Equals((string)vA, (string)vB, StringComparison.Ordinal))
                                    {
                                        DIFFS.Add(new CompareDiff(kp, vA, vB));
                                    }
                                }
                                else if (vA is decimal)

                                {
                                    if ((decimal)vA != (decimal)vB)
                                    {
                                        DIFFS.Add(new CompareDiff(kp, vA, vB));
                                    }
                                }

                                else if (vA is byte[])
                                {
                                    // Byte arrays are compared through their MessagePack typeless
                                    // serialization, byte for byte with SequenceEqual.
                                    var a_bytes = MessagePackSerializer.Typeless.Serialize(vA);
                                    var b_bytes = MessagePackSerializer.Typeless.Serialize(vB);
                                    if (a_bytes.SequenceEqual(b_bytes) == false)
                                    {
                                        DIFFS.Add(new CompareDiff(kp, vA, vB));
                                    }

                                }
                                else
                                {
                                    // Any value type not handled above, such as a double or a
                                    // bool, stops the comparison with the type's name in the
                                    // message.
                                    throw new Exception($"Missing Comparer {vA.GetType()}");
                                }
                            }
                        }
                    }
                }
            }
            return DIFFS;
        }
    }
}
