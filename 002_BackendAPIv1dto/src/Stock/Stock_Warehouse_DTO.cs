/*
 * Describes one warehouse with name, address, email and branchno, plus a nullable
 * packing_warehouseno of the same long type as warehouseno. is_active starts false on a new
 * instance.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Warehouse_DTO : DTOBase {
		public long warehouseno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public string name { get; set; }
		public string address { get; set; }
		public long? branchno { get; set; }
		public bool is_active { get; set; }
		public long? packing_warehouseno { get; set; }
		public string email { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
