/*
 * Trims the per-key change history of replicated tables. For each primary key it keeps the newest
 * N history rows and collapses older rows from before a cluster consensus point into one 'T' row.
 * It can also delete all history of keys whose newest row is a delete. HistoryTrimmer chooses the
 * tables and the cutoff, then runs one TrimTableHistoryProcessor per table. Each processor's
 * producer streams keys through an unbounded channel to two consumers, which edit the history
 * table in batched write transactions; keys rolled back by a deadlock go to a shared retry bag.
 * DatabaseHelpers separately creates databases from a cached template, opens contexts for files,
 * activates databases and splits key values into contiguous ranges.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Channels;
using System.Threading.Tasks;
using melredor;
using DataSchema;
using AppCore;

namespace ReplicationCore
{
    /// <summary>
    /// Drives history trimming table by table, using GetDDX, SetStatus and the connection info
    /// passed through the base constructor.
    /// </summary>
    public class HistoryTrimmer : ReplicationETLBase
    {
        /// <summary>
        /// Copied into every processor created by Run and TrimOne. When true, the producer queues
        /// every key whatever its row count, and keys whose newest history row is 'D' go down the
        /// delete path. TrimDeletedHistorySummaryTables sets it to true and leaves it set on the
        /// instance.
        /// </summary>
        public bool RemoveHistoryForDeleted = false;

        new public bool Verbose { set; get; }
        public HistoryTrimmer(DatabaseConnectionInfo dci) : base(dci)
        {
        }

        /// <summary>
        /// Gives the fixed table set used by the unattended trim. It is built through a HashSet, so
        /// the list order is whatever the set enumerates.
        /// </summary>
        public static List<string> GetAutoTrimTablesList()
        {
            return (new HashSet<string>{"INV_SUMMARY_DAY","STDETAIL_SUMMARY_DAY","STOCK_WAREHOUSE_LEVEL","GL_SUMMARY_MONTH","GL_SUMMARY_DAY"}).ToList();
        }

        public void TrimDeletedHistorySummaryTables(System.Threading.CancellationToken cancelToken = default(System.Threading.CancellationToken))
        {
            /*
                this is the call that generally runs unattended every 24 hours
                it trims the history of the auto trim tables and removes the history rows of deleted summary rows
                whose changes fall before the cluster consensus point.

                we want some sort of margin.  we'll let it be 10 days.  (that means ClusterPoint = now-10)

                if the earliest consensus point of the cluster is earlier than that, but not more than 20 days
                away, we move the point back to it.  if it's further away we keep the 10-day margin
                rather than rolling back huge amounts of history.
             */

            melredor.MelreDorContext ddx = GetDDX();
            // Both margins are in days, measured back from the current UTC time.
            int MaximumEndMargin = 20;
            int MinimumEndMargin = 10;

            DateTimeOffset ClusterConsensusPoint = DateTimeOffset.UtcNow.AddDays(-MinimumEndMargin);

            // Takes the earliest consensus_point over all core_nexus_server rows. A null result
            // becomes DateTimeOffset.MinValue, which makes the delta below huge, so the 10-day
            // cutoff is kept.
            DateTimeOffset FurthestBackHistory = ddx.getSQLvalue<DateTimeOffset>("SELECT MIN(consensus_point) FROM core_nexus_server") ?? DateTimeOffset.MinValue;

            // Worked example: with D = now-10 and the earliest point at D-15, delta is 15, which
            // is not over 20 and is earlier, so the cutoff moves to D-15. At D-25, delta is 25, so
            // the cutoff stays at D. If the earliest point is later than D, the delta is negative
            // and the inner check leaves the cutoff at D.
            var delta = ClusterConsensusPoint - FurthestBackHistory;
            if(!(delta.TotalDays > MaximumEndMargin)) // not too far apart
            {
                if(ClusterConsensusPoint > FurthestBackHistory) // only if the min history is an earlier date
                    ClusterConsensusPoint = FurthestBackHistory;
            }

            var ToTrim = GetAutoTrimTablesList();
            // Makes every key of every listed table a candidate, so deleted keys are found even if
            // they have at most N rows.
            RemoveHistoryForDeleted = true;
            // The per-table overrides in Run still apply: STDETAIL_SUMMARY_DAY keeps 2 and
            // STOCK_WAREHOUSE_LEVEL keeps 10, whatever N is.
            this.Run(1, ClusterConsensusPoint, ToTrim, cancelToken); // N is 1 here will catch anything less
        }


        /// <summary>
        /// Trims each chosen table's history, keeping N rows per key unless a table override
        /// applies, with ClusterConsensusPoint as the age cutoff. A null table list means all
        /// primary tables. Afterwards it always refreshes the replication source unless an
        /// exception escapes.
        /// </summary>
        public void Run(int N, DateTimeOffset ClusterConsensusPoint, List<string> TablesToTrim = null, System.Threading.CancellationToken cancelToken = default(System.Threading.CancellationToken))
        {
            // N must be at least 1; zero or less throws before any database work.
            if (N <= 0)
                throw new Exception("Can't keep zero history");
            ddSync dds = new ddSync();

            List<ddTable> TablesDefinition = dds.GetPrimaryTables().ToList();
            // Sorted by name, so the "everything" path processes tables alphabetically.
            TablesDefinition.Sort(new Comparison<ddTable>((A, B) => { return A.tblname.CompareTo(B.tblname); }));

            melredor.MelreDorContext ddx = GetDDX();

            List<ddTable> ToTrimDefinition = new List<ddTable>();

            if (TablesToTrim != null)
            {
                // Just these
                foreach (string t in TablesToTrim)
                {
                    // Each name is resolved through GetTableByName, and the result is added as
                    // returned.
                    ToTrimDefinition.Add(dds.GetTableByName(t));
                }
            }
            else
            {
                // Everything
                ToTrimDefinition.AddRange(TablesDefinition);
            }


            // Inside one read transaction, tables that have a history table with no rows are
            // dropped so no processor starts for them. The loop walks a copy because it removes
            // from the list. Tables without a history table stay in the list and are skipped
            // later.
            ddx.BeginRead();
            foreach (var tbldef in ToTrimDefinition.ToList())
            {
                if (tbldef.HistoryChangeTable != null)
                {
                    if (!TrimTableHistoryProcessor<object>.HasAnyHistory(ddx, tbldef))
                        ToTrimDefinition.Remove(tbldef);
                }
            }
            ddx.EndRead();

            int KeepN = N;
            // All primary tables
            int TableCount = ToTrimDefinition.Count;
            int TableIndex = 0;
            // Tables are taken from the front, keeping the list order. TableIndex also advances
            // for tables skipped because they have no history table.
            while (ToTrimDefinition.Count > 0)
            {
                TableIndex++;
                var tbldef = ToTrimDefinition[0];
                ToTrimDefinition.RemoveAt(0);
                if (tbldef.HistoryChangeTable != null)
                {
                    // KeepN is reset for each table so that an override does not carry over to the
                    // next one.
                    KeepN = N;

                    if (tbldef.tblname == "STDETAIL_SUMMARY_DAY") KeepN = 2;
                    if (tbldef.tblname == "STOCK_WAREHOUSE_LEVEL") KeepN = 10;

                    var dx = new TrimTableHistoryProcessor<object>(tbldef, ClusterConsensusPoint, KeepN);
                    dx.RemoveHistoryForDeleted = RemoveHistoryForDeleted;
                    // RunSync blocks until its status loop has sent its final message, so the
                    // captured TableIndex still holds this table's number whenever the handler
                    // runs.
                    dx.Progress += new KeyStreamProcessor<object>.ProgressEventHandler((string m) =>
                    {
                        SetStatus($"({TableIndex}/{TableCount}) {tbldef.tblname} - {m}");
                    });
                    // Exceptions are swallowed only when cancellation was requested; the loop then
                    // reports "Cancelled" and stops. Any other failure leaves Run before the
                    // replication source is updated.
                    try
                    {
                        dx.RunSync(ddx, cancelToken);
                    }
                    catch (Exception) when (cancelToken.IsCancellationRequested)
                    {
                    }
                    if (cancelToken.IsCancellationRequested)
                    {
                        SetStatus("Cancelled");
                        break;
                    }
                }
            }

            // Because we've removed records from the repl table, we need to mark the replication source as updated
            ReplicationSource src = new ReplicationSource(_databaseConnectionInfo);
            // Runs after a cancelled break as well, using the context obtained earlier in this
            // method.
            src.Progress += new ReplicationETLBase.ProgressEventHandler((string m) => { SetStatus(m); });
            src.UpdateTableRepWithRetry(ddx);
        }



        /// <summary>
        /// Trims one named table without the empty-history filter, the per-table KeepN overrides, a
        /// cancellation token or the replication source update that Run performs.
        /// </summary>
        public void TrimOne(string tblname, int N, DateTimeOffset ClusterConsensusPoint)
        {
            ddSync dds = new ddSync();
            var tbldef = dds.GetTableByName(tblname);
            int KeepN = N;

            melredor.MelreDorContext ddx = GetDDX();
            TrimTableHistoryProcessor<object> dx = new TrimTableHistoryProcessor<object>(tbldef, ClusterConsensusPoint, KeepN);
            dx.RemoveHistoryForDeleted = RemoveHistoryForDeleted;

            dx.Progress += new KeyStreamProcessor<object>.ProgressEventHandler((string m) =>
            {
                SetStatus(tbldef.tblname + " - " + m);
            });
            dx.RunSync(ddx);
        }
        /// <summary>
        /// Base class for a producer/consumer pass over keys. Subclasses supply Producer and
        /// ConsumeOne. The counters are changed with Interlocked because two consumers and the
        /// producer run at once.
        /// </summary>
        abstract class KeyStreamProcessor<T>
        {
            public long ProduceCount = 0;
            public long ConsumeCount = 0;

            protected melredor.MelreDorContext parentDDX;

            protected abstract void ConsumeOne(melredor.MelreDorContext ddx, T pk);

            protected abstract Task Producer(ChannelWriter<T> writer, CancellationToken token);


            /// <summary>
            /// Default consumer: opens its own context derived from the parent and handles every
            /// key it reads in one save transaction. On any exception it rolls back and rethrows.
            /// TrimTableHistoryProcessor replaces it with a batched version.
            /// </summary>
            protected virtual async Task Consumer(ChannelReader<T> reader, CancellationToken token)
            {
                // Yielding returns the task to RunSync at once, so the other consumers and the
                // producer get started before this one begins its synchronous database work.
                await Task.Yield();
                var cdx = Main.newMelreDorContext(parentDDX);
                try
                {
                    cdx.BeginSave();
                    await foreach (var pk in reader.ReadAllAsync(token))
                    {
                        System.Threading.Interlocked.Increment(ref ConsumeCount);
                        ConsumeOne(cdx, pk);
                    }
                    cdx.EndSave();
                }catch(Exception)
                {
                    cdx.RollbackTransaction();
                    throw;
                }
            }
            public delegate void ProgressEventHandler(string msg);
            public event ProgressEventHandler Progress;

            protected string _status_preamble;
            protected string _status_postamble;

            /// <summary>
            /// Reports progress every 500 ms until the token is cancelled. Task.Delay then throws
            /// TaskCanceledException, and one last message carries the final counts.
            /// </summary>
            private async Task StatusFeedback(System.Threading.CancellationToken token)
            {
                try
                {
                    while (!token.IsCancellationRequested)
                    {
                        await Task.Delay(500, token);
                        Progress?.Invoke(GetStatusMessage());
                    }
                }
                catch (TaskCanceledException)
                {
                    Progress?.Invoke(GetStatusMessage());
                }
            }

            /// <summary>
            /// Example: with nothing produced it gives the preamble and postamble alone. With 1500
            /// produced and none consumed it gives "Trim Row 1,500 ". With 200 consumed it gives
            /// "Trim Row 200 of 1,500 ". The number format is culture-dependent, and
            /// _status_postamble is not assigned in these classes.
            /// </summary>
            protected virtual string GetStatusMessage()
            {
                if (ConsumeCount == 0)
                {
                    if (ProduceCount == 0)
                        return _status_preamble + " " + _status_postamble;
                    else
                        return string.Format("{0} Row {1:n0} {2}", _status_preamble, ProduceCount, _status_postamble);
                }
                else
                {
                    return string.Format("{0} Row {1:n0} of {2:n0} {3}", _status_preamble, ConsumeCount, ProduceCount, _status_postamble);
                }
            }

            /// <summary>
            /// A linked token source lets RunSync stop its own status loop without cancelling the
            /// caller's token, while a caller cancel still reaches every task.
            /// </summary>
            public bool RunSync(melredor.MelreDorContext dx, System.Threading.CancellationToken cancelToken = default(System.Threading.CancellationToken))
            {
                parentDDX = dx;
                var CTSource = CancellationTokenSource.CreateLinkedTokenSource(cancelToken);

                var TK = CTSource.Token;
                var channel = Channel.CreateUnbounded<T>();
                var writer = channel.Writer;
                var reader = channel.Reader;
                var TaskList = new List<Task>() { };
                // Both consumers read from one channel reader, so each key is delivered to exactly
                // one of them.
                for (int i = 0; i < 2; i++)
                {
                    TaskList.Add(Consumer(reader, TK));
                }
                TaskList.Add(Producer(writer, TK));

                Task StatusLooper = StatusFeedback(TK);

                // Throws OperationCanceledException if the caller's token fires, and
                // AggregateException if any task faults; Run catches these only when cancellation
                // was requested.
                Task.WaitAll(TaskList.ToArray(), cancelToken);
                // Completes the channel in case the producer never did, so no consumer is left
                // waiting.
                writer.TryComplete();
                // Cancelling the linked source ends the status loop, and its final report comes
                // before the Wait below returns.
                CTSource.Cancel();
                StatusLooper.Wait(cancelToken);
                return true;
            }
        }

        /// <summary>
        /// Trims one table's history table. The producer selects keys with enough rows, and each
        /// consumer collapses old rows or removes the history of deleted keys.
        /// </summary>
        class TrimTableHistoryProcessor<T> : KeyStreamProcessor<T>
        {
            string pkname;
            string hname;
            string table;
            int NToKeep;
            string historypkname;
            DateTimeOffset ClusterConsensusPoint;
            int DeleteCount = 0;
            int HistoryCount = 0;
            public bool RemoveHistoryForDeleted = false;
            /// <summary>
            /// Holds the keys whose consumer batch was rolled back by a deadlock, to be written
            /// into the channel again by the producer.
            /// </summary>
            public System.Collections.Concurrent.ConcurrentBag<T> ToRetry = new System.Collections.Concurrent.ConcurrentBag<T> { };

            /// <summary>
            /// Takes the base and history table names and key columns from the definition. The
            /// history key name is lowercased and used both in SQL and as a key into fetched rows.
            /// </summary>
            public TrimTableHistoryProcessor(ddTable tbldef, DateTimeOffset sd, int N)
            {
                table = tbldef.tblname;
                pkname = tbldef._global_primarykeycolumn._colname;
                hname = tbldef.HistoryChangeTable.tblname;
                ClusterConsensusPoint = sd;
                NToKeep = N;
                historypkname = tbldef.HistoryChangeTable._global_primarykeycolumn._colname.ToLowerInvariant();
                _status_preamble = "Trim";
            }


            /// <summary>
            /// Uses Firebird's ROWS 1 to read at most one row; the method returns true when the
            /// history table holds a row.
            /// </summary>
            public static bool HasAnyHistory(melredor.MelreDorContext ddx, ddTable tbldef)
            {
                string historytableName = tbldef.HistoryChangeTable.tblname;
                string sql = $"select 1 from {historytableName} rows 1";
                return ddx.getSQLvalue<long>(sql) == 1;
            }

            /// <summary>
            /// Scans the history table in a read-only, snapshot (Concurrency), no-wait Firebird
            /// transaction, grouping rows by key with a count.
            /// </summary>
            protected override async Task Producer(ChannelWriter<T> writer, CancellationToken token)
            {
                await Task.Yield();
                MelreDorContext ddx = Main.newMelreDorContext(this.parentDDX);
                try
                {
                    var FBtropt = new FirebirdSql.Data.FirebirdClient.FbTransactionOptions();
                    FBtropt.TransactionBehavior = FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Read | FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Concurrency | FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.NoWait;

                    ddx.BeginRead(false, FBtropt);

                    var select = $"SELECT {pkname} as pk,count(*) as RC FROM {hname} GROUP BY {pkname}";

                    var command = ddx.SQLCommand(select);
                    using (var reader = command.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            var pk = reader.GetFieldValue<T>(0);
                            var count = reader.GetFieldValue<long>(1);
                            // Example with NToKeep 2: a key with 3 history rows is queued and one
                            // with 2 is not, unless RemoveHistoryForDeleted is set, which queues
                            // every key.
                            if ((count > NToKeep) || RemoveHistoryForDeleted)
                            {
                                System.Threading.Interlocked.Increment(ref ProduceCount);
                                await writer.WriteAsync(pk, token);
                            }
                            // Stops the scan early on cancellation; the retry drain and completion
                            // below still run.
                            if (token.IsCancellationRequested)
                                break;
                        }
                    }
                    ddx.EndRead();
                    T itemtoretry;
                    // Writes back every key found in the retry bag at this point, after the scan
                    // has finished.
                    while (ToRetry.TryTake(out itemtoretry))
                    {
                        await writer.WriteAsync(itemtoretry, token);
                    }
                    // Completing the writer ends the consumers' ReadAllAsync loops once the
                    // channel is empty.
                    writer.Complete();
                }
                catch (Exception)
                {
                    // Rolls back the read transaction and completes the channel so the consumers
                    // stop waiting, then rethrows to fail RunSync's WaitAll.
                    ddx.RollbackTransaction();
                    writer.TryComplete();
                    throw;
                }
            }


            /// <summary>
            /// Each consumer works in its own write, snapshot, no-wait transaction. Apply mode and
            /// trim mode are entered again after every new transaction, so each batch runs under
            /// both.
            /// </summary>
            protected override async Task Consumer(ChannelReader<T> reader, CancellationToken token)
            {
                await Task.Yield();
                var cdx = Main.newMelreDorContext(parentDDX);
                var tropt = new FirebirdSql.Data.FirebirdClient.FbTransactionOptions();
                // these seem to have an effect on the odd deadlock
                // avoid that, use nowait
                tropt.TransactionBehavior = FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Write | FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Concurrency | FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.NoWait;

                List<T> ProcessedByThisConsumer = new List<T>() { };

                try
                {
                    cdx.BeginSave(false, false,null, tropt);
                    ReplicationETLBase.EnterApplyMode(cdx);
                    ReplicationETLBase.EnterTrimMode(cdx);

                    await foreach (var pk in reader.ReadAllAsync(token))
                    {
                        System.Threading.Interlocked.Increment(ref ConsumeCount);
                        ProcessedByThisConsumer.Add(pk);
                        ConsumeOne(cdx, pk);
                        // Commits and opens a new transaction once the list passes 1000 keys, so
                        // at most 1001 keys are uncommitted at once.
                        if (ProcessedByThisConsumer.Count > 1000)
                        {
                            // Commit every N and start a new transaction (keeps the transaction at bay)
                            // avoid deadlocks
                            cdx.EndSave();
                            ProcessedByThisConsumer.Clear();
                            cdx.BeginSave(false, false, null, tropt);
                            ReplicationETLBase.EnterApplyMode(cdx);
                            ReplicationETLBase.EnterTrimMode(cdx);
                        }
                        // After a cancelled break, the EndSave below commits the keys handled so
                        // far.
                        if (token.IsCancellationRequested)
                            break;
                    }
                    cdx.EndSave();
                    ProcessedByThisConsumer.Clear();
                }
                catch (DatabaseDeadlockException)
                {
                    // the keys handled since the last commit are rolled back and need to be retried
                    cdx.RollbackTransaction();
                    // The list holds only the keys since the last commit, which are exactly the
                    // ones this rollback undid. The consumer returns normally, so the deadlock
                    // does not fault WaitAll, but this consumer stops reading.
                    foreach (var x in ProcessedByThisConsumer)
                    {
                        // lets put these back so they can be retried
                        ToRetry.Add(x);
                    }
                    return;
                }
                catch (OperationCanceledException)
                {
                    // ReadAllAsync throws this when the token is cancelled. The open batch is
                    // rolled back and the consumer ends without rethrowing.
                    cdx.RollbackTransaction();
                }
                catch (Exception)
                {
                    cdx.RollbackTransaction();
                    throw;
                }
            }
            /// <summary>
            /// Adds the deleted-row and history-row counters to the base progress text.
            /// </summary>
            protected override string GetStatusMessage()
            {
                var baseMessage = base.GetStatusMessage();
                return string.Format("{0} [Deleted:{1:n0} HistoryCount:{2:n0}]", baseMessage, DeleteCount, HistoryCount);
            }

            /// <summary>
            /// The query ranks a key's history rows by c_modified, newest first. It returns the key
            /// when its newest action is 'D', the base table has no row for it, and that change is
            /// null-dated or older than the cutoff. For each returned key, absence from the base
            /// table is checked again before all of the key's history rows are deleted. DeleteCount
            /// grows once per key, not per row.
            /// </summary>
            private void DoRemoveHistoryForDeleted(melredor.MelreDorContext ddx, T pk)
            {

                string sqlGetDeletedKeys = $@"
with latest as (
select 
{pkname},C_ACTION,C_MODIFIED,
ROW_NUMBER() OVER (PARTITION BY {pkname} ORDER BY c_modified desc) rn
FROM {hname}                
WHERE {pkname} = @pk
),
SHOULDBE as (
select {pkname},C_ACTION,C_MODIFIED from latest WHERE rn = 1
)

select SHOULDBE.{pkname} from SHOULDBE
left join {table} ON {table}.{pkname} = SHOULDBE.{pkname}
WHERE SHOULDBE.C_ACTION = 'D'
AND {table}.{pkname} is null
AND (SHOULDBE.C_MODIFIED is null OR SHOULDBE.C_MODIFIED < @cutoff)
";



                var DeletedKeys = ddx.getSQLScalarValues<T>(sqlGetDeletedKeys, new { cutoff = ClusterConsensusPoint, pk });
                foreach (var d in DeletedKeys)
                {
                    if (!ddx.Exists(table, pkname, pk))
                    {
                        ddx.runSQL($@"DELETE FROM {hname} WHERE {pkname} = @pk", new { pk });
                        System.Threading.Interlocked.Increment(ref DeleteCount);
                    }
                }
            }

            protected override void ConsumeOne(melredor.MelreDorContext ddx, T pk)
            {

                // Get the all history rows in descending order
                // we want to keep the most recent N, which means consider everything beyond that (O(n))

                int KeepN = NToKeep;

                // Newest first, with the history key descending as a tie-break between equal
                // timestamps.
                string sqlHistoryRows = "select * from " + hname + " WHERE " + pkname + " = @pk order by c_modified desc," + historypkname + " desc";
                var rows = ddx.getSQLvalues(sqlHistoryRows, new { pk = pk });
                // HistoryCount totals the history rows read, across both consumers.
                Interlocked.Add(ref HistoryCount, rows.Count);
                if (rows.Count == 0)
                    return;

                // When the newest row is a delete and the flag is set, only the delete path runs.
                // Even if that path deletes nothing, for example because the delete is newer than
                // the cutoff, no trimming happens for this key.
                if ((string)rows.First()["c_action"] == "D" && RemoveHistoryForDeleted)
                {
                    DoRemoveHistoryForDeleted(ddx, pk);
                    return; // the D was the newest...already processed
                }

                // A key with at most NToKeep rows is left alone.
                if (rows.Count <= NToKeep)
                    return; // not enough to trim

                // Because the rows are newest first, this finds the newest existing 'T' row, which
                // is later compared with the merged row.
                Dictionary<string, object> TrimRow = null;
                // We want to keep the T (trimmed) row....because that will be needed to stop rolls
                // that involve base records that were deleted or otherwise outside of a histories scope.
                // so find the first T and save that as the replacement of last resort after we build our replacement
                foreach (var row in rows)
                {
                    if (TrimRow != null)
                        break;
                    if ((string)row["c_action"] == "T")
                    {
                        TrimRow = row;
                    }
                }

                // ok, we have our rows...in desc order...NEWEST first, 
                // we want to KEEP the first N if they are within our target range
                // meaning the oldest modified in that first N can't be older than our target range.
                // then we will go beyond that into the rest of the desc rows.
                // The first one is the starting point.  It has two roles.  The Oldest (L) and the Newest (F)
                //
                // The second one through the end L.Span(F) is technically 
                // not needed because once we arrive at origional values (I or U)
                // we have enough to do nuthin history wise
                // to stop a roll if we need to what needs beyond that is not needed
                // we don't know what the base value was earlier in that record
                //
                List<Dictionary<string, object>> candidates = new List<Dictionary<string, object>>();
                int c = 0;
                bool MergeTheRest = false;
                foreach (var row in rows)
                {
                    c++;
                    // A c_modified that is not an FbZonedDateTime, including null, becomes
                    // MinValue and so counts as older than any cutoff.
                    DateTimeOffset rowstamp = row["c_modified"] is FirebirdSql.Data.Types.FbZonedDateTime zmod ? FirebirdDatabase.ToDateTimeOffset(zmod) : DateTimeOffset.MinValue;
                    if ((ClusterConsensusPoint > rowstamp) && c > KeepN)
                    {
                        // only process everything after the first N, so L(2...)
                        // we don't really need this but we include it
                        // in case the A-value ends up further back than expected 
                        // by all nodes.
                        if (!MergeTheRest)
                        {
                            var action = (string)row["c_action"];

                            // ok, we've arrived to an important point in history
                            if (action == "U" || action == "I" || action == "T")
                            {
                                // this is our new lowest point
                                MergeTheRest = true;
                            }
                        }
                        else
                        {
                            candidates.Add(row);
                        }
                    }
                }
                // Nothing changes unless there are at least two candidates.
                if (candidates.Count > 1)
                {
                    // MergeHistory is given the key's full fetched row list, and its keys become
                    // the column list for the insert below.
                    var NewHistoryRow = ReplicationChangesApplyer.MergeHistory(rows, false);
                    var columns = NewHistoryRow.Keys.ToList();
                    bool NewHistoryRowExactFromCandidates = true;
                    if (TrimRow != null)
                    {
                        // we need all data columns to match...only in that case...leave the trim
                        var excluded = new string[] { "server_idno", "server_pk", "c_base", "pkm" };
                        foreach (var column in columns.Except(excluded).ToList())
                        {
                            if (ReplicationVerifyRemote.ValueToUniversalString(NewHistoryRow[column]) != ReplicationVerifyRemote.ValueToUniversalString(TrimRow[column]))
                            {
                                NewHistoryRowExactFromCandidates = false;
                                break;
                            }
                        }
                    }
                    else
                        NewHistoryRowExactFromCandidates = false;

                    // A new 'T' row is inserted when there is no 'T' row or it differs from the
                    // merged row. Its history key, server_idno, server_pk and c_base are nulled,
                    // and parameters are named after the columns.
                    if (!NewHistoryRowExactFromCandidates)
                    {

                        NewHistoryRow["c_action"] = "T";
                        NewHistoryRow[historypkname] = null;
                        NewHistoryRow["server_idno"] = null;
                        NewHistoryRow["server_pk"] = null;
                        NewHistoryRow["c_base"] = null;
                        string sql = "INSERT INTO " + hname + " (" + string.Join(",", columns.ToArray()) + ") VALUES (@" + string.Join(",@", columns.ToArray()) + ") RETURNING " + historypkname;

                        var newhistorypk = ddx.getSQLvalue(sql, NewHistoryRow);
                    }

                    // Each candidate is deleted by its history key; the first KeepN rows and the
                    // anchor remain.
                    foreach (var row in candidates)
                    {
                        ddx.runSQL($@"DELETE FROM {hname} WHERE {historypkname} = @pk", new { pk = row[historypkname] });
                        System.Threading.Interlocked.Increment(ref DeleteCount);
                    }
                }
            }

        }
    }



    /// <summary>
    /// Database setup and inspection utilities that share the base class's connection info.
    /// </summary>
    public class DatabaseHelpers : ReplicationETLBase
    {

        public static DatabaseHelpers Instance(AppCore.DatabaseConnectionInfo dci)
        {
            return new DatabaseHelpers(dci);
        }

        public DatabaseHelpers(AppCore.DatabaseConnectionInfo dci) : base(dci)
        {
        }


        /// <summary>
        /// Returns at once if the database file already exists. Otherwise the database is copied
        /// from a cached template or built by ddSync, and then the server number and a nexus server
        /// row are written.
        /// </summary>
        public void CreateV3(int servernumber, string databaseID, bool CacheTemplate = true, Action<string> cb = null, bool NewForCloudSync = false)
        {
            if (cb == null) cb = new Action<string>((string m) => { Console.WriteLine(m); });
            FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder csb = _databaseConnectionInfo.GetConnectionStringBuilder();
            if (System.IO.File.Exists(csb.Database))
            {
                return;
            }


            System.IO.FileInfo fi = new System.IO.FileInfo(csb.Database);
            // The template sits next to the database file, and its name embeds the text True or
            // False for NewForCloudSync and the schema version, so each combination caches
            // separately.
            string srcfn = System.IO.Path.Combine(fi.DirectoryName, $"v3-{NewForCloudSync}-{DataSchema.dbversioning.DBversion}-blank.tpl");

            if (System.IO.File.Exists(srcfn) & CacheTemplate)
            {
                cb($"Copying template {srcfn} to " + csb.Database);
                System.IO.File.Copy(srcfn, csb.Database);
            }
            else
            {
                // this will create our db.
                DataSchema.ddSync dks = new DataSchema.ddSync("cloud1", csb);
                // Forwards schema progress to the callback as "perc% msg".
                dks.Progress += new DataSchema.ddSync.ProgressEventHandler((int perc, string msg) => { cb($"{perc}% {msg}"); }); ;
                if (NewForCloudSync)
                {
                    dks.CreateDB(servernumber, databaseID, true, false);  // false so that node progress is cloned from our
                }
                else {
                    dks.CreateDB(servernumber, databaseID, true, true); // don't clone, generate a new NodeProgress that disconnects from our.
                }
                dks.Cleanup();

                // Caches the newly built database as the template, overwriting any older one. Copy
                // failures are ignored, so creation still succeeds.
                if (CacheTemplate)
                {
                    try
                    {
                        System.IO.File.Copy(csb.Database, srcfn, overwrite: true);
                    }
                    catch (Exception ex)
                    {
                    }
                }

            }
            cb($"Setting servernumber:{servernumber} databaseID:{databaseID}");
            MelreDorContext bdx = this.GetBDX();
            // core_server is updated only when CacheTemplate is true, while the core_nexus_server
            // row below is always inserted.
            if (CacheTemplate)
            {
                bdx.runSQL($@"UPDATE core_server SET serverno=@serverno,databaseid=@databaseid,cloud_enabled=@cloud_enabled ", new { serverno = servernumber, databaseid = databaseID, cloud_enabled = false });
            }
            string machine = "";
            try
            {
                machine = System.Environment.MachineName;
            }
            catch (Exception ex)
            {
                // Falls back to "Local" if reading the machine name throws.
                machine = "Local";
            }
            bdx.runSQL($@"INSERT INTO core_nexus_server (globalserverno,nickname) VALUES (@serverno,@nickname)", new { serverno = servernumber, nickname = machine });
            bdx.Dispose();
        }


        /// <summary>
        /// Builds an app context for another database file. The database name is the file name with
        /// its extension text removed, so "data.fdb" gives "data". The app is started before the
        /// context is created.
        /// </summary>
        public MelreDorContext GetDDXForFile(string dbfn)
        {
            var csb = this._databaseConnectionInfo.WithDatabase(dbfn).GetConnectionStringBuilder();
            System.IO.FileInfo fi = new System.IO.FileInfo(dbfn);

            var appClass = new AppCore.AppClass(new BackendServiceClient.API.LoginResponse
            {
                ConnectionString = csb.ToString(),
                DatabaseName = fi.Name.Replace(fi.Extension, ""),
                ServerName = "localhost"
            });
            appClass.Start();
            return new MelreDorContext(appClass, csb.ToString());

        }


        /// <summary>
        /// Order: wait for exclusive use, sync the schema, reset generators in their own
        /// transaction, then bring the database online.
        /// </summary>
        public static void ActivateDB(FirebirdSql.Data.FirebirdClient.FbConnectionStringBuilder csb)
        {
            DataSchema.ddSync dks = new DataSchema.ddSync("cloud1", csb);
            dks.Progress += new DataSchema.ddSync.ProgressEventHandler((int perc, string msg) => { Console.WriteLine("{0}% {1}", perc, msg); }); ;
            dks.WaitForExclusiveUse();
            dks.Sync();
            dks.BeginTransaction();
            dks.ResetGenerators();
            dks.CommitTransaction();
            dks.BringOnline();
        }

        /// <summary>
        /// Turns off Firebird forced writes for the given file through the services API.
        /// </summary>
        public void SetForcedWriteOff(string dbfn)
        {
            var csb = this._databaseConnectionInfo.WithDatabase(dbfn).GetConnectionStringBuilder();
            FirebirdSql.Data.Services.FbConfiguration fbc = new FirebirdSql.Data.Services.FbConfiguration(csb.ToString());
            fbc.SetForcedWrites(false);
        }

        /// <summary>
        /// An inclusive range of key values. Span is End minus Begin, so a range holding one key
        /// has Span 0.
        /// </summary>
        public class PkRange
        {
            public long Begin;
            public long End;

            public long Span { get { return End - Begin; } }

            public override string ToString()
            {
                return $"{Begin} to {End} ({Span})";
            }
        }

        /// <summary>
        /// Splits the sorted distinct key values into runs, cutting at any gap or once Span reaches
        /// 1000. Example: keys 5,6,7,10,11 give "5 to 7 (2)" and "10 to 11 (1)". Consecutive keys 5
        /// to 1010 give 5 to 1005, then 1006 to 1010. With no keys the result is one range, 0 to 0.
        /// </summary>
        public static List<PkRange> ContiguousPkRanges(melredor.MelreDorContext ddx, ddTable tbldef)
        {
            string historyname = tbldef.HistoryChangeTable.tblname;
            string historypkname = tbldef._global_primarykeycolumn._colname.ToLowerInvariant();
            List<long> allPks = ddx.getSQLScalarValuesLong($"SELECT {historypkname} FROM {historyname} group by {historypkname}");
            allPks.Sort();

            List<PkRange> PkRanges = new List<PkRange>();

            int MAX_SPAN = 1000; // give us a break every 1000

            // The starting 0 to 0 range is treated as a dummy and is not added when the first
            // split happens.
            PkRange range = new PkRange { Begin = 0, End = 0 };
            foreach (long pk in allPks)
            {
                if (((pk - range.End) > 1) || (range.Span >= MAX_SPAN))
                {
                    // new elem
                    if (range.Begin + range.End != 0) // first one is a dummy
                    {
                        // ok...close this last one off
                        PkRanges.Add(range); // put that back on
                    }
                    range = new PkRange { Begin = pk };
                }
                range.End = pk;
            }
            PkRanges.Add(range); // put that back on

            return PkRanges;
        }
    }
}
