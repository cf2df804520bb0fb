/*
 * Holds special prices for a unitno at a branchno across a special_begin to special_end window,
 * both dates nullable. special_exc and special_inc are stored separately as given, with neither
 * computed from the other here.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Branch_Special_DTO : DTOBase {
		public long brspecialno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? unitno { get; set; }

		public long? branchno { get; set; }

		public DateTime? special_begin { get; set; }

		public DateTime? special_end { get; set; }

		public decimal special_exc { get; set; }

		public decimal special_inc { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
