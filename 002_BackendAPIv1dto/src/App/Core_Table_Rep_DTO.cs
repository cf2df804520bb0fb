/*
 * Holds one per-table record: a table name, server_idno, and a last-modified time and last
 * server_pk that are both nullable.
 */
using System;

namespace Backend.API.v1.dto.App;

public class Core_Table_Rep_DTO : DTOBase {

	public int coretablerepno { get; set; }

	public string tblname { get; set; }

	public int server_idno { get; set; }

	public DateTime? last_data_modified { get; set; }

	public long? last_server_pk { get; set; }

	public string c_hash { get; set; }
}
