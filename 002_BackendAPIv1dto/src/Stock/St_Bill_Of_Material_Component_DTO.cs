/*
 * Holds one component row with four nullable long references and three decimals, quantity_raw,
 * shrinkage_perc and quantity_final, that each start at 0.
 */
namespace Backend.API.v1.dto.Stock {
	public class St_Bill_Of_Material_Component_DTO : DTOBase {
		public long bomcomponentno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? bomno { get; set; }
		public long? stockno { get; set; }
		public long? unitno { get; set; }
		public decimal quantity_raw { get; set; }
		public decimal shrinkage_perc { get; set; }
		public decimal quantity_final { get; set; }
		public long? warehouseno { get; set; }
		/// <summary>
		/// orderer is a plain int; this type neither sorts rows by it nor keeps its values unique.
		/// </summary>
		public int orderer { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
