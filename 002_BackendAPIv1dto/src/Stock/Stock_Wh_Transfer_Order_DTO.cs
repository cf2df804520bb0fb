/*
 * Holds a header with sending, receiving and transit warehouses, sending and receiving branches,
 * user and time stamps for send, receive, creation and approval, and status flags. Each of
 * is_sent, is_received, is_approved and is_external starts false and is set apart from its
 * matching date and user.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Wh_Transfer_Order_DTO : DTOBase {
		public long orderno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? auditno { get; set; }
		public string description { get; set; }
		public System.DateTime? send_datetime { get; set; }
		public long? send_userno { get; set; }
		public System.DateTime? receive_datetime { get; set; }
		public long? receive_userno { get; set; }
		public bool is_sent { get; set; }
		public bool is_received { get; set; }
		public long? sending_warehouseno { get; set; }
		public long? receiving_warehouseno { get; set; }
		public long? transit_warehouseno { get; set; }
		public long? sending_branchno { get; set; }
		public long? receiving_branchno { get; set; }
		public decimal total_qty { get; set; }
		/// <summary>
		/// external_accountno is a separate nullable reference, so is_external can be true while it
		/// is null; this class does not tie them together.
		/// </summary>
		public bool is_external { get; set; }
		public long? external_accountno { get; set; }
		public long? jobcardno { get; set; }
		public bool custom_bool1 { get; set; }
		public bool custom_bool2 { get; set; }
		public System.DateTime? created_datetime { get; set; }
		public long? created_userno { get; set; }
		public string tag { get; set; }
		public long? prodrunno { get; set; }
		public bool is_approved { get; set; }
		public long? approvedbyno { get; set; }
		public System.DateTime? approved_datetime { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
