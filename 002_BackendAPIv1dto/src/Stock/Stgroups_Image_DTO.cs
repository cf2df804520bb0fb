/*
 * Links a groupno to a docimgno, both nullable, alongside the server_idno, server_pk and c_
 * tracking fields found in most classes here.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stgroups_Image_DTO : DTOBase {
		public long groupimageno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? groupno { get; set; }

		public long? docimgno { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
