/*
 * Holds one publish record as settable properties. entityno and local_id are nullable, so a record
 * may leave either unset.
 */
using System;

namespace Backend.API.v1.dto.App;

public class Core_Brisavex_Publish_DTO : DTOBase {

	public long pubno { get; set; }

	public int server_idno { get; set; }

	public long server_pk { get; set; }

	public long? entityno { get; set; }

	public long? local_id { get; set; }

	/// <summary>
	/// Nullable, unlike pubno, so it reads null rather than a default value when never assigned.
	/// </summary>
	public DateTime? sent_datetime { get; set; }

	public DateTime? c_modified { get; set; }

	public DateTime? c_created { get; set; }

	public long? c_version { get; set; }

	public string c_hash { get; set; }
}
