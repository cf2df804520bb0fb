/*
 * Builds, for one database, a nested set of table names, each holding a list of primary key
 * strings. AddTable appends a new table and returns it, so keys can be added with AddRow; both
 * lists start empty.
 */
using System.Collections.Generic;

namespace ReplicationCore
{
    public class RepairSetRequest
    {
        public string DatabaseID { get; set; }

		public class RepairSetRowRequest
        {
            public string pk { get; set; }
        }

        public class RepairSetTableRequest
        {
            public string Name { get; set; }

            public List<RepairSetRowRequest> Rows { get; set; }

            public RepairSetTableRequest()
            {
                Rows = new List<RepairSetRowRequest>();
            }

            public void AddRow(string pk)
            {
                RepairSetRowRequest row = new RepairSetRowRequest();
                row.pk = pk;
                Rows.Add(row);
            }
        }

        public List<RepairSetTableRequest> Tables { get; set; }

        public RepairSetRequest()
        {
            Tables = new List<RepairSetTableRequest>();
        }

        /// <summary>
        /// A name added twice gives two separate table entries, not one merged list.
        /// </summary>
        public RepairSetTableRequest AddTable(string tblname)
        {
            RepairSetTableRequest tbl = new RepairSetTableRequest();
            tbl.Name = tblname;
            Tables.Add(tbl);
            return tbl;
        }


    }


    
}
