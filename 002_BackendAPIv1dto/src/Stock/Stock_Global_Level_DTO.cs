/*
 * Holds totals for one stockno: on hand, reserved and available quantities, the last_grvno and
 * last_wtono references, a nullable purchase_order_first_eta and a shortfall amount.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Global_Level_DTO : DTOBase {
		public long globallevelno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockno { get; set; }

		public decimal quantity_on_hand { get; set; }

		public decimal quantity_reserved { get; set; }

		/// <summary>
		/// quantity_available is a stored value, not computed from on hand and reserved here, so
		/// the three can disagree.
		/// </summary>
		public decimal quantity_available { get; set; }

		public long? last_grvno { get; set; }

		public long? last_wtono { get; set; }

		public DateTime? purchase_order_first_eta { get; set; }

		public decimal salesorder_shortfall_byalloc { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
