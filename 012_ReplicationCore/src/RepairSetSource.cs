/*
 * Builds a repair file: for each table and primary key in a RepairSetRequest, it reads every
 * history row for that key, merges them into one row and streams it to a
 * RepairSetFileFormatV1Writer. All reads share one read-only Firebird transaction, and the request
 * header, table headers, rows and end-of-file marker are written in that order. A Firebird error
 * with SQLSTATE 40001 makes the whole extract start again, up to three attempts in all. The
 * remaining classes hold the format's marker string, version, page type codes and per-table index
 * maps.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;

using AppCore;

using FirebirdSql.Data.FirebirdClient;

namespace ReplicationCore
{
    public class RepairSet : ReplicationETLBase
    {
        public RepairSet(DatabaseConnectionInfo dci) : base(dci) { }


        /// <summary>
        /// RetryCount counts attempts already made; callers normally leave it at 0. The result is
        /// Fail after too many retries, NoChanges when no requested key had history rows, and
        /// Normal otherwise. Other failures, including cancellation, are thrown wrapped in an
        /// Exception whose message starts with "Extract RepairSet Failed".
        /// </summary>
        public ReplicationSource.ExtractChangesResult ExtractRepairSet(string ToFile, RepairSetRequest request, int RetryCount = 0, CancellationToken cancellationToken = default(CancellationToken))
        {
            var result = new ReplicationSource.ExtractChangesResult();

            using (ReplicationActivitySource.StartActivity("ExtractChanges", System.Diagnostics.ActivityKind.Internal))
            {
                // Example: attempts run with RetryCount 0, 1 and 2, and a fourth call with 3
                // returns Fail without touching the database.
                if (RetryCount > 2)
                    return result.Fail();

                var swTables = new Stopwatch();
                swTables.Restart();

                var csb = _databaseConnectionInfo.GetConnectionStringBuilder();
                var sync = ReplicationETLBase.GetSharedSync();

                swTables.Restart();

                // A retry writes to the same path, so any partial file from a failed attempt is
                // removed first.
                if (File.Exists(ToFile))
                    File.Delete(ToFile);

                // One consistent, read-only transaction gives every table the same snapshot.
                // NoWait makes a lock conflict fail at once instead of blocking, which feeds the
                // retry path below.
                var xferChangesOptions = new FbTransactionOptions { TransactionBehavior = FbTransactionBehavior.Consistency | FbTransactionBehavior.NoWait | FbTransactionBehavior.Read };

                using (var cn = new FbConnection(csb.ToString()))
                {
                    long TotalRowCount = 0;

                    cn.Open();
                    using (var transaction = cn.BeginTransaction(xferChangesOptions))
                    {
                        try
                        {
                            using (var sr = new RepairSetFileFormatV1Writer(ToFile))
                            {
                                swTables.Restart();

                                // The request is written before any table, so the file records
                                // what was asked for even when no rows are found.
                                sr.WriteRequest(request);

                                var tableCounter = 0;
                                var totalTables = request.Tables.Count;

                                foreach (var requestTable in request.Tables)
                                {
                                    cancellationToken.ThrowIfCancellationRequested();

                                    tableCounter++;

                                    var hsrcTable = sync.GetTableByName(requestTable.Name);

                                    // Names the shared sync does not know, and tables without a
                                    // history table, are skipped silently and add no page to the
                                    // file.
                                    if (hsrcTable == null) continue;

                                    var hsrc = hsrcTable.HistoryChangeTable;

                                    if (hsrc == null) continue;

                                    var dsSource = new TableSource(hsrc);
                                    dsSource.FinPrep();
                                    dsSource.MasterTablePK = hsrcTable._global_primarykeycolumn._colname;
                                    dsSource.MasterTable = hsrcTable.tblname;

                                    // firstChange delays writing the table header until the first
                                    // key that has history rows, so tables with no matching rows
                                    // leave no trace in the file.
                                    var firstChange = false;
                                    var rowCounter = 0;
                                    var totalRowCount = requestTable.Rows.Count;
                                    // Column order here fixes the SELECT order, so reader field i
                                    // always lines up with dsSource.Columns[i] in the loops below.
                                    var columnList = string.Join(",", dsSource.Columns.Select(row => row.Name));

                                    var cmdStatus = $"Repairset Extract ({tableCounter}/{totalTables}) [{dsSource.Name}]";

                                    SetStatus(cmdStatus);

                                    using (var cmdData = cn.CreateCommand())
                                    {
                                        cmdData.Transaction = transaction;
                                        cmdData.CommandType = System.Data.CommandType.Text;

                                        // Newest changes come first, with the history table's own
                                        // key breaking ties on equal c_modified, so multiRows[0]
                                        // is the latest change for the key.
                                        cmdData.CommandText = $@"select {columnList} from {dsSource.Name} WHERE {dsSource.MasterTablePK} = @pk ORDER BY c_modified desc,{hsrcTable.HistoryChangeTable._global_primarykeycolumn._colname} desc";

                                        FbParameter pkParameter = null;

                                        // Only IDENTITY keys (bound as BigInt) and GUID keys
                                        // (bound as VarChar) are supported. Any other type throws,
                                        // and the general catch below wraps it.
                                        if (hsrcTable._global_primarykeycolumn._type == DataSchema.ddTypes.IDENTITY)
                                            pkParameter = cmdData.Parameters.Add("pk", FbDbType.BigInt);
                                        else if (hsrcTable._global_primarykeycolumn._type == DataSchema.ddTypes.GUID)
                                            pkParameter = cmdData.Parameters.Add("pk", FbDbType.VarChar);
                                        else
                                            throw new Exception($"Unhandled PK type - {dsSource.Name} {dsSource.MasterTablePK} {hsrcTable._global_primarykeycolumn._type}");

                                        // The same command and parameter are reused for every key,
                                        // changing only the parameter value each time.
                                        foreach (var row in requestTable.Rows)
                                        {
                                            cancellationToken.ThrowIfCancellationRequested();

                                            pkParameter.Value = row.pk;

                                            List<Dictionary<string, object>> multiRows = new List<Dictionary<string, object>>();
                                            using (var dr = cmdData.ExecuteReader())
                                            {
                                                while (dr.Read())
                                                {
                                                    var newRow = new Dictionary<string, object>(dr.FieldCount);
                                                    for (int i = 0, l = dr.FieldCount - 1; i <= l; i++)
                                                    {
                                                        // must use ToLowerInvariant because Linq Expressions always are looking for lower case invariant names
                                                        var colName = dsSource.Columns[i].Name.ToLowerInvariant();

                                                        if (dr.IsDBNull(i))
                                                            newRow[colName] = null;
                                                        else
                                                            newRow[colName] = dr.GetValue(i);
                                                    }
                                                    multiRows.Add(newRow);
                                                }
                                            }

                                            // A key with no history rows writes nothing and does
                                            // not move the row counter or the progress figures.
                                            if (multiRows.Count == 0)
                                                continue;   // continue on foreach (var row in requestTable.Rows)

                                            var firstRow = multiRows[0];

                                            // The merged row takes c_action and c_modified from
                                            // the newest history row, overwriting whatever the
                                            // merge produced for those two columns.
                                            var finalHistoryRow = ReplicationChangesApplyer.MergeHistory(multiRows, false);

                                            finalHistoryRow["c_action"] = firstRow["c_action"];
                                            finalHistoryRow["c_modified"] = firstRow["c_modified"];

                                            // Nulling these lets a large history set be collected
                                            // before the next key is read.
                                            multiRows = null;
                                            firstRow = null;

                                            var packVals = new List<dynamic>(dsSource.Columns.Count);

                                            // Values are packed in dsSource.Columns order, the
                                            // same order the table header was written in, so the
                                            // row needs no column names.
                                            for (int i = 0, l = dsSource.Columns.Count - 1; i <= l; i++)
                                            {
                                                var colName = dsSource.Columns[i].Name.ToLowerInvariant();
                                                packVals.Add(finalHistoryRow[colName]);
                                            }

                                            finalHistoryRow = null;

                                            if (!firstChange)
                                            {
                                                sr.WriteTable(dsSource);
                                                firstChange = true;
                                            }

                                            sr.WriteRow(packVals);
                                            TotalRowCount++;

                                            rowCounter++;

                                            // Progress is reported at most about every 500 ms. For
                                            // example, 50 of 200 rows gives "Row 50 of 200" plus
                                            // the percentage from Utils.PercentageOfTotal.
                                            if (swTables.Elapsed.TotalMilliseconds > 500d)
                                            {
                                                var percentageDone = Utils.PercentageOfTotal(rowCounter, totalRowCount);
                                                SetStatus($"{cmdStatus} Row {rowCounter} of {totalRowCount} {percentageDone:n1}%");
                                                swTables.Restart();
                                            }
                                        }
                                    }

                                    SetStatus($"{cmdStatus} {rowCounter} Rows");
                                }

                                // The end marker is written only after every table has finished;
                                // an exception skips it.
                                sr.WriteEndOfFile();
                            }

                            // The file is complete and closed before the commit; the commit itself
                            // only ends the read transaction.
                            transaction.Commit();

                            // A zero total still leaves a valid file holding the request and the
                            // end marker.
                            if (TotalRowCount == 0)
                            {
                                SetStatus("No Table Changes");
                                return result.NoChanges();
                            }
                        }
                        catch (FbException fbex)
                        {
                            transaction.Rollback();

                            // A 40001 error (serialization failure) triggers another attempt. The
                            // sleep grows with the attempt number: 0 ms, then 500 ms, then 1000
                            // ms. This connection stays open until the nested call returns.
                            if (fbex.SQLSTATE == "40001")
                            {
                                SetStatus("retry");
                                Thread.Sleep(RetryCount * 500);
                                return ExtractRepairSet(ToFile, request, RetryCount + 1, cancellationToken);
                            }
                            else
                            {
                                // An exception thrown inside this catch block is not caught by the
                                // sibling catch below, so it reaches the caller wrapped only once.
                                throw new Exception($"Extract RepairSet Failed - {fbex.Message}", fbex);
                            }
                        }
                        catch (Exception ex)
                        {
                            // This catch also receives OperationCanceledException from the
                            // cancellation checks, so cancellation reaches the caller wrapped in a
                            // plain Exception.
                            transaction.Rollback();
                            throw new Exception($"Extract RepairSet Failed - {ex.Message}", ex);
                        }
                    }
                }


                return result.Normal();
            }
        }
    }

    public class RepairSetFileFormat
    {
        /// <summary>
        /// Because this is a const, its value is copied into any assembly that references it at
        /// compile time.
        /// </summary>
        public const string MagicByteStart = "SI-REPAIR";
    }


    public class RepairSetFileFormatV1
    {
        public static readonly ushort FormatVersion = 1;

        /// <summary>
        /// Every member has an explicit value, so reordering the members does not change their
        /// numbers. Row is 0 and is not the first member listed.
        /// </summary>
        public enum PageTypeEnum : int
        {
            TableSource = 1,
            Row = 0,
            EndFile = 2,

            RepairSetRequest = 3,

            LongIndexes = 4,
            StringIndexes = 5,
            IndexStart = 6
        }


        /// <summary>
        /// Each table's long keys map to long values, alongside the table's name and start
        /// position.
        /// </summary>
        public class TableIndexLong
        {
            public string TableName { get; set; }
            public long TableStart { get; set; }
            public Dictionary<long, long> IndexLong { get; set; } = new Dictionary<long, long>();
        }

        /// <summary>
        /// This is the same shape as TableIndexLong, but with string keys.
        /// </summary>
        public class TableIndexString
        {
            public string TableName { get; set; }
            public long TableStart { get; set; }
            public Dictionary<string, long> IndexString { get; set; } = new Dictionary<string, long>();
        }
    }
}
