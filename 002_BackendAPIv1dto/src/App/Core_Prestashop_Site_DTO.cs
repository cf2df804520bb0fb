/*
 * Holds one site's settings as settable properties, including a URL, an API key and two booleans
 * for export and import.
 */
using System;

namespace Backend.API.v1.dto.App;

public class Core_Prestashop_Site_DTO : DTOBase {

	public long siteno { get; set; }

	public int server_idno { get; set; }

	public long server_pk { get; set; }

	public string url { get; set; }

	public string webservice_apikey { get; set; }

	/// <summary>
	/// Non-nullable bools, so do_export and do_import both default to false when unset.
	/// </summary>
	public bool do_export { get; set; }

	public bool do_import { get; set; }

	public int pricelevel { get; set; }

	public int pricelist { get; set; }

	public DateTime? c_modified { get; set; }

	public DateTime? c_created { get; set; }

	public long? c_version { get; set; }

	public string c_hash { get; set; }
}
