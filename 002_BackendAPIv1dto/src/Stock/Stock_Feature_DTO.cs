/*
 * Defines a named feature whose possiblevalues is held as one string with no parsing here; orderer
 * is an int and c_hash is declared string?.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Feature_DTO : DTOBase {
		public long stockfeatureno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public string name { get; set; }

		public string possiblevalues { get; set; }

		public int orderer { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string? c_hash { get; set; }


	}
}
