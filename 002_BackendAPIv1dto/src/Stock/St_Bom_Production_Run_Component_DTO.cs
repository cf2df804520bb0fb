/*
 * Holds one component line with nullable bomno, prodrunno, stockno, unitno and warehouseno
 * references, descriptive strings, and four decimal quantities that start at 0.
 */
namespace Backend.API.v1.dto.Stock {
	public class St_Bom_Production_Run_Component_DTO : DTOBase {
		public long prodruncomponentno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? bomno { get; set; }
		public long? prodrunno { get; set; }
		public long? stockno { get; set; }
		public long? unitno { get; set; }
		/// <summary>
		/// stock_description, stock_code, unit_desription and warehouse_desription are independent
		/// strings; this class does not fill them from the numeric references.
		/// </summary>
		public string stock_description { get; set; }
		public string stock_code { get; set; }
		public string unit_desription { get; set; }
		public decimal quantity { get; set; }
		public long? warehouseno { get; set; }
		public string warehouse_desription { get; set; }
		public int orderer { get; set; }
		public decimal quantity_raw { get; set; }
		public decimal quantity_final { get; set; }
		public decimal quantity_allocated { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
