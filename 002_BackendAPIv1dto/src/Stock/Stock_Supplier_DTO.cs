/*
 * Holds supplier terms for a stock item: nullable stockno and supplierno, list, recommended and
 * reference prices, guarantee data and purchase flags. Every bool starts false and every decimal
 * starts at 0.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Supplier_DTO : DTOBase {
		public long stsupplierno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public bool allow_purchase { get; set; }
		public string guarantee { get; set; }
		public System.DateTime? list_date { get; set; }
		public decimal list_price { get; set; }
		public long? stockno { get; set; }
		/// <summary>
		/// Supplier stock code
		/// </summary>
		public string supplier_stcode { get; set; }
		public bool do_not_use { get; set; }
		public long? supplierno { get; set; }
		/// <summary>
		/// guarantee is a free string and guarantee_months is a separate int; nothing here keeps
		/// the two consistent.
		/// </summary>
		public int guarantee_months { get; set; }
		public bool has_stock { get; set; }
		public decimal stock_onhand { get; set; }
		public bool is_preferred_supplier { get; set; }
		public string nota { get; set; }
		public System.DateTime? last_purchased { get; set; }
		public decimal next_order_qty { get; set; }
		/// <summary>
		/// list_price_currency and list_price are separate decimals, and this class does not
		/// convert between them using list_currencyno.
		/// </summary>
		public long? list_currencyno { get; set; }
		public decimal list_price_currency { get; set; }
		public bool price_includes_shipping { get; set; }
		public decimal recommended_price { get; set; }
		public decimal reference_price { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
