/*
 * Describes a replicated table as an ordered column list built from a ddTable schema definition.
 * It maps lowercased column names to their definitions and to their positions in row arrays, and
 * keeps a set of primary-key strings. Both maps are built lazily by FinPrep on first lookup.
 * addColumn clears only _ValueIndex, so the next ValueIndex call rebuilds both maps.
 */
using System;
using System.Collections.Generic;
using DataSchema;
using Microsoft.VisualBasic;
using static ReplicationCore.ReplicationLoader;

namespace ReplicationCore
{
  public class TableSource
  {
    public class TableColumn
    {
      public string Name;
      public ddTypes SyncType;
      public bool isForeignKey;
      public bool isPrimaryKey;
      /// <summary>
      /// Position of the column in Columns, which is also its index in a row's value array. It is
      /// assigned only by FinPrep.
      /// </summary>
      public int ValueIndex;
    }

    public string Name;
    public string MasterTable;
    public string MasterTablePK;
    private Dictionary<string, int> _ValueIndex;
    private Dictionary<string, TableColumn> _ColumnIndex;
    public List<TableColumn> Columns = new ();

    public TableSource()
    {
    }

    public TableSource(ddTable tbldef)
    {
      Init(tbldef);
    }

    private void Init(ddTable tbldef)
    {
      Name = tbldef.tblname;
      MasterTable = tbldef.tblname;
      MasterTablePK = tbldef._global_primarykeycolumn._colname;
      foreach (ddColumn col in tbldef.Columns)
      {
        // Column names are lowercased here, and the lookups in FinPrep use the same lowercase
        // form.
        var srcCol = addColumn(col._colname.ToLowerInvariant(), col._type);
        srcCol.isForeignKey = col.isForeignKey;
        srcCol.isPrimaryKey = col._primarykey;
      }
    }

    public TableSource(string tblname)
    {
      // Resolves the table definition by name through a new ddSync instance.
      var tbldef = new ddSync().GetTableByName(tblname);
      Init(tbldef);
    }

    public TableColumn addColumn(string n, ddTypes st)
    {
      var td = new TableColumn();
      td.Name = n;
      td.SyncType = st;
      Columns.Add(td);
      _ValueIndex = null;
      return td;
    }

    /// <summary>
    /// Keys are stored as strings. The long overload uses ToString, so 42L and "42" become the same
    /// entry.
    /// </summary>
    public HashSet<string> PrimaryKeys { get; set; } = new HashSet<string>();
    public void AddKeyRange(IEnumerable<string> rl)
    {
      foreach (string key in rl)
        PrimaryKeys.Add(key);
    }
    public void AddKeyRange(IEnumerable<long> rl)
    {
      foreach (long key in rl)
        PrimaryKeys.Add(key.ToString());
    }

    public void RemoveKeyRange(IEnumerable<string> rl)
    {
      foreach (string key in rl)
        PrimaryKeys.Remove(key);
    }

    public int ValueIndex(string name)
    {
      if (_ValueIndex == null)
      {
        FinPrep();
      }
      // Throws KeyNotFoundException for an unknown name. Callers must pass the lowercase form.
      return _ValueIndex[name];
    }

    public TableColumn ColumnByName(string name)
    {
      if (_ColumnIndex == null)
      {
        FinPrep();
      }
      // Returns null for an unknown name rather than throwing.
      if (_ColumnIndex.TryGetValue(name, out TableColumn tbl))
      {
        return tbl;
      }
      else
      {
        return null;
      }
    }

    public void FinPrep()
    {
      _ColumnIndex = new Dictionary<string, TableColumn>();
      foreach (var colDef in Columns)
      {
        _ColumnIndex[colDef.Name.ToLowerInvariant()] = colDef;
      }
      _ValueIndex = new Dictionary<string, int>();
      foreach (var colDef in Columns)
      {
        // IndexOf finds this exact object, so for example the third column added gets 2.
        colDef.ValueIndex = Columns.IndexOf(colDef);
        _ValueIndex[colDef.Name.ToLowerInvariant()] = colDef.ValueIndex;
      }
    }
  }
}
