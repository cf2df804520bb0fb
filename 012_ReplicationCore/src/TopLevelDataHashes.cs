/*
 * Loads one database hash from core_server and one hash per table from core_table_rep. It then
 * compares two such snapshots and names the tables whose hashes differ. GetRetrieve wraps Retrieve
 * in a read transaction and retries on deadlocks. Compare returns success at once when the
 * database hashes match, and otherwise checks the table hashes one by one. CompareResult carries
 * the outcome and formats it for display.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using melredor;
using Microsoft.VisualBasic.CompilerServices;
using AppCore;
using System.Threading;

namespace ReplicationCore
{
  public class TopLevelDataHashes
  {
    public string DatabaseHash { get; set; }
    public Dictionary<string, string> TableHashes { get; set; } = new ();

    public void Retrieve(MelreDorContext ddxA)
    {
      DatabaseHash = Conversions.ToString(ddxA.getSQLvalue("SELECT c_hash FROM core_server"));
      TableHashes.Clear();
      foreach (Dictionary<string, object> row in ddxA.getSQLvalues("SELECT tblname,c_hash FROM core_table_rep"))
      {
        row["c_hash"] = Utils.coalesce(row["c_hash"], "");
        TableHashes[Conversions.ToString(row["tblname"])] = Conversions.ToString(row["c_hash"]);
      }
    }

    public static TopLevelDataHashes GetRetrieve(MelreDorContext ddxA)
    {
      // Allows three retries after the first try, so four attempts in all. The waits grow as 1s,
      // 2s and 3s, and after the fourth deadlock the exception is rethrown.
      int DEADLOCK_RETRY_TIMES = 3;
      int num = 0;
      TopLevelDataHashes result = null;
      while (num <= DEADLOCK_RETRY_TIMES)
      {
        try
        {
          TopLevelDataHashes topLevelDataHashes = new();
          ddxA.BeginRead(false, null);
          topLevelDataHashes.Retrieve(ddxA);
          ddxA.EndRead();
          result = topLevelDataHashes;
          break;
        }
        catch (DatabaseDeadlockException)
        {
          // Rolls back the failed read before sleeping, so the next attempt starts a fresh
          // transaction.
          ddxA.RollbackTransaction();
          num++;
          if (num > DEADLOCK_RETRY_TIMES)
          {
            throw;
          }
          Thread.Sleep(num * 1000);
        }
      }
      return result;
    }

    public static CompareResult Compare(TopLevelDataHashes A, TopLevelDataHashes B)
    {
      var result = new CompareResult
      {
        Success = true
      };
      // Equal database hashes (null counts as "") mean success with an empty Differing list; no
      // table is examined.
      if ((A.DatabaseHash ?? "") == (B.DatabaseHash ?? ""))
      {
        return result;
      }
      var ka = A.TableHashes.Keys;
      var kb = B.TableHashes.Keys;
      // Tables present on only one side are reported even if they are on the ignore list below.
      var diffList = ka.Except(kb).Union(kb.Except(ka));
      if (diffList.Any())
      {
        result.Success = false;
        result.AddTableRange(diffList);
      }
      // These tables are skipped only in the hash-by-hash comparison.
      List<string> ignoreList = new()
      {
        "CORE_NEXUS_SERVER",
        "STDETAIL_SUMMARY_DAY"
      };
      foreach (string tbl in ka)
      {
        if (!ignoreList.Contains(tbl))
        {
          string compareval;
          if (B.TableHashes.TryGetValue(tbl, out compareval))
          {
            // A null hash on either side compares as "", so null and empty count as equal.
            string A_val = A.TableHashes[tbl] ?? "";
            string B_val = compareval ?? "";
            if (A_val != B_val)
            {
              result.Success = false;
              result.AddTable(tbl);
            }
          }
          else
          {
            // if A.TableHashes contains a table that B.TableHashes doesnt
            result.Success = false;
            result.AddTable(tbl);
          }
        }
      }
      return result;
    }

    public class CompareResult
    {
      /// <summary>
      /// Defaults to false. Good() sets it to true, while Cancelled() leaves it false.
      /// </summary>
      public bool Success { get; set; }
      public List<string> Differing { get; set; } = new();
      public bool IsCancelled { get; set; }

      public void AddTable(string tblname)
      {
        Differing.Add(tblname);
      }

      public void AddTableRange(IEnumerable<string> tbls)
      {
        foreach (string tblname in tbls)
        {
          Differing.Add(tblname);
        }
      }

      public void PrintToConsole()
      {
        if (!Success)
        {
          foreach (string tblname in Differing)
          {
            Console.WriteLine("Differences in {0}", tblname);
          }
        }
      }

      /// <summary>
      /// Checks cancellation first, then success; otherwise it lists the tables, for example
      /// "Differences in GLDETAIL,STDETAIL".
      /// </summary>
      public string SummaryString()
      {
        if (IsCancelled)
        {
          return "Cancelled";
        }
        if (Success)
        {
          return "No Differences Found";
        }
        return "Differences in " + string.Join(",", Differing);
      }

      public static CompareResult Good()
      {
        return new CompareResult
        {
          Success = true,
        };
      }

      public static CompareResult Cancelled()
      {
        return new CompareResult
        {
          IsCancelled = true
        };
      }
    }
  }
}
