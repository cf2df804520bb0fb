/*
 * Records a counted decimal for one pair of nullable sectionno and takedetailno. This class does
 * not add these counts into Stock_Take_Detail_DTO.counted.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Take_Sectiondetail_DTO : DTOBase {
		public long sectiondetailno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public decimal counted { get; set; }
		public long? sectionno { get; set; }
		public long? takedetailno { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
