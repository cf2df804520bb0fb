/*
 * Repairs history-change rows whose c_modified lies after the start of tomorrow. It finds the
 * affected tables and servers in CORE_TABLE_REP. For each pair, it rewrites the offending history
 * rows one at a time in pkm order. It then has ReplicationSource reset the table replication state
 * for the tables it touched. ModifiedInTheFarFuture returns false when CORE_TABLE_REP shows
 * nothing past the cutoff, and true otherwise.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using FirebirdSql.Data.FirebirdClient;
using melredor;
using DataSchema;
using BackendServiceClient;
using MessagePack;
using AppCore;
using FirebirdSql.Data.Types;

namespace ReplicationCore
{
	public class ReplicationFixes : ReplicationETLBase
    {
		public ReplicationFixes(DatabaseConnectionInfo dci): base(dci)
        {

        }
		public bool ModifiedInTheFarFuture()
		{
			var BDX = GetBDX();
			SetStatus("ModifiedInTheFarFuture::Detecting modifications in the future...");
			// The cutoff is local midnight at the start of tomorrow, expressed in UTC. For
			// example, in a UTC+2 zone that is 22:00 UTC today.
			var Tomorrow = new FbZonedDateTime(DateTime.Today.AddDays(1).ToUniversalTime(), "UTC");
			var Changes = BDX.getSQLvalues($"select * from CORE_TABLE_REP where last_data_modified > @tomorrow", new { tomorrow = Tomorrow });
			if (Changes.Count == 0)
			{
				SetStatus("ModifiedInTheFarFuture::No modifications in the future detected.");
				return false;
			}
			// Uses a new ddSync here, not the shared instance from GetSharedSync.
			var sync = new ddSync();
			var affected_tables = new List<ddTable>();
			foreach (var d in Changes)
			{
				var tblname = (string)d["tblname"];
				var table = sync.GetTableByName(tblname);
				// A table is added once for each matching CORE_TABLE_REP row, so it can appear
				// more than once when several servers report it.
				affected_tables.Add(table);
				var ctblname = table.HistoryChangeTable.tblname;
				var serverno = (int)d["server_idno"];
				var mod = FirebirdDatabase.AutoCastToDateTimeOffset(d["last_data_modified"]);
				SetStatus($"ModifiedInTheFarFuture::Detected modifications in the future {tblname}/{ctblname} from {serverno} at {mod}");
				// Fetches only the lowest-pkm offending row for this server. The loop queries
				// again after each update, so each pass corrects exactly one row.
				var bad_histories = BDX.getSQLvalues($"select pkm,c_modified from {ctblname} where server_idno = @serverno AND c_modified > @tomorrow order by pkm asc rows 1", new { serverno, tomorrow = Tomorrow } );
				while (bad_histories.Count > 0)
                {
					var first = bad_histories.First();
					var badpkm = (long)first["pkm"];
					var badmod = (FbZonedDateTime)first["c_modified"];
					// The replacement value is the c_modified of the nearest earlier pkm from the
					// same server, used only if it falls before the cutoff; otherwise the current
					// UTC time is used. For example, if bad row 50 follows row 49 dated yesterday,
					// row 50 gets yesterday's value.
					var lastgood = BDX.getSQLvalues($"select c_modified FROM {ctblname} where server_idno = @serverno AND PKM < @pkm order by pkm desc rows 1",new { serverno, pkm= badpkm });
					FbZonedDateTime? newmodified = null;
					if(lastgood.Count > 0)
                    {
						var lastdate = (FbZonedDateTime)lastgood.First()["c_modified"];
						if(lastdate.DateTime < Tomorrow.DateTime)
                        {
							newmodified = lastdate;
                        }
                    }
					if (!newmodified.HasValue)
					{
						newmodified = new FbZonedDateTime(DateTime.UtcNow, "UTC");
					}
					SetStatus($"ModifiedInTheFarFuture::Correcting {ctblname}#{badpkm} from {badmod} to {newmodified}");
					BDX.runSQL($"UPDATE {ctblname} SET c_modified = @newmodified WHERE pkm = @pkm",new { pkm = badpkm, newmodified = newmodified });
					// Both kinds of replacement value fall before the cutoff, so a corrected row
					// drops out of this query and the loop moves on to the next offending row.
					bad_histories = BDX.getSQLvalues($"select pkm,c_modified from {ctblname} where server_idno = @serverno AND c_modified > @tomorrow order by pkm asc rows 1", new { serverno, tomorrow = Tomorrow });
				}
			}
			SetStatus("ModifiedInTheFarFuture::Reset Table Rep");
			var RS = new ReplicationSource(this._databaseConnectionInfo);
			RS.Progress += (string msg) => {
				SetStatus("ModifiedInTheFarFuture::(Reset Table Rep): "+msg);
			};
			RS.ResetTableRep(GetDDX(), affected_tables, false);

			SetStatus("ModifiedInTheFarFuture::Done");
			return true;
		}
    }
}
