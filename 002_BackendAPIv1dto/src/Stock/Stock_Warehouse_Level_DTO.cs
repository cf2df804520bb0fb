/*
 * Holds quantity figures for one nullable stockno, unitno and warehouseno: on hand, reserved,
 * available, on order, demand and shortage, plus levels and predicted values. Each figure is a
 * stored decimal, so this class does not derive quantity_available from on hand and reserved.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Warehouse_Level_DTO : DTOBase {
		public long warehouselevelno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? stockno { get; set; }
		public long? unitno { get; set; }
		public long? warehouseno { get; set; }
		public decimal quantity_on_hand { get; set; }
		public decimal quantity_reserved { get; set; }
		public decimal quantity_available { get; set; }
		public decimal quantity_order { get; set; }
		public decimal sales_avg { get; set; }
		public decimal reorderlevel { get; set; }
		public decimal maxlevel { get; set; }
		public decimal minlevel { get; set; }
		/// <summary>
		/// The suggested fields are separate from maxlevel and minlevel, so setting one does not
		/// update the other.
		/// </summary>
		public decimal maxlevel_suggested { get; set; }
		public decimal minlevel_suggested { get; set; }
		public decimal qty_order_suggested_static { get; set; }
		public decimal qty_order_suggested_regression { get; set; }
		public decimal quantity_on_order { get; set; }
		public decimal quantity_confirmed_demand { get; set; }
		public decimal prediction_growth { get; set; }
		public decimal prediction_accuracy { get; set; }
		public decimal prediction_next_month_sales { get; set; }
		public decimal quantity_shortage { get; set; }
		public decimal prediction_next_month_manufact { get; set; }

		public System.DateTime? c_modified { get; set; }
		/// <summary>
		/// manufact_needed_conf_demand is an ordinary decimal that starts at 0, though it is
		/// declared between c_modified and c_created.
		/// </summary>
		public decimal manufact_needed_conf_demand { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
