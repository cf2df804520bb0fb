/*
 * Provides shared helpers for replication work on Firebird databases: it builds connection and
 * context objects from a stored DatabaseConnectionInfo, keeps one lazily created process-wide
 * ddSync, lists the tables that are not ancillary to another table, and switches a transaction
 * into apply or trim mode through USER_TRANSACTION context variables. Subclasses report progress
 * through the Progress event by calling SetStatus. Each mode switch writes a context variable and
 * then reads it back, throwing if the value did not take. Because USER_TRANSACTION variables are
 * scoped to one transaction, the mode holds only for the transaction that the given context runs.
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
using System.Diagnostics;

namespace ReplicationCore {
	public class ReplicationETLBase {
		public const int NexusServerNo = 99;
		public const double MaxTimeSkewMinutes = 2.0;

		public static readonly ActivitySource ReplicationActivitySource = new ActivitySource("ReplicationCore");

		/// <summary>
		/// Shared instance handed out by GetSharedSync; reads and writes happen only under
		/// _staticlock.
		/// </summary>
		static ddSync _sync = null;
		static object _staticlock = new object();
		/// <summary>
		/// The null check and the creation both run inside the lock, so concurrent first callers
		/// still end up with a single instance, and every later call returns that same object.
		/// </summary>
		public static ddSync GetSharedSync() {
			lock (_staticlock) {
				if (_sync != null) return _sync;
				_sync = new ddSync();
				//REM Pre-Load STMASTER
				_sync.GetTableByName("STMASTER");
				return _sync;
			}

		}

		protected internal DatabaseConnectionInfo _databaseConnectionInfo;
		public delegate void ProgressEventHandler(string msg);
		public event ProgressEventHandler Progress;
		protected void SetStatus(string msg)
        {
			// The null-conditional call makes status reporting a no-op when nobody has subscribed.
			Progress?.Invoke(msg);
        }
		public ReplicationETLBase(DatabaseConnectionInfo dci) {
			_databaseConnectionInfo = dci;
		}
		/// <summary>
		/// Connection info for another database file, derived from the stored connection info via
		/// WithDatabase.
		/// </summary>
		public DatabaseConnectionInfo GetDCI(string dbfn)
        {
			return _databaseConnectionInfo.WithDatabase(dbfn);
        }

		public BasicDBData GetBDX()
        {
			return new BasicDBData(_databaseConnectionInfo);
        }
		public FbConnectionStringBuilder GetCSB(string dbfn) {
			return GetDCI(dbfn).GetConnectionStringBuilder();
		}

			public MelreDorContext GetDDX(string dbfn) {
			return GetDDX(GetCSB(dbfn));

		}
		/// <summary>
		/// Copies the builder's data source (used as both hostname and Firebird server), port, user
		/// and password into a ServerInfo, and fills the client and server ids with fixed literal
		/// values. The database path serves as all three ServerDatabase arguments.
		/// </summary>
		public static MelreDorContext GetDDX(FbConnectionStringBuilder csb)
        {
			MelreDorContext ddx = default(MelreDorContext);
			ServerInfo S = new ServerInfo();
			S.server_hostname = csb.DataSource;
			S.server_firebird = csb.DataSource;
			S.server_firebird_port = csb.Port;
			S.ClientID = "ClientID:TEST";
			S.server_id = "server_id:TEST";
			S.serverUID = "serverUID:TEST";
			S.database_username = csb.UserID;
			S.database_password = csb.Password;
			ServerDatabase a = new ServerDatabase(csb.Database, csb.Database, csb.Database);
			ddx = Main.newMelreDorContext(S, a);

			return ddx;
		}
		public MelreDorContext GetDDX() {
			return GetDDX(_databaseConnectionInfo.GetConnectionStringBuilder());
		}
		
		
		public static Dictionary<string, ddTable> GetDataTables(FbConnectionStringBuilder csb)
        {
            var sync = new ddSync("cloud1", csb);
            var T = sync.Tables.Select(a => a.tblname);
            foreach (var d in new List<ddTable>(sync.Tables))
            {
                foreach (var a in d.AncillaryTables)
                {
                    T = T.Except(new[] { a.tblname });
                }
            }
            var dict = new Dictionary<string, ddTable>();
            foreach (var tblname in T)
            {
                dict[tblname] = sync.GetTableByName(tblname);
            }
            return dict;
        }
		/// <summary>
		/// An unset variable comes back as neither "1" nor "0", so both mode checks treat it as a
		/// failure.
		/// </summary>
		public static string GetReplicationOpMode(MelreDorContext ddxA)
        {
			return Convert.ToString(ddxA.getSQLvalue("select rdb$get_context('USER_TRANSACTION', 'REPLICATION_OP') from rdb$database"));
        }
		public static void EnsureApplyMode(MelreDorContext ddxA)
        {
			// Any value other than "1" fails, including an unset variable.
			if(GetReplicationOpMode(ddxA) != "1")
            {
				throw new Exception("Entering Apply Mode FAILED!");
            }
        }
		/// <summary>
		/// The context must run on the same transaction as the writes that need apply mode, because
		/// the variable does not carry over to other transactions.
		/// </summary>
		public static void EnterApplyMode(MelreDorContext ddxA)
        {
			ddxA.getSQLvalue("select rdb$set_context('USER_TRANSACTION', 'REPLICATION_OP', '1') from rdb$database");
			EnsureApplyMode(ddxA);
		}
		public static void ExitApplyMode(MelreDorContext ddxA)
		{
			ddxA.getSQLvalue("select rdb$set_context('USER_TRANSACTION', 'REPLICATION_OP', '0') from rdb$database");
			// Reads the value back so that a write that did not take surfaces as an exception
			// here.
			if (GetReplicationOpMode(ddxA) != "0")
			{
				throw new Exception("Exit Apply Mode FAILED!");
			}
		}		
		public static void EnsureTrimMode(MelreDorContext ddxA)
        {
			var Result = Convert.ToString(ddxA.getSQLvalue("select rdb$get_context('USER_TRANSACTION', 'TRIM_OP') from rdb$database"));
			if (Result != "1")
			{
				throw new Exception("Entering Trim Mode FAILED!");
			}
		}
		public static void EnterTrimMode(MelreDorContext ddxA)
        {

			ddxA.getSQLvalue("select rdb$set_context('USER_TRANSACTION', 'TRIM_OP', '1') from rdb$database");
			EnsureTrimMode(ddxA);
		}

		


	}
	/// <summary>
	/// Carries the table name and the primary key that were passed in; the message has the form "No
	/// Record Found Of table#pk".
	/// </summary>
	public class HistoryMissingException: Exception
    {
		/// <summary>
		/// Table Name - History Change Table
		/// </summary>
		public string TableName { get; set; }
		/// <summary>
		/// PrimaryKey PKM of the Target Table (Erp_Job_Cost_Comp etc)
		/// </summary>
		public object PrimaryKey { get; set; }
		public HistoryMissingException(string tblname, object pk): base($"No Record Found Of {tblname}#{pk}")
        {
			TableName = tblname;
			PrimaryKey = pk;
        }
	}
	/// <summary>
	/// Carries a table name together with a V2 key and a V3 key; the message reads "V2 Remapping Of
	/// table#v2 to v3".
	/// </summary>
	public class V2RemapException : Exception
	{
		/// <summary>
		/// Table Name - History Change Table
		/// </summary>
		public string TableName { get; set; }
		/// <summary>
		/// PrimaryKey PKM of the Target Table (Erp_Job_Cost_Comp etc)
		/// </summary>
		public object V3PrimaryKey { get; set; }
		/// <summary>
		/// PrimaryKey PKM of the Target Table (Erp_Job_Cost_Comp etc)
		/// </summary>
		public object V2PrimaryKey { get; set; }
		public V2RemapException(string tblname, object pk_v2, object pk_v3) : base($"V2 Remapping Of {tblname}#{pk_v2} to {pk_v3}")
		{
			TableName = tblname;
			V2PrimaryKey = pk_v2;
			V3PrimaryKey = pk_v3;
		}
	}

}
