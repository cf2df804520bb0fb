/*
 * Holds one adjustment line as a property bag. Its nullable stadjno has the same name as the long
 * key of St_Adjustment_DTO, and nothing in this class checks that value.
 */
namespace Backend.API.v1.dto.Stock {
	public class St_Adjustment_Detail_DTO : DTOBase {
		public long stadjdetailno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? stadjno { get; set; }
		public string description { get; set; }
		public long? stockno { get; set; }
		/// <summary>
		/// Decimal fields start at 0, so a new line reads quantitydiff 0 and adjustmentcost 0 until
		/// they are set.
		/// </summary>
		public decimal quantitydiff { get; set; }
		public decimal adjustmentcost { get; set; }
		public string stcode { get; set; }
		public string reference { get; set; }
		public decimal quantity { get; set; }
		public decimal costprice { get; set; }
		public decimal current_costprice { get; set; }
		public decimal onhand { get; set; }
		public decimal onhand_global { get; set; }
		public long? unitno { get; set; }
		public string lot_reference { get; set; }
		public long? lotno { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
