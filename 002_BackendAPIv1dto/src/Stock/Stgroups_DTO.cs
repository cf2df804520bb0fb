/*
 * Describes a stock group as settable properties: four nullable account references, markup and
 * discount limits, web text fields and a nullable parentno. The class applies no rules, so the
 * values are stored exactly as assigned and a minimum_markup larger than maksimum_markup is
 * accepted.
 */
using System;

namespace Backend.API.v1.dto.Stock {
	public class Stgroups_DTO : DTOBase {
		public long groupno { get; set; }

		public int server_idno { get; set; }

		public long server_pk { get; set; }

		public long? accountno_cos { get; set; }

		public long? accountno_sales { get; set; }

		public long? accountno_stock { get; set; }

		public long? accountno_stockadj { get; set; }

		public bool automaxdiscount { get; set; }

		public string description { get; set; }

		public decimal maksimum_markup { get; set; }

		public decimal maximum_line_discount { get; set; }

		public decimal minimum_markup { get; set; }

		public string nota { get; set; }

		/// <summary>
		/// parentno being null is distinct from it holding 0.
		/// </summary>
		public long? parentno { get; set; }

		public decimal rmonths { get; set; }

		public decimal safety { get; set; }

		public decimal supplier_overhead_perc_default { get; set; }

		public string display_text { get; set; }

		public string root_display_text { get; set; }

		public string web_name { get; set; }

		public string web_description { get; set; }

		public string web_meta_title { get; set; }

		public string web_meta_description { get; set; }

		public string web_meta_keywords { get; set; }

		public string web_url { get; set; }

		/// <summary>
		/// orderer is a plain int that defaults to 0, so groups left unset all share the same
		/// orderer value.
		/// </summary>
		public int orderer { get; set; }

		public bool is_jobcard_only { get; set; }

		public DateTime? c_modified { get; set; }

		public DateTime? c_created { get; set; }

		public long? c_version { get; set; }

		public string c_hash { get; set; }


	}
}
