/*
 * Drains RLRow items from a bounded queue and writes them into one Firebird table inside the
 * caller's connection and transaction, using a single prepared UPDATE OR INSERT statement. Run
 * first checks that the target table exists; if it does not, Run cancels ConsumerFaultedCTS and
 * returns false. It then stores ServerNo in a session context variable and reads the target's
 * column names and types. It keeps only columns known to both sides and binds one typed parameter
 * per kept column. For each row it fills the parameters, applying the optional V2 ID remapping and
 * the Mediator hooks, executes the statement, increments WriteCount and raises RowProcessed.
 * Producers must call CompleteAdding on RowQueue, or Run never returns.
 */
using System;
using System.Collections.Concurrent;
using System.Linq;
using FirebirdSql.Data.FirebirdClient;
using DataSchema;
using System.Collections.Generic;
using AppCore;
using Microsoft.VisualBasic.CompilerServices;

using static ReplicationCore.ReplicationLoader;
using System.Data;
using System.Data.Common;
using System.Threading;

namespace ReplicationCore
{
  public class TableLoader
  {
    TableSource Table;

    public bool PerformV2Transform { get; set; }
    private int ServerNo { get; set; }

    private DatabaseConnectionInfo _databaseConnectionInfo { get; set; }
    public LoadMediator Mediator { get; set; }
    public string TableName => Table.Name;

    /// <summary>
    /// Counts every row taken from the queue, including rows the Mediator chose not to insert. It
    /// uses Interlocked because other threads may read it while Run is writing.
    /// </summary>
    public int WriteCount;
    public int ReadCount;

    /// <summary>
    /// The capacity of 100 makes producers block in Add while 100 rows are still waiting to be
    /// written.
    /// </summary>
    public BlockingCollection<RLRow> RowQueue = new BlockingCollection<RLRow>(100);

    /// <summary>
    /// Cancelled only when the target table is missing, so a producer watching this token can stop
    /// filling a queue that nobody will drain.
    /// </summary>
    public CancellationTokenSource ConsumerFaultedCTS = new ();

    public TableLoader(TableSource tbl, DatabaseConnectionInfo dbi, int _ServerNo)
    {
      Table = tbl;
      _databaseConnectionInfo = dbi;
      ServerNo = _ServerNo;
    }

    public delegate void RowProcessedEventHandler();
    public event RowProcessedEventHandler RowProcessed;

    // Returns true if success
    public bool Run(FbConnection con, FbTransaction trans)
    {
      string T_gintkey_Src = "";
      var mpbIndex = new Dictionary<string, int>();
      var mpbTypes = new Dictionary<string, FbDbType>();

      TableSource tblsrc = Table;

      // Check if table exists first in client
      try
      {
        using FbCommand cmd_Check_If_Tbl_Exists = con.CreateCommand();
        cmd_Check_If_Tbl_Exists.Transaction = trans;
        cmd_Check_If_Tbl_Exists.CommandType = CommandType.Text;
        // Reads at most one row just to provoke an error. Only the "Table unknown" error is
        // handled; any other failure propagates out of Run.
        cmd_Check_If_Tbl_Exists.CommandText = "select 1 from " + this.TableName + " rows 1";
        cmd_Check_If_Tbl_Exists.ExecuteScalar();
      }
      catch (FbException ex) when (ex.Message.Contains("Table unknown"))
      {
        this.ConsumerFaultedCTS.Cancel();
        return false;
      }

      using (FbCommand cmd_Set_ClientAddID = con.CreateCommand())
      {
        cmd_Set_ClientAddID.Transaction = trans;
        cmd_Set_ClientAddID.CommandType = CommandType.Text;
        // Stores the server number as a USER_SESSION context variable, so SQL running later on
        // this connection can read it with rdb$get_context.
        cmd_Set_ClientAddID.CommandText = $"select rdb$set_context('USER_SESSION', 'serverno', {this.ServerNo}) from rdb$database";
        cmd_Set_ClientAddID.ExecuteNonQuery();
      }

      mpbIndex.Clear();
      mpbTypes.Clear();
      using (FbCommand cmd_Desc_SrcTbl = con.CreateCommand())
      {
        cmd_Desc_SrcTbl.Transaction = trans;
        cmd_Desc_SrcTbl.CommandType = CommandType.Text;
        // One row is enough: only the result set's column metadata is used, and names are
        // lowercased so they match the lowercased TableSource column names.
        cmd_Desc_SrcTbl.CommandText = $"select * from {tblsrc.Name} rows 1";
        using var rl_ReadDesc = cmd_Desc_SrcTbl.ExecuteReader();
        for (int i = 0, loopTo = rl_ReadDesc.FieldCount - 1; i <= loopTo; i++)
        {
          string fn = rl_ReadDesc.GetName(i).ToLowerInvariant();
          string fbType = rl_ReadDesc.GetDataTypeName(i);
          FbDbType fbType3;
          try
          {
            // Parses the provider's type name case-insensitively, for example "VARCHAR" becomes
            // FbDbType.VarChar. A name that is not an enum member throws ArgumentException and
            // falls through to the mappings below.
            fbType3 = (FbDbType)Conversions.ToInteger(Enum.Parse(typeof(FbDbType), fbType, true));
          }
          catch (ArgumentException)
          {
            // Handle v2 to v3 transition, primarily transferring records from Nexus to Nexus. v3 is more agnostic about blobs :)
            if (fbType == "BLOB SUB_TYPE 1")
            {
              fbType3 = FbDbType.Text;
            }
            else if (fbType == "BLOB")
            {
              fbType3 = FbDbType.Binary;
            }

            // ' Handle Timezone fields
            else if (fbType == "TIMESTAMP WITH TIME ZONE")
            {
              fbType3 = FbDbType.TimeStampTZ;
            }
            else if (fbType == "TIME WITH TIME ZONE")
            {
              fbType3 = FbDbType.TimeTZ;
            }
            else
            {
              // Any other unrecognised type name aborts Run with the original exception.
              throw;
            }
          }
          mpbIndex[fn] = i;
          mpbTypes[fn] = fbType3;
        }
      }
      // Collects source columns that the target lacks, and target columns that the source lacks
      // (except the three special cases), so the statement binds only shared columns. A name
      // listed twice is harmless, because Remove on an absent key does nothing.
      var ignoreColumns = new List<string>();
      foreach (TableSource.TableColumn col in tblsrc.Columns)
      {
        if (!mpbIndex.ContainsKey(col.Name))
        {
          ignoreColumns.Add(col.Name);
        }
      }
      List<string> specialCase = new()
      {
        "server_pk",
        "server_idno",
        "c_modified",
      };
      foreach (string col in mpbIndex.Keys)
      {
        if (tblsrc.ColumnByName(col) == null && !specialCase.Contains(col))
        {
          ignoreColumns.Add(col);
        }
      }
      foreach (string ig in ignoreColumns)
      {
        mpbIndex.Remove(ig);
      }

      // If several key columns qualify, the last one in Columns wins. If none qualifies,
      // T_gintkey_Src stays "".
      foreach (TableSource.TableColumn col in tblsrc.Columns)
      {
        if (col.isPrimaryKey & (col.SyncType == ddTypes.ddString | col.SyncType == ddTypes.ddInteger))
        {
          T_gintkey_Src = col.Name;
        }
      }

      // For a table CUSTOMER whose kept columns are id and name, this builds "UPDATE OR INSERT
      // INTO CUSTOMER (id,name) VALUES (@id,@name)". The parameters below are created in the same
      // key order.
      string cmdStr = string.Format("UPDATE OR INSERT INTO {0} ({1}) VALUES ({2})", tblsrc.Name, string.Join(",", mpbIndex.Keys.ToArray()), "@" + string.Join(",@", mpbIndex.Keys.ToArray()));
      using (FbCommand cmd_Insert = con.CreateCommand())
      {
        cmd_Insert.Transaction = trans;
        cmd_Insert.CommandType = CommandType.Text;
        cmd_Insert.CommandText = cmdStr;
        // Lets the row loop reach each bound parameter by column name without searching the
        // command's parameter collection.
        var mpbParams = new Dictionary<string, FbParameter>();
        foreach (string colname in mpbIndex.Keys)
        {
          var prm_Insert = new FbParameter();
          prm_Insert.FbDbType = mpbTypes[colname];
          prm_Insert.ParameterName = colname;
          cmd_Insert.Parameters.Add(prm_Insert);
          mpbParams[colname] = prm_Insert;
        }
        cmd_Insert.Prepare(); // ' KEEP ' This slows down the upgrade considerably in all cases

        // IsCompleted becomes true only after CompleteAdding has been called and the queue is
        // empty. TryTake with no timeout returns false at once while the queue is empty, so the
        // loop keeps polling until then.
        while (!RowQueue.IsCompleted)
        {
          if (!RowQueue.TryTake(out RLRow item))
            continue;

          // ' ROWLOAD
          foreach (string colName in mpbIndex.Keys)
          {
            // ' Handle T_gintkey back-remapping
            object val;
            // Under the V2 transform, the source key column is written as null, and its original
            // value goes into server_pk instead.
            if ((colName ?? "") == (T_gintkey_Src ?? "") & this.PerformV2Transform)
            {
              val = null;
            }

            // ' Handle server-no remapping
            else if (colName == "server_pk" & this.PerformV2Transform)
            {
              val = item.rowarray[tblsrc.ValueIndex(T_gintkey_Src)];
            }
            else if (colName == "server_idno" & this.PerformV2Transform)
            {
              val = ServerNo;
            }
            else if (colName == "c_modified" & this.PerformV2Transform)
            {
              // c_modified is stamped with the current local time at load, not with a value from
              // the source row.
              val = FirebirdDatabase.ToFbZonedDateTime(DateTime.Now);
            }
            else
            {
              // Reads the value by its position in the source row. ValueIndex throws
              // KeyNotFoundException for a name that is not a source column.
              val = item.rowarray[tblsrc.ValueIndex(colName)];

              TableSource.TableColumn src_col_def = tblsrc.ColumnByName(colName);
              if (colName == (tblsrc.MasterTablePK ?? ""))
              {
                // Records each master-key value as a string in the TableSource. This happens
                // before the Mediator runs and whether or not the row is finally inserted.
                tblsrc.PrimaryKeys.Add(Conversions.ToString(val));
              }
              if (src_col_def == null)
              {
                throw new Exception("Source column does not exist");
              }
              if (this.PerformV2Transform)
              {
                bool performtransform = false;
                // Any non-null foreign key is rebased with ServerNo through LongIDHelper.fromV2.
                if (src_col_def.isForeignKey && val != null)
                {
                  // generic fk transform
                  // replication.vap already transforms checked master fks
                  // additional checks that need decoding are performed below
                  val = LongIDHelper.fromV2(ServerNo, val);
                }
                // These table and column pairs hold IDs without being marked as foreign keys, so
                // they are flagged for the same rebasing.
                if (tblsrc.Name == "CORE_BRISAVEX_PUBLISH" || tblsrc.Name == "CORE_BRISAVEX_SUBSCRIBE" || tblsrc.Name == "CORE_PRESTASHOP_LINK" || tblsrc.Name == "CORE_LINK_ASSOC")
                {
                  if (colName == "local_id")
                    performtransform = true;
                }
                if (tblsrc.Name == "GLDETAIL" && colName == "docrefno")
                  performtransform = true;
                if (tblsrc.Name == "GLDETAIL" && colName == "dbcrno")
                  performtransform = true;
                if (tblsrc.Name == "STDETAIL" && colName == "dbcrno")
                  performtransform = true;
                if (tblsrc.Name == "STDETAIL" && colName == "docrefno")
                  performtransform = true;
                if (tblsrc.Name == "DBDETAIL" && colName == "docrefno")
                  performtransform = true;
                if (tblsrc.Name == "CRDETAIL" && colName == "docrefno")
                  performtransform = true;
                if (performtransform && val != null)
                {
                  // for Integer columns a 0 value is kept as a 0
                  if (val.GetType() == typeof(int))
                  {
                    // An int value of 0 stays 0, while non-int values are rebased whatever their
                    // value.
                    if ((int)val != 0)
                    {
                      val = LongIDHelper.fromV2(ServerNo, val); // docrefno
                    }
                  }
                  else
                  {
                    val = LongIDHelper.fromV2(ServerNo, val);
                  }
                }
              }
            }

            if (this.Mediator != null)
            {
              // The Mediator sees the value after every transform above and may replace it.
              val = this.Mediator.ValueResolve(tblsrc, item, val, colName);
            }

            var prm_Insert = mpbParams[colName];
            // Boolean and SmallInt parameters get false instead of null or DBNull, even when that
            // null came from the Mediator.
            if ((prm_Insert.FbDbType == FbDbType.Boolean | prm_Insert.FbDbType == FbDbType.SmallInt) && (val == null || Convert.IsDBNull(val)))
            {
              val = false;
            }

            prm_Insert.Value = val;
          }

          // ' ROWWRITE
          // https://stackoverflow.com/questions/10465897/is-it-better-to-use-psql-copy-or-pyscopg2-copy/10465962#10465962
          // https://github.com/FirebirdSQL/NETProvider/blob/master/Examples/BulkInsert/BulkInsert.cs
          if (Mediator != null)
          {
            // ShouldInsert is asked only after all parameters are filled. A skipped row still
            // increments WriteCount and raises RowProcessed.
            if (Mediator.ShouldInsert(tblsrc, item) == true)
            {
              cmd_Insert.ExecuteNonQuery();
            }
          }
          else
          {
            cmd_Insert.ExecuteNonQuery();
          }

          Interlocked.Increment(ref this.WriteCount);
          RowProcessed?.Invoke();
        }
      }

      // Reached once the queue is completed and drained. Exceptions from ExecuteNonQuery are not
      // caught and leave Run early.
      return true;
    }
  }
}
