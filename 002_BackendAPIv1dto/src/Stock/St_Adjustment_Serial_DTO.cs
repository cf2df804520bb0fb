/*
 * Stores one serial string against a nullable stadjdetailno, which has the same name as the key of
 * St_Adjustment_Detail_DTO. Both values are null on a new instance.
 */
namespace Backend.API.v1.dto.Stock {
	public class St_Adjustment_Serial_DTO : DTOBase {
		public long sadjserialno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? stadjdetailno { get; set; }
		public string serial { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
