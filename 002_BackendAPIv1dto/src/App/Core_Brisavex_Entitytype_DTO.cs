/*
 * Holds one entity type record as settable properties with no logic of its own.
 */
using System;

namespace Backend.API.v1.dto.App;

public class Core_Brisavex_Entitytype_DTO : DTOBase {

	public long entityno { get; set; }

	public int server_idno { get; set; }

	public long server_pk { get; set; }

	public string name { get; set; }

	/// <summary>
	/// Nullable, so an unset timestamp reads as null instead of DateTime.MinValue.
	/// </summary>
	public DateTime? c_modified { get; set; }

	public DateTime? c_created { get; set; }

	public long? c_version { get; set; }

	public string c_hash { get; set; }
}
