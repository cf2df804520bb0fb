/*
 * Carries a full stock item record as a flat set of auto-properties over DTOBase, with no methods
 * or validation, so related values are stored independently and can disagree. Many references to
 * other records, such as groupno, supplierno and vatnosales, are long? and stay null until
 * assigned, while counts, flags and amounts are non-nullable. A freshly built instance therefore
 * reads instock 0, isactive false and groupno null.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stmaster_DTO : DTOBase {
		/// <summary>
		/// stockno is a non-nullable long here, unlike the long? stockno fields on the other stock
		/// classes, which may be null.
		/// </summary>
		public long stockno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public bool is_web { get; set; }

		public int labels_to_print { get; set; }

		public decimal avecopr { get; set; }

		public decimal averagesales { get; set; }

		public string barcode { get; set; }

		public long? binno { get; set; }

		public bool bom { get; set; }

		public long? branchno { get; set; }

		public long? buying_unitno { get; set; }

		public string colour { get; set; }

		public bool combinationitem { get; set; }

		public DateTime? datebought { get; set; }

		public DateTime? datesold { get; set; }

		public bool delete_ { get; set; }

		public string description1 { get; set; }

		public string description2 { get; set; }

		public DateTime? editdate { get; set; }

		public bool exported { get; set; }

		public long? groupno { get; set; }

		public bool haspic { get; set; }

		public decimal height_ { get; set; }

		/// <summary>
		/// instock, stock_reserved and stock_available are separate decimals; none is derived from
		/// the others in this class, so setting instock alone leaves stock_available unchanged.
		/// </summary>
		public decimal instock { get; set; }

		public bool internalusageitem { get; set; }

		public bool is_trade_in { get; set; }

		public bool isactive { get; set; }

		public decimal lastbeforepr { get; set; }

		public decimal lastpr { get; set; }

		public decimal length_ { get; set; }

		public long? main_unitno { get; set; }

		public decimal mass_kg { get; set; }

		public decimal maxlevel { get; set; }

		public decimal minlevel { get; set; }

		public decimal minorder { get; set; }

		public string model { get; set; }

		public bool multiplecreditorno { get; set; }

		public int multiwarehouseno { get; set; }

		public bool nsiitem { get; set; }

		public decimal onorder { get; set; }

		/// <summary>
		/// pricelist1 to pricelist10 are ten independent bools, each false on a new instance.
		/// </summary>
		public bool pricelist1 { get; set; }

		public bool pricelist2 { get; set; }

		public bool pricelist3 { get; set; }

		public bool pricelist4 { get; set; }

		public bool pricelist5 { get; set; }

		public bool pricelist6 { get; set; }

		public bool pricelist7 { get; set; }

		public bool pricelist8 { get; set; }

		public bool pricelist9 { get; set; }

		public bool pricelist10 { get; set; }

		/// <summary>
		/// pricing_method and valuationmethod are free strings with no allowed set enforced here,
		/// and default to null.
		/// </summary>
		public string pricing_method { get; set; }

		public decimal purchase_cost_latest { get; set; }

		public bool recipeitem { get; set; }

		/// <summary>
		/// recipelinkno, reportto and sameas are plain int rather than nullable, so an unset value
		/// reads 0 and cannot be told apart from an assigned 0.
		/// </summary>
		public int recipelinkno { get; set; }

		public string refno { get; set; }

		public int regressioncoefficient { get; set; }

		public decimal reorderlevel { get; set; }

		public decimal reorderqtymanual { get; set; }

		public int reportto { get; set; }

		public int sameas { get; set; }

		public bool seasonalitem { get; set; }

		public bool serialno { get; set; }

		public int serverno { get; set; }

		public bool serviceitem { get; set; }

		public decimal slope { get; set; }

		public string stcode { get; set; }

		public int stock_age_for_pricing { get; set; }

		public decimal sugreorderqty { get; set; }

		public decimal supplier_overhead_percent { get; set; }

		public long? supplierno { get; set; }

		public string supplierstno { get; set; }

		public DateTime? supplistdate { get; set; }

		public decimal supplistprice { get; set; }

		public bool use_group_pricing { get; set; }

		public long? usereditno { get; set; }

		public string valuationmethod { get; set; }

		public long? vatnopurchases { get; set; }

		public long? vatnosales { get; set; }

		public long? voldiscountno { get; set; }

		public decimal width_ { get; set; }

		public bool is_scaleitem { get; set; }

		public string memo { get; set; }

		public string brand_name { get; set; }

		public bool supplier_has_stock { get; set; }

		public bool supplier_stock_onhand { get; set; }

		public decimal stock_reserved { get; set; }

		public decimal stock_available { get; set; }

		public bool is_giftvoucher { get; set; }

		public decimal order_qty { get; set; }

		public decimal suggested_static_order_qty { get; set; }

		public bool is_on_sale { get; set; }

		public bool is_web_featured { get; set; }

		public bool label_print_price { get; set; }

		public bool is_labour { get; set; }

		public decimal last_purchase_cost { get; set; }

		public bool is_scaleitem_weighted { get; set; }

		public string webshop_product_id { get; set; }

		public DateTime? webshop_updated { get; set; }

		public bool is_variable_price { get; set; }

		/// <summary>
		/// custom_list1no to custom_list4no correspond to the customlist1no to customlist4no keys
		/// of the Stmaster_Custom_List classes, each null when not set.
		/// </summary>
		public long? custom_list1no { get; set; }

		public long? custom_list2no { get; set; }

		public long? custom_list3no { get; set; }

		public long? custom_list4no { get; set; }

		public string product_url { get; set; }

		public bool webshop_virtualitem { get; set; }

		public long? statusno { get; set; }

		public string webshop_itemname { get; set; }

		public bool is_consignment { get; set; }

		public DateTime? date_added { get; set; }

		public bool is_quicksale { get; set; }

		public bool is_quicksell_jobcard { get; set; }

		public bool is_discontinued { get; set; }

		public bool is_exclude_shippingcosts { get; set; }

		public bool is_lot_tracking { get; set; }

		public decimal stock_shortage { get; set; }

		/// <summary>
		/// conditionno matches the stockconditionno key of Stock_Condition_DTO and stays null until
		/// assigned.
		/// </summary>
		public long? conditionno { get; set; }

		public decimal onorder_reserved { get; set; }

		public decimal confirmed_demand { get; set; }

		public string web_meta_title { get; set; }

		public string web_meta_description { get; set; }

		public string web_backordertype { get; set; }

		public decimal suggested_maxlevel { get; set; }

		public decimal suggested_minlevel { get; set; }

		public bool has_commission { get; set; }

		public bool is_discount { get; set; }

		/// <summary>
		/// sales_multiple and bestbefore_days are ints that read 0 when not assigned.
		/// </summary>
		public int sales_multiple { get; set; }

		public int bestbefore_days { get; set; }

		public bool sales_wholeqty_only { get; set; }

		public long? currencyno { get; set; }

		public long? default_warehouseno { get; set; }

		public bool web_showprice { get; set; }

		public bool available_for_order { get; set; }

		public decimal prediction_next_month_sales { get; set; }

		public decimal prediction_next_month_manufact { get; set; }

		public bool custom_bool_1 { get; set; }

		public bool custom_bool_2 { get; set; }

		public bool custom_bool_3 { get; set; }

		public string web_tags { get; set; }

		public string onadd_custommsg { get; set; }

		public decimal manufact_needed_conf_demand { get; set; }

		public long? measureno { get; set; }

		public bool is_jobcard_only { get; set; }

		public bool is_quantity_from_price { get; set; }

		/// <summary>
		/// The c_modified, c_created, c_version and c_hash group closes this class as it does most
		/// others here; c_hash is a plain string left null until set.
		/// </summary>
		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
