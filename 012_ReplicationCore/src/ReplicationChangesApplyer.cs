/*
 * Brings master tables in line with their history change tables. For each sync-enabled or
 * explicitly requested table it finds keys whose newest history row disagrees with the master row,
 * merges each key's history into one row, and then deletes, inserts or updates the master record.
 * Run drives everything: it builds a TableQ of TableTodo entries, then commits sessions that grow
 * in blocks of 100 keys per table up to about 5000 keys. When a foreign key blocks a write, Run
 * calls Resurrector, which writes an 'R' history row for the deleted parent, queues the parent at
 * the front of the session queue and, through ResurrectDependants, cascades to child rows.
 * MergeHistory, ExtractChangesBoth and ExtractChanges are the dictionary helpers that fold history
 * rows together and diff them against the master row. A deadlock rolls the session back and
 * requeues its keys, rethrowing on the fourth in a row; a second transaction then updates the
 * consensus point and the optional stock work.
 */
using AppCore;
using DataSchema;
using melredor;
using melredor.App;
using melredor.Stock;
using FirebirdSql.Data.Types;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading;

namespace ReplicationCore
{
    // Applies queued history table changes to the master tables
    public class ReplicationChangesApplyer : ReplicationETLBase
    {
        /// <summary>
        /// When true, LogVerboseStatus also reports per-column update values, dependant key
        /// lookups, version counts above 1000 and the time spent determining keys; when false those
        /// messages are dropped.
        /// </summary>
        public bool Verbose;
        /// <summary>
        /// Progress prefix rebuilt for every key in Run from the table, the percentages and the
        /// key. LogStatus puts it before every message. It is reset to empty before each commit, so
        /// the commit and later messages do not carry the last key.
        /// </summary>
        private string _StatusPreamble = string.Empty;
        /// <summary>
        /// Optional explicit work list. When it is empty, Run processes every sync-enabled table
        /// and queries the keys itself. When it holds entries, Run queues only their MasterTable
        /// names and copies keys from their PrimaryKeys instead of querying.
        /// </summary>
        public List<TableSource> TablesToDo = new List<TableSource>();
        /// <summary>
        /// All table definitions loaded by Run. ResurrectDependants and the missing-history cleanup
        /// scan it for foreign keys that point back at a given table. It stays empty until Run
        /// loads it, so dependants can only be found once Run has started.
        /// </summary>
        private List<ddTable> Alltabledefs = new List<ddTable>();

        /// <summary>
        /// Only passes the connection info to the base class; table definitions and the database
        /// context are fetched inside Run.
        /// </summary>
        public ReplicationChangesApplyer(DatabaseConnectionInfo dci) : base(dci)
        {
        }

        /// <summary>
        /// Appends a new TableSource for the name to TablesToDo and returns it so the caller can
        /// add primary keys. Duplicate names are not merged here.
        /// </summary>
        public TableSource AddTableToDo(string tblname)
        {
            var t = new TableSource(tblname);
            TablesToDo.Add(t);
            return t;
        }

        /// <summary>
        /// Sends msg to SetStatus, prefixed by _StatusPreamble and a space when a preamble is set.
        /// Run calls LogStatus("") to show only the preamble, such as "Apply 12.5% [STDETAIL]
        /// 40.00% 2/5 #123 ". With no preamble, a null msg becomes an empty string.
        /// </summary>
        private void LogStatus(string msg)
        {
            if (_StatusPreamble == string.Empty)
            {
                SetStatus(msg ?? "");
                return;
            }
            SetStatus(_StatusPreamble + " " + msg);
        }

        /// <summary>
        /// Unlike LogStatus, it always inserts the preamble and a space, so with an empty preamble
        /// the message starts with a space. Nothing is sent unless Verbose is set.
        /// </summary>
        private void LogVerboseStatus(string msg)
        {
            if (Verbose)
                SetStatus(_StatusPreamble + " " + msg);
        }

        /// <summary>
        /// Ordered work queue of TableTodo entries, one per table name as long as entries are added
        /// through the AddIfNotExist methods. Lookups scan the list linearly by exact,
        /// case-sensitive name. Run keeps separate instances for the whole run, for each
        /// transaction's session, for rewinding after a deadlock and for keys inserted in the
        /// session.
        /// </summary>
        private class TableQ
        {
            private List<TableTodo> _list;

            public List<TableTodo> List
            {
                get
                {
                    return _list;
                }
            }
            /// <summary>
            /// Per-queue memo of the newest history action for a history table and key. Resurrector
            /// fills and updates it, so resurrecting the same parent again within this queue's life
            /// skips the database lookup. Run creates a new session queue for each transaction, so
            /// the memo is lost after every commit or rollback.
            /// </summary>
            public Dictionary<string, string> CurrentActionCache = new Dictionary<string, string>();

            public TableQ() : base()
            {
                _list = new List<TableTodo>();
            }

            /// <summary>
            /// Copies the given entries into a fresh list; the TableTodo objects themselves are
            /// shared with the source, not cloned.
            /// </summary>
            public TableQ(IList<TableTodo> og) : base()
            {
                _list = new List<TableTodo>();
                _list.AddRange(og);
            }

            public int Count
            {
                get
                {
                    return _list.Count;
                }
            }

            public bool Contains(TableTodo tbl)
            {
                return Contains(tbl.Name);
            }

            public bool Contains(ddTable def)
            {
                return Contains(def.tblname);
            }

            /// <summary>
            /// Uses exact ordinal string equality, so differently cased names count as different
            /// tables here. The self-reference checks in the resurrection code are case-insensitive
            /// instead.
            /// </summary>
            public bool Contains(string tblname)
            {
                foreach (var tbl in _list)
                {
                    if (tbl.Name == tblname)
                        return true;
                }
                return false;
            }

            /// <summary>
            /// Returns the first entry with this name, or null. Callers that dereference the result
            /// rely on the table having been added beforehand.
            /// </summary>
            public TableTodo GetByName(string tblname)
            {
                foreach (var tbl in _list)
                {
                    if (tbl.Name == tblname)
                        return tbl;
                }
                return null;
            }

            /// <summary>
            /// Returns the existing entry when the name is already queued, so callers can chain
            /// .Keys.Add and have keys land on the one shared entry. Otherwise it creates an empty
            /// TableTodo and appends it at the end.
            /// </summary>
            public TableTodo AddIfNotExist(ddTable def)
            {
                if (Contains(def))
                    return GetByName(def.tblname);

                var tbl = new TableTodo(def);
                _list.Add(tbl);
                return tbl;
            }

            /// <summary>
            /// When the name is already present, the argument is ignored: the existing entry is
            /// returned and the argument's keys are not merged into it.
            /// </summary>
            public TableTodo AddIfNotExist(TableTodo tbl)
            {
                if (Contains(tbl))
                    return GetByName(tbl.Name);
                _list.Add(tbl);
                return tbl;
            }

            /// <summary>
            /// Inserting at index 0 makes this table the next one PopFirst returns. This is how
            /// resurrected parent rows get applied before the child that needed them comes round
            /// again.
            /// </summary>
            public TableTodo AddToFrontIfNotExist(TableTodo tbl)
            {
                if (Contains(tbl))
                    return GetByName(tbl.Name);
                _list.Insert(0, tbl);
                return tbl;
            }

            /// <summary>
            /// True only when the table is queued and its pending Keys list holds the key. Keys
            /// already moved into ProcessedKeys do not count.
            /// </summary>
            public bool ContainsTableAndKey(string tblname, string key)
            {
                if (!Contains(tblname))
                    return false;

                return GetByName(tblname).Keys.Contains(key);
            }

            /// <summary>
            /// Removes and returns the head entry. On an empty list the indexer throws, which is
            /// why Run checks Count first.
            /// </summary>
            public TableTodo PopFirst()
            {
                var f = _list[0];
                _list.RemoveAt(0);
                return f;
            }

            /// <summary>
            /// Orders entries by name with string.CompareTo, which is culture-sensitive. Run calls
            /// it once after building the main queue, so tables are applied in name order.
            /// </summary>
            public void Sort()
            {
                _list.Sort((A, B) => A.Name.CompareTo(B.Name));
            }
        }

        /// <summary>
        /// Work item for one table: its definition, the keys still to apply and the keys already
        /// taken. Keys are strings even for numeric primary keys and are bound as SQL parameters in
        /// that form.
        /// </summary>
        private class TableTodo
        {
            public ddTable Def { get; set; }

            public string Name
            {
                get
                {
                    return Def.tblname;
                }
            }

            public List<string> Keys { get; set; }
            public List<string> ProcessedKeys { get; set; }

            public TableTodo(ddTable d)
            {
                Def = d;
                Keys = new List<string>();
                ProcessedKeys = new List<string>();
            }

            /// <summary>
            /// Removes duplicate keys through a HashSet. The resulting order is not guaranteed to
            /// match the original, so the processing order after a rewind may change.
            /// </summary>
            public void DedupKeys()
            {
                Keys = new List<string>(new HashSet<string>(Keys));
            }
        }

        // Undeletes a record by adding a resurrection entry to its history table and queues it for replication
        private void Resurrector(ref MelreDorContext ddx, ref TableQ TableQueue, ref TableTodo tbl, object pk, bool cascade = true)
        {
            // Looks up the newest history action for pk, using the per-queue cache, and acts on
            // it. No history throws HistoryMissingException, or V2RemapException when LongIDHelper
            // maps the key to one that does have history. 'R', 'I' or 'U' only queue the key at
            // the front. 'D' writes an 'R' history row, queues the key and, if cascade is set,
            // resurrects cascading dependants. A constraint error on that insert is logged and
            // swallowed, and the key is then not queued.
            var tblDef = tbl.Def;
            // check if missing history table exists
            var cachekey = Utils.cachekeybuild(tblDef.HistoryChangeTable.tblname, pk);
            string lastaction;
            if (TableQueue.CurrentActionCache.ContainsKey(cachekey))
            {
                lastaction = TableQueue.CurrentActionCache[cachekey];
            }
            else
            {
                // The newest history row wins by c_modified, with ties broken by the highest
                // history primary key. A null result means the key has no history at all. The null
                // is cached too, so a repeat call for the same key throws again without querying.
                lastaction = (string)ddx.getSQLvalue("SELECT c_action FROM " + tblDef.HistoryChangeTable.tblname + " WHERE " + tblDef._global_primarykeycolumn._colname + " = @pk order by c_modified desc," + tblDef._global_primarykeycolumn._colname + " desc", new { pk = pk });
                TableQueue.CurrentActionCache[cachekey] = lastaction;
            }

            if (lastaction == null)
            {
                LogStatus(string.Format("HistoryMissing {0}#{1}", tblDef.tblname, pk));

                // v2 remap check
                if (pk is long)
                {
                    // Only long keys are checked for remapping; keys of other types with no
                    // history go straight to HistoryMissingException.
                    long lpk = (long)pk;
                    if (LongIDHelper.IsV2PK(lpk))
                    {
                        LogStatus(string.Format("HistoryMissing {0}#{1} V2", tblDef.tblname, pk));
                        // try again with fixed up primary key
                        object fixedpk = LongIDHelper.fromV2(1, pk);
                        // The recursive call works on the converted key in the same queue. If it
                        // fails with HistoryMissingException, that exception is rethrown for the
                        // original key. If it returns normally, V2RemapException carries both keys
                        // so the caller can rewrite its foreign key to the converted value.
                        try
                        {
                            Resurrector(ref ddx, ref TableQueue, ref tbl, fixedpk, cascade);
                            throw new V2RemapException(tblDef.tblname, pk, fixedpk);
                        }
                        catch (HistoryMissingException)
                        {
                            // no use. fall through and flag the problem of a history missing
                            throw new HistoryMissingException(tblDef.tblname, pk);
                        }
                    }
                }
                throw new HistoryMissingException(tblDef.tblname, pk);
            }
            else if (lastaction == "R")
            {
                // An 'R' row is already newest, for example from an earlier resurrection in this
                // session. No new history is written and dependants are not cascaded again, which
                // also ends cyclic cascades once a key is cached as 'R'.
                LogStatus(string.Format("Already Undeleted {0} #{1}", tblDef.tblname, pk));
                // queue up replication to fill in the document itself
                TableQueue.AddToFrontIfNotExist(tbl).Keys.Add(pk.ToString());
            }
            else if (lastaction == "I" || lastaction == "U")
            {
                // A newest action of insert or update means replaying history will create the row,
                // so the key only needs to go to the front of the queue.
                LogStatus(string.Format("Already Scheduled To Be Created {0} #{1}", tblDef.tblname, pk));
                // queue up replication to fill in the document itself
                TableQueue.AddToFrontIfNotExist(tbl).Keys.Add(pk.ToString());
            }
            else if (lastaction == "D")
            {
                // A deleted parent is undeleted by appending a history row with action 'R',
                // stamped with the database's current_timestamp. 'R' is then cached, so later
                // lookups in this queue skip the query and do not cascade a second time.
                LogStatus(string.Format("Undelete {0} #{1}", tblDef.tblname, pk));
                try
                {
                    // need to cascade the deletes as well
                    ddx.runSQL(string.Format("INSERT INTO {0} (c_action,c_modified,{1}) VALUES ('R',current_timestamp,@pk)", tblDef.HistoryChangeTable.tblname, tblDef._global_primarykeycolumn._colname), new { pk });
                    TableQueue.CurrentActionCache[cachekey] = "R";
                    // queue up replication to fill in the document itself
                    TableQueue.AddToFrontIfNotExist(tbl).Keys.Add(pk.ToString());
                    if (cascade)
                        ResurrectDependants(ref ddx, ref TableQueue, ref tbl, pk, cascade);
                }
                catch (DatabaseConstraintException ex)
                {
                    LogStatus(string.Format("Undelete {0} #{1} - ERROR {2}", tblDef.tblname, pk, ex.Message));
                }
            }
        }

        /// <summary>
        /// Search dependant tables for history records referencing the given key
        /// and resurrect each of them
        /// </summary>
        /// <param name="ddx"></param>
        /// <param name="TableQueue"></param>
        /// <param name="tbl"></param>
        /// <param name="pk"></param>
        private void ResurrectDependants(ref MelreDorContext ddx, ref TableQ TableQueue, ref TableTodo tbl, object pk, bool cascade)
        {
            /*schemaalign>*/
            // dependant tables are those that have foreign key references
            // into this table where the 'ondelete cascade' behaviour is selected
            var tblDef = tbl.Def;
            // build dependants list
            var dependants = new List<ddTable>();
            // Iterates over a copy of Alltabledefs and skips the table itself by case-insensitive
            // name, so a self-referencing table never resurrects its own rows here.
            foreach (var childtable in new List<ddTable>(Alltabledefs))
            {
                // ignore self-references
                if (!string.Equals(tblDef.tblname, childtable.tblname, StringComparison.OrdinalIgnoreCase))
                {
                    if (childtable.IsDependantOnWithDeleteCascade(tblDef))
                        dependants.Add(childtable);
                }
            }
            // search each dependant for records linked to this parent
            foreach (var childtable in dependants)
            {
                // A dependant may reference this table through several columns, and each matching
                // foreign key column is searched separately. A child found through two columns
                // reaches Resurrector twice; the cached 'R' turns the second call into a plain
                // requeue.
                foreach (var fkcol in childtable.Columns)
                {
                    if (fkcol.isForeignKey)
                    {
                        // cross reference to our parent
                        if ((fkcol.ForeignKeyTable.tblname ?? "") == (tblDef.tblname ?? ""))
                        {
                            LogVerboseStatus(string.Format("Dependant keys {0} from {1} WHERE {2} = {3}", childtable._global_primarykeycolumn._colname, childtable.HistoryChangeTable.tblname, fkcol._colname, pk));
                            // retrieve dependant keys
                            string sqldependants = @"select distinct " + childtable._global_primarykeycolumn._colname + " from " + childtable.HistoryChangeTable.tblname + @" WHERE " + fkcol._colname + @" = @pk";
                            var dependantkeys = ddx.getSQLScalarValues<object>(sqldependants, new { pk });
                            foreach (var dependantpk in dependantkeys)
                            {
                                // recursive resurrect dependants
                                var tbldependant = new TableTodo(childtable);
                                // Each child gets a fresh TableTodo, and Resurrector queues it at
                                // the front of the same queue. A HistoryMissingException or
                                // V2RemapException raised for a child propagates out of this loop
                                // to whoever called the outer Resurrector.
                                Resurrector(ref ddx, ref TableQueue, ref tbldependant, dependantpk, cascade);
                            }
                        }
                    }
                }
            }
        }
        /*schemaalign<*/
        /// <summary>
        /// A V2 parent key was remapped: the merged row takes the V3 key in the given column and is
        /// stored as a new U history row, so the requeued key is applied with the remapped parent.
        /// </summary>
        private void RecordV2Remap(MelreDorContext I, ddTable tdef, ddTable ftbl, Dictionary<string, object> newrow, string fkcol, V2RemapException rex)
        {
            // Points the merged row's foreign key column at the converted parent key and stores
            // the row as a new 'U' history version. Its c_base is the previous version's pkm, so
            // MergeHistory later layers this change on top. pkm, the server ids and c_version are
            // nulled rather than copied, and c_modified is local DateTime.Now. Every key of newrow
            // becomes an INSERT column, so newrow may only hold names the history table has.
            LogStatus(string.Format("V2 Remap: {0}#{1} to #{2}", ftbl.tblname, rex.V2PrimaryKey, rex.V3PrimaryKey));
            newrow[fkcol] = rex.V3PrimaryKey;
            // recreate history row as being the new version
            newrow["c_base"] = newrow["pkm"];
            newrow["pkm"] = null;
            newrow["server_idno"] = null;
            newrow["server_pk"] = null;
            newrow["c_version"] = null;
            newrow["c_action"] = "U";
            newrow["c_modified"] = DateTime.Now;
            I.runSQL("INSERT INTO " + tdef.HistoryChangeTable.tblname + " (" + string.Join(",", newrow.Keys) + ") VALUES (@" + string.Join(",@", newrow.Keys) + ")", newrow);
        }
        /// <summary>
        /// Apply Queued Changes to Primary Records
        /// </summary>
        /// <param name="FullReplay">Read the full history of every key and clear c_hash on updated records</param>
        /// <param name="AllKeys">Generate list of keys from every key in the history table rather than only those differing from master</param>
        /// <param name="recalc_stocklevels">Recalculate stock levels (these are ordinary summary data)</param>
        /// <param name="cancellationToken"></param>
        public void Run(bool FullReplay = false, bool AllKeys = false, bool recalc_stocklevels = true, CancellationToken cancellationToken = default(CancellationToken))
        {
            // Runs in two phases. First comes a loop of write transactions that apply master
            // changes in batches; then a retried transaction updates the consensus point and runs
            // the optional stock work. Table definitions come from ddSync and are also kept in
            // Alltabledefs for dependant searches. The server number and key lists are read in one
            // read transaction before any writes.
            using var activity = ReplicationActivitySource.StartActivity("Apply");

            // Get table definitions
            var sync = new ddSync("cloud1", _databaseConnectionInfo.GetConnectionStringBuilder());
            Alltabledefs = sync.Tables; // needed to search dependencies for undelete

            MelreDorContext I = GetDDX();
            // Get server number

            bool timezoneexception = true;
            I.BeginRead(false);
            // serverno selects this server's row in core_nexus_server. It is used both for the
            // stored consensus point read below and for the remote comparison at the end.
            var serverno = I.getSQLvalueInt("SELECT serverno FROM core_server");
            var TableQueue = new TableQ();

            IEnumerable<string> tablestodo;
            var all_tables_todo = false;
            // An explicit TablesToDo list overrides discovery. all_tables_todo records which path
            // was taken, because it also decides whether keys are queried or copied from the list.
            if (TablesToDo.Count > 0)
            {
                tablestodo = from a in TablesToDo
                             select a.MasterTable;
            }
            else
            {
                tablestodo = from a in sync.Tables
                             where a.IsSyncEnabled
                             select a.tblname;
                all_tables_todo = true;
            }
            /*schemaalign>*/
            // Apply changes sent from head office should never be written to these tables
            // annex changes to ancillary tables are wiped out on every sync
            var legacy_master_tables = new List<string>(350);
            // CORE_SERVER and every ancillary table of every sync table are removed from the work
            // list, whichever path built it. LINQ Except also drops duplicate names from the
            // result.
            legacy_master_tables.Add("CORE_SERVER");
            foreach (var tablesource in sync.Tables)
            {
                foreach (var tablesource2 in tablesource.AncillaryTables)
                    legacy_master_tables.Add(tablesource2.tblname);
            }

            tablestodo = tablestodo.Except(legacy_master_tables);
            /*schemaalign<*/
            // build queue
            foreach (var tname in tablestodo)
            {
                // Names without a definition in the ddSync tables are skipped, and AddIfNotExist
                // keeps one entry per table.
                var tdef = sync.GetTableByName(tname);
                if (tdef != null)
                    TableQueue.AddIfNotExist(tdef);
            }
            TableQueue.Sort(); // sort tables by name
            // Both sets collect work found while applying STDETAIL rows. They keep growing across
            // all sessions, including sessions later rolled back after a deadlock, and are only
            // used after the last session commits.
            var stockitemstorecalc = new HashSet<StockChangeItem>();
            var stdetail_summary_to_calculate = new HashSet<StDetailSummary.WorkItem>(); // these are items that may impact the data in the STDETAIL_SUMMARY table. This isn't necessarily all the items.

            // add keys
            if (all_tables_todo)
            {
                // The stopwatch only feeds the verbose timing message reported once keys for all
                // tables have been determined.
                var tdsw = new Stopwatch();
                tdsw.Start();
                foreach (var tbl in TableQueue.List)
                {
                    var dd_tbl = tbl.Def;
                    List<string> keylist;

                    // what keys to do??
                    // keys where history table action <> masterfile action, or pk missing from master

                    keylist = new List<string>();

                    var txt_tblname = dd_tbl.tblname;
                    var txt_history_table_name = dd_tbl.HistoryChangeTable.tblname;
                    var txt_master_primarykey_colname = dd_tbl._global_primarykeycolumn._colname.ToLowerInvariant();

                    if (AllKeys)
                    {
                        LogStatus("AllKeys " + txt_tblname);
                        // AllKeys takes every distinct key ever written to the history table, in
                        // ascending order, whether or not the master row already matches. Per-key
                        // processing later decides whether anything actually changes.
                        keylist = I.getSQLScalarValues<string>("select distinct " + txt_master_primarykey_colname + " from " + txt_history_table_name + " ORDER BY " + txt_master_primarykey_colname + " asc");
                    }
                    else
                    {
                        LogStatus("Determine " + txt_tblname);
                        // Selects keys whose newest history row by c_modified disagrees with the
                        // master: deleted in history but present in the master, not deleted but
                        // absent, or not deleted with a different c_modified. IS DISTINCT FROM
                        // treats null versus a value as different. Example: newest 'U' at 10:00
                        // with master c_modified 09:00 queues the key, while newest 'D' with no
                        // master row does not. Equal c_modified values leave ROW_NUMBER's choice
                        // undefined.
                        var sql = @"
with latest as (
select 
" + txt_master_primarykey_colname + @",C_ACTION,C_MODIFIED,
ROW_NUMBER() OVER (PARTITION BY " + txt_master_primarykey_colname + @" ORDER BY c_modified desc) rn
FROM
" + txt_history_table_name + @"
),
SHOULDBE as (
select " + txt_master_primarykey_colname + @",C_ACTION,C_MODIFIED from latest WHERE rn = 1
)

select SHOULDBE." + txt_master_primarykey_colname + @" from SHOULDBE
left join " + txt_tblname + " ON " + txt_tblname + "." + txt_master_primarykey_colname + " = SHOULDBE." + txt_master_primarykey_colname + @"
WHERE 
(SHOULDBE.C_ACTION = 'D' AND " + txt_tblname + "." + txt_master_primarykey_colname + @" is not null)
OR 
(SHOULDBE.C_ACTION <> 'D' AND " + txt_tblname + "." + txt_master_primarykey_colname + @" is null)
OR
(SHOULDBE.C_ACTION <> 'D' AND SHOULDBE.C_MODIFIED is distinct from " + txt_tblname + @".C_MODIFIED)

ORDER BY SHOULDBE." + txt_master_primarykey_colname + @" asc
";

                        keylist.AddRange(I.getSQLScalarValues<string>(sql));
                    }

                    foreach (var k in keylist)
                        tbl.Keys.Add(k);
                }

                tdsw.Stop();
                LogVerboseStatus("Determine " + Utils.HumanizeTimeSpan(tdsw.Elapsed, detailed: true));
            }
            else
            {
                // Explicit lists are copied as given, without checking them against history. This
                // relies on each MasterTable having been queued above, since GetByName returns
                // null for names that were excluded or unknown.
                foreach (var td in TablesToDo)
                    TableQueue.GetByName(td.MasterTable).Keys.AddRange(td.PrimaryKeys);
            }

            // get last timestamp
            var consensus_point_obj = I.getSQLvalue<FbZonedDateTime>("SELECT consensus_point FROM core_nexus_server WHERE globalserverno = @serverno", new { serverno });
            // A missing consensus point falls back to a fixed early UTC timestamp.
            // new_data_modified and max_date_last_applied start from this value and only move
            // forward as newer history rows are applied.
            var new_consensus_point = consensus_point_obj.GetValueOrDefault(new FbZonedDateTime(new DateTime(2000, 1, 1, 1, 1, 1, DateTimeKind.Utc), "UTC")).DateTime.ToUniversalTime();
            var new_data_modified = new_consensus_point;
            var max_date_last_applied = new_consensus_point;
            I.EndRead();
            // zerodt is written as c_modified on rows inserted without their nullable foreign
            // keys. The next comparison against history then sees a difference, and the row is
            // updated again.
            var zerodt = FirebirdDatabase.ToFbZonedDateTime(new DateTime(2000, 1, 1));

            // Set when rows of certain stock-related tables are written. It triggers the integrity
            // fixup after all sessions are committed.
            var do_stock_level_resolve_fixup = false;

            // Progress counters. Required counts start from the queued key counts and grow when
            // keys are requeued. Processed counts grow for each key taken and are reduced again
            // for keys rewound after a deadlock.
            int num_deadlocks = 0;
            long total_required = 0L;
            long total_processed = 0L;
            var table_required = new Dictionary<string, int>();
            var table_processed = new Dictionary<string, int>();
            foreach (var tbl in TableQueue.List)
            {
                table_required[tbl.Name] = tbl.Keys.Count;
                table_processed[tbl.Name] = 0;
                total_required += tbl.Keys.Count;
            }
            var txo = new FirebirdSql.Data.FirebirdClient.FbTransactionOptions();
            // Concurrency, NoWait and Write make a lock conflict fail at once instead of waiting.
            // Conflicts that surface as DatabaseDeadlockException are rolled back and retried
            // below.
            txo.TransactionBehavior = FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Concurrency | FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.NoWait | FirebirdSql.Data.FirebirdClient.FbTransactionBehavior.Write;
            // Each pass commits one session of keys. timezoneexception is set when some table gave
            // a full block of 100 keys or a deadlock forces a retry, and the loop stops after a
            // pass that took no full block. Example: three tables of 250 keys are taken as 300,
            // then 600, then 750 keys in one session. The flag stays set, so one more pass runs
            // and finds nothing.
            while (timezoneexception)
            {
                timezoneexception = false;

                // rebuild temp queues
                var TableQRewind = new TableQ(); // tables taken into this session
                // TableQRewind keeps this pass's session entries, so a deadlock can put their
                // taken and pending keys back. TableQProcessed remembers keys inserted in this
                // session, which forces a full history read when such a key comes round again.
                var TableQProcessed = new TableQ();
                try
                {
                    // One write transaction per pass, opened with the options above.
                    // EnterApplyMode is called right after BeginSave and before any master writes.
                    I.BeginSave(true, false, null, txo);
                    EnterApplyMode(I);
                    var SessionQueue = new TableQ();
                    long size_keylist_to_process = 0L;
                    foreach (var tbl in TableQueue.List)
                    {
                        // take and pop keys out of the main table queue
                        var keylist_to_process = tbl.Keys.Take(100).ToList();
                        // Each table gives at most 100 keys per block. The keys leave the main
                        // queue immediately, so after a failure they survive only through
                        // TableQRewind.
                        if (keylist_to_process.Count == 0)
                            continue;
                        // A block of exactly 100 may mean more keys remain, so another outer pass
                        // is requested. If a table had exactly 100 keys, the next pass simply
                        // finds none.
                        if (keylist_to_process.Count == 100)
                            timezoneexception = true;

                        tbl.Keys.RemoveRange(0, keylist_to_process.Count);
                        // The session entry is a new TableTodo that shares the definition but owns
                        // the taken keys. The same object goes into SessionQueue and TableQRewind,
                        // so keys popped or added while it is queued are visible to a rewind.
                        var tbl_session = new TableTodo(tbl.Def);
                        tbl_session.Keys = keylist_to_process;
                        SessionQueue.AddIfNotExist(tbl_session);
                        TableQRewind.AddIfNotExist(tbl_session);

                        // record size of keys being processed
                        size_keylist_to_process += keylist_to_process.Count;
                    }
                    // While the session holds fewer than 5000 keys, further rounds take another
                    // block of up to 100 from each table. A round ends early once the total
                    // exceeds 5000, and rounds stop when no table yielded a full block. A session
                    // can therefore slightly exceed 5000 keys.
                    if (timezoneexception && size_keylist_to_process < 5000L)
                    {
                        bool done_a_table = false;
                        do
                        {
                            // pull more blocks of keys
                            done_a_table = false;
                            foreach (var tbl in TableQueue.List)
                            {
                                var keylist_to_process = tbl.Keys.Take(100).ToList();
                                if (keylist_to_process.Count == 0)
                                    continue;
                                if (keylist_to_process.Count == 100)
                                {
                                    timezoneexception = true; // mark that there may be next pages
                                    done_a_table = true;
                                }
                                tbl.Keys.RemoveRange(0, keylist_to_process.Count);
                                // Any table that still has keys here had keys in the first block,
                                // so its session entry exists. The new keys are appended after
                                // those already taken.
                                SessionQueue.GetByName(tbl.Def.tblname).Keys.AddRange(keylist_to_process);
                                size_keylist_to_process += keylist_to_process.Count;
                                if (size_keylist_to_process > 5000L)
                                    break;
                            }
                        }
                        while (done_a_table && size_keylist_to_process < 5000L);
                    }
                    {
                        // Counts how often each table name is popped in this session. Resurrection
                        // and requeuing push tables back onto the queue, and beyond 20 pops an
                        // entry is skipped, leaving its keys unapplied in this session.
                        var tables_processed_session = new Dictionary<string, int>();
                        while (SessionQueue.Count > 0)
                        {
                            // Cancellation is checked for each table and each key. The resulting
                            // OperationCanceledException falls into the general catch below, which
                            // rolls back the whole session.
                            cancellationToken.ThrowIfCancellationRequested();
                            // process queue
                            TableTodo tbl = SessionQueue.PopFirst();
                            if (tbl.Keys.Count == 0)
                                continue;
                            var tdef = tbl.Def;

                            // Tables with no history table definition are dropped together with
                            // their keys.
                            if (tdef.HistoryChangeTable == null)
                                continue;
                            var sql_tblname = tdef.tblname;
                            var fkcols = tdef.GetNullableForeignKeyColumnNames();
                            foreach (var k in fkcols)
                            {
                                // Nullable foreign key names must be upper case, otherwise this
                                // throws. Later code lower-cases them to find values in merged
                                // rows and removes them from the master column names.
                                if (k != k.ToUpperInvariant())
                                    throw new Exception();
                            }
                            var fkcols_nonnullable = tdef.GetNonNullableForeignKeyColumnNames();
                            var cols = tdef.Columns.Select(a => a._colname).ToList(); // built list before replacing COLUMNS property, as its lazy loaded
                            // The master primary key name is lower-cased because merged rows are
                            // indexed by lower-case names. It serves both as a dictionary key and
                            // as the @ parameter name in the UPDATE.
                            var pk_col_master = tdef._global_primarykeycolumn._colname.ToLowerInvariant();
                            var pk_type = tdef._global_primarykeycolumn._type;

                            // processed_count carries on from earlier passes for this table.
                            // table_required gains an entry for tables first seen through
                            // resurrection, sized by the keys queued for them now.
                            table_processed.TryGetValue(sql_tblname, out int processed_count);
                            if (!table_required.ContainsKey(sql_tblname))
                                table_required[sql_tblname] = tbl.Keys.Count;
                            if (!tables_processed_session.ContainsKey(sql_tblname))
                                tables_processed_session[sql_tblname] = 0;
                            tables_processed_session[sql_tblname] += 1;

                            if (tables_processed_session[sql_tblname] > 20)
                            {
                                LogStatus("Apply Loop Detected - " + sql_tblname + " [continue]");
                                continue;
                            }

                            bool first_of_table = true;

                            var sw_inner = new Stopwatch();
                            sw_inner.Start();
                            var keys_processed_session = new Dictionary<string, int>();
                            // Each key is taken from the front and moved to ProcessedKeys before
                            // any work. A deadlock rewind therefore requeues it even if it was
                            // skipped or failed.
                            while (tbl.Keys.Count > 0)
                            {
                                cancellationToken.ThrowIfCancellationRequested();
                                var skey = tbl.Keys.First();
                                tbl.Keys.Remove(skey);
                                tbl.ProcessedKeys.Add(skey);

                                if (!keys_processed_session.ContainsKey(skey))
                                    keys_processed_session[skey] = 0;
                                keys_processed_session[skey] += 1;
                                // A key seen more than 20 times is skipped. Counting is per popped
                                // entry, because keys_processed_session is recreated for each
                                // entry.
                                if (keys_processed_session[skey] > 20)
                                {
                                    LogStatus("Apply Loop Detected - " + sql_tblname + "#" + skey + " [continue]");
                                    continue;
                                }

                                // Example: 2 of 5 keys in the table and 25 of 200 overall give a
                                // tablepercent of 40.00 and a totalpercent of 12.5. A required
                                // count of zero leaves the percentage at 0 instead of dividing by
                                // zero.
                                var this_required = table_required[sql_tblname];
                                processed_count += 1;
                                total_processed += 1L;
                                table_processed[sql_tblname] = processed_count;

                                double tablepercent = 0d;
                                if (this_required != 0)
                                    tablepercent = Math.Round(((double)processed_count) / ((double)this_required) * 100d, 2);
                                double totalpercent = 0d;
                                if (total_required != 0L)
                                    totalpercent = Math.Round(((double)total_processed) / ((double)total_required) * 100d, 2);
                                // The preamble names the current table and key, so every status
                                // message until the commit shows which row was being applied.
                                _StatusPreamble = string.Format("Apply {0:n1}% [{1}] {2:n2}% {3}/{4} #{5}", totalpercent, sql_tblname, tablepercent, processed_count, this_required, skey);

                                // The preamble alone is reported for the first and last key of
                                // each entry, and otherwise once more than two seconds have passed
                                // since the last such report.
                                if (first_of_table || tbl.Keys.Count == 0)
                                {
                                    LogStatus("");
                                    first_of_table = false;
                                }

                                if (sw_inner.Elapsed.TotalSeconds > 2d)
                                {
                                    LogStatus("");
                                    sw_inner.Restart();
                                }

                                // A zero value for a LongInteger primary key is never applied.
                                // Conversions.ToLong throws for keys that are not numeric.
                                if (pk_type == ddTypes.LongInteger && Conversions.ToLong(skey) == 0L)
                                {
                                    LogStatus("BigInt PK is zero - skipping");
                                    continue;
                                }

                                // get our current version
                                var currentversion = I.getSQLvalues(string.Format("select * from {1} WHERE {0} = @pk order by c_modified desc,{0} desc", tdef._global_primarykeycolumn._colname, tdef.tblname), new { pk = skey });

                                // extract change history - attempt incrementally to avoid doing the whole table
                                List<Dictionary<string, object>> versions;
                                // currentversion holds the master row, if there is one. The whole
                                // history is read for full replays, for keys without a master row
                                // and for keys inserted earlier in this session. The incremental
                                // read below needs a master c_modified to start from.
                                if (FullReplay || currentversion.Count == 0 || TableQProcessed.ContainsTableAndKey(sql_tblname, skey))
                                {
                                    versions = I.getSQLvalues(string.Format("select * from {1} WHERE {0} = @pk order by c_modified desc,{2} desc", tdef._global_primarykeycolumn._colname, tdef.HistoryChangeTable.tblname, tdef.HistoryChangeTable._global_primarykeycolumn._colname), new { pk = skey });
                                    if (Verbose)
                                    {
                                        if (versions.Count > 1000)
                                            LogVerboseStatus(string.Format("versions.Count = {0}", versions.Count));
                                    }
                                }
                                else
                                {
                                    // Incremental read: history rows for the key from five seconds
                                    // before the master's c_modified onward, plus every row that
                                    // one of them names as c_base or that shares its c_base.
                                    // MergeHistory thus gets the base versions the recent changes
                                    // were made against. Example: a master c_modified of 10:00:05
                                    // reads history from 10:00:00. UNION also removes duplicate
                                    // rows.
                                    DateTimeOffset lastmodified = FirebirdDatabase.ToDateTimeOffset((FbZonedDateTime)currentversion[0]["c_modified"]);
                                    try
                                    {
                                        versions = I.getSQLvalues(@"
with history as
(
select * from " + tdef.HistoryChangeTable.tblname + @" 
WHERE " + tdef._global_primarykeycolumn._colname + @" = @pk AND c_modified >= @c_modified 
)
select * from
(
select * from history 
UNION 
select " + tdef.HistoryChangeTable.tblname + @".* FROM " + tdef.HistoryChangeTable.tblname + @" 
inner join history on history.c_base = " + tdef.HistoryChangeTable.tblname + ".pkm OR history.c_base = " + tdef.HistoryChangeTable.tblname + @".c_base
where history.c_base is not null
)
order by c_modified desc," + tdef.HistoryChangeTable._global_primarykeycolumn._colname + @" desc

", new { pk = skey, c_modified = lastmodified.AddSeconds(-5d) });
                                    }
                                    catch (Exception ex)
                                    {
                                        // Logs the table, key and full exception before
                                        // rethrowing, so the general handler rolls the session
                                        // back.
                                        LogStatus(string.Format("ERR during getversion {0}#{1} {2} {3}", sql_tblname, skey, ex.Message, ex));
                                        throw;
                                    }
                                }
                                // With no history rows the key is skipped, and any master row is
                                // left as it is.
                                if (versions.Count == 0)
                                {
                                    LogStatus(sql_tblname + "#" + skey + " History Table Missing");
                                    continue;
                                }

                                // Normalises each version. server_idno and server_pk take the _s
                                // columns when the history rows have them, and c_version copies
                                // the history row's pkm, which then flows into the merged row.
                                foreach (var v in versions)
                                {
                                    if (v.ContainsKey("server_idno_s"))
                                    {
                                        v["server_idno"] = v["server_idno_s"];
                                        v["server_pk"] = v["server_pk_s"];
                                    }
                                    v["c_version"] = v["pkm"];
                                }

                                // versions is newest first, so versions[0] supplies the action
                                // that decides between delete and write. latest is later moved to
                                // the newest version whose action is neither 'D' nor 'R'.
                                var latest = versions[0];
                                var lastaction = ((string)latest["c_action"]);

                                if (lastaction == "R" && versions.Count == 1)
                                    // there is no master record, and the only history is the resurrection - that won't help.
                                    continue;

                                // determine whether a deletion happened
                                {
                                    // determine last change time
                                    FbZonedDateTime? lastchange = (FbZonedDateTime?)latest["c_modified"];
                                    // latest version that is neither a deletion nor a resurrection
                                    foreach (var v in versions)
                                    {
                                        // Uses VB runtime comparisons on the boxed c_action
                                        // values. The first version whose action is neither 'D'
                                        // nor 'R' becomes latest, and it supplies the primary key
                                        // value in the update path.
                                        if (!Conversions.ToBoolean(Operators.OrObject(Operators.ConditionalCompareObjectEqual(v["c_action"], "D", false), Operators.ConditionalCompareObjectEqual(v["c_action"], "R", false))))
                                        {
                                            latest = v;
                                            break;
                                        }
                                    }

                                    // update last modified date
                                    if (lastchange.HasValue)
                                    {
                                        // max_date_last_applied follows the newest c_modified seen
                                        // so far; new_data_modified follows it except for
                                        // CORE_NEXUS_SERVER rows. Both only move forward, and
                                        // new_data_modified feeds the consensus point written
                                        // after all sessions.
                                        if (lastchange.Value.DateTime.ToUniversalTime() > max_date_last_applied)
                                        {
                                            max_date_last_applied = lastchange.Value.DateTime.ToUniversalTime();
                                            // don't want replication status table bypass the delay
                                            if (tdef.tblname != "CORE_NEXUS_SERVER")
                                                new_data_modified = max_date_last_applied;
                                        }
                                    }

                                    // A newest action of 'D' deletes the master row if it exists.
                                    // A foreign key that refuses the delete is only logged; the
                                    // key counts as handled and is not requeued.
                                    if (lastaction == "D")
                                    {
                                        // delete entry
                                        if (I.Exists(sql_tblname, tdef._global_primarykeycolumn._colname, skey))
                                        {
                                            LogStatus("DELETE");
                                            try
                                            {
                                                I.runSQL(string.Format("DELETE FROM {0} WHERE {1} = @pk", sql_tblname, tdef._global_primarykeycolumn._colname), new { pk = skey });
                                            }
                                            catch (DatabaseForeignKeyException ex)
                                            {
                                                LogStatus(string.Format("FK PREVENTED DELETE {0} {1} ref:{2}", sql_tblname, skey, ex.RefTable));
                                            }
                                        }
                                    }
                                    else
                                    {
                                        // crush out the interim versions and get a sensible most current version
                                        var newrow = ReplicationChangesApplyer.MergeHistory(versions, false);
                                        // use last modified date, c_action
                                        newrow["c_modified"] = lastchange;
                                        // A zero in a LongInteger nullable foreign key becomes
                                        // null, so the row does not reference a parent key of 0.
                                        // Only keys present in the merged row and typed
                                        // LongInteger are touched.
                                        foreach (var f in fkcols)
                                        {
                                            var lf = f.ToLowerInvariant();
                                            if (newrow.ContainsKey(lf))
                                            {
                                                var kval = newrow[lf];
                                                if (kval != null)
                                                {
                                                    if ((tdef.getColByName(f)._type == ddTypes.LongInteger))
                                                    {
                                                        if ((Convert.ToInt64(kval) == 0L))
                                                            newrow[lf] = null;
                                                    }
                                                }
                                            }
                                        }

                                        // determine whether there will be a collision
                                        if (currentversion.Count == 0)
                                        {
                                            {
                                                // No master row, so the merged row is inserted. Side
                                                // effects come first. STDETAIL rows with a positive
                                                // stockno queue stock level and summary
                                                // recalculation. STMASTER, STOCK_SUPPLIER, EMPLOYEES
                                                // and STOCK_WAREHOUSE_LEVEL set
                                                // do_stock_level_resolve_fixup. GLDETAIL makes sure
                                                // its gldate has a gl_summary_pending row. The casts
                                                // expect the merged row to hold those columns.
                                                IEnumerable<string> valid_cols;
                                                if (sql_tblname == "STDETAIL")
                                                {
                                                    long stockitemno = Conversions.ToLong(newrow["stockno"]);
                                                    long warehouseno = Conversions.ToLong(newrow["warehouseno"]);
                                                    // stock level resolution
                                                    DateTime stdt = (DateTime)newrow["stdate"];

                                                    // add to level clacs
                                                    if ((stockitemno > 0L))
                                                    {
                                                        stockitemstorecalc.Add(new StockChangeItem() { StockNo = stockitemno, WarehouseNo = warehouseno });
                                                        stdetail_summary_to_calculate.Add(new StDetailSummary.WorkItem() { stockno = stockitemno, datum = stdt });
                                                    }
                                                }

                                                if (sql_tblname == "STMASTER" || sql_tblname == "STOCK_SUPPLIER" || sql_tblname == "EMPLOYEES" || sql_tblname == "STOCK_WAREHOUSE_LEVEL")
                                                    do_stock_level_resolve_fixup = true;

                                                // The MERGE adds the date only when
                                                // gl_summary_pending has no row for it, so many keys
                                                // with the same gldate add one row.
                                                if (sql_tblname == "GLDETAIL")
                                                {
                                                    DateTime gldate = (DateTime)newrow["gldate"];
                                                    // fixup gldates to keep index working sensibly
                                                    I.runSQL(@"merge into gl_summary_pending as summary
  using (select cast(@datum as DATE) as gldate from rdb$database) summary_existing
  on (summary_existing.gldate = summary.gldate)
  when not matched then insert (gldate) values (@datum)", new { datum = gldate });
                                                }

                                                // Merged keys are upper-cased to match the
                                                // definition's column names, and only names the
                                                // master table also has are inserted. Any
                                                // history-only column absent from the master is
                                                // dropped by the intersection.
                                                var targetcols = from a in newrow.Keys
                                                                 select a.ToUpperInvariant();
                                                // Tables with nullable foreign keys are inserted in
                                                // two steps. The first insert leaves those columns
                                                // out, and the key is requeued so the next visit
                                                // updates them; that visit finds a master row and
                                                // the processed mark, so it reads full history.
                                                // Clearing c_hash and setting c_modified to zerodt
                                                // makes that visit see a c_modified difference.
                                                if (fkcols.Count > 0)
                                                {
                                                    // create entry - sans foreign keys
                                                    // - nullify these missing foreign keys, they will be inserted below

                                                    var nonfk_cols = cols.Except(fkcols).ToList();
                                                    // recover missing foreign key references
                                                    SessionQueue.AddIfNotExist(tdef).Keys.Add(skey); // reruns the query with new values
                                                    total_required += 1L;
                                                    table_required[sql_tblname] += 1;

                                                    // cols to use
                                                    valid_cols = targetcols.Intersect(nonfk_cols);

                                                    newrow["c_hash"] = null;
                                                    newrow["c_modified"] = zerodt;
                                                }
                                                else
                                                    // cols to use
                                                    valid_cols = targetcols.Intersect(cols);

                                                LogStatus("INSERT");
                                                // RETURNING the primary key lets the insert be
                                                // checked. A returned value different from skey
                                                // raises a plain Exception, which rolls back the
                                                // whole session in the general handler.
                                                var insertsql = "INSERT INTO " + sql_tblname + " (" + string.Join(",", valid_cols.ToArray()) + ") VALUES (@" + string.Join(",@", valid_cols.ToArray()) + ") RETURNING " + pk_col_master;
                                                try
                                                {
                                                    // The key is marked as inserted before the INSERT
                                                    // runs, so a failed insert that gets requeued is
                                                    // still read with full history on its next visit.
                                                    TableQProcessed.AddIfNotExist(tdef).Keys.Add(skey);
                                                    var result_pk = I.getSQLvalue(insertsql, newrow);
                                                    if (Conversions.ToBoolean(!Operators.ConditionalCompareObjectEqual(result_pk, skey, false)))
                                                        throw new Exception("INSERT failed to insert PK correctly");

                                                    // A successful write clears any earlier
                                                    // missing-history mark for this row.
                                                    I.runSQL("DELETE FROM core_history_missing WHERE tblname = @tblname AND tblpk = @tblpk", new { tblname = sql_tblname, tblpk = skey });
                                                }
                                                catch (DatabaseConstraintException ex)
                                                {
                                                    // database deadlock from state corruption?
                                                    throw new DatabaseDeadlockException(ex.Message, ex, ex.EntityName, ex.EntityId);
                                                }
                                                catch (DatabaseForeignKeyException ex)
                                                {
                                                    // means the referenced foreign key doesn't exist in our database
                                                    // needs foreign key resurrection - from the history header table

                                                    if (fkcols_nonnullable.Contains(ex.SourceField))
                                                    {
                                                        // Only failures on non-nullable foreign keys are
                                                        // repaired here. The parent key value is taken from
                                                        // the merged row, and the parent is resurrected into
                                                        // the session queue at the front, so it is applied
                                                        // before this key comes round again.
                                                        var fsrccol = ex.SourceField.ToLowerInvariant();
                                                        var fdef = tdef.getColByName(fsrccol);
                                                        var fpk = newrow[fsrccol];
                                                        var ftbl = fdef.ForeignKeyTable;
                                                        var ftodo = new TableTodo(ftbl);

                                                        try
                                                        {
                                                            Resurrector(ref I, ref SessionQueue, ref ftodo, fpk);
                                                        }
                                                        catch (V2RemapException rex)
                                                        {
                                                            // The parent exists under a converted key. The
                                                            // merged row now references that key and is stored
                                                            // as a new history version; the key is requeued
                                                            // below to apply it.
                                                            RecordV2Remap(I, tdef, ftbl, newrow, fsrccol, rex);
                                                        }
                                                        catch (HistoryMissingException)
                                                        {
                                                            // record table-pk missing so we have the option of attempting resurrection again at a later time
                                                            I.runSQL("UPDATE OR INSERT INTO core_history_missing (tblname,tblpk) VALUES (@tblname,@tblpk) MATCHING (tblname,tblpk)", new { tblname = sql_tblname, tblpk = skey });
                                                            // Both the child and the missing parent are marked
                                                            // in core_history_missing, and the key is dropped
                                                            // from this session instead of being requeued.
                                                            I.runSQL("UPDATE OR INSERT INTO core_history_missing (tblname,tblpk) VALUES (@tblname,@tblpk) MATCHING (tblname,tblpk)", new { tblname = ftbl.tblname, tblpk = fpk });
                                                            continue;
                                                        }
                                                    }
                                                    else
                                                        LogStatus("UNHANDLED: Foreign Key Error On Unknown FK - " + ex.HumanMsg());
                                                    // Every other outcome requeues the key so the insert
                                                    // is retried after the parent rows are processed.
                                                    // This covers a successful resurrection, a remap and
                                                    // an unknown foreign key.
                                                    SessionQueue.AddIfNotExist(tdef).Keys.Add(skey);
                                                    continue;
                                                }
                                            }
                                        }
                                        else if (currentversion.Count == 1)
                                        {
                                            // extract changes by comparing the current master version against
                                            // the merged history
                                            var latest_merge = ExtractChanges(currentversion[0], newrow);
                                            // Single master row: only columns whose master value
                                            // differs from the merged value are written. When
                                            // nothing differs, no update runs and
                                            // core_history_missing is left as it is.
                                            if ((latest_merge.Count > 0))
                                            {
                                                // Same side effects as the insert path, but only
                                                // when stockno is in the merged row. STMASTER,
                                                // STOCK_SUPPLIER and EMPLOYEES request the fixup
                                                // here. GLDETAIL uses the merged gldate whenever any
                                                // column changed.
                                                if (sql_tblname == "STDETAIL" && newrow.ContainsKey("stockno"))
                                                {
                                                    long stockitemno = Conversions.ToLong(newrow["stockno"]);
                                                    long warehouseno = Conversions.ToLong(newrow["warehouseno"]);
                                                    // stock level resolution
                                                    DateTime stdt = (DateTime)newrow["stdate"];

                                                    // add to level clacs
                                                    if ((stockitemno > 0L))
                                                    {
                                                        stockitemstorecalc.Add(new StockChangeItem() { StockNo = stockitemno, WarehouseNo = warehouseno });
                                                        stdetail_summary_to_calculate.Add(new StDetailSummary.WorkItem() { stockno = stockitemno, datum = stdt });
                                                    }
                                                }

                                                if (sql_tblname == "STMASTER" || sql_tblname == "STOCK_SUPPLIER" || sql_tblname == "EMPLOYEES")
                                                    do_stock_level_resolve_fixup = true;

                                                if (sql_tblname == "GLDETAIL")
                                                {
                                                    if (newrow.ContainsKey("gldate"))
                                                    {
                                                        DateTime gldate = (DateTime)newrow["gldate"];
                                                        // fixup gldates to keep index working sensibly
                                                        I.runSQL(@"merge into gl_summary_pending as summary
  using (select cast(@datum as DATE) as gldate from rdb$database) summary_existing
  on (summary_existing.gldate = summary.gldate)
  when not matched then insert (gldate) values (@datum)", new { datum = gldate });
                                                    }
                                                }

                                                // A full replay clears c_hash on every updated row,
                                                // since ExtractChanges never reports c_hash itself.
                                                if (FullReplay)
                                                    latest_merge["c_hash"] = null;

                                                latest_merge[pk_col_master] = latest[pk_col_master]; // ensure pk is correct (lost if c_hash, c_modified are exceptions)

                                                var setc = new List<string>();
                                                LogStatus("UPDATE");
                                                foreach (var k in latest_merge.Keys)
                                                {
                                                    setc.Add(string.Format("{0}=@{0}", k));
                                                    LogVerboseStatus(string.Format("   {0} = {1}", k, latest_merge[k]));
                                                }
                                                // Example: changes to qty and c_modified on a table
                                                // keyed by id give UPDATE ... SET
                                                // qty=@qty,c_modified=@c_modified,id=@id WHERE id =
                                                // @id. The key is set to its own value and also
                                                // serves as the filter.
                                                var updatesql = string.Format("UPDATE {0} SET {1} WHERE {2} = @{2}", sql_tblname, string.Join(",", setc.ToArray()), pk_col_master);

                                                try
                                                {
                                                    // Success also clears the row's missing-history
                                                    // mark. A foreign key failure instead tries to
                                                    // resurrect the referenced parents and then decides
                                                    // whether to requeue.
                                                    I.runSQL(updatesql, latest_merge);
                                                    I.runSQL("DELETE FROM core_history_missing WHERE tblname = @tblname AND tblpk = @tblpk", new { tblname = sql_tblname, tblpk = skey });
                                                }
                                                catch (DatabaseForeignKeyException ex)
                                                {
                                                    // Resurrect missing columns, an replicate again later
                                                    bool outerforeignkeyresolved = true;
                                                    if ((!string.IsNullOrEmpty(ex.SourceField)))
                                                    {
                                                        var srccol = ex.SourceField;
                                                        // The failing column is resurrected directly only
                                                        // when it is not a nullable foreign key; the loop
                                                        // below handles all nullable ones. A
                                                        // HistoryMissingException here drops the key from
                                                        // the session.
                                                        if (!fkcols.Contains(srccol))
                                                        {
                                                            var fdef = tdef.getColByName(srccol);
                                                            var fpk = newrow[srccol.ToLowerInvariant()];
                                                            var ftbl = fdef.ForeignKeyTable;
                                                            var ftodo = new TableTodo(ftbl);

                                                            try
                                                            {
                                                                Resurrector(ref I, ref SessionQueue, ref ftodo, fpk);
                                                            }
                                                            catch (V2RemapException rex)
                                                            {
                                                                RecordV2Remap(I, tdef, ftbl, newrow, srccol.ToLowerInvariant(), rex);
                                                            }
                                                            catch (HistoryMissingException)
                                                            {
                                                                // nothing more can be done - the missing history is already recorded, so continue safely onto the next item
                                                                continue;
                                                            }
                                                        }
                                                    }
                                                    // search for and resolve other fks
                                                    foreach (var fk in fkcols)
                                                    {
                                                        if (latest_merge.ContainsKey(fk.ToLowerInvariant()))
                                                        {
                                                            var fdef = tdef.getColByName(fk);
                                                            var fkey = latest_merge[fk.ToLowerInvariant()];
                                                            var ftbl = fdef.ForeignKeyTable;
                                                            // Checks each nullable foreign key among the changed
                                                            // columns. A null value, a parent key already queued
                                                            // in this session or an existing parent row needs
                                                            // nothing; otherwise the parent is resurrected.
                                                            bool ftablepkincurrentqueue = false;
                                                            if (fkey == null)
                                                                // NULL is ok for nullable foreign keys
                                                                ftablepkincurrentqueue = true;
                                                            else
                                                            {
                                                                // The queue check uses the key's string form, which
                                                                // is how keys are stored in TableTodo.Keys.
                                                                if (SessionQueue.ContainsTableAndKey(ftbl.tblname, fkey.ToString()))
                                                                    // there's nothing to do here, as the key to resurrect is already queued for an undelete
                                                                    ftablepkincurrentqueue = true;
                                                                if (!ftablepkincurrentqueue && !I.Exists(ftbl.tblname, ftbl._global_primarykeycolumn._colname, fkey))
                                                                {
                                                                    var ftodo = new TableTodo(ftbl);
                                                                    try
                                                                    {
                                                                        Resurrector(ref I, ref SessionQueue, ref ftodo, fkey);
                                                                    }
                                                                    catch (V2RemapException rex)
                                                                    {
                                                                        RecordV2Remap(I, tdef, ftbl, newrow, fk.ToLowerInvariant(), rex);
                                                                        // done - move on
                                                                    }
                                                                    catch (HistoryMissingException)
                                                                    {
                                                                        // The unresolvable parent is recorded. If this row
                                                                        // was inserted earlier in this session, the insert
                                                                        // is undone. Rows in other tables that reference it
                                                                        // through a cascading foreign key are marked missing
                                                                        // as well, then the row is deleted and its processed
                                                                        // mark removed.
                                                                        I.runSQL("UPDATE OR INSERT INTO core_history_missing (tblname,tblpk) VALUES (@tblname,@tblpk) MATCHING (tblname,tblpk)", new { tblname = ftbl.tblname, tblpk = fkey });

                                                                        // if this item was inserted in this session, remove it again and flag
                                                                        // the cascading parents as missing history
                                                                        if (TableQProcessed.ContainsTableAndKey(sql_tblname, skey))
                                                                        {
                                                                            LogStatus("MISSING HISTORY: removing " + sql_tblname + "#" + skey);
                                                                            // Scans every other table, compared by
                                                                            // case-insensitive name, for foreign key columns
                                                                            // that point at this table with a CASCADE delete
                                                                            // action. For each one it reads the key of a row
                                                                            // that references skey.
                                                                            foreach (var parenttable in new List<ddTable>(Alltabledefs))
                                                                            {
                                                                                // ignore self-references
                                                                                if (!string.Equals(tdef.tblname, parenttable.tblname, StringComparison.OrdinalIgnoreCase))
                                                                                {
                                                                                    // find 'on delete cascade' relationship
                                                                                    foreach (var childcol in parenttable.Columns)
                                                                                    {
                                                                                        if (childcol.isForeignKey)
                                                                                        {
                                                                                            if ((childcol.ForeignKeyTable.tblname ?? "") == (tdef.tblname ?? "") && childcol.ForeignKey_OnDelete == ForeignKey_Delete_Action.CASCADE)
                                                                                            {
                                                                                                // cross reference to our row
                                                                                                object parentpk = I.getSQLvalue("SELECT " + parenttable._global_primarykeycolumn._colname + " FROM " + parenttable.tblname + " WHERE " + childcol._colname + " = @fkpk", new { fkpk = skey });
                                                                                                if (parentpk != null)
                                                                                                {
                                                                                                    LogStatus(string.Format("MISSING HISTORY: cascade deleted {0}#{1}", parenttable.tblname, parentpk));
                                                                                                    I.runSQL("UPDATE OR INSERT INTO core_history_missing (tblname,tblpk) VALUES (@tblname,@tblpk) MATCHING (tblname,tblpk)", new { tblname = parenttable.tblname, tblpk = parentpk });
                                                                                                }
                                                                                            }
                                                                                        }
                                                                                    }
                                                                                }
                                                                            }
                                                                            // The delete runs after the referencing rows have
                                                                            // been marked. Removing the key from TableQProcessed
                                                                            // means it no longer counts as inserted in this
                                                                            // session.
                                                                            I.runSQL("DELETE FROM " + sql_tblname + " WHERE " + pk_col_master + " = @pk", new { pk = skey });
                                                                            TableQProcessed.AddIfNotExist(tdef).Keys.Remove(skey);
                                                                        }
                                                                        // Any unresolved nullable key means the row is
                                                                        // recorded as missing history instead of being
                                                                        // requeued.
                                                                        outerforeignkeyresolved = false;
                                                                    }
                                                                }
                                                            }
                                                        }
                                                    }

                                                    // add back table for processing
                                                    if ((outerforeignkeyresolved))
                                                        SessionQueue.AddIfNotExist(tdef).Keys.Add(skey);
                                                    else
                                                        I.runSQL("UPDATE OR INSERT INTO core_history_missing (tblname,tblpk) VALUES (@tblname,@tblpk) MATCHING (tblname,tblpk)", new { tblname = sql_tblname, tblpk = skey });
                                                }
                                            }
                                        }
                                        else
                                            throw new Exception("multiple rows for primary key");
                                    }
                                }
                            }
                        }
                        // end while - tablequeue
                        I.getSQLvalue("select rdb$set_context('USER_TRANSACTION', 'REPLICATION_OP', '0') from rdb$database");
                        // Before the commit, the transaction context variable REPLICATION_OP is
                        // set to '0' and the preamble is cleared, so the commit message is not
                        // tagged with the last key.
                        _StatusPreamble = string.Empty;
                        LogStatus("Commit Changes");
                        // A committed session resets the deadlock counter, so the retry limit
                        // applies only to consecutive failures.
                        I.EndSave(false);
                        num_deadlocks = 0;
                    }
                }
                catch (DatabaseDeadlockException)
                {
                    // Rolling back discards everything the session wrote. The wait grows with the
                    // count: the first retry sleeps 1 to 3 seconds and the third 3 to 9 seconds,
                    // and a fourth consecutive deadlock is rethrown after its sleep.
                    I.RollbackTransaction();
                    num_deadlocks += 1;
                    LogStatus(string.Format("Database Deadlock Conflict - Retry {0}", num_deadlocks));
                    {
                        var rnd = new Random();
                        Thread.Sleep(num_deadlocks * rnd.Next(1000, 3000)); // milisec
                    }

                    if (num_deadlocks > 3)
                        throw;

                    timezoneexception = true; // force another run!!!

                    // requeue the keys processed in the deadlocked session
                    foreach (var tad in TableQRewind.List)
                    {
                        // Rewound keys go back onto the main queue entries, taken keys ahead of
                        // pending ones, and DedupKeys drops repeats. Resurrection rows written by
                        // the failed session were rolled back with it, so those parents can be
                        // resurrected again when the keys are retried.
                        var t = TableQueue.AddIfNotExist(tad);
                        t.Keys.AddRange(tad.ProcessedKeys);
                        t.Keys.AddRange(tad.Keys);
                        t.DedupKeys();
                        // Only ProcessedKeys is counted. Keys still unpopped in the session copy
                        // are requeued too, but were never counted as processed.
                        int strike = tad.ProcessedKeys.Count;
                        total_processed -= strike;
                        if (table_processed.TryGetValue(tad.Name, out var ret))
                            table_processed[tad.Name] = ret - strike;
                    }
                }
                catch (Exception ex)
                {
                    // Any other failure rolls back the session and attaches FullReplay, AllKeys
                    // and the keys still in the main queue to ex.Data before rethrowing. Keys
                    // already taken into the failed session are not in that list.
                    I.RollbackTransaction();
                    {
                        var keysleft = new Dictionary<string, List<string>>();
                        foreach (var k in TableQueue.List)
                            keysleft[k.Name] = k.Keys;
                        ex.Data["FullReplay"] = FullReplay;
                        ex.Data["AllKeys"] = AllKeys;
                        ex.Data["TablesToDo"] = keysleft;
                    }
                    throw;
                }
            } // end while - timezoneexception

            // Second phase, retried on deadlock. Replication bookkeeping and the consensus point
            // are committed first; the optional stock fixup and recalculation then run in their
            // own transactions. A retry repeats every step from UpdateTableRepCore onward.
            num_deadlocks = 0;
            while (true)
            {
                try
                {
                    I.BeginSave(doReplicationFlagsInTransacction: false);

                    LogStatus("Update TableRep");
                    // UpdateTableRepCore runs inside this transaction. Its progress is routed to
                    // SetStatus only for the duration of the call.
                    var thislocalschema = new ReplicationSource(_databaseConnectionInfo);
                    thislocalschema.Progress += SetStatus;
                    thislocalschema.UpdateTableRepCore(I);
                    thislocalschema.Progress -= SetStatus;
                    // update replication point
                    LogStatus("Update Consensus Point");
                    // Worked cases: with history applied up to 10:00, remote servers at 10:05 and
                    // now 10:10, the point becomes 10:05, because a remote point no more than a
                    // minute ahead pulls it forward. If applied history reached 10:20 while now is
                    // 10:10, the point is capped to now. It is written only when it differs from
                    // the value read at the start.
                    var outobj = I.getSQLvalue<FbZonedDateTime>("select max(consensus_point) from core_nexus_server WHERE globalserverno <> @serverno", new { serverno });
                    var remote_consensus_point = outobj.GetValueOrDefault(new FbZonedDateTime(new DateTime(2000, 1, 1, 1, 1, 1, DateTimeKind.Utc), "UTC")).DateTime.ToUniversalTime();

                    var max_date_plus_1min = DateTime.UtcNow.AddMinutes(1d);
                    if (max_date_plus_1min > remote_consensus_point)
                    {
                        if (remote_consensus_point > new_data_modified)
                            new_data_modified = remote_consensus_point; // don't update beyond what happened last in history
                    }
                    if (new_data_modified > max_date_plus_1min)
                        new_data_modified = DateTime.UtcNow; // cap it to avoid time drift
                    if ((new_data_modified != new_consensus_point))
                    {
                        // last_data_modified on core_server and this server's consensus_point both
                        // receive the new value. The core_nexus_server row is inserted or updated
                        // by matching on globalserverno.
                        I.runSQL("UPDATE core_server SET last_data_modified = @consensus_point", new { consensus_point = new_data_modified });
                        // *** deadlock potential
                        try
                        {
                            I.runSQL("UPDATE OR INSERT INTO core_nexus_server (consensus_point,globalserverno) VALUES (@consensus_point,@serverno) MATCHING (globalserverno)", new { serverno, consensus_point = new_data_modified });
                        }
                        catch (DatabaseConstraintException)
                        {
                            // do generator fix
                            sync.Progress += (perc, m) =>
                            {
                                LogStatus(m);
                            };
                            // On a constraint error, the consensus point write resets generators
                            // through ddSync and tries the same statement once more. A second
                            // failure propagates to the handlers below.
                            sync.ResetGeneratorsTool();
                            I.runSQL("UPDATE OR INSERT INTO core_nexus_server (consensus_point,globalserverno) VALUES (@consensus_point,@serverno) MATCHING (globalserverno)", new { serverno, consensus_point = new_data_modified });
                        }
                    }
                    // The consensus point is committed before the stock work, so a later failure
                    // there does not undo it.
                    I.EndSave(commitreplicationflag: false);
                    // setup IC
                    if (recalc_stocklevels)
                    {
                        if (do_stock_level_resolve_fixup)
                        {
                            LogStatus("AutoFixProblems");
                            try
                            {
                                I.BeginSave(doReplicationFlagsInTransacction: false);
                                // Integrity problems are found and fixed in one transaction. Any
                                // exception rolls it back and is swallowed, so the fixup does not
                                // end the run.
                                var sldp = DataIntegrityStMaster.GetProblems(I);
                                DataIntegrity.AutoFixProblemList(I, sldp);
                                I.EndSave(commitreplicationflag: false);
                            }
                            catch (Exception)
                            {
                                I.RollbackTransaction();
                            }
                        }

                        // calculate stock levels missing

                        if (stockitemstorecalc.Count > 0)
                        {
                            // Recalculation runs only when at least one STDETAIL row with a
                            // positive stockno was applied. The summary work items are inserted as
                            // pending rows in one transaction. StockChangedHandler then
                            // recalculates levels with two workers and reports through a temporary
                            // progress handler.
                            LogStatus(string.Format("Recalc Stock Levels for {0} items", stockitemstorecalc.Count));
                            I.BeginSave(doReplicationFlagsInTransacction: false);
                            foreach (var svi in stdetail_summary_to_calculate)
                            {
                                LogStatus(string.Format("Add Stock Detail Summary Pending {0} {1}", svi.stockno, svi.datum));
                                // Each work item is bound directly as the parameter object, so its
                                // datum and stockno supply @datum and @stockno.
                                I.runSQL("INSERT INTO STDETAIL_SUMMARY_PENDING (datum,stockno) VALUES (@datum,@stockno)", svi);
                            }
                            I.EndSave(commitreplicationflag: false);
                            var task = new StockChangedHandler();
                            task.AutoManageTPS = false;
                            task.workercount = 2;
                            DTask.ProgressEventHandler progressHandler = (int taskperc, string msg) =>
                            {
                                LogStatus(string.Format("Recalc Stock Levels for {0} items - {1}", stockitemstorecalc.Count, msg));
                            };
                            task.Progress += progressHandler;
                            task.StockLevelChanged = true;
                            task.AddItems(stockitemstorecalc);
                            task.Run(I);
                            task.Progress -= progressHandler;
                        }
                    }
                    // The loop is left only after every post-apply step has succeeded.
                    break;
                }
                catch (DatabaseDeadlockException)
                {
                    {
                        // deadlock can happen as a result of local cleanup
                        I.RollbackTransaction();
                        num_deadlocks += 1;
                        LogStatus(string.Format("Apply After Database Deadlock Conflict - Retry {0}", num_deadlocks));
                        // Deadlocks after the apply phase sleep 500 ms times the count, that is
                        // 500, 1000 and 1500 ms, and the fourth is rethrown. The counter was reset
                        // before this loop, so apply-phase deadlocks do not count here.
                        Thread.Sleep(num_deadlocks * 500); // milisec
                        if (num_deadlocks > 3)
                            throw;
                    }
                }
                catch (Exception)
                {
                    // other exceptions
                    I.RollbackTransaction();
                    // Other failures roll back the open transaction and end Run.
                    throw;
                }
            }

            LogStatus("Done");
        }

        private static void Show(Dictionary<string, object> row)
        {
            foreach (var k in row)
                Console.WriteLine("{0}:{1}", k.Key, k.Value);
        }

        /// <summary>
        /// Extract changes relative to currentversion from latest
        /// </summary>
        /// <param name="currentversion"></param>
        /// <param name="latest"></param>
        /// <returns></returns>
        private static Dictionary<string, object> ExtractChanges(Dictionary<string, object> currentversion, Dictionary<string, object> latest)
        {
            // Compares the master row with the merged history row, key by key from the master
            // side. Keys that appear only in the merged row are never reported, and c_hash is
            // ignored. A null on exactly one side counts as a change, byte arrays compare by
            // content and other values by Equals, so boxed int and long differ. Example: master
            // {name:'A', qty:5, c_hash:'x'} and merged {name:'A', qty:6} give {qty:6}.
            var changes = new Dictionary<string, object>();
            // currentversion is applied to changes
            foreach (var k in currentversion.Keys)
            {
                if ((k == "c_hash"))
                    // ignore
                    continue;
                if (latest.TryGetValue(k, out var l))
                {
                    // both exist - need to compare values
                    var v = currentversion[k];
                    if (l is null || v is null)
                    {
                        if (l is null ^ v is null)
                            changes[k] = latest[k];
                    }
                    else if ((v is byte[]))
                    {
                        // The cast of l expects the merged value to be a byte array whenever the
                        // master value is one.
                        var vbytes = (byte[])v;
                        var lbytes = (byte[])l;
                        if (!(vbytes ?? Array.Empty<byte>()).SequenceEqual(lbytes ?? Array.Empty<byte>()))
                            changes[k] = latest[k];
                    }
                    else if (!v.Equals(l))
                        changes[k] = latest[k];
                }
            }
            return changes;
        }

        /// <summary>
        /// Merges a history table sequential stream as a pseudo-master file
        /// </summary>
        /// <param name="versions"></param>
        /// <returns></returns>
        public static Dictionary<string, object> MergeHistory(IList<Dictionary<string, object>> versions, bool Fixup = false)
        {
            // we're supplied all the changes in order of c_modified, with the latest first
            var versionbypk = new Dictionary<long, Dictionary<string, object>>();
            // versionbypk indexes every version whose action is neither 'D' nor 'R' by its pkm, so
            // each version can find the one named in its c_base. A later duplicate pkm replaces an
            // earlier one.
            foreach (var v in versions)
            {
                if (!(((string)v["c_action"])).Equals("R", StringComparison.OrdinalIgnoreCase) && !(((string)v["c_action"])).Equals("D", StringComparison.OrdinalIgnoreCase))
                    versionbypk[Conversions.ToLong(v["pkm"])] = v;
            }
            var newrow = new Dictionary<string, object>();

            // need to update in reverse order, oldest first
            var isbase = true;
            // Replays oldest first. The oldest usable version loads every column; each version
            // then contributes only what differs from its own c_base version, or all its columns
            // when that base is not among the versions. Example: v1 has qty 5 and name 'A', v2
            // based on v1 sets qty 6, and v3 also based on v1 sets name 'B'. The result has qty 6
            // and name 'B', so parallel edits to different columns both survive.
            foreach (var v in versions.AsEnumerable().Reverse())
            {
                if (!(((string)v["c_action"])).Equals("R", StringComparison.OrdinalIgnoreCase) && !(((string)v["c_action"])).Equals("D", StringComparison.OrdinalIgnoreCase))
                {
                    if (isbase)
                    {
                        foreach (var k in v.Keys)
                            newrow[k] = v[k]; // load the first version (as base)
                    }
                    // just update changes onto source
                    Dictionary<string, object> changes = null;
                    // Conversions.ToLong turns a null c_base into 0, so a version without a base
                    // falls into the whole-version branch unless some version has a pkm of 0.
                    long vbase = Conversions.ToLong(v["c_base"]);
                    if (versionbypk.TryGetValue(vbase, out var vx))
                        changes = ReplicationChangesApplyer.ExtractChangesBoth(vx, v);
                    else
                    {
                        // apply whole version as change, if the base version is missing in the history trail
                        changes = new Dictionary<string, object>();
                        // ExtractChangesBoth against an empty base returns every column of v.
                        changes = ReplicationChangesApplyer.ExtractChangesBoth(changes, v);
                    }
                    foreach (var k in changes)
                        newrow[k.Key] = k.Value;
                    isbase = false;
                }
            }
            // Without Fixup, c_action and c_modified are whatever the replay left in the row. With
            // Fixup, both are taken from versions[0], the newest row, even when it is a 'D' or
            // 'R'.
            if (Fixup)
            {
                // apply last version cemantics
                // for version merging to work, a 'D' version must be accounted for - but no changes made

                var firstversion = versions[0];
                // fixup action and modified date
                newrow["c_action"] = firstversion["c_action"];
                newrow["c_modified"] = firstversion["c_modified"];
            }
            return newrow;
        }

        /// <summary>
        /// Returns the columns of newVersion that differ from baseVersion, using a null-aware
        /// comparison and Equals, plus every column that baseVersion lacks; columns found only in
        /// baseVersion are left out. Unlike ExtractChanges, it neither skips c_hash nor compares
        /// byte arrays by content. Example: base {a:1, b:null} and new {a:1, b:2, c:3} give {b:2,
        /// c:3}.
        /// </summary>
        public static Dictionary<string, object> ExtractChangesBoth(Dictionary<string, object> baseVersion, Dictionary<string, object> newVersion)
        {
            var changes = new Dictionary<string, object>(baseVersion.Keys.Count);
            // changing - output version would be old version
            foreach (var k in baseVersion.Keys)
            {
                if (newVersion.TryGetValue(k, out var l))
                {
                    // both exist - need to compare values
                    var val = baseVersion[k];
                    if (l is null || val is null)
                    {
                        if (l is null ^ val is null)
                            changes[k] = newVersion[k];
                    }
                    else if (!val.Equals(l))
                        changes[k] = newVersion[k];
                }
            }

            // If not in the revert version, add to it (missing values from newly created columns in database)
            foreach (var k in newVersion.Keys)
            {
                // This second pass adds the columns that exist only in newVersion; for columns
                // present in both it reaches the same result as the first pass.
                if (baseVersion.TryGetValue(k, out var v))
                {
                    // both exist - need to compare values
                    var l = newVersion[k];
                    if (l is null || v is null)
                    {
                        if (l is null ^ v is null)
                            changes[k] = newVersion[k];
                    }
                    else if (!v.Equals(l))
                        changes[k] = newVersion[k];
                }
                else
                    changes[k] = newVersion[k];
            }

            return changes;
        }
    }
}
