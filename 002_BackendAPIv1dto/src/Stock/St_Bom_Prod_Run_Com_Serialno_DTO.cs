/*
 * Pairs one serial_number string with a nullable prodruncomponentno, the name of the key in
 * St_Bom_Production_Run_Component_DTO. A new instance holds null for both.
 */
namespace Backend.API.v1.dto.Stock {
	public class St_Bom_Prod_Run_Com_Serialno_DTO : DTOBase {
		public long prodruncomserno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? prodruncomponentno { get; set; }
		public string serial_number { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
