/*
 * Ties a stockno to a stock_attribute_no and carries both a free-text atr_value and a nullable
 * stock_attribute_value_no; the class does not require one or the other, so both can be set at
 * once, and the is_attribute and is_feature flags are likewise independent.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Attribute_Link_DTO : DTOBase {
		public long stock_attribute_link_no { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockno { get; set; }

		public long? stock_attribute_no { get; set; }

		public bool is_attribute { get; set; }

		public bool is_feature { get; set; }

		public string atr_value { get; set; }

		public long? stock_attribute_value_no { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
