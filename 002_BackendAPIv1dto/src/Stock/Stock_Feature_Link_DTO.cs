/*
 * Links a stockno to a stockfeatureno, carrying both a nullable valueno, matching the key of
 * Stock_Feature_Value_DTO, and a free-text feature_value; the class lets both be set.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Feature_Link_DTO : DTOBase {
		public long stockfeaturelinkno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockno { get; set; }

		public long? stockfeatureno { get; set; }

		public long? valueno { get; set; }

		public string feature_value { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
