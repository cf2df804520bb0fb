/*
 * Holds one queue entry as settable properties: a queue name, a key/value string pair and the time
 * it was added.
 */
using System;

namespace Backend.API.v1.dto.App;

public class Core_Queue_DTO : DTOBase {

	public long core_queueno { get; set; }

	public int server_idno { get; set; }

	public long server_pk { get; set; }

	public string queue_name { get; set; }

	/// <summary>
	/// Unlike the c_ timestamps this is not nullable, so an unassigned entry reads
	/// DateTime.MinValue.
	/// </summary>
	public DateTime added_datetime { get; set; }

	public string qkey { get; set; }

	public string qvalue { get; set; }

	public DateTime? c_modified { get; set; }

	public DateTime? c_created { get; set; }

	public long? c_version { get; set; }

	public string c_hash { get; set; }
}
