/*
 * Describes a replication request: database, server number, replication type, clock reading and
 * skew, plus per-table records of last received changes, rows to rebuild and missing history.
 * CalcRequestHash reduces these to one SHA-1 string, sorting its lists first so that requests with
 * equal content hash alike regardless of list order.
 */
using DataSchema;
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Text;
using AppCore;

namespace ReplicationCore
{
    /// <summary>
    /// Pairs a table name with a list of key strings that starts empty.
    /// </summary>
    public class TableAndKeys
    {
        public string TableName { get; set; }

        public List<string> Keys { get; set; }= new List<string>();
       
        public TableAndKeys()
        {
 
        }

	}

	public class ReplicationRequest
	{
		public string DatabaseID { get; set; }

		public int serverno { get; set; }

        public class LastChange : IComparable<LastChange>
        {
			public DateTimeOffset lastmod { get; set; }
			public int lastchangesetPK { get; set; }

			public int serverno { get; set; }

			public string tablename { get; set; }


			public string CalcRequestHash()
            {               
                // lastmod is turned to UTC first, so the same instant recorded with different
                // offsets gives the same key.
                return Utils.cachekeybuild(new object[] { lastmod.ToUniversalTime(), lastchangesetPK,serverno,tablename });
            }

			/// <summary>
			/// Orders by table name, then server number; lastmod and lastchangesetPK are ignored,
			/// so two entries for the same table and server compare as equal.
			/// </summary>
			public int CompareTo(LastChange other)
			{
				LastChange me = this;
				LastChange you = other;
				if (me == you) return 0;
				int tableOrder = me.tablename.CompareTo(you.tablename);
                if (tableOrder != 0) return tableOrder;
				return me.serverno.CompareTo(you.serverno);
			}
		}

		public DateTimeOffset CurrentTime { get; set; }

		public double TimeSkewMinutes { get; set; }

        public int DatabaseVersion { get; set; }


		public List<LastChange> LastReceivedChanges { get; set; } = new List<LastChange>();


		public Dictionary<string, List<string>> RebuildTables { get; set; } = new Dictionary<string, List<string>>();

		public ReplicationRequestTypes ReplicationType { get; set; }

		public List<TableAndKeys> MissingHistory=new List<TableAndKeys>();


		public ReplicationRequest()
        {
			
        }

        /// <summary>
        /// Creates the table's list on first use; a repeated key is appended again.
        /// </summary>
        public void AddRebuild(string tblname, string pk)
        {
            if (!RebuildTables.ContainsKey(tblname))
            {
                RebuildTables[tblname] = new List<string>();
            }
            RebuildTables[tblname].Add(pk);
        }


		public void UpdateTimeSkewForNow()
        {
            var timediff = DateTimeOffset.Now - CurrentTime;
            // Keeps only the size of the gap in minutes, rounded to two places: a CurrentTime 90
            // seconds ahead or behind both give 1.5.
            TimeSkewMinutes = Math.Round(Math.Abs(timediff.TotalMinutes), 2);
		}

		/// <summary>
		/// Returns the first entry for that server and table, or null.
		/// </summary>
		public LastChange FindLastChange(int serverno, string tablename)
		{
			foreach (LastChange lc in LastReceivedChanges)
			{
				if (lc.serverno == serverno && lc.tablename == tablename)
				{
					return lc;
				}
			}
			return null;
		}

		/// <summary>
		/// Sorts LastReceivedChanges and MissingHistory in place, so calling it reorders this
		/// request. Entries with a lastchangesetPK of zero or below are left out, and RebuildTables
		/// is serialized in its own enumeration order.
		/// </summary>
		public string CalcRequestHash()
		{
			StringBuilder sb = new StringBuilder();
			sb.AppendLine(Utils.cachekeybuild(new object[] { DatabaseID,ReplicationType }));

			LastReceivedChanges.Sort();

			foreach (LastChange lc in LastReceivedChanges)
			{
				if (lc.lastchangesetPK > 0)
				{
					sb.AppendLine(lc.CalcRequestHash());
				}
			}
			sb.AppendLine(DataTransfer.SerializeJson(RebuildTables));

			MissingHistory.Sort((A, B) => {
				return A.TableName.CompareTo(B.TableName);
			});

			sb.AppendLine(DataTransfer.SerializeJson(MissingHistory));

			return Utils.SHA1string(sb.ToString());
		}
	}
}
