/*
 * Holds one subscribe record as settable properties. Apart from subno, server_idno and server_pk,
 * every field is nullable or a string, so each may be left null.
 */
using System;

namespace Backend.API.v1.dto.App;

public class Core_Brisavex_Subscribe_DTO : DTOBase {

	public long subno { get; set; }

	public int server_idno { get; set; }

	public long server_pk { get; set; }

	public long? entityno { get; set; }

	public long? local_id { get; set; }

	public string remote_id { get; set; }

	public DateTime? received_datetime { get; set; }

	/// <summary>
	/// A plain string with no format check in this class, so any text or null is accepted here.
	/// </summary>
	public string payload { get; set; }

	public long? supplierno { get; set; }

	public long? invoiceno { get; set; }

	public string invoice_unique_id { get; set; }

	public DateTime? c_modified { get; set; }

	public DateTime? c_created { get; set; }

	public long? c_version { get; set; }

	public string c_hash { get; set; }
}
