/*
 * Carries one adjustment header as plain auto-properties with no logic of its own. Every reference
 * is a nullable long that stays null until set, while total is a decimal that reads 0 on a new
 * instance, so an unset total looks the same as a real zero.
 */
namespace Backend.API.v1.dto.Stock {
	public class St_Adjustment_DTO : DTOBase {
		public long stadjno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public System.DateTime? datum { get; set; }
		public long? auditno { get; set; }
		public string description { get; set; }
		public long? edit_userno { get; set; }
		public long? empno { get; set; }
		public decimal total { get; set; }
		public long? branchno { get; set; }
		public long? accountno { get; set; }
		public long? warehouseno { get; set; }
		public long? projectno { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
