/*
 * Holds a name and three webshop description strings. All four start null, and this class does not
 * choose which description applies.
 */
namespace Backend.API.v1.dto.Stock {
	public class Stock_Status_DTO : DTOBase {
		public long stockstatusno { get; set; }
		public int server_idno { get; set; }
		public long server_pk { get; set; }
		public string name { get; set; }
		public string webshop_instock_description { get; set; }
		public string webshop_backorder_description { get; set; }
		public string webshop_supplierhasstock_descr { get; set; }

		public System.DateTime? c_modified { get; set; }
		public System.DateTime? c_created { get; set; }
		public long? c_version { get; set; }
		public string c_hash { get; set; }
	}
}
