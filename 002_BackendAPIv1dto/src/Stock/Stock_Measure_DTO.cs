/*
 * Carries a single name string beside the key, server and tracking fields; name stays null until
 * set.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Measure_DTO : DTOBase {
		public long measureno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public string name { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
