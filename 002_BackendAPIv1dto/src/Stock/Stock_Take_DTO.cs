/*
 * Carries a take header with dates, total, and warehouse, account, audit and user references.
 * warehouse_name is a plain string stored beside warehouseno, not looked up from it.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Take_DTO : DTOBase {
		public long takeno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public System.DateTime? date_generated { get; set; }
		public string description { get; set; }
		public decimal total { get; set; }
		public long? adjustmentaccountno { get; set; }
		public long? warehouseno { get; set; }
		public long? auditno { get; set; }
		/// <summary>
		/// is_processed starts false and is independent of date_posted and postedbyno, which stay
		/// null until set.
		/// </summary>
		public bool is_processed { get; set; }
		public string warehouse_name { get; set; }
		public long? createdbyno { get; set; }
		public long? postedbyno { get; set; }
		public System.DateTime? date_posted { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
