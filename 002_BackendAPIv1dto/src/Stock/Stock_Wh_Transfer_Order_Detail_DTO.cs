/*
 * Holds one item line with requested, sent and received quantities, plus stcode, description and
 * costprice stored as given.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Wh_Transfer_Order_Detail_DTO : DTOBase {
		public long orderdetailno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? orderno { get; set; }
		public long? stockno { get; set; }
		public long? unitno { get; set; }
		/// <summary>
		/// The three quantities are separate decimals starting at 0. A line sent 5 and received 3
		/// stores both values and has no difference field.
		/// </summary>
		public decimal quantity_sent { get; set; }
		public decimal quantity_received { get; set; }
		public string stcode { get; set; }
		public string description { get; set; }
		public decimal costprice { get; set; }
		public string lot_reference { get; set; }
		public long? lotno { get; set; }
		public decimal quantity_requested { get; set; }
		public string note { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
