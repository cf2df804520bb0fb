/*
 * A numbered entry holding only a free-text description and tracking fields; Stmaster_DTO carries
 * a matching custom_list1no property.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stmaster_Custom_List1_DTO : DTOBase {
		public long customlist1no { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public string description { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
