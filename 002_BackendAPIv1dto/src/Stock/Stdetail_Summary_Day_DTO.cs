/*
 * Carries one per-day quantity record tied to a stockno, warehouseno and module_, with the date
 * held both as separate year_, month_ and day_ ints and as datum; nothing in the class keeps the
 * two forms in step.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stdetail_Summary_Day_DTO : DTOBase {
		public long summarydayno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public int year_ { get; set; }

		public int month_ { get; set; }

		public int day_ { get; set; }

		public DateTime? datum { get; set; }

		public decimal quantity { get; set; }

		public long? stockno { get; set; }

		public long? warehouseno { get; set; }

		public string? module_ { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string? c_hash { get; set; }


	}
}
