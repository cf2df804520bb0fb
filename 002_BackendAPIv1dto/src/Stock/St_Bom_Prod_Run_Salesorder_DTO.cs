/*
 * Holds two nullable long references, prodrunno and salesorderno, beside its own key. Either can
 * be null, so a row may carry only one of them.
 */
namespace Backend.API.v1.dto.Stock {
	public class St_Bom_Prod_Run_Salesorder_DTO : DTOBase {
		public long prodrunsalesorderno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? prodrunno { get; set; }
		public long? salesorderno { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
