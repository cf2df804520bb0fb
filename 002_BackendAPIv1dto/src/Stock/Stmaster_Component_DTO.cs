/*
 * Pairs two stock numbers, component_stockno and componentof_stockno, as one row; both are long?,
 * so either side can be missing, and nothing stops both naming the same stockno.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stmaster_Component_DTO : DTOBase {
		public long stmaster_component_no { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? component_stockno { get; set; }

		public long? componentof_stockno { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
