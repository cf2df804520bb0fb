/*
 * A lookup entry with a description and a code string, both null until set; Stmaster_DTO has a
 * matching long? conditionno.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Condition_DTO : DTOBase {
		public long stockconditionno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public string description { get; set; }

		public string code { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
