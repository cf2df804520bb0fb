/*
 * Holds the prices for one selling unit: ten markups, ten exclusive and inclusive price pairs, a
 * special price window, the unit size and sales flags. All amounts are independent decimals, so
 * this class never derives pr1_inc from pr1_exc or any price from a markup.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Unit_Price_DTO : DTOBase {
		public long priceno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		/// <summary>
		/// Inclusive or exclusive vat
		/// </summary>
		public string inc_or_exc { get; set; }
		/// <summary>
		/// Members are declared in string order, so markup10 follows markup1 and pr10 follows pr1.
		/// Reading them by name is unaffected, and this class never reads them by position.
		/// </summary>
		public decimal markup1 { get; set; }
		public decimal markup10 { get; set; }
		public decimal markup2 { get; set; }
		public decimal markup3 { get; set; }
		public decimal markup4 { get; set; }
		public decimal markup5 { get; set; }
		public decimal markup6 { get; set; }
		public decimal markup7 { get; set; }
		public decimal markup8 { get; set; }
		public decimal markup9 { get; set; }
		public decimal pr10_exc { get; set; }
		public decimal pr10_inc { get; set; }
		public decimal pr1_exc { get; set; }
		public decimal pr1_inc { get; set; }
		public decimal pr2_exc { get; set; }
		public decimal pr2_inc { get; set; }
		public decimal pr3_exc { get; set; }
		public decimal pr3_inc { get; set; }
		public decimal pr4_exc { get; set; }
		public decimal pr4_inc { get; set; }
		public decimal pr5_exc { get; set; }
		public decimal pr5_inc { get; set; }
		public decimal pr6_exc { get; set; }
		public decimal pr6_inc { get; set; }
		public decimal pr7_exc { get; set; }
		public decimal pr7_inc { get; set; }
		public decimal pr8_exc { get; set; }
		public decimal pr8_inc { get; set; }
		public decimal pr9_exc { get; set; }
		public decimal pr9_inc { get; set; }
		public string pricetype { get; set; }
		public System.DateTime? special_begin { get; set; }
		/// <summary>
		/// When null this is not used
		/// </summary>
		public System.DateTime? special_end { get; set; }
		/// <summary>
		/// special_exc and special_inc start at 0 and are stored as given. This class does not test
		/// special_begin, special_end or stock when they are read.
		/// </summary>
		public decimal special_exc { get; set; }
		public decimal special_inc { get; set; }
		public long? stockno { get; set; }
		public string unit_name { get; set; }
		/// <summary>
		/// unit_quantity is a decimal, so fractional unit sizes fit, and an unset value reads as 0.
		/// </summary>
		public decimal unit_quantity { get; set; }
		public bool is_stockholding { get; set; }
		public decimal purorder_rounding { get; set; }
		/// <summary>
		/// For sales orders, invoices, etc
		/// </summary>
		public bool visible_sales { get; set; }
		public decimal fixed_surcharge_incl { get; set; }
		/// <summary>
		/// If stock is zero, uses the normal price.
		/// </summary>
		public bool special_while_stocklasts { get; set; }
		/// <summary>
		/// Special price only applies if this is the case.
		/// </summary>
		public string special_restriction { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
