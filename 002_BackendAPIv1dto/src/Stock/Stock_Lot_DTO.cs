/*
 * Describes a lot of a stockno from a supplierno, with a lot_reference, a nullable expiry_date and
 * an active flag that reads false on a new instance; Stdetail_DTO and
 * Stock_Lot_Warehouse_Level_DTO hold a matching lotno.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Lot_DTO : DTOBase {
		public long lotno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockno { get; set; }

		public long? supplierno { get; set; }

		public string lot_reference { get; set; }

		public DateTime? expiry_date { get; set; }

		public string nota { get; set; }

		public bool active { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
