/*
 * Names one section with a description, a nullable takeno and a nullable employeeno. No counts are
 * held here.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Take_Section_DTO : DTOBase {
		public long sectionno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? takeno { get; set; }
		public string description { get; set; }
		public long? employeeno { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
