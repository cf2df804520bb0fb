/*
 * Carries both a nullable docimgno and an ext_url string for a stockno; the class requires
 * neither, so both may be null or both set.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stock_Image_DTO : DTOBase {
		public long stockimageno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? stockno { get; set; }

		public long? docimgno { get; set; }

		public string ext_url { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
