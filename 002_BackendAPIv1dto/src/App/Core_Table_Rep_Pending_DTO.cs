/*
 * Holds one pending entry for a table name and server_idno, with nullable data_modified and
 * server_pk and no c_hash field.
 */
using System;

namespace Backend.API.v1.dto.App;

public class Core_Table_Rep_Pending_DTO : DTOBase {

	public int coretablereppenno { get; set; }

	public string tblname { get; set; }

	public int server_idno { get; set; }

	public DateTime? data_modified { get; set; }

	public long? server_pk { get; set; }
}
