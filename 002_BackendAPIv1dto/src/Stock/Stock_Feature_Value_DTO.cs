/*
 * A value row keyed by valueno that carries both a stockno and a featureno, plus its feature_value
 * text and an orderer; each reference is long? and may be null.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Feature_Value_DTO : DTOBase {
		public long valueno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockno { get; set; }

		public long? featureno { get; set; }

		public string feature_value { get; set; }

		public int orderer { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
