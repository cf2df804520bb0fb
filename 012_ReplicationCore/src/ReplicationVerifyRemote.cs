/*
 * Recomputes replication verification hashes at three levels: each row's c_hash column, one hash
 * per table kept in core_table_rep, and one database hash in core_server. Update drives the whole
 * pass. It picks the sync-enabled, non-ancillary tables and runs UpdateTableRowsHash on them in
 * parallel, sharing one UpdateHashPrg for progress. It then rebuilds any stale table hash through
 * UpdateTableHash and chains the table hashes into the database hash. Column values are turned
 * into culture-invariant text by ValueToUniversalString before hashing, and every write step runs
 * inside a save with apply mode entered, retrying on DatabaseDeadlockException after a growing
 * random delay.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.Common;
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.Text;

using System.Threading;
using System.Threading.Tasks;

using System.Globalization;

using AppCore;
using BackendClient;
using melredor;
using DataSchema;

using MessagePack;
using MessagePack.Formatters;


using FirebirdSql.Data.FirebirdClient;

namespace ReplicationCore {
    public class ReplicationVerifyRemote {
        /// <summary>
        /// Progress counters shared by the parallel table workers and the reporter task in Update;
        /// TotalRows grows as each table's key list is fetched, so the shown percentage can drop
        /// when a new table adds its rows.
        /// </summary>
        public class UpdateHashPrg {
            public long TotalRows = 0;
            public long ProcessedRows = 0;
            public string LastTableStatus;
            public Double LastTablePerc;
            public void AddToTotal(int more) {
                // Locks on the instance because += on a long is not atomic; IncrementProcessed
                // uses Interlocked instead, and Update takes this same lock while reading
                // GetStatus.
                lock (this) {
                    TotalRows += more;
                }
            }
            public void IncrementProcessed() {
                Interlocked.Increment(ref ProcessedRows);
            }
            public string GetStatus() {
                // Scales the row percentage by LastTablePerc/100: with 50 from PercentageOfTotal
                // and LastTablePerc 80, the status shows 40.0%.
                var dPerc = Utils.PercentageOfTotal(ProcessedRows,TotalRows)*LastTablePerc/100;
                return $"Update Table Row Hash {LastTableStatus} - Rows {dPerc:n1}% [{ProcessedRows:n0} of {TotalRows:n0}]";
            }
        }


        /// <summary>
        /// Returns null for null, except when coltype is ftBoolean: then null and the int or short
        /// values 0 and 1 are first turned into false or true, so the result is "False" or "True"
        /// text.
        /// </summary>
        public static string ValueToUniversalString(object value, ddTypes? coltype = null) {
            if (coltype!=null && coltype==ddTypes.ftBoolean) {
                if (value==null)
                    value = false;
                else {
                    if (value is int && (int)value==0)
                        value=false;
                    else if (value is int && (int)value==1)
                        value=true;

                    if (value is short && (short)value==0)
                        value=false;
                    else if (value is short && (short)value==1)
                        value=true;
                }
            }

            if (value==null)
                return null;

            // Firebird zoned timestamps and times go through the FirebirdDatabase helpers first,
            // so they are formatted as DateTimeOffset or TimeSpan text.
            if (value is FirebirdSql.Data.Types.FbZonedDateTime) {
                return Convert.ToString(FirebirdDatabase.AutoCastToDateTimeOffset(value).Value,CultureInfo.InvariantCulture);
            }
            if (value is FirebirdSql.Data.Types.FbZonedTime) {
                return Convert.ToString(FirebirdDatabase.ToTimeSpan((FirebirdSql.Data.Types.FbZonedTime)value),CultureInfo.InvariantCulture);
            }
            // Binary values are represented by their SHA256 text from Utils rather than by their
            // bytes.
            if (value is byte[]) {
                return Utils.SHA256((byte[])value);
            }

            return Convert.ToString(value,CultureInfo.InvariantCulture);
        }
        /// <summary>
        /// Builds the table hash by chaining every row's c_hash in descending primary-key order, h
        /// = SHA1(h + c_hash), stores it in this table's core_table_rep row and returns it; an
        /// empty table yields "E".
        /// </summary>
        public static string UpdateTableHash(MelreDorContext ddxA, string TableName) {
            var dds = new ddSync();
            var ddt = dds.GetTableByName(TableName);
            if (ddt==null)
                throw new Exception($"Unknown table '{TableName}'");

            var tn = ddt.tblname;
            var tblpk = ddt._global_primarykeycolumn._colname.ToLowerInvariant();
            int tries = 0;
            // On deadlock the transaction is rolled back and the whole step repeated; the sixth
            // failure is rethrown, and retry n sleeps n times 1000-1499 ms, so the third waits 3.0
            // to about 4.5 s.
            while(true) {
                try {
                    ddxA.BeginSave();
                    ReplicationETLBase.EnterApplyMode(ddxA);
                    string tableHash = "";

                    // Row order matters: the chained SHA1 depends on it, so the same rows in
                    // another order would give a different table hash.
                    ddxA.getSQLvaluesViaCallback($"select c_hash from {tn} order by {tblpk} desc",null,(curIDX,rowA) => {
                        tableHash = Utils.SHA1string(tableHash+(string)rowA["c_hash"]);
                    });
                    if (string.IsNullOrEmpty(tableHash))
                        tableHash="E";

                    // update server own core_table_rep
                    if (ddxA.runSQL($"UPDATE core_table_rep SET c_hash = @tableHash WHERE tblname = @tblname",new {tableHash,ddt.tblname})==0) {
                        // No row was updated, so the table's core_table_rep entry is reset and the
                        // update tried again; if that still touches nothing, a row is inserted
                        // with this server's number (0 when core_server yields none) and
                        // last_server_pk 0.
                        ReplicationSource.ResetCoreTableRep(ddxA,ddt);
                        if (ddxA.runSQL($"UPDATE core_table_rep SET c_hash = @tableHash WHERE tblname = @tblname",new {tableHash,ddt.tblname})==0) {
                            int ServerNo = ddxA.getSQLvalueInt("select serverno from core_server")??0;
                            ddxA.runSQL($"INSERT INTO core_table_rep (tblname,c_hash,server_idno,last_server_pk,last_data_modified) VALUES (@tblname,@tableHash,@server_idno,0,'2001-01-01')",new {tableHash,ddt.tblname,server_idno=ServerNo});
                        }
                    }

                    ddxA.EndSave();
                    return tableHash;

                } catch (DatabaseDeadlockException dex) {
                    ddxA.RollbackTransaction();
                    tries++;
                    if (tries>5)
                        throw;
                    Thread.Sleep(tries*Utils.GetSharedRandom().Next(1000,1500));
                }
            }
        }
        /// <summary>
        /// Returns, for one row, "|column:value" for every column other than c_hash and c_version,
        /// or "NOTEXIST" when the key has no row; unlike HashRow it keeps names and separators and
        /// does not hash, so the text can be read but not matched against c_hash.
        /// </summary>
        public static string CalculateRowHashDEBUG(MelreDorContext ddxA, string TableName, object pk) {
            var dds = new ddSync();
            var ddt = dds.GetTableByName(TableName);
            if (ddt==null)
                throw new Exception($"Unknown table '{TableName}'");
            var pkn = ddt._global_primarykeycolumn._colname.ToLowerInvariant();
            var tn = ddt.tblname;
            var tblcolumns_All = ddt.Columns.Select(a => a._colname.ToLowerInvariant()).ToList();
            var tblcolumns_str = string.Join(",",tblcolumns_All.ToArray());
            var tblcolumns_Excluding = tblcolumns_All.Except(new string[] { "c_hash" , "c_version" } );
            // get selectall DIRECT
            var result = (ddxA.getSQLvalues($"select {tblcolumns_str} from {tn} WHERE {pkn}=@pk",new {pk}));
            if (result.Count==0)
                return "NOTEXIST";

            var row = result.First();
            string current_c_hash = (string)row["c_hash"];

            var sb = new StringBuilder();
            foreach (var col in tblcolumns_Excluding) {
                sb.Append("|"+col+":"+ReplicationVerifyRemote.ValueToUniversalString(row[col]));
            }

            return sb.ToString();
        }
        /// <summary>
        /// Recomputes c_hash for one table's rows and returns how many changed. Keys come from
        /// primarykeys when given, otherwise from all rows when Full is true or only rows whose
        /// c_hash is null. Fewer than 100 keys are hashed inside ddxA's transaction; 100 or more
        /// are hashed after it is committed, by two parallel workers on new contexts.
        /// </summary>
        public static long UpdateTableRowsHash(MelreDorContext ddxA, string TableName, bool Full = false, List<object> primarykeys = null, Action<string> Callback = null, UpdateHashPrg prgob = null) {
            if (Callback == null)
                Callback = m => { };
            if (prgob==null)
                prgob = new UpdateHashPrg();

            var dds = ReplicationETLBase.GetSharedSync();
            var ddt = dds.GetTableByName(TableName);
            if (ddt==null)
                throw new Exception($"Unknown table '{TableName}'");
            var pkn = ddt._global_primarykeycolumn._colname.ToLowerInvariant();
            var tn = ddt.tblname;
            var tblcolumns_All = ddt.Columns.Select(a => a._colname.ToLowerInvariant()).ToList();
            var tblcolumns_str = string.Join(",",tblcolumns_All.ToArray());
            // get selectall DIRECT
            var tblcolumns_Excluding = tblcolumns_All.Except(new string[] { "c_hash" , "c_version" } ).ToList();

            long ChangeCount = 0;
            string RowDataSQL = $"select {tblcolumns_str} from {tn} WHERE {pkn}=@pk";
            // The IS DISTINCT FROM guard skips the write when the stored hash already matches, and
            // still writes when the stored hash is null.
            string UpdateHashSQL = $"UPDATE {ddt.tblname} SET c_hash = @rowhash WHERE {ddt._global_primarykeycolumn._colname} = @pk AND c_hash IS DISTINCT FROM @rowhash";

            // Every column except c_hash and c_version, in schema order, is turned into text with
            // ValueToUniversalString (no coltype, so no boolean normalisation) and concatenated
            // without separators, then hashed; values 7, "abc" and null give SHA1("7abc"). Only a
            // differing hash is written and counted.
            void HashRow(MelreDorContext ddxB, object pk) {
                var result = (ddxB.getSQLvalues(RowDataSQL,new {pk}));
                var row = result[0];
                string current_c_hash = (string)row["c_hash"];

                var sb = new StringBuilder(1024);
                foreach (var col in tblcolumns_Excluding) {
                    sb.Append(ValueToUniversalString(row[col]));
                }

                var newrow_c_hash = Utils.SHA1string(sb.ToString());
                if (!string.Equals(newrow_c_hash,current_c_hash,StringComparison.Ordinal)) {
                    // c_hash has changed
                    ddxB.runSQL(UpdateHashSQL,new {rowhash=newrow_c_hash,pk});
                    // Interlocked because HashRow runs on parallel workers for large key lists.
                    Interlocked.Increment(ref ChangeCount);
                }
                // Counts every row visited, whether its hash changed or not.
                prgob.IncrementProcessed();
            }

            int tries = 0;
            while(true) {
                try {
                    ddxA.BeginSave();
                    ReplicationETLBase.EnterApplyMode(ddxA);

                    var preamble = "Update Row Hash:"+ddt.tblname;
                    // primarykeys is assigned here, so a deadlock retry reuses the first attempt's
                    // key list and does not add it to the progress total again.
                    if (primarykeys==null) {
                        Callback($"{preamble} Get Key List");
                        if (Full) {
                            primarykeys = ddxA.getSQLScalarValues($"SELECT {pkn} FROM {tn}");
                        } else {
                            primarykeys = ddxA.getSQLScalarValues($"SELECT {pkn} FROM {tn} WHERE c_hash is null");
                        }
                        prgob.AddToTotal(primarykeys.Count);
                    }

                    if (primarykeys.Count<100) {
                        foreach (var pk in primarykeys) {
                            HashRow(ddxA,pk);
                        }
                    }

                    // The save is closed before the parallel branch, so large tables are hashed
                    // outside this transaction.
                    ddxA.EndSave();

                    if (primarykeys.Count>=100) {
                        Callback($"{preamble} Ready To Update {primarykeys.Count} Rows");
                        var prg = new MPCDBTaskList<object>(primarykeys,(dx1,pk) => HashRow(dx1,pk));
                        prg.ProgressI += (taskperc,taskmsg) => {
                            Callback($"{preamble} {taskmsg}");
                        };
                        prg.ExecMethodNoRollbacks = true;
                        // Worker contexts enter apply mode too, matching what ddxA did above.
                        prg.SetupDDXInTransaction += (ref MelreDorContext dx1) => {
                            ReplicationETLBase.EnterApplyMode(dx1);
                        };
                        prg.AutoManageTPS=false;
                        prg.workercount = 2;
                        prg.RunAsyncAndWait2(melredor.Main.newMelreDorContext(ddxA));
                        prg.ThrowExceptions();
                    }

                    return ChangeCount;

                } catch (DatabaseDeadlockException dex) {
                    ddxA.RollbackTransaction();
                    tries++;
                    Callback($"Concurrent Edit Error RetryCount:{tries}");
                    if (tries>5)
                        throw;
                    Thread.Sleep(tries*Utils.GetSharedRandom().Next(1000,1500));
                }
            }
        }
        /// <summary>
        /// Recomputes row hashes for all synced tables, then table hashes where needed, then the
        /// database hash in core_server; Full forces every row and every table hash to be rebuilt.
        /// </summary>
        public static void Update(MelreDorContext ddxA, bool Full = false, Action<string> Callback = null) {
            if (Callback == null)
                Callback = m => { };

            var dds = new ddSync();
            var tables = dds.Tables.Where(a=>a.IsSyncEnabled).OrderBy(a => a.tblname).Select(a => a.tblname);
            // Removes every table listed as an ancillary table of any table, so only top-level
            // tables are hashed.
            foreach (var item in new List<ddTable>(dds.Tables)) {
                foreach (var item2 in item.AncillaryTables) {
                    tables = tables.Except(new string[]{item2.tblname});
                }
            }

            var tablestable = tables.ToList();

            // These tables are still row-hashed but left out of the database hash chain.
            var takeout = new List<string>() { "CORE_NEXUS_SERVER", "STDETAIL_SUMMARY_DAY" };

            int tries = 0;

            var tahashes = new ConcurrentDictionary<string,string>();
            var upob = new UpdateHashPrg();
            var sw = new Stopwatch();
            sw.Start();
            var cts = new CancellationTokenSource();
            // Reporter task: wakes every 100 ms and sends upob's status at most about every 500
            // ms, reading it under the lock AddToTotal takes; it runs until cts is cancelled.
            var upt = Task.Run(() => {
                while (!cts.IsCancellationRequested) {
                    System.Threading.Thread.Sleep(100);
                    if (sw.Elapsed.TotalMilliseconds>500) {
                        string msg;
                        lock (upob) {
                            msg = upob.GetStatus();
                        }
                        Callback(msg);
                        sw.Restart();
                    }
                }
            });


            var prg = new ParallelResultRunner<string,string>((dx1,Table) => {
                var rchange = UpdateTableRowsHash(dx1,Table,Full,null,m => { },upob);
                string thashnew = null;
                // Changed rows or Full mean the stored table hash is stale, so null is recorded to
                // request UpdateTableHash later; otherwise the hash already in core_table_rep is
                // reused.
                if (Full || rchange>0)
                    thashnew = null;
                else
                    thashnew = (string)dx1.getSQLvalue("SELECT c_hash FROM core_table_rep WHERE tblname = @tblname",new {tblname=Table});
                tahashes.TryAdd(Table,thashnew);
                return string.Empty;
            });
            prg.AddRange(tablestable,true);
            // Each progress event records the latest task message and percentage, which GetStatus
            // uses to scale the row percentage.
            prg.ProgressI += (taskperc,taskmsg) => {
                upob.LastTableStatus = taskmsg;
                upob.LastTablePerc = taskperc;
            };
            prg.ExecMethodNoRollbacks = true;
            prg.SetupDDXInTransaction += (ref MelreDorContext dx1) => {
                ReplicationETLBase.EnterApplyMode(dx1);
            };
            prg.AutoManageTPS=false;
            prg.workercount = 3;
            prg.RunAsyncAndWait2(melredor.Main.newMelreDorContext(ddxA));
            // Cancelling in finally stops the reporter even when a worker failed; upt.Wait then
            // lets it finish before the final status is sent.
            try {
                prg.ThrowExceptions();
            } finally {
                cts.Cancel();
            }
            upt.Wait();
            Callback(upob.GetStatus());

            // Chains table hashes in table-name order, h = SHA1(h + tableHash), skipping takeout
            // tables, and writes the result to core_server only when it differs. A deadlock rolls
            // back and retries after the growing delay; rebuilt table hashes are not stored in
            // tahashes, so a retry rebuilds them. Once tries exceeds 5 the loop ends without
            // raising.
            while(tries<=5) {
                try {

                    string databaseHash = "";
                    int current = 0;
                    int end = tablestable.Count;
                    foreach (var item in tablestable) {
                        current++;
                        string thash = tahashes[item];
                        if (thash==null) {
                            Callback($"UPDATE table hash ({current}/{end}) {item}");
                            // A new context derived from ddxA is used, so UpdateTableHash's save
                            // and retries are separate from ddxA.
                            thash = UpdateTableHash(Main.newMelreDorContext(ddxA),item);
                        }
                        if (!takeout.Contains(item)) {
                            databaseHash = Utils.SHA1string(databaseHash+thash);
                        }
                    }

                    ddxA.BeginSave();
                    Callback("UPDATE databaseHash to "+databaseHash);
                    ReplicationETLBase.EnterApplyMode(ddxA);
                    ddxA.runSQL("UPDATE core_server SET c_hash = @databaseHash WHERE c_hash IS DISTINCT FROM @databaseHash",new {databaseHash});
                    ddxA.EndSave();
                    break;
                } catch (DatabaseDeadlockException dex) {
                    ddxA.RollbackTransaction();
                    tries++;
                    Callback($"Concurrent Edit Error RetryCount:{tries}");
                    Thread.Sleep(tries*Utils.GetSharedRandom().Next(1000,1500));
                    continue;
                }
            }
        }
    }


}
