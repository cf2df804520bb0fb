/*
 * Holds one counted line with counted and onhand quantities, cost and price values, and
 * descriptive text such as stockcode, barcode, bin and brandname. The extended fields are stored
 * values, so this class never recomputes them when counted or a price changes.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Take_Detail_DTO : DTOBase {
		public long takedetailno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public decimal counted { get; set; }
		public decimal onhand { get; set; }
		public long? stockno { get; set; }
		public long? takeno { get; set; }
		public long? unitno { get; set; }
		public long? lotno { get; set; }
		public string stockcode { get; set; }
		public string description { get; set; }
		public string barcode { get; set; }
		public decimal costextend { get; set; }
		/// <summary>
		/// Each pr10 field (inclusive, exclusive, extended and markup on cost) is set on its own,
		/// and a new line reads 0 for all of them.
		/// </summary>
		public decimal pr10inc { get; set; }
		public decimal pr10incext { get; set; }
		public decimal pr10markuponcost { get; set; }
		public decimal costprice { get; set; }
		public string bin { get; set; }
		public string stgroupdescr { get; set; }
		public bool isactive { get; set; }
		public decimal pr10exc { get; set; }
		public decimal pr10excext { get; set; }
		public string brandname { get; set; }
		public string unit_name { get; set; }
		public bool has_serialnumber { get; set; }
		public string lot_reference { get; set; }
		public decimal reserved { get; set; }
		public decimal confirmed_demand { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
