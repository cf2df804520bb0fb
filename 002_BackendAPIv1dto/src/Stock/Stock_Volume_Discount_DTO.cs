/*
 * Defines three quantity thresholds, each paired with a discount percentage. Plain auto-properties
 * accept any decimal, so this class checks neither the order of the levels nor the range of the
 * percentages.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Volume_Discount_DTO : DTOBase {
		public long stock_volume_discountno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public string name { get; set; }
		public decimal level1_qty { get; set; }
		public decimal level1_discount_perc { get; set; }
		public decimal level2_qty { get; set; }
		public decimal level2_discount_perc { get; set; }
		public decimal level3_qty { get; set; }
		public decimal level3_discount_perc { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
