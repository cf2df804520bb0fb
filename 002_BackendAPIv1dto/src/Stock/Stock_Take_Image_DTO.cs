/*
 * Joins a nullable takeno to a nullable docimgno and holds no image data itself. A new instance
 * leaves both references null.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Take_Image_DTO : DTOBase {
		public long stakeimageno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public long? takeno { get; set; }
		public long? docimgno { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
