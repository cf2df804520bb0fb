/*
 * Streams the rows of one source table from a Firebird database, row by row, to whoever listens on
 * RowData. Run chooses a reading path from Modus and the request: a whole-table read, a read of
 * listed primary keys, or a change read filtered per server number followed by key reads for
 * missing history. Every path uses the caller-supplied Connection and Transaction, turns database
 * nulls into plain nulls, bumps ReadCount and reports throughput through Progress. Connection,
 * Transaction and source must be set before Run is called.
 */
using DataSchema.Firebird;
using FirebirdSql.Data.FirebirdClient;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;

namespace ReplicationCore
{
    public class ReplicationSourceTable
    {
        public enum ModusEnum
        {
            Full,
            Changes
        }
        /// <summary>
        /// Full reads the table whole or by rebuild keys; Changes, the default, reads rows filtered
        /// by what the requesting side reports as last received.
        /// </summary>
        public ModusEnum Modus = ModusEnum.Changes;
        public TableSource source = new TableSource();
        /// <summary>
        /// Incremented atomically once per raised row on every path; nothing in this class resets
        /// it, so it keeps counting across repeated Run calls.
        /// </summary>
        public int ReadCount;
        /// <summary>
        /// Used as given: this class neither opens nor closes the connection, and every command it
        /// creates is bound to Transaction.
        /// </summary>
        public FbConnection Connection;
        public FbTransaction Transaction;

        public delegate void ProgressEventHandler(string msg);
        public event ProgressEventHandler Progress;
        protected void SetStatus(string msg)
        {
            Progress?.Invoke(msg);
        }

        public delegate void RowDataEventHandler(List<object> value);
        /// <summary>
        /// Raised once per row with values in source.Columns order and nulls as null; a new list is
        /// allocated for each row, so a handler may keep it.
        /// </summary>
        public event RowDataEventHandler RowData;

        /// <summary>
        /// Fetches rows key by key with one prepared statement whose pk parameter is rebound on
        /// each pass. The first key seeds the parameter so the command can be prepared before the
        /// loop, which is why an empty list must return first. Read counts keys, not rows: a key
        /// with no row still advances the progress figure, and a key matching several rows raises
        /// RowData for each.
        /// </summary>
        private void RunModeSelected(List<string> PrimaryKeys)
        {
            if (PrimaryKeys.Count == 0) return;
            var ColumnNames = string.Join(",", source.Columns.Select(row => row.Name));
            var PK = source.MasterTablePK;
            int Read = 0;
            var MaxRead = PrimaryKeys.Count;
            uint RecordCount = 0;
            var sw = new Stopwatch();
            sw.Start();
            using (var cmd = Connection.CreateCommand())
            {
                cmd.Transaction = Transaction;
                cmd.CommandType = System.Data.CommandType.Text;
                // Table and column names are concatenated into the SQL text; only the key value
                // travels as a parameter.
                cmd.CommandText = "select " + ColumnNames + " from " + source.Name + " WHERE " + PK + " = @pk";
                var pkParameter = cmd.Parameters.Add("pk", PrimaryKeys.First());
                cmd.Prepare();
                foreach (var currentkey in PrimaryKeys)
                {
                    Read += 1;
                    RecordCount += 1;
                    // Reports at most about every 200 ms. rps is keys since the last report over
                    // elapsed seconds, rounded up: 45 keys in 0.21 s gives ceil(214.3) = 215. The
                    // counter and stopwatch then restart.
                    if (sw.Elapsed.TotalMilliseconds > 200)
                    {
                        var rps = (int)Math.Ceiling(RecordCount / sw.Elapsed.TotalSeconds);
                        SetStatus(string.Format("Extract {0} Read {1} of {2} [RPS:{3}]", source.Name, Read, MaxRead, rps));
                        sw.Restart();
                        RecordCount = 0;
                    }
                    pkParameter.Value = currentkey;
                    using (FbDataReader reader = cmd.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            var Values = new List<object>(reader.FieldCount);
                            for (int i = 0; i <= reader.FieldCount - 1; i++)
                            {
                                // DBNull is mapped to null, so handlers never see the provider's
                                // null marker.
                                if (reader.IsDBNull(i))
                                {
                                    Values.Add(null);
                                }
                                else
                                {
                                    Values.Add(reader.GetValue(i));
                                }
                            }
                            RowData?.Invoke(Values);
                            Interlocked.Increment(ref ReadCount);
                        }
                    }
                }
            }
        }
        /// <summary>
        /// Rebuild path: the key list is looked up under source.MasterTable in RebuildTables, not
        /// under source.Name.
        /// </summary>
        private void RunModeSelected(ReplicationRequest requestfrom)
        {
            var PrimaryKeys = requestfrom.RebuildTables[source.MasterTable];
            RunModeSelected(PrimaryKeys);
        }

        /// <summary>
        /// Runs a single unfiltered select over every configured column. Progress is throttled to
        /// roughly every 500 ms and shows a running total with no known maximum.
        /// </summary>
        private void RunModeFull()
        {
            var ColumnNames = string.Join(",", source.Columns.Select(row => row.Name));
            using (var cmd = Connection.CreateCommand())
            {
                cmd.Transaction = Transaction;
                cmd.CommandType = System.Data.CommandType.Text;
                cmd.CommandText = string.Format("select {1} from {0}", source.Name, ColumnNames);
                using (FbDataReader reader = cmd.ExecuteReader())
                {
                    var sw = new Stopwatch();
                    sw.Start();
                    uint ReadTotal = 0;
                    uint RecordCount = 0;
                    while (reader.Read())
                    {
                        ReadTotal += 1;
                        RecordCount += 1;
                        if (sw.Elapsed.TotalMilliseconds > 500)
                        {
                            var rps = (int)Math.Ceiling(RecordCount / sw.Elapsed.TotalSeconds);
                            SetStatus(string.Format("Extract Full {0} Read {1} [RPS:{2}]", source.Name, ReadTotal, rps));
                            sw.Restart();
                            RecordCount = 0;
                        }
                        var Values = new List<object>(reader.FieldCount);
                        for (int i = 0; i <= reader.FieldCount - 1; i++)
                        {
                            if (reader.IsDBNull(i))
                            {
                                Values.Add(null);
                            }
                            else
                            {
                                Values.Add(reader.GetValue(i));
                            }
                        }
                        RowData?.Invoke(Values);
                        Interlocked.Increment(ref ReadCount);
                    }
                }
            }
        }

        /// <summary>
        /// Builds one select whose WHERE is an OR of per-server filters, with parameters suffixed
        /// by server number. Filtering happens only when servernos is non-empty and the SQL text
        /// contains c_modified; otherwise the whole table is read. A server with entries for
        /// source.MasterTable is limited to rows past its last changeset PK or last modification
        /// time. A server without such entries gets only a server_idno match, so all of its rows
        /// are read.
        /// </summary>
        private void RunModeChanges(
            ReplicationRequest requestfrom,
            List<int> servernos
            )
        {


            using (var cmd = Connection.CreateCommand())
            {
                cmd.Transaction = Transaction;
                cmd.CommandType = System.Data.CommandType.Text;
                var ColumnNames = string.Join(",", source.Columns.Select(row => row.Name));
                var SqlCommand = string.Format("select {1} from {0}", source.Name, ColumnNames);

                List<string> wheres = new List<string>();
                bool HasServerPK = false;
                // This is a substring test on the generated SQL, so any column or table name
                // containing server_pk turns on the changeset-PK filter.
                if(SqlCommand.Contains("server_pk")) HasServerPK = true;

                if (servernos != null && servernos.Count > 0 && SqlCommand.Contains("c_modified"))
                {
                    List<string> Filters = new List<string>(servernos.Count);
                    
                    // Set when any received change, for any table, has a changeset PK above zero.
                    // When it is set and the table has server_pk, the c_modified filter is dropped
                    // for every server.
                    bool HasAnyServerPk = false;
                    
                    // Groups received changes by server number. A server becomes a key even when
                    // none of its entries are for this table; its list stays empty and later
                    // counts as not found.
                    var Lookup = new Dictionary<int, List<ReplicationRequest.LastChange>>();
                    foreach (var requestChange in requestfrom.LastReceivedChanges)
                    {
                        if (HasAnyServerPk == false && requestChange.lastchangesetPK>0)
                        {
                            HasAnyServerPk = true;
                        }
                        if (Lookup.TryGetValue(requestChange.serverno, out var listOfChanges) == false)
                        {
                            listOfChanges = new List<ReplicationRequest.LastChange>();
                            Lookup[requestChange.serverno] = listOfChanges;
                        }
                        if (string.Equals(requestChange.tablename,source.MasterTable,StringComparison.Ordinal))
                            listOfChanges.Add(requestChange);
                    }

                    foreach (var currentServerNo in servernos)
                    {
                        bool Found = false;
                        if (Lookup.TryGetValue(currentServerNo, out var Changes))
                        {
                            foreach (var requestChange in Changes)
                            {
                                var filt = string.Format("server_idno = @server_idno{0}", requestChange.serverno);
                                try
                                {
                                    // Parameter names end in the server number, so two entries for
                                    // one server and this table collide. The ArgumentException is
                                    // rethrown with the request and server list attached in Data.
                                    cmd.Parameters.AddWithValue(string.Format("server_idno{0}", requestChange.serverno), requestChange.serverno);
                                }catch(ArgumentException arg)
                                {
                                    throw new Exception("Parameter Already Added; Table:" + requestChange.tablename + " "+arg.Message)
                                    {
                                        Data =
                                        {
                                            { "requestfrom", requestfrom},
                                            { "servernos", servernos}
                                        }
                                    };
                                }
                                bool UseCmodified = true;
                                if (HasServerPK)
                                {
                                    filt += string.Format(" AND server_pk > @server_pk{0}", requestChange.serverno);
                                    cmd.Parameters.AddWithValue(string.Format("server_pk{0}", requestChange.serverno), requestChange.lastchangesetPK);
                                    if(HasAnyServerPk)
                                        UseCmodified = false;
                                }
                                // The time filter subtracts TimeSkewMinutes from lastmod: 10:00
                                // with a skew of 5 gives c_modified >= 09:55.
                                if(UseCmodified)
                                { 
                                    filt += string.Format(" AND c_modified >= @lastmodified{0}", requestChange.serverno);
                                    try
                                    {
                                        cmd.Parameters.AddWithValue(
                                            string.Format("lastmodified{0}", requestChange.serverno),
                                            DataSchema.FirebirdDatabase.AutoCast(requestChange.lastmod.AddMinutes(requestfrom.TimeSkewMinutes*-1))
                                            );
                                    }catch(ArgumentException arg)
                                    {
                                        throw new Exception("Parameter Already Added; Table:" + requestChange.tablename + " " + arg.Message)
                                        {
                                            Data =
                                            {
                                                { "requestfrom", requestfrom},
                                                { "servernos", servernos}
                                            }
                                        };
                                    }
                                }
                                Filters.Add("(" + filt + ")");
                                Found = true;
                            }

                        }
                        // That server had no entry for this table, so there is no lower bound and
                        // every row of that server is read.
                        if (Found == false)
                        {
                            var filt = string.Format("server_idno = @server_idno{0}", currentServerNo);
                            cmd.Parameters.AddWithValue(string.Format("server_idno{0}", currentServerNo), currentServerNo);
                            Filters.Add("(" + filt + ")");
                        }
                    }
                    // Example for servernos [1,2], with a positive changeset PK for server 1 and
                    // server_pk in use: ((server_idno = @server_idno1 AND server_pk > @server_pk1)
                    // OR (server_idno = @server_idno2)).
                    wheres.Add("(" + string.Join(" OR ", Filters) + ")");
                }
                if (wheres.Count > 0)
                    SqlCommand += " WHERE " + string.Join(" AND ", wheres);
                cmd.CommandText = SqlCommand;

                using (FbDataReader reader = cmd.ExecuteReader())
                {
                    var sw = new Stopwatch();
                    sw.Start();
                    long ReadTotal = 0;
                    uint RecordCount = 0;
                    while (reader.Read())
                    {
                        ReadTotal += 1;
                        RecordCount += 1;
                        if (sw.Elapsed.TotalMilliseconds > 200)
                        {
                            var rps = (int)Math.Ceiling(RecordCount / sw.Elapsed.TotalSeconds);
                            SetStatus(string.Format("Extract {0} Read {1} [RPS:{2}]", source.Name, ReadTotal, rps));
                            sw.Restart();
                            RecordCount = 0;
                        }
                        var Values = new List<object>(reader.FieldCount);
                        for (int i = 0; i <= reader.FieldCount - 1; i++)
                        {
                            if (reader.IsDBNull(i))
                            {
                                Values.Add(null);
                            }
                            else
                            {
                                Values.Add(reader.GetValue(i));
                            }
                        }

                        RowData?.Invoke(Values);
                        Interlocked.Increment(ref ReadCount);
                    }
                }
            }
        }



        /// <summary>
        /// Rows are pushed through RowData synchronously on the calling thread, so Run returns only
        /// after every handler call has finished.
        /// </summary>
        public void Run(ReplicationRequest requestfrom, List<int> servernos)
        {
            switch (Modus)
            {
                case ModusEnum.Full:
                    // In Full mode a Rebuild request narrows the read to the listed keys; any
                    // other request type reads the whole table.
                    if (requestfrom.ReplicationType == ReplicationRequestTypes.Rebuild)
                    {
                        RunModeSelected(requestfrom);
                    }
                    else
                    {
                        RunModeFull();
                    }
                    break;
                case ModusEnum.Changes:
                    RunModeChanges(requestfrom, servernos);
                    // After the change read, keys reported as missing history for this master
                    // table are read again by key. A row matched by both reads is raised twice.
                    foreach(var item in requestfrom.MissingHistory)
                    {
                        if(item.TableName == source.MasterTable)
                        {
                            RunModeSelected(item.Keys);
                        }
                    }

                    break;
                default:
                    throw new Exception("Unknown Modus");
            }
        }

    }
}
