/*
 * Attaches one named decimal dimension_value to a nullable measureno. is_readonly starts false,
 * and this class does not block writes to dimension_value when it is true.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Measure_Dimension_DTO : DTOBase {
		public long measuredimensionno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? measureno { get; set; }
		public decimal dimension_value { get; set; }
		public string dimension_name { get; set; }
		public bool is_readonly { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
