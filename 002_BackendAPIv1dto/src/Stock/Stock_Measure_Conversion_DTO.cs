/*
 * Relates measureno to conversion_measureno through a decimal conversion_factor. The factor starts
 * at 0, and this class does no conversion arithmetic itself.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Measure_Conversion_DTO : DTOBase {
		public long measureconversionno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? measureno { get; set; }
		public decimal conversion_factor { get; set; }
		public long? conversion_measureno { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
