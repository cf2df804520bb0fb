/*
 * Stores one serial string against a nullable takedetailno, the name of Stock_Take_Detail_DTO's
 * key. Nothing here checks serials for duplicates.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Take_Serial_DTO : DTOBase {
		public long takeserialno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? takedetailno { get; set; }
		public string serial { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
