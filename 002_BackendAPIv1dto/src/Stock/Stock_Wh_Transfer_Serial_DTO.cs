/*
 * Stores one serial against a nullable detailno with its own is_received flag. The key name
 * sadjserialno is also used by St_Adjustment_Serial_DTO.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Wh_Transfer_Serial_DTO : DTOBase {
		public long sadjserialno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? detailno { get; set; }
		public string serial { get; set; }
		public bool is_received { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
