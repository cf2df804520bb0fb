/*
 * One stockno to groupno pairing per instance; both ends are long? and can be null, plus the usual
 * server and c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Category_DTO : DTOBase {
		public long stock_category_no { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockno { get; set; }

		public long? groupno { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
