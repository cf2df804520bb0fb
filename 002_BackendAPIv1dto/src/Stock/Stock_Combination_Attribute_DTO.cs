/*
 * Attaches one stock_attribute_no and a chosen stock_attribute_value_no to a stockcombinationno,
 * the key defined by Stock_Combination_DTO; all three are long? and null until set.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Combination_Attribute_DTO : DTOBase {
		public long stcomboattribno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockcombinationno { get; set; }

		public long? stock_attribute_no { get; set; }

		public long? stock_attribute_value_no { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
