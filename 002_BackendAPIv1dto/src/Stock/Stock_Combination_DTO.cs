/*
 * Links a masterstockno to a linkedstockno and linkedunitno; is_default is a plain bool, so
 * several rows may all carry true, as nothing here limits it to one.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Combination_DTO : DTOBase {
		public long stockcombinationno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? masterstockno { get; set; }

		public long? linkedstockno { get; set; }

		public long? linkedunitno { get; set; }

		public bool is_default { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
