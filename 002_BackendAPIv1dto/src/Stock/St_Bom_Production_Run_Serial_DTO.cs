/*
 * Stores one serial_number string against a nullable prodrunno, the name of
 * St_Bom_Production_Run_DTO's key. A new instance has both null.
 */
namespace Backend.API.v1.dto.Stock {
	public class St_Bom_Production_Run_Serial_DTO : DTOBase {
		public long prodrunserno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? prodrunno { get; set; }
		public string serial_number { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
