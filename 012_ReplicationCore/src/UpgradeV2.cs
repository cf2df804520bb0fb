/*
 * Upgrades a v2 database into a newly created v3 database. It first extracts all v2 data to a
 * ".data" file next to v2path. Then it creates the v3 database and its tables, inserts the
 * core_server row, and loads the extracted data with the V2 ID transform. After deleting the data
 * file, it syncs the schema, resets generators, recalculates index selectivity, cleans up and
 * updates the config. The tables must exist before the load, and Sync and the config update come
 * after it.
 */
using AppCore;
using DataSchema;
using melredor;
using System;
using System.IO;
using System.IO.Compression;
using FirebirdSql.Data.FirebirdClient;

namespace ReplicationCore
{
  public class UpgradeV2 : ReplicationETLBase
  {
    public UpgradeV2(DatabaseConnectionInfo dci) : base(dci)
    {

    }

    public void Run(string v2path, string v3path, string DatabaseID, int ServerNo)
    {
      string v2data = v2path + ".data";

      {
        var NexusImport = new ReplicationSource(GetDCI(v2path));
        NexusImport.Progress += (msg) =>
          {
            SetStatus(msg);
          };
        NexusImport.ExtractAll(v2data, true, false);
      }

      var sync = new ddSync("", GetCSB(v3path));
      {
        sync.Progress += (int perc, string msg) =>
          {
            SetStatus($"New V3 DB {perc}% {msg}");
          };
        sync.Create();
        sync.CreateTablesOnly(false, false, true);
      }

      {
        var ddx2 = new BasicDBData(GetDCI(v3path));
        // The caller's ServerNo and DatabaseID are stored only here, under coreserverno 1.
        ddx2.runSQL("INSERT INTO core_server (coreserverno,serverno,databaseid) VALUES (1,@serverno,@databaseid)", new { serverno = ServerNo, databaseid = DatabaseID });
      }

      // ' INSERT ROWS INTO TABLES FROM MEMORY
      int ServerNo_V3 = 1;
      var loader = new ReplicationLoader(GetDCI(v3path))
      {
        ServerNo = ServerNo_V3,
        PerformV2Transform = true
      };
      loader.Progress += (msg) => SetStatus("Transfer:" + msg);

      loader.Run(v2data, 0);

      try
      {
        // A failed delete is ignored, so the extracted data file may remain on disk.
        File.Delete(v2data);
      }
      catch (Exception)
      {
        // not crucial
      }

      SetStatus("Finalizing DB");
      sync.Sync();
      sync.ResetGenerators();
      sync.ToolRecalIndexSelectivity();

      sync.Cleanup();
      SetStatus("Updating Config");
      var ddx = GetDDX(v3path);
      UpgradeHelper.UpdateConfig(ddx, ServerNo_V3);
      UpgradeHelper.AfterFinalizeMaintenance(ddx);
      // Shutdown comes after both config and maintenance steps, because they use this same
      // context.
      ddx.Shutdown();
      SetStatus("Done");
    }
  }
}
