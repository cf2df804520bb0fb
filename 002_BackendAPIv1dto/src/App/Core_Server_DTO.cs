/*
 * Holds one server record with int keys, a nullable last-modified time and a cloud flag. It lacks
 * the c_created, c_modified and c_version fields.
 */
using System;
using System.ComponentModel.DataAnnotations;

namespace Backend.API.v1.dto.App;

public class Core_Server_DTO : DTOBase {

	public int coreserverno { get; set; }

	public int serverno { get; set; }

	public DateTime? last_data_modified { get; set; }

	public string databaseid { get; set; }

	public bool cloud_enabled { get; set; }

	public string c_hash { get; set; }
}
