/*
 * Defines a named attribute with a free-text type and an int orderer; c_hash is declared string?,
 * marking it as possibly null in nullable annotations.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Attribute_DTO : DTOBase {
		public long stock_attribute_no { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public string name { get; set; }

		public string type { get; set; }

		public int orderer { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string? c_hash { get; set; }


	}
}
