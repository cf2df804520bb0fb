/*
 * Minimal record pairing a stockno with a datum and an is_new flag, without the server and c_
 * fields most classes here carry.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stdetail_Summary_Pending_DTO : DTOBase {
		public long summarypendingno { get; set; }

		public DateTime? datum { get; set; }

		public long? stockno { get; set; }

		public bool is_new { get; set; }

	}
}
