/*
 * A value row under a stock_attribute_no, with two text forms, an orderer and raw image bytes.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Attribute_Value_DTO : DTOBase {
		public long stock_attribute_value_no { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stock_attribute_no { get; set; }

		public string atr_value { get; set; }

		public string atr_value2 { get; set; }

		public int orderer { get; set; }

		/// <summary>
		/// imagebits keeps whatever array reference is assigned, so later changes to that array
		/// show through this property; it is null until set.
		/// </summary>
		public byte[] imagebits { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
