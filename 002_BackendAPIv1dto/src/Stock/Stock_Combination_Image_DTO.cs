/*
 * Joins a stockcombinationno to a stockimageno, the key of Stock_Image_DTO, as two nullable longs
 * plus the usual server and c_ fields.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Combination_Image_DTO : DTOBase {
		public long stockcomboimageno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockcombinationno { get; set; }

		public long? stockimageno { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
