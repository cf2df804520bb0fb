/*
 * Holds one row keyed by table name with an int next_value. Unlike most of its sibling records, it
 * has no server_idno or server_pk.
 */
using System;

namespace Backend.API.v1.dto.App;

public class Core_Seq_Start_DTO : DTOBase {

	public string tblname { get; set; }

	public int next_value { get; set; }

	public string description { get; set; }

	public DateTime? c_modified { get; set; }

	public DateTime? c_created { get; set; }

	public long? c_version { get; set; }

	public string c_hash { get; set; }
}
