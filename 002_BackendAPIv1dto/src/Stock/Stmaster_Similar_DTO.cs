/*
 * Holds one directed pair, main_stockno to similar_stockno, both long? and null until set, with
 * the usual server and c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stmaster_Similar_DTO : DTOBase {
		public long stmaster_similar_no { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? main_stockno { get; set; }

		public long? similar_stockno { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
