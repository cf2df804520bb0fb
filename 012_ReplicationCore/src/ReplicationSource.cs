/*
 * Produces Deflate-compressed change-set files from a Firebird database and keeps the bookkeeping
 * table core_table_rep, which records the last replicated server_pk and modification time for each
 * table and originating server. ExtractAll streams every table in full under one read transaction.
 * ExtractChanges first folds core_table_rep_pending into core_table_rep in a write transaction. It
 * then compares those rows with the requester's LastReceivedChanges to choose which HM_ change
 * tables and servers to stream. GetReplicationRequest builds the matching request from
 * core_table_rep and core_history_missing. Static caches of synced table names and
 * master/change-table maps are filled under locks on first use, shared by all instances, and
 * retried deadlocks or serialization failures rerun the work after growing sleeps.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using FirebirdSql.Data.FirebirdClient;
using AppCore;
using DataSchema;
using System.IO;
using static DataSchema.FirebirdDatabase;
using System.IO.Compression;
using System.Diagnostics;
using static System.Convert;
using AppCore.ExceptionHelpers;
using System.Threading;
using Replication.Orchestrator;
using Replication.Orchestrator.Models;
using melredor;
using System.Threading.Tasks;
using Microsoft.VisualBasic.CompilerServices;

namespace ReplicationCore
{
    /// <summary>
    /// Inherits the connection info, SetStatus, GetDDX and GetBDX that the methods below rely on.
    /// None of these are declared in this class.
    /// </summary>
    public class ReplicationSource : ReplicationETLBase
    {
        /// <summary>
        /// Names of synced primary tables, loaded from the shared sync by the first call to
        /// NormalizeRRequest or GetLastReceivedChanges. Later calls reuse the same list, and this
        /// class never clears it.
        /// </summary>
        private static List<string> AllSyncedTableNamesCache = null;
        /// <summary>
        /// Held only while AllSyncedTableNamesCache is checked and filled, so concurrent first
        /// callers load the list once.
        /// </summary>
        private static object _lock = new object();

        /// <summary>
        /// Outcome of ExtractChanges. Success false means the retry limit was passed. NoChanges is
        /// returned either before any file is created or after a file with a header-less, row-less
        /// body was written.
        /// </summary>
        public class ExtractChangesResult
        {
            public bool Success { get; set; }
            public bool HasChanges { get; set; }
            /// <summary>
            /// Count of change tables selected from core_table_rep, the rebuild list and
            /// missing-history keys, taken before extraction. It can be non-zero even when no rows
            /// end up written.
            /// </summary>
            public int ChangedTableCountFromCoreTableRep {get;set;}

            /// <summary>
            /// Each of these fluent setters overwrites both flags and returns the same instance, so
            /// a caller can write return result.Fail() in one step.
            /// </summary>
            public ExtractChangesResult Fail()
            {
                this.Success = false;
                this.HasChanges = false;
                return this;
            }
            public ExtractChangesResult NoChanges()
            {
                this.Success = true;
                this.HasChanges = false;
                return this;
            }
            public ExtractChangesResult Normal()
            {
                this.Success = true;
                this.HasChanges = true;
                return this;
            }
        }


        /// <summary>
        /// Guards the one-time build of ExtractChangesMetaCache.
        /// </summary>
        private static object ExtractChangesMetaCacheLock = new object();
        /// <summary>
        /// Schema-derived lookups for ExtractChanges. MasterTableMap maps an ancillary table to its
        /// master, MasterTablePKMap maps it to the master's global key column in lower case,
        /// MasterTableMapInverse maps a master back to an ancillary table, and ChangeTables lists
        /// HM_ tables in name order.
        /// </summary>
        private class ExtractChangesMeta
        {
            public Dictionary<string,string> MasterTableMap;
            public Dictionary<string, string> MasterTablePKMap;
            public Dictionary<string, string> MasterTableMapInverse;
            public List<string> ChangeTables;

            /// <summary>
            /// Every collection is pre-sized to the schema's table count passed in by
            /// ExtractChanges.
            /// </summary>
            public ExtractChangesMeta(int initcapacity)
            {
                this.MasterTableMap = new Dictionary<string, string>(initcapacity);
                this.MasterTablePKMap = new Dictionary<string, string>(initcapacity);
                this.MasterTableMapInverse = new Dictionary<string, string>(initcapacity);
                this.ChangeTables = new List<string>(initcapacity);
            }
        }
        
        /// <summary>
        /// Built once under ExtractChangesMetaCacheLock and then read without locking by every
        /// ExtractChanges call. Nothing in this class modifies the maps after assignment.
        /// </summary>
        private static ExtractChangesMeta ExtractChangesMetaCache = null;
        public ReplicationSource(AppCore.DatabaseConnectionInfo dci)
            : base(dci)
        {

        }
        /// <summary>
        /// Writes every table of the live schema, in name order, as a full dump into a compressed
        /// file. The file holds a format version, then a header plus msgpack rows for each table
        /// with rows, then an end flag. HM_ and HS_ tables are left out unless includehistory is
        /// set. PerformV2Transform drops the SERVER_IDNO, SERVER_PK and C_MODIFIED columns from
        /// each table definition. All reads share one read-only Consistency transaction, so every
        /// table comes from the same view of the data.
        /// </summary>
        public void ExtractAll(string ToFile,bool PerformV2Transform = false,bool includehistory = false)
        {
            FbConnectionStringBuilder dbcs = this._databaseConnectionInfo.GetConnectionStringBuilder();
            this.SetStatus("Pre");
            // The old file is removed first because the stream below opens with OpenOrCreate. That
            // mode overwrites in place and would otherwise leave trailing bytes from a longer
            // earlier file.
            if (System.IO.File.Exists(ToFile))
            {
                System.IO.File.Delete(ToFile);
            }
            this.SetStatus("Inspect db");
            // Both the table list and the per-table column definitions come from this one schema
            // reader built on the connection string.
            ddSync sync = new ddSync("cloud1",dbcs);
            // The sequence is lazy, so the HM_/HS_ filter below is applied when the foreach
            // enumerates it.
            IEnumerable<string> alltables = sync.GetDBSchema().OrderBy(a => a.tblname).Select(a =>a.tblname);
            if (!includehistory)
            {
                alltables = alltables.Where(a => !(a.StartsWith("HM_") || a.StartsWith("HS_")));
            }
            this.SetStatus("Begin");


            var fbtransoptions = new FbTransactionOptions();
            // The transaction is read-only. Wait with a three-second timeout lets it sit out a
            // conflicting lock for that long instead of failing at once.
            fbtransoptions.TransactionBehavior = FbTransactionBehavior.Consistency | FbTransactionBehavior.Wait | FbTransactionBehavior.Read;
            fbtransoptions.WaitTimeout = TimeSpan.FromSeconds(3);
            using (FbConnection dc = new FbConnection(dbcs.ToString()))
            {
                dc.Open();
                using (var fbtrans = dc.BeginTransaction(fbtransoptions))
                {
                    // The stream chain is BinaryWriter, then a 128 KB BufferedStream, then
                    // DeflateStream, then a FileStream with a 128 KB buffer. The writer uses UTF-8
                    // without a BOM that throws on invalid characters, and leaveOpen true.
                    using (FileStream fs = new FileStream(ToFile, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read, 1024 * 128))
                    {
                        using (DeflateStream gz = new DeflateStream(fs, CompressionMode.Compress))
                        {
                            using (BufferedStream bs = new BufferedStream(gz, 1024 * 128))
                            {
                                using (var bw = new System.IO.BinaryWriter(bs, new UTF8Encoding(false, true), true))
                                {
                                    try
                                    {

                                        // The format version goes to the raw FileStream before any
                                        // byte has passed through the deflater. It therefore sits
                                        // uncompressed at the very start of the file, ahead of the
                                        // compressed data.
                                        ChangeSetFile.WriteFileFormatVersion(fs);
                                    
                                        foreach (string tblname in alltables)
                                        {
                                            SetStatus("Extract " + tblname);
                                            // A fresh extractor is made per table, bound to the
                                            // shared connection and transaction and set to Full
                                            // mode.
                                            var tc = new ReplicationSourceTable();
                                            tc.Connection = dc;
                                            tc.Transaction = fbtrans;
                                            tc.Modus = ReplicationSourceTable.ModusEnum.Full;
                                            // Table names for which GetExistingTableByName returns
                                            // null are skipped and contribute nothing to the file.
                                            var mytbldef = sync.GetExistingTableByName(tblname);
                                            if (mytbldef != null)
                                            {
                                                tc.source.Name = tblname;
                                                foreach (var pcol in mytbldef.Columns)
                                                {
                                                    if (pcol._colname == "SERVER_IDNO" && PerformV2Transform)
                                                        continue;
                                                    if (pcol._colname == "SERVER_PK" && PerformV2Transform)
                                                        continue;
                                                    if (pcol._colname == "C_MODIFIED" && PerformV2Transform)
                                                        continue;
                                                    // Column names are lower-cased for the output
                                                    // header, while type, foreign-key and primary-key
                                                    // flags are copied from the schema column.
                                                    var tcol = tc.source.addColumn(pcol._colname.ToLowerInvariant(), pcol._type);
                                                    tcol.isForeignKey = pcol.isForeignKey;
                                                    tcol.isPrimaryKey = pcol._primarykey;
                                                }

                                                
                                                // The header is written by the first row that
                                                // arrives. A table with no rows therefore writes
                                                // neither a header nor rows.
                                                bool HasWrittenHeader = false;
                                                ReplicationSourceTable.RowDataEventHandler rowHandler = (List<Object> value) =>
                                                {
                                                    if (!HasWrittenHeader)
                                                    {
                                                        ChangeSetFile.WriteHeaderMsgpack(tc.source, bw);
                                                        HasWrittenHeader = true;
                                                    }
                                                    ChangeSetFile.WriteRowMsgpack(tc.source, bw, value);
                                                };
                                                tc.RowData += rowHandler;

                               
                                                // Status and row handlers are attached only around
                                                // the synchronous Run call and removed afterwards.
                                                // ReadCount is then read for the summary line.
                                                tc.Progress += SetStatus;
                                                // Run receives a default ReplicationRequest and a
                                                // null server list.
                                                tc.Run(new ReplicationRequest(),null);
                                                tc.Progress -= SetStatus;
                                           

                                                tc.RowData -= rowHandler;
                                                SetStatus($"Extracted:[{tblname}] {tc.ReadCount} Rows");
                                                tc = null;
                                            }
                                        }
                                        // The transaction only read data, so it is rolled back
                                        // instead of committed. The end flag is written afterwards
                                        // through the writer, which does not use the transaction.
                                        fbtrans.Rollback();
                                        ChangeSetFile.WriteRowOrMetaFlag(bw, ChangeSetFile.RowOrMetaOrEndFlagEnum.EndFile);
                                    }
                                    finally
                                    {
                                        // Disposing the writer flushes its data into the buffered
                                        // and deflate streams before the outer using blocks close
                                        // them. Because leaveOpen was set, the writer does not
                                        // close bs itself.
                                        bw?.Dispose();
                                    }
                                }
                            }
                        }
                    }                       
                }   
            }
        }

        /// <summary>
        /// Folds pending bookkeeping into core_table_rep. Pending rows are grouped per table and
        /// server, taking the maximum server_pk and data_modified, and merged so an existing row
        /// only moves forward. The pending table is then emptied, rows with a null server_idno are
        /// removed, and duplicated table/server pairs are thinned. All statements run on ddx's
        /// current transaction, so the caller must begin and end the save, as
        /// UpdateTableRepWithRetry and ExtractChanges do.
        /// </summary>
        public void UpdateTableRepCore(melredor.MelreDorContext ddx)
        {
            Stopwatch sw = new Stopwatch();
            sw.Start();

            // This is an existence probe: it selects the constant 1 from at most one pending row,
            // so the result is 1 or null, not a row count.
            long? pendingRowsCount = ddx.getSQLvalueLong("select 1 from core_table_rep_pending rows 1", null);

            // Null is treated as zero, and the method returns without touching core_table_rep.
            if (pendingRowsCount.GetValueOrDefault() == 0)
            {
                sw.Stop();
                SetStatus($"UpdateTableRep Nothing Pending {sw.Elapsed.TotalMilliseconds}ms");
                return;
            }

            // elapsed1 covers only the pending check. Each later phase restarts the stopwatch so
            // the status line reports every phase on its own.
            TimeSpan elapsed1 = sw.Elapsed;
            sw.Restart();

            // Example: pending rows (T, 3, pk 10) and (T, 3, pk 12) group to last_server_pk 12. If
            // core_table_rep already holds (T, 3, 15), maxvalue keeps 15; if there is no (T, 3)
            // row, one is inserted with 12.
            string mergeSql = @"
merge into core_table_rep R
  using 
(select tblname,server_idno,max(server_pk) as last_server_pk,max(data_modified) as last_data_modified from core_table_rep_pending group by tblname,server_idno) P
  on R.tblname = P.tblname AND R.server_idno = P.server_idno
  when matched then
    update set R.last_server_pk = maxvalue(P.last_server_pk,R.last_server_pk),  R.last_data_modified = maxvalue(P.last_data_modified,R.last_data_modified)
  when not matched then
    insert (tblname,server_idno,last_server_pk,last_data_modified) values (P.tblname,P.server_idno,P.last_server_pk,P.last_data_modified)
";

            ddx.runSQL(mergeSql);

            sw.Stop();
            TimeSpan elapsed2 = sw.Elapsed;
            sw.Restart();

            // Both deletes run in the same transaction as the merge. The pending rows therefore
            // disappear together with their folding into core_table_rep.
            ddx.runSQL("DELETE FROM core_table_rep_pending");
            ddx.runSQL("DELETE FROM core_table_rep WHERE server_idno is null");

            sw.Stop();
            TimeSpan elapsed3 = sw.Elapsed;
            TimeSpan elapsed4;
            sw.Restart();

            // A cheap probe for at least one duplicated (table, server) pair, so the heavier
            // delete runs only when needed.
            var dupCheckSql = "select min(coretablerepno) as mpk from core_table_rep group by tblname,server_idno having count(*) > 1 rows 1";
            var dupeCount = ddx.getSQLvalues(dupCheckSql);
            if (dupeCount.Count > 0)
            {
                // Each pass deletes only the lowest coretablerepno of every duplicated pair. A
                // pair stored three times still has two rows after this pass.
                var queryRemoveDuplicates = @"delete from core_table_rep where coretablerepno in 
(
select min(coretablerepno) as mpk from core_table_rep group by tblname,server_idno having count(*) > 1
)";
                ddx.runSQL(queryRemoveDuplicates);

            }
            sw.Stop();
            elapsed4 = sw.Elapsed;
            TimeSpan combinedElapsed = elapsed1 + elapsed2 + elapsed3 + elapsed4;
            SetStatus($"UpdateTableRep PendingCountCheck:{elapsed1.TotalMilliseconds} Update:{elapsed2.TotalMilliseconds} Cleanup:{elapsed3.TotalMilliseconds} Remove Duplicates:{elapsed4.TotalMilliseconds} = Total:{combinedElapsed.TotalMilliseconds} ms");
        }

        /// <summary>
        /// Runs UpdateTableRepCore in its own save and retries on DatabaseDeadlockException, the
        /// only exception type caught here. Each deadlock rolls back, sleeps i*100 ms (0, 100, 200
        /// … 1000 ms) and tries again. That gives 11 attempts in all before the last deadlock is
        /// rethrown.
        /// </summary>
        public void UpdateTableRepWithRetry(melredor.MelreDorContext ddx)
        {
            // i is advanced only in the catch block; a successful pass leaves the loop through
            // break.
            for (int i = 0; i <= 10; )
            {
                try
                {
                    if (i > 0)
                    {
                        SetStatus($"UpdateTableRep Retry Attempt {i}");
                    }

                    ddx.BeginSave(true, true);

                    UpdateTableRepCore(ddx);

                    ddx.EndSave(false);
                    
                    break; // Exit the loop if successful
                }
                
                catch (DatabaseDeadlockException)
                {
                    ddx.RollbackTransaction();
                    System.Threading.Thread.Sleep(i * 100);
                    i++;
                    if ( i > 10) {throw;}
                    continue;
                }
            }
        }
        /// <summary>
        /// Rebuilds core_table_rep from the history change tables themselves rather than from the
        /// pending queue. For each definition that has a HistoryChangeTable, it merges
        /// max(server_pk) and max(C_MODIFIED) per server_idno and discards that table's pending
        /// rows. Each table runs in its own save with the same 11-attempt deadlock back-off as
        /// UpdateTableRepWithRetry, and a duplicate cleanup runs after the loop.
        /// </summary>
        public void ResetTableRep(melredor.MelreDorContext ddx, List<ddTable> tabledefs = null, bool dodelete = false)
        {
            var sw = new Stopwatch();
            sw.Start();
            if (tabledefs == null)
            {
                var dbs = new ddSync();
                var alltabnames = dbs.Tables.Select(a => a.tblname);

                // The loop walks a copy of the table list. Chaining Except for each ancillary
                // table strips those names from the lazy sequence, so only tables not listed as
                // any table's ancillary table remain.
                foreach (var table in (new List<ddTable>(dbs.Tables)))
                {
                    foreach (var hctable in table.AncillaryTables)
                    {
                        alltabnames = alltabnames.Except(new string[] { hctable.tblname }); //Except, not remove from list, create new list
                    }
                }


                tabledefs = new List<ddTable>();
                // The Except chain is evaluated here, once, as the names are resolved back to
                // definitions.
                foreach (string tname in alltabnames)
                {
                    var tdef = dbs.GetTableByName(tname);
                    tabledefs.Add(tdef);
                }
            }



            foreach (var tabledef in tabledefs)
            {
                // Tables without a history change table are skipped, and their core_table_rep rows
                // are left as they are.
                if (tabledef.HistoryChangeTable != null)
                {
                    for (int i = 0; i <= 10; )
                    {
                        try
                        {
                            ddx.BeginSave(false, false);
                            var tblname = tabledef.tblname;
                            SetStatus($"ResetTableRep - {tblname} [retry:{i}]");
                            // With dodelete, the table's rows are removed first. Servers that no
                            // longer appear in the history table then lose their entry instead of
                            // keeping old values.
                            if (dodelete == true)
                                ddx.runSQL($"DELETE FROM core_table_rep WHERE tblname = '{tblname}'");
                            // Unlike UpdateTableRepCore, matched rows take the history table's
                            // maxima directly, so values can go down. Example: core_table_rep
                            // holds (T, 3, 900) and the history table's highest server_pk for
                            // server 3 is 850; after the merge the row holds 850.
                            string sql = $@"
                    merge into core_table_rep R
                      using 
                    (select '{tblname}' as tblname,server_idno,max(server_pk) as last_server_pk,max(C_MODIFIED) as last_data_modified from {tabledef.HistoryChangeTable.tblname} group by server_idno) P
                      on R.tblname = P.tblname AND R.server_idno = P.server_idno
                      when matched then
                        update set R.last_server_pk = P.last_server_pk,  R.last_data_modified = P.last_data_modified
                      when not matched then
                        insert (tblname,server_idno,last_server_pk,last_data_modified) values (P.tblname,P.server_idno,P.last_server_pk,P.last_data_modified)

                    ";
                            ddx.runSQL(sql);
                            // Pending rows for this table are discarded in the same save. A later
                            // UpdateTableRepCore therefore cannot raise the just-reset values from
                            // them.
                            ddx.runSQL($"DELETE FROM core_table_rep_pending WHERE tblname = '{tblname}'");
                            ddx.EndSave(false);
                            break; // Exit the loop if successful
                        }

                        catch (DatabaseDeadlockException)
                        {
                            // Same back-off as UpdateTableRepWithRetry. The catch is the last
                            // statement in the loop body, so the loop simply runs again.
                            ddx.RollbackTransaction();
                            System.Threading.Thread.Sleep(i * 100);
                            i++;
                            if (i > 10) { throw; }
                        }
                    }
                }
            }



            SetStatus($"ResetTableRep - Remove Duplicates");
            // Runs once after all tables and, like UpdateTableRepCore, removes only the lowest
            // coretablerepno of each duplicated pair.
            var qrd = @"delete from core_table_rep where coretablerepno in 
(
select min(coretablerepno) as mpk from core_table_rep group by tblname,server_idno having count(*) > 1
)";
            ddx.runSQL(qrd);

            sw.Stop();
            SetStatus($"ResetTableRep - Elapsed {sw.Elapsed.TotalSeconds}s");
        }

        /// <summary>
        /// A static, non-retrying reset for one table. It deletes the table's core_table_rep and
        /// pending rows and inserts one row per server_idno found in the history change table. It
        /// opens no save of its own, so it runs in whatever transaction the caller has on ddx.
        /// tbldef must have a HistoryChangeTable.
        /// </summary>
        public static void ResetCoreTableRep(melredor.MelreDorContext ddx, ddTable tbldef)
        {
            var tblname = tbldef.tblname;
            ddx.runSQL($"DELETE FROM core_table_rep WHERE tblname = '{tblname}'");
            ddx.runSQL($"DELETE FROM core_table_rep_pending WHERE tblname = '{tblname}'");
            string sql = $@"
            INSERT INTO core_table_rep (tblname,server_idno,last_server_pk,last_data_modified)
            select '{tblname}',server_idno,max(server_pk) as last_server_pk,max(C_MODIFIED) as last_data_modified from {tbldef.HistoryChangeTable.tblname} group by server_idno
            ";
            ddx.runSQL(sql);
        }

        /// <summary>
        /// Returns a copy of the request, made by a JSON round trip, so the edits below do not
        /// touch the caller's object. LastReceivedChanges is converted to UTC and filled out: for
        /// each server that appears in the list, every synced table without an entry gets one with
        /// lastchangesetPK 0 and that server's newest lastmod. Example: (2, A, t1) and (2, B, t2
        /// later) with synced tables A, B, C add (2, C, t2, 0).
        /// </summary>
        public static ReplicationRequest NormalizeRRequest(ReplicationRequest oldreq)
        {

            var rr = DataTransfer.DeSerializeJson<ReplicationRequest>(DataTransfer.SerializeJson<ReplicationRequest>(oldreq, false, false, true));
            lock (_lock)
            {
                if (AllSyncedTableNamesCache == null)
                {
                    AllSyncedTableNamesCache = ReplicationETLBase.GetSharedSync().GetPrimaryTables_Synced().Select(a => a.tblname).ToList();
                }
            }

            var maxmods = new Dictionary<int, DateTimeOffset>();
            var covered = new HashSet<string>();
            // Builds the key for one server/table pair. The table name is upper-cased so names
            // differing only in case match the same synced table.
            Func<int, string, string> ckg = (serverno, table) =>
            {
                return $"{serverno}::{table.ToUpperInvariant()}";
            };


            foreach (var lc in rr.LastReceivedChanges)
            {
                // lastmod is written back in UTC form before it is compared and stored.
                lc.lastmod = lc.lastmod.ToUniversalTime();
                covered.Add(ckg(lc.serverno, lc.tablename));
                if (maxmods.ContainsKey(lc.serverno))
                {
                    if (lc.lastmod > maxmods[lc.serverno])
                        maxmods[lc.serverno] = lc.lastmod;
                }
                else
                {
                    maxmods[lc.serverno] = lc.lastmod;
                }
            }
            // Placeholders are added only for servers already present in the request. Existing
            // entries, including tables outside the synced list, are kept unchanged.
            foreach (var tbl in AllSyncedTableNamesCache)
            {
                foreach (var serverno in maxmods.Keys)
                {
                    var lk = ckg(serverno, tbl);
                    if (!covered.Contains(lk))
                    {
                        var lc = new ReplicationRequest.LastChange();
                        lc.lastmod = maxmods[serverno];
                        lc.lastchangesetPK = 0;
                        lc.serverno = serverno;
                        lc.tablename = tbl;
                        rr.LastReceivedChanges.Add(lc);
                    }
                }
            }

            return rr;
         }

        /// <summary>
        /// Builds what this database has received, from core_table_rep read through the caller's
        /// bdx and transaction. The result has one entry per synced table for each server seen in
        /// core_table_rep, plus myserverno. It uses the stored row where one exists. Otherwise it
        /// adds a placeholder with lastchangesetPK 0 and that server's newest last_data_modified.
        /// </summary>
        public static List<ReplicationRequest.LastChange> GetLastReceivedChanges(AppCore.BasicDBData bdx, int myserverno, int requesting_serverno, bool IsNexus = false)
        {
            lock (_lock)
            {
                if (AllSyncedTableNamesCache == null)
                {
                    AllSyncedTableNamesCache = ReplicationETLBase.GetSharedSync().GetPrimaryTables_Synced().Select(a => a.tblname).ToList();
                }
            }

            var maxmods = new Dictionary<int, DateTimeOffset>();
            var dict = new Dictionary<string, ReplicationRequest.LastChange>();
            Func<int, string, string> ckg = (serverno,table) =>
            {
                return $"{serverno}::{table.ToUpperInvariant()}";
            };

            foreach (var rc in bdx.getSQLvalues("SELECT tblname,last_data_modified,server_idno,last_server_pk FROM CORE_TABLE_REP"))
            {
                var lc = new ReplicationRequest.LastChange();

                // last_data_modified is cast to FbZonedDateTime, so the column is expected to be a
                // time-zone-aware timestamp. A null or other type throws here.
                lc.lastmod = DataSchema.FirebirdDatabase.ToDateTimeOffset((FirebirdSql.Data.Types.FbZonedDateTime)rc["last_data_modified"]);
                lc.lastchangesetPK = Conversions.ToInteger(rc["last_server_pk"]);
                lc.serverno = (int)rc["server_idno"];
                lc.tablename = (string)rc["tblname"];


                // If two rows share a server and an upper-cased table name, the one read later
                // replaces the earlier one in dict.
                dict[ckg(lc.serverno, lc.tablename)] = lc;
                if (maxmods.ContainsKey(lc.serverno))
                {
                    if (lc.lastmod > maxmods[lc.serverno])
                        maxmods[lc.serverno] = lc.lastmod;
                }
                else
                {
                    maxmods[lc.serverno] = lc.lastmod;
                }
            }

            // The local server gets entries for every synced table even when core_table_rep has no
            // rows for it. Those placeholders use a fixed early UTC timestamp.
            if (!maxmods.ContainsKey(myserverno))
                maxmods[myserverno] = new DateTimeOffset(2000, 1, 1, 1, 1, 1, TimeSpan.FromHours(0));


            var res = new List<ReplicationRequest.LastChange>();

            // For each synced table, one entry is emitted per known server. core_table_rep rows
            // for tables outside AllSyncedTableNamesCache are left out of the result.
            foreach (var tbl in AllSyncedTableNamesCache)
            {
                foreach (var serverno in maxmods.Keys)
                {
                    var lk = ckg(serverno, tbl);
                    ReplicationRequest.LastChange lc = null;
                    if (dict.TryGetValue(lk,out lc))
                    {
                        res.Add(lc);   
                    }
                    else
                    {
                        lc = new ReplicationRequest.LastChange();
                        lc.lastmod = maxmods[serverno];
                        lc.lastchangesetPK = 0;
                        lc.serverno = serverno;
                        lc.tablename = tbl;
                        res.Add(lc);
                    }
                }
            }
            return res;
        }

        /// <summary>
        /// Scans every data table for its newest c_modified and returns the latest, or
        /// DateTimeOffset.MinValue if no table yields a value. Where a table has a server_idno
        /// column, rows from this server are excluded. It runs one query per table inside a single
        /// BeginRead/EndRead.
        /// </summary>
        public DateTimeOffset GetLastModifiedNonLocal()
        {
            var serverno = this.GetServerNo();
            var FullTables = ReplicationETLBase.GetDataTables(this._databaseConnectionInfo.GetConnectionStringBuilder());
            DateTimeOffset res = DateTimeOffset.MinValue;

            var rdx = this.GetDDX();
            rdx.BeginRead();
            foreach (var FullTablename in FullTables.Keys)
            {
                DateTimeOffset? tmod = null;
                if (FullTables[FullTablename].ContainsColumn("server_idno"))
                {
                    tmod = rdx.getSQLvalue<DateTime?>($"select max(c_modified) FROM {FullTablename} WHERE server_idno <> {serverno}");
                }
                else
                {
                    tmod = rdx.getSQLvalue<DateTime?>($"select max(c_modified) FROM {FullTablename}");
                }
                if (tmod != null)
                {
                    if (tmod > res)
                    {
                        res = tmod.Value;
                    }
                }
            }
            rdx.EndRead();

            return res;
        }

        /// <summary>
        /// Returns core_server.last_data_modified. rv.Value throws InvalidOperationException when
        /// the query yields null.
        /// </summary>
        public DateTimeOffset GetLastModified()
        {
            var FullTables = ReplicationETLBase.GetDataTables(this._databaseConnectionInfo.GetConnectionStringBuilder());
            DateTimeOffset res = DateTimeOffset.MinValue;

            var rdx = this.GetDDX();
            rdx.BeginRead();
            var rv = rdx.getSQLvalue<DateTimeOffset?>($"select last_data_modified from core_server");
            rdx.EndRead();
            return rv.Value;
        }


        /// <summary>
        /// The instance overloads obtain a data object through GetBDX and delegate to the static
        /// versions, which take the caller's data object and transaction.
        /// </summary>
        public int GetServerNo()
        {
            return GetServerNo(GetBDX());
        }

        /// <summary>
        /// Reads serverno from core_server. Taking .Value throws when the query yields null.
        /// </summary>
        public static int GetServerNo(AppCore.BasicDBData bdx)
        {
            var serverno = bdx.getSQLvalue<int?>($"select serverno from core_server");
            return serverno.Value;
        }
        public string GetDatabaseID()
        {
            return GetDatabaseID(GetBDX());
        }
        public static string GetDatabaseID(AppCore.BasicDBData bdx)
        {
            // databaseid is read as a plain object and converted with the Visual Basic runtime's
            // Conversions.ToString.
            object serverno = bdx.getSQLvalue($"select databaseid from core_server");
            return Conversions.ToString(serverno);
        }

        public int GetDatabaseVersion()
        {
            return GetDatabaseVersion(this.GetBDX());
        }
        /// <summary>
        /// Unlike GetServerNo, a null version_i is reported as 0 instead of throwing.
        /// </summary>
        public static int GetDatabaseVersion(AppCore.BasicDBData bdx)
        {
            var serverno = bdx.getSQLvalue<int?>($"SELECT version_i FROM CORE_DB");
            if (serverno == null)
                serverno = 0;
            return serverno.Value;
        }

        public static List<Dictionary<string, object>> GetRowHistory(melredor.MelreDorContext ddx, string tblname, object pkval)
        {
            var tbldef = ReplicationETLBase.GetSharedSync().GetTableByName(tblname);
            return ddx.getSQLvalues($"select * from {tbldef.HistoryChangeTable.tblname} WHERE {tbldef._global_primarykeycolumn._colname} = @pk order by c_modified desc,{tbldef.HistoryChangeTable._global_primarykeycolumn._colname} desc", new { pk = pkval });
        }

        /// <summary>
        /// Writes a compressed file of change-table rows that the requester lacks. First it folds
        /// pending bookkeeping in its own write transaction. Then, in a separate snapshot read
        /// transaction, it chooses change tables and servers: Normal mode compares core_table_rep
        /// with LastReceivedChanges, Rebuild mode uses RebuildTables or all HM_ tables, and
        /// MissingHistory keys are added in both. Deadlocks and SQLSTATE 40001 restart the whole
        /// method with RetryCount + 1.
        /// </summary>
        public ExtractChangesResult ExtractChanges(string ToFile, ReplicationRequest request,int RetryCount = 0,bool IsNexus = false)
        {
            TimeSpan ts_pre = TimeSpan.Zero;
            TimeSpan ts_q = TimeSpan.Zero;
            TimeSpan ts_connect = TimeSpan.Zero;
            TimeSpan ts_fileopen = TimeSpan.Zero;
            TimeSpan ts_extract = TimeSpan.Zero;
            TimeSpan ts_finishing = TimeSpan.Zero;

            var result = new ExtractChangesResult();

            using (var activity_ver = ReplicationETLBase.ReplicationActivitySource.StartActivity("ExtractChanges", ActivityKind.Internal))
            {
                // Stops the recursive retries. The first call has RetryCount 0, retries 1 to 5
                // proceed, and RetryCount 6 returns Fail before touching the database.
                if (RetryCount > 5)
                {
                    return result.Fail();
                }

                System.Diagnostics.Stopwatch sw = new Stopwatch();
                sw.Restart();
                var sync = ReplicationETLBase.GetSharedSync();
                

                Dictionary<string, string> MasterTableMap;
                Dictionary<string, string> MasterTablePKMap;
                Dictionary<string, string> MasterTableMapInverse;
                List<string> ChangeTables;

                // The maps are built on the first call from the shared schema, and every later
                // call reuses the same maps.
                lock (ExtractChangesMetaCacheLock)
                {
                    if (ExtractChangesMetaCache == null)
                    {
                        var toc = new ExtractChangesMeta(sync.Tables.Count);
                                
                        foreach (var tbl in new List<ddTable>(sync.Tables))
                        {
                            // Only sync-enabled tables contribute. Each ancillary table maps back
                            // to its master; when a master has several ancillary tables, the last
                            // one iterated wins in the inverse map.
                            if (tbl.IsSyncEnabled)
                            {
                                foreach (var fktbl in tbl.AncillaryTables)
                                {
                                    toc.MasterTableMap[fktbl.tblname] = tbl.tblname;
                                    toc.MasterTablePKMap[fktbl.tblname] = tbl._global_primarykeycolumn._colname.ToLowerInvariant();
                                    toc.MasterTableMapInverse[tbl.tblname] = fktbl.tblname;
                                }
                            }
                        } 

                        // ChangeTables is taken from all schema tables, not only sync-enabled
                        // ones. It is filtered by an upper-cased HM_ prefix and sorted, which
                        // fixes the order of tables in the output file.
                        toc.ChangeTables = sync.Tables.Where(a => a.tblname.ToUpperInvariant().StartsWith("HM_")).OrderBy(a => a.tblname).Select(a => a.tblname).ToList();
                        ExtractChangesMetaCache = toc; 
                    }
                }
                MasterTableMap = ExtractChangesMetaCache.MasterTableMap;
                MasterTablePKMap = ExtractChangesMetaCache.MasterTablePKMap;
                MasterTableMapInverse = ExtractChangesMetaCache.MasterTableMapInverse;
                ChangeTables = ExtractChangesMetaCache.ChangeTables;

                // minmod becomes the earliest lastmod in the request, shifted back by the absolute
                // time skew. Example: lastmods 10:00 and 09:30 with TimeSkewMinutes −15 or 15 give
                // 09:15. An empty list yields MinValue, and no subtraction is done at MinValue.
                var minmod = DateTimeOffset.MaxValue;
                var SenderServerHasChanges = false; //if the sever is only requesting changes from other nodes, do not include this node.
                foreach (var lc in request.LastReceivedChanges)
                {
                    lc.lastmod = lc.lastmod.ToUniversalTime();
                    if (lc.lastmod < minmod)
                        minmod = lc.lastmod;
                    // An entry naming the requester's own serverno keeps that server's rows in the
                    // Nexus query below.
                    if (lc.serverno == request.serverno)
                    {
                        SenderServerHasChanges = true;
                    }
                }
                if (minmod == DateTimeOffset.MaxValue)
                    minmod = DateTimeOffset.MinValue;
                else if (minmod > DateTimeOffset.MinValue)
                    minmod = minmod.AddMinutes(Math.Abs(request.TimeSkewMinutes) * -1);
                

                // NoWait makes a lock conflict fail immediately instead of waiting. The catch
                // below answers DatabaseDeadlockException by rolling back and rerunning the whole
                // method.
                var writeopts = new FbTransactionOptions();
                writeopts.TransactionBehavior = FbTransactionBehavior.Concurrency | FbTransactionBehavior.NoWait | FbTransactionBehavior.Write;
    
                var ddx = this.GetDDX();

                try {
                    ddx.BeginSave(false, false, null, writeopts);
                    // UpdateTableRepCore runs on a new ReplicationSource for the same connection
                    // info but on this method's ddx and transaction. Its SetStatus calls go to
                    // that new instance.
                    var rs = new ReplicationSource(this._databaseConnectionInfo);
                    rs.UpdateTableRepCore(ddx);
                    ddx.EndSave(false);
                } catch (melredor.DatabaseDeadlockException) {
                    ddx.RollbackTransaction();
                    SetStatus("retry UpdateTableRepCore");
                    // The sleep grows with the attempt: 0 ms before the first retry, then 1.5 s, 3
                    // s and so on. The retry's result is returned directly.
                    System.Threading.Thread.Sleep(RetryCount * 1500);
                    return ExtractChanges(ToFile, request, RetryCount: RetryCount + 1, IsNexus);
                }
                // The old file is deleted only after the bookkeeping step succeeded. If no tables
                // are selected later, no new file is created, so the path does not exist
                // afterwards.
                if (System.IO.File.Exists(ToFile))
                {
                    System.IO.File.Delete(ToFile);
                }
                ts_pre = sw.Elapsed;
                sw.Restart();


                var fbtransoptions = new FbTransactionOptions();
                // A Concurrency (snapshot) read transaction started after the bookkeeping commit.
                // It sees the updated core_table_rep, and every table read below shares one
                // snapshot.
                fbtransoptions.TransactionBehavior = FbTransactionBehavior.Concurrency | FbTransactionBehavior.NoWait | FbTransactionBehavior.Read;
                using (FbConnection dc = new FbConnection(this._databaseConnectionInfo.GetConnectionStringBuilder().ToString()))
                {
                    long TotalRowsWritten = 0;
                    dc.Open();
                    using (var fbtrans = dc.BeginTransaction(fbtransoptions))
                    {
                        ts_connect = sw.Elapsed;
                        sw.Restart();

                        try
                        {
                            var requestedtablenames = new HashSet<string>();
                            var requestedservers = new HashSet<int>();
                            sw.Restart();
                            // All selection queries below use the extraction's connection and
                            // snapshot through this data object.
                            var bdx = new BasicDBData(dc, fbtrans);

                            if (request.ReplicationType == ReplicationRequestTypes.Normal)
                            {
                                List<Dictionary<string, object>> alreadyReceived;

                                // In every branch, only core_table_rep rows with
                                // last_data_modified at or after minmod are candidates. A Nexus
                                // without SenderServerHasChanges also excludes the requester's own
                                // server rows.
                                if (IsNexus)
                                {
                                    // Use full LastReceivedChanges list
                                    if (SenderServerHasChanges)
                                    {
                                        alreadyReceived = bdx.getSQLvalues("SELECT tblname,last_data_modified,last_server_pk,server_idno FROM CORE_TABLE_REP WHERE last_data_modified >= @min_last_data_modified", new { min_last_data_modified = minmod });
                                    }
                                    else
                                    {
                                        alreadyReceived = bdx.getSQLvalues("SELECT tblname,last_data_modified,last_server_pk,server_idno FROM CORE_TABLE_REP WHERE server_idno <> @req_serverno AND last_data_modified >= @min_last_data_modified", new { min_last_data_modified = minmod, req_serverno = request.serverno });
                                    }

                                }
                                else
                                {
                                    // Only send changes for my own server
                                    var serverno = bdx.getSQLvalue<int>($"select serverno from core_server");
                                    alreadyReceived = bdx.getSQLvalues("SELECT tblname,last_data_modified,last_server_pk,server_idno FROM CORE_TABLE_REP WHERE server_idno = @this_serverno AND last_data_modified >= @min_last_data_modified", new { this_serverno = serverno, min_last_data_modified = minmod });
                                }

                                // Decides per (table, server) row whether the requester is behind.
                                // Example: core_table_rep has (X, 4, pk 120) and the request has
                                // (X, 4, pk 100), so the row is selected. A request pk of 120 or
                                // more skips it, and so do both pks being 0.
                                foreach (var mytable in alreadyReceived)
                                {
                                    bool SendmeThis = true;
                                    var remtablename = Conversions.ToString(mytable["tblname"]);
                                    var remserverno = (int)mytable["server_idno"];
                                    var remlastmod = DataSchema.FirebirdDatabase.ToDateTimeOffset((FirebirdSql.Data.Types.FbZonedDateTime)mytable["last_data_modified"]).ToUniversalTime();
                                    var remlastchangePK = Conversions.ToInteger(mytable["last_server_pk"]);

                                    bool isFoundInLRC = false;
                                    foreach (var replastreceived in request.LastReceivedChanges)
                                    {
                                        if (string.Equals(replastreceived.tablename, remtablename, System.StringComparison.OrdinalIgnoreCase))
                                        {
                                            isFoundInLRC = true;
                                            if (replastreceived.serverno == remserverno)
                                            {
                                                if (replastreceived.lastchangesetPK == 0 && remlastchangePK == 0)
                                                {
                                                    SendmeThis = false;
                                                    break;
                                                }
                                                else if (replastreceived.lastchangesetPK >= remlastchangePK)
                                                {
                                                    SendmeThis = false;
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                    // A table the requester does not list for any server is not
                                    // selected. A table it lists only for other servers is
                                    // selected for this server.
                                    if (!isFoundInLRC)
                                    {
                                        if (remlastchangePK == 0)
                                        {
                                            SendmeThis = false;
                                        }
                                        SendmeThis = false;
                                    }




                                    if (SendmeThis == true)
                                    {                                       

                                        // core_table_rep names the master table, and the inverse
                                        // map turns it into the change table that is extracted.
                                        // Masters with no mapped ancillary table add nothing here.
                                        if (MasterTableMapInverse.TryGetValue(remtablename, out var fullTableName))
                                        {
                                            requestedtablenames.Add(fullTableName);
                                            requestedservers.Add(remserverno);
                                        }
                                    }
                                }
                            }
                            else if (request.ReplicationType == ReplicationRequestTypes.Rebuild)
                            {
                                // Rebuild a single table from the user
                                requestedtablenames.Clear();
                                // In Rebuild mode requestedservers stays empty unless
                                // MissingHistory adds servers, and that list is what each
                                // extractor receives.
                                requestedservers.Clear();

                                if (request.RebuildTables.Count == 0)
                                {
                                    // Rebuild everything
                                    foreach (string nt in ChangeTables)
                                    {                                       
                                        requestedtablenames.Add(nt);
                                    }                                 
                                }
                                else
                                {
                                    // Rebuild specific tablenames
                                    foreach (string reqtable in request.RebuildTables.Keys)
                                    {
                                        // A requested name that is not a sync-enabled master
                                        // throws KeyNotFoundException, which the general catch
                                        // below wraps.
                                        string hctable = MasterTableMapInverse[reqtable];
                                        requestedtablenames.Add(hctable);
                                    }
                                }
                            }
                                                        

                            // Keys also listed in this database's own core_history_missing are
                            // removed from the request's MissingHistory entries, in place.
                            // Example: the request wants keys 5 and 6 of T and 6 is missing here,
                            // so only 5 remains. An entry left with no keys adds nothing.
                            if (request.MissingHistory.Count > 0)
                            {
                                //remove others from list
                                var MissingRecords = GetMissingHistory(bdx);
                                foreach (var mi in request.MissingHistory)
                                {
                                    foreach (var CurrentlyRequested in MissingRecords)
                                    {
                                        if (string.Equals(CurrentlyRequested.TableName, mi.TableName, StringComparison.OrdinalIgnoreCase))
                                        {
                                            List<string> lkeys = new List<string>();
                                            foreach (var k in mi.Keys)
                                            {
                                                if (!CurrentlyRequested.Keys.Contains(k))
                                                    lkeys.Add(k);
                                            }
                                            mi.Keys = lkeys;
                                            break;
                                        }
                                    }
                                    if (mi.Keys.Count == 0)
                                        continue;

                                    // mi.TableName must be a sync-enabled master present in the
                                    // inverse map; otherwise this lookup throws.
                                    var fullTableName = MasterTableMapInverse[mi.TableName];
                                    requestedtablenames.Add(fullTableName);

                                    long lpk = 0;
                                    // Each key that parses as a long is decoded with LongIDHelper,
                                    // and its serverno joins the server filter. Keys that do not
                                    // parse add the table but no server.
                                    foreach (var lk in mi.Keys)
                                    {
                                        if (long.TryParse(lk, out lpk))
                                        {
                                            var onumid = LongIDHelper.Parse(lpk);
                                            requestedservers.Add(onumid.serverno);
                                        }
                                    }

                                }
                            }
                            result.ChangedTableCountFromCoreTableRep = requestedtablenames.Count;


                            ts_q = sw.Elapsed;
                            sw.Restart();

                            // With nothing selected, the snapshot is rolled back and NoChanges is
                            // returned before any file is created.
                            if (requestedtablenames.Count == 0)
                            {
                                // Nothing new is here!
                                fbtrans.Rollback();
                                SetStatus("No Table Changes Pre:" + AppCore.Utils.HumanizeTimeSpanCompact(ts_pre) 
                                    + " Connect:" + AppCore.Utils.HumanizeTimeSpanCompact(ts_connect)
                                    + " ChangedTables:" + AppCore.Utils.HumanizeTimeSpanCompact(ts_q));
                                return result.NoChanges();
                            }

                            // Same stream chain as ExtractAll, but with an 8 KB file buffer and
                            // optimal compression. The writer sits outside a using block and is
                            // disposed in the finally below.
                            using (FileStream fs = new FileStream(ToFile, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read, 8192))
                            {
                                using (DeflateStream gz = new DeflateStream(fs, CompressionLevel.Optimal))
                                {
                                    using (BufferedStream bs = new BufferedStream(gz, 1024 * 128))
                                    {
                                        var bw = new System.IO.BinaryWriter(bs, new UTF8Encoding(false, true), true);
                                        try
                                        {
                                            ChangeSetFile.WriteFileFormatVersion(fs);
                                           
                                            ts_fileopen = sw.Elapsed;
                                            sw.Restart();

                                            // ts_extract starts as the near-zero time since the
                                            // restart above and then adds each table's extraction
                                            // time.
                                            ts_extract = sw.Elapsed;

                                            // Tables are written in ChangeTables order. A selected
                                            // name that is not in ChangeTables is not extracted.
                                            foreach (string tblname in ChangeTables)
                                            {
                                                if (requestedtablenames.Contains(tblname))
                                                {
                                                    var tc = new ReplicationSourceTable();
                                                    tc.Connection = dc;
                                                    tc.Transaction = fbtrans;
                                                    // Only Rebuild forces Full mode; otherwise Modus
                                                    // keeps its default and Run gets the request and
                                                    // server list.
                                                    if (request.ReplicationType == ReplicationRequestTypes.Rebuild)
                                                    {
                                                        tc.Modus = ReplicationSourceTable.ModusEnum.Full;
                                                    }
                                                    var mytbldef = sync.GetTableByName(tblname);
                                                    if (mytbldef != null)
                                                    {
                                                        tc.source.Name = tblname;
                                                        // The master table and its lower-case key column
                                                        // come from the cached maps. A change table that is
                                                        // not an ancillary table of a sync-enabled master
                                                        // makes these lookups throw.
                                                        tc.source.MasterTable = MasterTableMap[tblname];
                                                        tc.source.MasterTablePK = MasterTablePKMap[tblname];
                                                        foreach (var pcol in mytbldef.Columns)
                                                        {
                                                            var tcol = tc.source.addColumn(pcol._colname.ToLowerInvariant(),pcol._type);
                                                            tcol.isForeignKey = pcol.isForeignKey;
                                                            tcol.isPrimaryKey = pcol._primarykey;
                                                        }

                                                        
                                                        // The header is written at most once per table, on
                                                        // its first row. TotalRowsWritten counts rows across
                                                        // all tables and decides NoChanges after the commit.
                                                        bool HasWrittenHeader = false;
                                                        HasWrittenHeader = false;
                                                        ReplicationSourceTable.RowDataEventHandler rowHandler = (List<Object> value) =>
                                                        {
                                                            if (!HasWrittenHeader)
                                                            {
                                                                ChangeSetFile.WriteHeaderMsgpack(tc.source, bw);
                                                                HasWrittenHeader = true;
                                                            }
                                                            ChangeSetFile.WriteRowMsgpack(tc.source, bw, value);
                                                            TotalRowsWritten += 1;
                                                        };
                                                        tc.RowData += rowHandler;

                                                        
                                                        tc.Progress += SetStatus;
                                                        // One server filter is shared by every table rather
                                                        // than applied per table-server pair. Example: if A
                                                        // is behind for server 2 and B for server 3, both
                                                        // tables are read with the filter {2, 3}.
                                                        tc.Run(request, requestedservers.ToList());
                                                        tc.RowData -= rowHandler;
                                                        tc.Progress -= SetStatus;

                                                        sw.Stop();
                                                        var tempspan = sw.Elapsed;
                                                        ts_extract += tempspan;                                                        

                                                        // tempspan is the time since the last restart, which
                                                        // includes the column setup for this table.
                                                        if (tc.ReadCount > 0 || tempspan.TotalMilliseconds > 0)
                                                        {                                                            
                                                            SetStatus($"Extracted:[{tblname}] {tc.ReadCount} Rows in {AppCore.Utils.HumanizeTimeSpanCompact(tempspan)}");                                                          
                                                        }

                                                        sw.Restart();
                                                    }
                                                }
                                            }

                                           
                                            // The end flag is written even when no table produced
                                            // rows, so such a file is complete but has no rows.
                                            ChangeSetFile.WriteRowOrMetaFlag(bw, ChangeSetFile.RowOrMetaOrEndFlagEnum.EndFile);                                           
                                        }
                                        finally
                                        {
                                            bw?.Dispose();  
                                        }
                                    }      
                                }                                
                            }
                            // Commit happens after the writer and streams are closed. A file with
                            // zero rows is kept on disk but reported as NoChanges.
                            fbtrans.Commit();
                            sw.Stop();
                            ts_finishing = sw.Elapsed;
                            SetStatus("Timings Pre:" + AppCore.Utils.HumanizeTimeSpanCompact(ts_pre) + " GetChanged:" + AppCore.Utils.HumanizeTimeSpanCompact(ts_q) + " Connect:" + AppCore.Utils.HumanizeTimeSpanCompact(ts_connect) + " FileOpen:" + AppCore.Utils.HumanizeTimeSpanCompact(ts_fileopen) + " Extract:" + AppCore.Utils.HumanizeTimeSpanCompact(ts_extract) + " Finishing:" + AppCore.Utils.HumanizeTimeSpanCompact(ts_finishing));
                            if (TotalRowsWritten == 0)
                            {
                                SetStatus("No Table Changes");
                                return result.NoChanges();                                
                            }                       
                            return result.Normal();
                        } catch (FbException ex) {
                            fbtrans.Rollback();
                            if (ex.SQLSTATE == "40001")
                            {
                                SetStatus("retry extract");
                                System.Threading.Thread.Sleep(RetryCount * 1500);
                                return ExtractChanges(ToFile, request, RetryCount: RetryCount + 1, IsNexus);
                            }
                            throw new Exception($"Extract Changes Failed - {ex.Message}",ex);

                        }  catch (Exception ex)
                        {
                            fbtrans.Rollback();
                            throw new Exception($"Extract Changes Failed - {ex.Message}", ex);
                        }
                    }
                }
            }
        }
  
        /// <summary>
        /// Wraps the synchronous GetReplicationRequest in a task started with
        /// Task.Factory.StartNew. Its exceptions surface through the returned task.
        /// </summary>
        public Task<ReplicationRequest> GetReplicationRequestAsync(int requesting_serverno)
        {
            return Task.Factory.StartNew<ReplicationRequest>(() =>
            {
                return this.GetReplicationRequest(requesting_serverno);
            });
        }

        /// <summary>
        /// Builds the request this database would send to a peer: server number, schema version,
        /// database id, received-change list and missing-history keys. All of it is read in one
        /// read-only Consistency transaction that waits up to three seconds for locks. CurrentTime
        /// is stamped after the commit from the local clock, including its offset.
        /// </summary>
        public ReplicationRequest GetReplicationRequest(int requesting_serverno)
        {
            var bdx = this.GetBDX();


            try
            {
                var readopts = new FbTransactionOptions();
                readopts.TransactionBehavior = FbTransactionBehavior.Consistency | FbTransactionBehavior.Wait | FbTransactionBehavior.Read;
                readopts.WaitTimeout = TimeSpan.FromSeconds(3);

                var rr = new ReplicationRequest();
                bdx.BeginTransaction(transopts: readopts);
                rr.serverno = GetServerNo(bdx);
                rr.DatabaseVersion = GetDatabaseVersion(bdx);
                rr.DatabaseID = GetDatabaseID(bdx);
                rr.LastReceivedChanges = ReplicationSource.GetLastReceivedChanges(bdx, rr.serverno, requesting_serverno, IsNexus: false).ToList();
                rr.MissingHistory = GetMissingHistory(bdx);
                bdx.CommitTransaction();
                rr.CurrentTime = DateTimeOffset.Now;
                return rr;

            }
            catch(Exception ex)
            {
                // Rolls back on any failure and rethrows the original exception unchanged.
                bdx.RollbackTransaction();
                throw;
            }
        }
        
        /// <summary>
        /// Groups core_history_missing rows into one TableAndKeys per upper-cased table name,
        /// keeping keys as strings. It relies on the ORDER BY so that each table's keys are
        /// consecutive. Example: rows (A, 1), (A, 2), (B, 7) give A with keys 1 and 2, then B with
        /// key 7.
        /// </summary>
        private static List<TableAndKeys> GetMissingHistory(AppCore.BasicDBData bdx)
        {
            var res = new List<TableAndKeys>();

            // Single query to get all missing history records, ordered by table name and key
            var rows = bdx.getSQLvalues("SELECT upper(tblname) as tblname,tblpk FROM core_history_missing ORDER BY tblname,tblpk");

            TableAndKeys currentTable = null;

            // Iterate through each record
            foreach (var row in rows)
            {
                string tableName = (string)row["tblname"];
                string primaryKey = (string)row["tblpk"];

                // If it's the first row or if the tableName changes, create a new TableAndKeys object
                if (currentTable == null || currentTable.TableName != tableName)
                {
                    currentTable = new TableAndKeys();
                    currentTable.TableName = tableName;
                    res.Add(currentTable);
                }

                // Add the current primary key to the current table's keys list
                currentTable.Keys.Add(primaryKey);
            }

            // Return the result list
            return res;
        }
 
        /// <summary>
        /// Builds a Rebuild request that adds each table/id pair through AddRebuild and stamps it
        /// with this database's server number, version and id. Unlike GetReplicationRequest, it
        /// does not fill LastReceivedChanges or MissingHistory from the database. Each of the three
        /// lookups calls GetBDX separately.
        /// </summary>
        public ReplicationRequest GetRepairReplicationRequest(Dictionary<string,List<string>> tofix)
        {
            var rr = new ReplicationRequest();
            rr.ReplicationType = ReplicationRequestTypes.Rebuild;
            foreach (var tbl in tofix.Keys)
            {
                foreach (var tentid in tofix[tbl])
                {
                    rr.AddRebuild(tbl, tentid);
                }
            }
            rr.serverno = this.GetServerNo();
            rr.CurrentTime = DateTimeOffset.Now;
            rr.DatabaseVersion = this.GetDatabaseVersion();
            rr.DatabaseID = this.GetDatabaseID();
            return rr;
        }
    }
}
