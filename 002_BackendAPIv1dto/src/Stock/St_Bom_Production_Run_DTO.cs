/*
 * Holds a run header with nullable references such as bomno, stockno, receiving_warehouseno,
 * lotno, auditno, employeeno and projectno, plus status flags and dates. Both bool flags start
 * false and every date is nullable.
 */
namespace Backend.API.v1.dto.Stock {
	public class St_Bom_Production_Run_DTO : DTOBase {
		public long prodrunno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? bomno { get; set; }
		public long? stockno { get; set; }
		public long? unitno { get; set; }
		public string description { get; set; }
		/// <summary>
		/// Different modes: pick, pick and pack, or build
		/// </summary>
		public string mode { get; set; }
		public string mode_description { get; set; }
		public decimal quantity { get; set; }
		public long? receiving_warehouseno { get; set; }
		public long? branchno { get; set; }
		public bool is_complete { get; set; }
		public System.DateTime? production_date { get; set; }
		public string lot_reference { get; set; }
		public long? lotno { get; set; }
		public long? auditno { get; set; }
		public long? employeeno { get; set; }
		/// <summary>
		/// is_approved, approved_byno and approved_date are separate properties, so the class does
		/// not require a user or date when the flag is true.
		/// </summary>
		public bool is_approved { get; set; }
		public long? approved_byno { get; set; }
		public System.DateTime? approved_date { get; set; }
		public System.DateTime? start_date { get; set; }
		public long? projectno { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
